Public Class frmInput
    Private Blocked As frmBlocked

    Public Sub New(ByVal Owner As frmBlocked)
        MyBase.New()
        InitializeComponent()
        Me.Blocked = Owner
    End Sub

    ''' <summary>
    ''' Hands the typed addresses, one a line, to frmBlocked.NewEmails; Cancel leaves it "".
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Blocked.NewEmails = txtEmails.Text.Trim
        Me.Close()
    End Sub
End Class
