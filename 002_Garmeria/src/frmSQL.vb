Public Class frmSQL
    Private MainForm As frmMain

    Public Sub New(ByVal Main As frmMain)
        MyBase.New()
        InitializeComponent()
        Me.MainForm = Main
    End Sub

    ''' <summary>
    ''' The typed statement goes to the main form's SQL as given; Cancel leaves it "".
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        MainForm.SQL = txtSQL.Text.Trim
        Me.Close()
    End Sub
End Class
