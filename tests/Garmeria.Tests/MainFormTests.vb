''' <summary>
''' G1: the main window as the program creates it.
''' </summary>
<Collection("Forms")>
Public Class MainFormTests

    <Fact>
    Public Sub G1_StartsWithEditorAndMailerAndTheSettingsWarning()
        Garmeria.My.MySettings.Default.Reset()
        Using f As New frmMain
            f.Show()
            Assert.Equal({"Editor", "Mailer"}, f.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray())
            Assert.StartsWith("Warning: please go to preferences", f.lblStatus.Text)
            Assert.False(f.btnSend.Enabled)
        End Using
    End Sub

End Class
