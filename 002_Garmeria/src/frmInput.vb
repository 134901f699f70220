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
        ' Lines, not Text: Mono joins typed lines with LF only, which AddEmails (split on CRLF) took
        ' for one invalid address.
        Blocked.NewEmails = Join(txtEmails.Lines, vbCrLf).Trim
        Me.Close()
    End Sub
End Class
