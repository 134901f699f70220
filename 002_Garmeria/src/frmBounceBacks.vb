''' <summary>
''' Tools > Bounce Backs: reads the mailbox with a cBounces (POP3 or Outlook, as the options say)
''' and lists the bounced addresses and (un)subscribe requests it finds. The bounced addresses can
''' then be added to the blocked list and the requests applied to their mailing lists.
''' </summary>
Public Class frmBounceBacks
    Private MainForm As frmMain
    Public Outlook As Object
    ' cBounces raises its events on its own worker thread; each handler goes on to the UI thread.
    Private WithEvents Bounces As cBounces

    Public Sub New(ByVal Main As frmMain)
        MyBase.New()
        InitializeComponent()
        Me.MainForm = Main
    End Sub

    Private Sub frmBounceBacks_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Bounces = New cBounces
        Bounces.Outlook = Me.Outlook
        lblStatus.Text = "Retrieving mail..."
        Bounces.RetrieveBounces()
    End Sub

    ' The main form set BusyBounce before showing this dialog; clearing it lets tBounce run again.
    Private Sub frmBounceBacks_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Bounces = Nothing
        MainForm.BusyBounce = False
    End Sub

    Private Sub OnUI(ByVal action As MethodInvoker)
        If IsHandleCreated AndAlso Not IsDisposed Then Invoke(action)
    End Sub

    Private Sub Bounces_EmailAdded(ByVal Email As String, ByVal Action As String, ByVal MailingList As String, ByVal Details As String) Handles Bounces.EmailAdded
        OnUI(Sub() dgBounces.Rows.Add(Email, Action, MailingList, Details))
    End Sub

    ' cBounces reports POP3 progress from 1 to 2 (it adds 1 to the fraction done) and Outlook
    ' progress from 0 to 1.
    Private Sub Bounces_PComplete(ByVal Perc As Double) Handles Bounces.PComplete
        OnUI(Sub() pbProgress.Value = CInt(Perc * 100))
    End Sub

    Private Sub Bounces_LoginFail() Handles Bounces.LoginFail
        OnUI(Sub() lblStatus.Text = "Could not log on to the mail server.")
    End Sub

    Private Sub Bounces_BouncesAddedComplete() Handles Bounces.BouncesAddedComplete
        OnUI(Sub()
                 pbProgress.Value = 100
                 lblStatus.Text = dgBounces.Rows.Count & " found."
                 btnBlock.Enabled = True
                 btnSubscriptions.Enabled = True
             End Sub)
    End Sub

    Private Sub btnBlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBlock.Click
        lblStatus.Text = Bounces.AddBouncesToBlocked() & " address(es) added to the blocked list."
        btnBlock.Enabled = False
    End Sub

    Private Sub btnSubscriptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubscriptions.Click
        lblStatus.Text = Bounces.ProcessSubscriptions() & " mailing list change(s) made."
        btnSubscriptions.Enabled = False
    End Sub
End Class
