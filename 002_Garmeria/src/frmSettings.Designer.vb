<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpSender = New System.Windows.Forms.GroupBox
        Me.lblSenderName = New System.Windows.Forms.Label
        Me.txtSenderName = New System.Windows.Forms.TextBox
        Me.lblSenderEmail = New System.Windows.Forms.Label
        Me.txtSenderEmail = New System.Windows.Forms.TextBox
        Me.grpDelivery = New System.Windows.Forms.GroupBox
        Me.lblDelivery = New System.Windows.Forms.Label
        Me.radSMTP = New System.Windows.Forms.RadioButton
        Me.radSendOutlook = New System.Windows.Forms.RadioButton
        Me.lblServer = New System.Windows.Forms.Label
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.lblUsername = New System.Windows.Forms.Label
        Me.txtUsername = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblDomain = New System.Windows.Forms.Label
        Me.txtDomain = New System.Windows.Forms.TextBox
        Me.chkSSL = New System.Windows.Forms.CheckBox
        Me.chkOutlookOffline = New System.Windows.Forms.CheckBox
        Me.grpBounce = New System.Windows.Forms.GroupBox
        Me.lblRetrieval = New System.Windows.Forms.Label
        Me.radPOP3 = New System.Windows.Forms.RadioButton
        Me.radRetrieveOutlook = New System.Windows.Forms.RadioButton
        Me.lblPOPServer = New System.Windows.Forms.Label
        Me.txtPOPServer = New System.Windows.Forms.TextBox
        Me.lblPOPPort = New System.Windows.Forms.Label
        Me.txtPOPPort = New System.Windows.Forms.TextBox
        Me.lblPOPUser = New System.Windows.Forms.Label
        Me.txtPOPUser = New System.Windows.Forms.TextBox
        Me.lblPOPPass = New System.Windows.Forms.Label
        Me.txtPOPPass = New System.Windows.Forms.TextBox
        Me.lblPOPDomain = New System.Windows.Forms.Label
        Me.txtPOPDomain = New System.Windows.Forms.TextBox
        Me.lblBounceInterval = New System.Windows.Forms.Label
        Me.numBounceInterval = New System.Windows.Forms.NumericUpDown
        Me.lblMinutes = New System.Windows.Forms.Label
        Me.chkAutoAddBounceToBlocked = New System.Windows.Forms.CheckBox
        Me.chkAutoManageSubs = New System.Windows.Forms.CheckBox
        Me.chkAutoRemoveFromServer = New System.Windows.Forms.CheckBox
        Me.chkAutoPurgeBlocked = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpSender.SuspendLayout()
        Me.grpDelivery.SuspendLayout()
        Me.grpBounce.SuspendLayout()
        CType(Me.numBounceInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpSender
        '
        Me.grpSender.Controls.Add(Me.lblSenderName)
        Me.grpSender.Controls.Add(Me.txtSenderName)
        Me.grpSender.Controls.Add(Me.lblSenderEmail)
        Me.grpSender.Controls.Add(Me.txtSenderEmail)
        Me.grpSender.Location = New System.Drawing.Point(12, 12)
        Me.grpSender.Name = "grpSender"
        Me.grpSender.Size = New System.Drawing.Size(446, 75)
        Me.grpSender.TabIndex = 0
        Me.grpSender.TabStop = False
        Me.grpSender.Text = "Sender"
        '
        'lblSenderName
        '
        Me.lblSenderName.AutoSize = True
        Me.lblSenderName.Location = New System.Drawing.Point(10, 22)
        Me.lblSenderName.Name = "lblSenderName"
        Me.lblSenderName.TabIndex = 0
        Me.lblSenderName.Text = "Name"
        '
        'txtSenderName
        '
        Me.txtSenderName.Location = New System.Drawing.Point(110, 19)
        Me.txtSenderName.Name = "txtSenderName"
        Me.txtSenderName.Size = New System.Drawing.Size(320, 21)
        Me.txtSenderName.TabIndex = 1
        '
        'lblSenderEmail
        '
        Me.lblSenderEmail.AutoSize = True
        Me.lblSenderEmail.Location = New System.Drawing.Point(10, 49)
        Me.lblSenderEmail.Name = "lblSenderEmail"
        Me.lblSenderEmail.TabIndex = 2
        Me.lblSenderEmail.Text = "Email Address"
        '
        'txtSenderEmail
        '
        Me.txtSenderEmail.Location = New System.Drawing.Point(110, 46)
        Me.txtSenderEmail.Name = "txtSenderEmail"
        Me.txtSenderEmail.Size = New System.Drawing.Size(320, 21)
        Me.txtSenderEmail.TabIndex = 3
        '
        'grpDelivery
        '
        Me.grpDelivery.Controls.Add(Me.lblDelivery)
        Me.grpDelivery.Controls.Add(Me.radSMTP)
        Me.grpDelivery.Controls.Add(Me.radSendOutlook)
        Me.grpDelivery.Controls.Add(Me.lblServer)
        Me.grpDelivery.Controls.Add(Me.txtServer)
        Me.grpDelivery.Controls.Add(Me.lblPort)
        Me.grpDelivery.Controls.Add(Me.txtPort)
        Me.grpDelivery.Controls.Add(Me.lblUsername)
        Me.grpDelivery.Controls.Add(Me.txtUsername)
        Me.grpDelivery.Controls.Add(Me.lblPassword)
        Me.grpDelivery.Controls.Add(Me.txtPassword)
        Me.grpDelivery.Controls.Add(Me.lblDomain)
        Me.grpDelivery.Controls.Add(Me.txtDomain)
        Me.grpDelivery.Controls.Add(Me.chkSSL)
        Me.grpDelivery.Controls.Add(Me.chkOutlookOffline)
        Me.grpDelivery.Location = New System.Drawing.Point(12, 93)
        Me.grpDelivery.Name = "grpDelivery"
        Me.grpDelivery.Size = New System.Drawing.Size(446, 180)
        Me.grpDelivery.TabIndex = 1
        Me.grpDelivery.TabStop = False
        Me.grpDelivery.Text = "Delivery"
        '
        'lblDelivery
        '
        Me.lblDelivery.AutoSize = True
        Me.lblDelivery.Location = New System.Drawing.Point(10, 20)
        Me.lblDelivery.Name = "lblDelivery"
        Me.lblDelivery.TabIndex = 0
        Me.lblDelivery.Text = "Send by"
        '
        'radSMTP
        '
        Me.radSMTP.Location = New System.Drawing.Point(110, 18)
        Me.radSMTP.Name = "radSMTP"
        Me.radSMTP.Size = New System.Drawing.Size(75, 17)
        Me.radSMTP.TabIndex = 1
        Me.radSMTP.Text = "SMTP"
        '
        'radSendOutlook
        '
        Me.radSendOutlook.Location = New System.Drawing.Point(190, 18)
        Me.radSendOutlook.Name = "radSendOutlook"
        Me.radSendOutlook.Size = New System.Drawing.Size(75, 17)
        Me.radSendOutlook.TabIndex = 2
        Me.radSendOutlook.Text = "Outlook"
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(10, 45)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.TabIndex = 3
        Me.lblServer.Text = "SMTP Server"
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(110, 42)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(200, 21)
        Me.txtServer.TabIndex = 4
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(320, 45)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.TabIndex = 5
        Me.lblPort.Text = "Port"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(360, 42)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(70, 21)
        Me.txtPort.TabIndex = 6
        '
        'lblUsername
        '
        Me.lblUsername.AutoSize = True
        Me.lblUsername.Location = New System.Drawing.Point(10, 72)
        Me.lblUsername.Name = "lblUsername"
        Me.lblUsername.TabIndex = 7
        Me.lblUsername.Text = "Username"
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(110, 69)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(320, 21)
        Me.txtUsername.TabIndex = 8
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(10, 99)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.TabIndex = 9
        Me.lblPassword.Text = "Password"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(110, 96)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(320, 21)
        Me.txtPassword.UseSystemPasswordChar = True
        Me.txtPassword.TabIndex = 10
        '
        'lblDomain
        '
        Me.lblDomain.AutoSize = True
        Me.lblDomain.Location = New System.Drawing.Point(10, 126)
        Me.lblDomain.Name = "lblDomain"
        Me.lblDomain.TabIndex = 11
        Me.lblDomain.Text = "Domain"
        '
        'txtDomain
        '
        Me.txtDomain.Location = New System.Drawing.Point(110, 123)
        Me.txtDomain.Name = "txtDomain"
        Me.txtDomain.Size = New System.Drawing.Size(200, 21)
        Me.txtDomain.TabIndex = 12
        '
        'chkSSL
        '
        Me.chkSSL.AutoSize = True
        Me.chkSSL.Location = New System.Drawing.Point(320, 125)
        Me.chkSSL.Name = "chkSSL"
        Me.chkSSL.TabIndex = 13
        Me.chkSSL.Text = "SSL"
        '
        'chkOutlookOffline
        '
        Me.chkOutlookOffline.AutoSize = True
        Me.chkOutlookOffline.Location = New System.Drawing.Point(110, 152)
        Me.chkOutlookOffline.Name = "chkOutlookOffline"
        Me.chkOutlookOffline.TabIndex = 14
        Me.chkOutlookOffline.Text = "Work offline while Outlook sends"
        '
        'grpBounce
        '
        Me.grpBounce.Controls.Add(Me.lblRetrieval)
        Me.grpBounce.Controls.Add(Me.radPOP3)
        Me.grpBounce.Controls.Add(Me.radRetrieveOutlook)
        Me.grpBounce.Controls.Add(Me.lblPOPServer)
        Me.grpBounce.Controls.Add(Me.txtPOPServer)
        Me.grpBounce.Controls.Add(Me.lblPOPPort)
        Me.grpBounce.Controls.Add(Me.txtPOPPort)
        Me.grpBounce.Controls.Add(Me.lblPOPUser)
        Me.grpBounce.Controls.Add(Me.txtPOPUser)
        Me.grpBounce.Controls.Add(Me.lblPOPPass)
        Me.grpBounce.Controls.Add(Me.txtPOPPass)
        Me.grpBounce.Controls.Add(Me.lblPOPDomain)
        Me.grpBounce.Controls.Add(Me.txtPOPDomain)
        Me.grpBounce.Controls.Add(Me.lblBounceInterval)
        Me.grpBounce.Controls.Add(Me.numBounceInterval)
        Me.grpBounce.Controls.Add(Me.lblMinutes)
        Me.grpBounce.Controls.Add(Me.chkAutoAddBounceToBlocked)
        Me.grpBounce.Controls.Add(Me.chkAutoManageSubs)
        Me.grpBounce.Controls.Add(Me.chkAutoRemoveFromServer)
        Me.grpBounce.Controls.Add(Me.chkAutoPurgeBlocked)
        Me.grpBounce.Location = New System.Drawing.Point(12, 279)
        Me.grpBounce.Name = "grpBounce"
        Me.grpBounce.Size = New System.Drawing.Size(446, 228)
        Me.grpBounce.TabIndex = 2
        Me.grpBounce.TabStop = False
        Me.grpBounce.Text = "Bounce Backs"
        '
        'lblRetrieval
        '
        Me.lblRetrieval.AutoSize = True
        Me.lblRetrieval.Location = New System.Drawing.Point(10, 20)
        Me.lblRetrieval.Name = "lblRetrieval"
        Me.lblRetrieval.TabIndex = 0
        Me.lblRetrieval.Text = "Read mail by"
        '
        'radPOP3
        '
        Me.radPOP3.Location = New System.Drawing.Point(110, 18)
        Me.radPOP3.Name = "radPOP3"
        Me.radPOP3.Size = New System.Drawing.Size(75, 17)
        Me.radPOP3.TabIndex = 1
        Me.radPOP3.Text = "POP3"
        '
        'radRetrieveOutlook
        '
        Me.radRetrieveOutlook.Location = New System.Drawing.Point(190, 18)
        Me.radRetrieveOutlook.Name = "radRetrieveOutlook"
        Me.radRetrieveOutlook.Size = New System.Drawing.Size(75, 17)
        Me.radRetrieveOutlook.TabIndex = 2
        Me.radRetrieveOutlook.Text = "Outlook"
        '
        'lblPOPServer
        '
        Me.lblPOPServer.AutoSize = True
        Me.lblPOPServer.Location = New System.Drawing.Point(10, 45)
        Me.lblPOPServer.Name = "lblPOPServer"
        Me.lblPOPServer.TabIndex = 3
        Me.lblPOPServer.Text = "POP3 Server"
        '
        'txtPOPServer
        '
        Me.txtPOPServer.Location = New System.Drawing.Point(110, 42)
        Me.txtPOPServer.Name = "txtPOPServer"
        Me.txtPOPServer.Size = New System.Drawing.Size(200, 21)
        Me.txtPOPServer.TabIndex = 4
        '
        'lblPOPPort
        '
        Me.lblPOPPort.AutoSize = True
        Me.lblPOPPort.Location = New System.Drawing.Point(320, 45)
        Me.lblPOPPort.Name = "lblPOPPort"
        Me.lblPOPPort.TabIndex = 5
        Me.lblPOPPort.Text = "Port"
        '
        'txtPOPPort
        '
        Me.txtPOPPort.Location = New System.Drawing.Point(360, 42)
        Me.txtPOPPort.Name = "txtPOPPort"
        Me.txtPOPPort.Size = New System.Drawing.Size(70, 21)
        Me.txtPOPPort.TabIndex = 6
        '
        'lblPOPUser
        '
        Me.lblPOPUser.AutoSize = True
        Me.lblPOPUser.Location = New System.Drawing.Point(10, 72)
        Me.lblPOPUser.Name = "lblPOPUser"
        Me.lblPOPUser.TabIndex = 7
        Me.lblPOPUser.Text = "Username"
        '
        'txtPOPUser
        '
        Me.txtPOPUser.Location = New System.Drawing.Point(110, 69)
        Me.txtPOPUser.Name = "txtPOPUser"
        Me.txtPOPUser.Size = New System.Drawing.Size(320, 21)
        Me.txtPOPUser.TabIndex = 8
        '
        'lblPOPPass
        '
        Me.lblPOPPass.AutoSize = True
        Me.lblPOPPass.Location = New System.Drawing.Point(10, 99)
        Me.lblPOPPass.Name = "lblPOPPass"
        Me.lblPOPPass.TabIndex = 9
        Me.lblPOPPass.Text = "Password"
        '
        'txtPOPPass
        '
        Me.txtPOPPass.Location = New System.Drawing.Point(110, 96)
        Me.txtPOPPass.Name = "txtPOPPass"
        Me.txtPOPPass.Size = New System.Drawing.Size(320, 21)
        Me.txtPOPPass.UseSystemPasswordChar = True
        Me.txtPOPPass.TabIndex = 10
        '
        'lblPOPDomain
        '
        Me.lblPOPDomain.AutoSize = True
        Me.lblPOPDomain.Location = New System.Drawing.Point(10, 126)
        Me.lblPOPDomain.Name = "lblPOPDomain"
        Me.lblPOPDomain.TabIndex = 11
        Me.lblPOPDomain.Text = "Domain"
        '
        'txtPOPDomain
        '
        Me.txtPOPDomain.Location = New System.Drawing.Point(110, 123)
        Me.txtPOPDomain.Name = "txtPOPDomain"
        Me.txtPOPDomain.Size = New System.Drawing.Size(200, 21)
        Me.txtPOPDomain.TabIndex = 12
        '
        'lblBounceInterval
        '
        Me.lblBounceInterval.AutoSize = True
        Me.lblBounceInterval.Location = New System.Drawing.Point(10, 153)
        Me.lblBounceInterval.Name = "lblBounceInterval"
        Me.lblBounceInterval.TabIndex = 13
        Me.lblBounceInterval.Text = "Check every"
        '
        'numBounceInterval
        '
        Me.numBounceInterval.Location = New System.Drawing.Point(110, 150)
        Me.numBounceInterval.Name = "numBounceInterval"
        Me.numBounceInterval.Maximum = New Decimal(New Integer() {1440, 0, 0, 0})
        Me.numBounceInterval.Size = New System.Drawing.Size(60, 21)
        Me.numBounceInterval.TabIndex = 14
        '
        'lblMinutes
        '
        Me.lblMinutes.AutoSize = True
        Me.lblMinutes.Location = New System.Drawing.Point(176, 153)
        Me.lblMinutes.Name = "lblMinutes"
        Me.lblMinutes.TabIndex = 15
        Me.lblMinutes.Text = "minutes (0: never)"
        '
        'chkAutoAddBounceToBlocked
        '
        Me.chkAutoAddBounceToBlocked.AutoSize = True
        Me.chkAutoAddBounceToBlocked.Location = New System.Drawing.Point(10, 177)
        Me.chkAutoAddBounceToBlocked.Name = "chkAutoAddBounceToBlocked"
        Me.chkAutoAddBounceToBlocked.TabIndex = 16
        Me.chkAutoAddBounceToBlocked.Text = "Block bounced addresses"
        '
        'chkAutoManageSubs
        '
        Me.chkAutoManageSubs.AutoSize = True
        Me.chkAutoManageSubs.Location = New System.Drawing.Point(230, 177)
        Me.chkAutoManageSubs.Name = "chkAutoManageSubs"
        Me.chkAutoManageSubs.TabIndex = 17
        Me.chkAutoManageSubs.Text = "Process (un)subscribe mails"
        '
        'chkAutoRemoveFromServer
        '
        Me.chkAutoRemoveFromServer.AutoSize = True
        Me.chkAutoRemoveFromServer.Location = New System.Drawing.Point(10, 200)
        Me.chkAutoRemoveFromServer.Name = "chkAutoRemoveFromServer"
        Me.chkAutoRemoveFromServer.TabIndex = 18
        Me.chkAutoRemoveFromServer.Text = "Remove read mail from the server"
        '
        'chkAutoPurgeBlocked
        '
        Me.chkAutoPurgeBlocked.AutoSize = True
        Me.chkAutoPurgeBlocked.Location = New System.Drawing.Point(230, 200)
        Me.chkAutoPurgeBlocked.Name = "chkAutoPurgeBlocked"
        Me.chkAutoPurgeBlocked.TabIndex = 19
        Me.chkAutoPurgeBlocked.Text = "Purge blocked from mailing lists"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(302, 517)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(383, 517)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'frmSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(470, 552)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpBounce)
        Me.Controls.Add(Me.grpDelivery)
        Me.Controls.Add(Me.grpSender)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.grpSender.ResumeLayout(False)
        Me.grpSender.PerformLayout()
        Me.grpDelivery.ResumeLayout(False)
        Me.grpDelivery.PerformLayout()
        Me.grpBounce.ResumeLayout(False)
        Me.grpBounce.PerformLayout()
        CType(Me.numBounceInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpSender As System.Windows.Forms.GroupBox
    Friend WithEvents lblSenderName As System.Windows.Forms.Label
    Friend WithEvents txtSenderName As System.Windows.Forms.TextBox
    Friend WithEvents lblSenderEmail As System.Windows.Forms.Label
    Friend WithEvents txtSenderEmail As System.Windows.Forms.TextBox
    Friend WithEvents grpDelivery As System.Windows.Forms.GroupBox
    Friend WithEvents lblDelivery As System.Windows.Forms.Label
    Friend WithEvents radSMTP As System.Windows.Forms.RadioButton
    Friend WithEvents radSendOutlook As System.Windows.Forms.RadioButton
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblUsername As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblDomain As System.Windows.Forms.Label
    Friend WithEvents txtDomain As System.Windows.Forms.TextBox
    Friend WithEvents chkSSL As System.Windows.Forms.CheckBox
    Friend WithEvents chkOutlookOffline As System.Windows.Forms.CheckBox
    Friend WithEvents grpBounce As System.Windows.Forms.GroupBox
    Friend WithEvents lblRetrieval As System.Windows.Forms.Label
    Friend WithEvents radPOP3 As System.Windows.Forms.RadioButton
    Friend WithEvents radRetrieveOutlook As System.Windows.Forms.RadioButton
    Friend WithEvents lblPOPServer As System.Windows.Forms.Label
    Friend WithEvents txtPOPServer As System.Windows.Forms.TextBox
    Friend WithEvents lblPOPPort As System.Windows.Forms.Label
    Friend WithEvents txtPOPPort As System.Windows.Forms.TextBox
    Friend WithEvents lblPOPUser As System.Windows.Forms.Label
    Friend WithEvents txtPOPUser As System.Windows.Forms.TextBox
    Friend WithEvents lblPOPPass As System.Windows.Forms.Label
    Friend WithEvents txtPOPPass As System.Windows.Forms.TextBox
    Friend WithEvents lblPOPDomain As System.Windows.Forms.Label
    Friend WithEvents txtPOPDomain As System.Windows.Forms.TextBox
    Friend WithEvents lblBounceInterval As System.Windows.Forms.Label
    Friend WithEvents numBounceInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMinutes As System.Windows.Forms.Label
    Friend WithEvents chkAutoAddBounceToBlocked As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoManageSubs As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoRemoveFromServer As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoPurgeBlocked As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
