' Stand-in for JCS.FingerPrint, which reads the hardware ids of the machine (a device). Value() is
' numeric text of ReturnLength digits derived from this machine's id, the same on every call.
Namespace JCS
    Public Class FingerPrint
        Public UseCpuID, UseBiosID, UseBaseID, UseDiskID, UseVideoID, UseMacID As Boolean
        Public ReturnLength As Integer = 10

        Public Function Value() As String
            Dim id As String = Environment.MachineName
            If IO.File.Exists("/etc/machine-id") Then id = IO.File.ReadAllText("/etc/machine-id").Trim()
            Dim hash() As Byte = Security.Cryptography.SHA256.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(id))
            Dim digits As New Text.StringBuilder
            For Each b As Byte In hash
                digits.Append((b Mod 10).ToString())
            Next
            Return "1" & digits.ToString().Substring(0, ReturnLength - 1)
        End Function
    End Class
End Namespace
