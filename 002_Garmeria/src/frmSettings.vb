Public Class frmSettings
    Inherits System.Windows.Forms.Form
    Private MainForm As frmMain
    Public Outlook As Object

    Public Sub New(ByVal Main As frmMain)
        MyBase.New()
        Me.MainForm = Main
    End Sub
End Class
