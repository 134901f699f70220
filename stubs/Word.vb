' Stand-in for Microsoft Word (Word.Application, made by CreateObject through its ProgId) with just
' the members the program calls: Documents.Open, ActiveDocument.SaveAs and Quit. SaveAs hands the
' document on to LibreOffice (soffice --headless --convert-to), which must be installed.
Imports System.Runtime.InteropServices

Namespace Word
    <ProgId("Word.Application")>
    Public Class Application
        Public ReadOnly Documents As New Documents

        Public ReadOnly Property ActiveDocument As Document
            Get
                Return Documents.Active
            End Get
        End Property

        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
            Documents.Active = Nothing
        End Sub
    End Class

    Public Class Documents
        Friend Active As Document

        Public Function Open(ByVal FileName As String, Optional ByVal ConfirmConversions As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing) As Document
            If Not IO.File.Exists(FileName) Then Throw New IO.FileNotFoundException("Word cannot find the file.", FileName)
            ' This stub keeps only the last opened document, as the active one, and ignores
            ' ConfirmConversions and ReadOnly. Word adds each opened document to Documents, and
            ' there a missing file raises a COMException rather than FileNotFoundException.
            Active = New Document With {.FullName = IO.Path.GetFullPath(FileName)}
            Return Active
        End Function
    End Class

    Public Class Document
        Public FullName As String

        ''' <summary>Writes the document to FileName; FileFormat 6 (wdFormatRTF) is the only format called.</summary>
        Public Sub SaveAs(ByVal FileName As String, Optional ByVal FileFormat As Integer = 6)
            If FileFormat <> 6 Then Throw New ArgumentException("Only FileFormat 6 (RTF) is handled.", "FileFormat")
            Dim outDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "word-" & Guid.NewGuid().ToString("N"))
            Dim info As New Diagnostics.ProcessStartInfo("soffice", String.Format("-env:UserInstallation=file://{0}/profile --headless --convert-to rtf --outdir ""{0}"" ""{1}""", outDir, FullName))
            info.UseShellExecute = False
            info.RedirectStandardOutput = True
            info.RedirectStandardError = True
            Using p As Diagnostics.Process = Diagnostics.Process.Start(info)
                Dim errors As String = p.StandardError.ReadToEnd() & p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Dim converted As String = IO.Path.Combine(outDir, IO.Path.GetFileNameWithoutExtension(FullName) & ".rtf")
                If Not IO.File.Exists(converted) Then Throw New Exception("LibreOffice did not convert " & FullName & ": " & errors)
                If IO.File.Exists(FileName) Then IO.File.Delete(FileName)
                IO.File.Move(converted, FileName)
            End Using
            IO.Directory.Delete(outDir, True)
        End Sub
    End Class
End Namespace
