''' <summary>
''' Shows the stored user settings for mail delivery, mail retrieval and bounce handling, and writes
''' them back when OK is pressed. Load copies each My.Settings value into its control, and OK copies
''' them back, saves them, has the main form check them again and then resets that form's bounce
''' timer. The two forms share state only through My.Settings and the MainForm reference passed to
''' the constructor.
''' </summary>
Public Class frmSettings
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by the constructor and used only on OK, to call CheckSettings and drive tBounce, so the
    ''' form must be built with a real main form.
    ''' </summary>
    Private MainForm As frmMain
    Public Outlook As Object

    Public Sub New(ByVal Main As frmMain)
        MyBase.New()
        InitializeComponent()
        Me.MainForm = Main
    End Sub

    Private Sub frmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With My.Settings
            txtSenderName.Text = .SenderName
            txtSenderEmail.Text = .SenderEmail
            ' Only the exact text "SMTP" selects SMTP, so any other stored value, including "",
            ' shows Outlook as chosen. RetrievalMethod below works the same way with "POP3".
            radSMTP.Checked = .DeliveryMethod = "SMTP"
            radSendOutlook.Checked = Not radSMTP.Checked
            txtServer.Text = .Server
            txtPort.Text = .Port
            txtUsername.Text = .Username
            txtPassword.Text = .Password
            txtDomain.Text = .Domain
            chkSSL.Checked = .SSL
            chkOutlookOffline.Checked = .OutlookOffline
            radPOP3.Checked = .RetrievalMethod = "POP3"
            radRetrieveOutlook.Checked = Not radPOP3.Checked
            txtPOPServer.Text = .POPServer
            txtPOPPort.Text = .POPPort
            txtPOPUser.Text = .POPUser
            txtPOPPass.Text = .POPPass
            txtPOPDomain.Text = .POPDomain
            ' A stored interval outside the control's Minimum to Maximum range makes this
            ' assignment throw, and the controls after it are left unfilled.
            numBounceInterval.Value = .BounceInterval
            chkAutoAddBounceToBlocked.Checked = .AutoAddBounceToBlocked
            chkAutoManageSubs.Checked = .AutoManageSubs
            chkAutoRemoveFromServer.Checked = .AutoRemoveFromServer
            chkAutoPurgeBlocked.Checked = .AutoPurgeBlocked
        End With
    End Sub

    ''' <summary>
    ''' Saves the settings (user.config), then lets the main window check them again and restart
    ''' its bounce timer. Cancel closes the form without saving.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        With My.Settings
            .SenderName = txtSenderName.Text.Trim
            .SenderEmail = txtSenderEmail.Text.Trim
            .DeliveryMethod = IIf(radSMTP.Checked, "SMTP", "Outlook")
            .Server = txtServer.Text.Trim
            .Port = txtPort.Text.Trim
            .Username = txtUsername.Text.Trim
            ' Passwords keep leading and trailing spaces, while every other text field is trimmed
            ' before it is stored.
            .Password = txtPassword.Text
            .Domain = txtDomain.Text.Trim
            .SSL = chkSSL.Checked
            .OutlookOffline = chkOutlookOffline.Checked
            .RetrievalMethod = IIf(radPOP3.Checked, "POP3", "Outlook")
            .POPServer = txtPOPServer.Text.Trim
            .POPPort = txtPOPPort.Text.Trim
            .POPUser = txtPOPUser.Text.Trim
            .POPPass = txtPOPPass.Text
            .POPDomain = txtPOPDomain.Text.Trim
            .BounceInterval = numBounceInterval.Value
            .AutoAddBounceToBlocked = chkAutoAddBounceToBlocked.Checked
            .AutoManageSubs = chkAutoManageSubs.Checked
            .AutoRemoveFromServer = chkAutoRemoveFromServer.Checked
            .AutoPurgeBlocked = chkAutoPurgeBlocked.Checked
            .Save()
        End With
        MainForm.CheckSettings()
        ' BounceInterval is in minutes, as in frmMain's Load; 0 stops the timer.
        If My.Settings.BounceInterval > 0 Then MainForm.tBounce.Interval = My.Settings.BounceInterval * 60000
        ' Interval is set only when the value is positive, because a WinForms Timer rejects 0.
        ' With 0 the old Interval stays but the timer is off. For example, 5 minutes gives 5 *
        ' 60000 = 300000 ms.
        MainForm.tBounce.Enabled = My.Settings.BounceInterval > 0
        Me.Close()
    End Sub
End Class
