''' <summary>
''' G2: Tools > Options as the program opens it.
''' </summary>
<Collection("Forms")>
Public Class SettingsTests

    <Fact>
    Public Sub G2_OptionsSavesTheSettingsAndEnablesSend()
        ' Settings start from their defaults, so both Options checks begin from an empty sender
        ' and server.
        Garmeria.My.MySettings.Default.Reset()
        Using m As New frmMain
            m.Show()
            WithDialogs(Sub() m.OptionsToolStripMenuItem.PerformClick(),
                        Sub(f)
                            ' Fields are found by control name, the way the user would fill in the
                            ' Options dialog.
                            Find(Of TextBox)(f, "txtSenderEmail").Text = "ann@example.org"
                            Find(Of TextBox)(f, "txtServer").Text = "127.0.0.1"
                            Find(Of TextBox)(f, "txtUsername").Text = "ann"
                            Find(Of TextBox)(f, "txtPassword").Text = "secret"
                            Find(Of RadioButton)(f, "radSMTP").Checked = True
                            Find(Of NumericUpDown)(f, "numBounceInterval").Value = 5
                        End Sub)
            ' A new instance reads the saved user.config back.
            Dim saved As New Garmeria.My.MySettings
            Assert.Equal({"ann@example.org", "127.0.0.1", "ann", "secret", "SMTP"}, {saved.SenderEmail, saved.Server, saved.Username, saved.Password, saved.DeliveryMethod})
            ' The interval is set in minutes in Options and kept in milliseconds on the timer: 5 ×
            ' 60000 = 300000.
            Assert.Equal(5 * 60000, m.tBounce.Interval)
            Assert.True(m.btnSend.Enabled)

            ' Emptying the sender address makes the settings incomplete. Send is then disabled and
            ' the status line shows a warning.
            WithDialogs(Sub() m.OptionsToolStripMenuItem.PerformClick(), Sub(f) Find(Of TextBox)(f, "txtSenderEmail").Text = "")
            Assert.False(m.btnSend.Enabled)
            Assert.StartsWith("Warning: please go to preferences", m.lblStatus.Text)
        End Using
    End Sub

End Class
