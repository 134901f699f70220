''' <summary>
''' Usage: EastAsianExample.exe CODEPAGE TEXT, e.g. "936 00B000A1" prints "&#21834;". TEXT uses
''' four characters per byte. Code pages: 932 936 949 950 874 1250 1251 1253 to 1258.
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: EastAsianExample CODEPAGE HEXTEXT")
            Return 1
        End If
        Try
            Console.WriteLine(CallByName(New EastAsianDll.EastAsianDll(), "ToString" & args(0), CallType.Method, args(1)))
        Catch ex As MissingMemberException
            Console.Error.WriteLine("unknown code page: " & args(0))
            Return 1
        End Try
        Return 0
    End Function
End Module
