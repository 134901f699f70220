Imports System.Text.RegularExpressions

''' <summary>
''' G18 and G19: the program's web service calls against the local host
''' (stubs/ServiceHost, started by stubs/start-services.sh; app.config points the settings there).
''' The bounce lists (bounceinfo) are tested through cBounces in BounceTests.
''' </summary>
<Collection("Forms")>
Public Class WebServiceTests

    ''' <summary>
    ''' Mono's settings provider reads the config file of the entry assembly (the test runner's),
    ''' not Garmeria.Tests.dll.config (the program's app.config): hand its application settings on.
    ''' </summary>
    Public Shared Sub UseAppConfig()
        For Each s As Configuration.SettingElement In AppSettings
            Garmeria.My.MySettings.Default(s.Name) = s.Value.ValueXml.InnerText
        Next
    End Sub

    Private Shared ReadOnly AppSettings As Configuration.SettingElementCollection =
        CType(Configuration.ConfigurationManager.GetSection("applicationSettings/Garmeria.My.MySettings"), Configuration.ClientSettingsSection).Settings

    Public Sub New()
        UseAppConfig()
    End Sub

    <Fact>
    Public Sub G18_RegisterIsRefused_StaysUnactivatedAndWritesNoKeyFile()
        Using main As New frmMain, f As New frmRegister(main)
            f.Show()
            f.txtEmail.Text = "me@example.com"
            f.txtRegistration.Text = "ABCD-1234"
            Dim message As String = Nothing
            WithDialogs(Sub() f.btnRegister.PerformClick(),
                        Sub(d) message = MessageText(d))
            Assert.Equal("Product Activation failed.", message)
            Assert.False(main.Activated)
            Assert.True(main.ActivateProductToolStripMenuItem.Enabled)
            Assert.False(File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), GetFingerPrint() & ".pcf")))
        End Using
    End Sub

    <Fact>
    Public Sub G19_UploadImages_StoresEachImageOnTheHostUnderANameOfItsOwnAndLinksItThere()
        Dim images As String = Path.Combine(Path.GetTempPath(), "images")
        Directory.CreateDirectory(images)
        Dim logo() As Byte = Guid.NewGuid().ToByteArray(), photo() As Byte = Guid.NewGuid().ToByteArray()
        File.WriteAllBytes(Path.Combine(images, "logo.png"), logo)
        File.WriteAllBytes(Path.Combine(images, "photo.png"), photo)
        Using main As New frmMain
            Dim html As String = main.UploadImages("<html><body><p>Hi</p><img src=""file:///C:/pics/logo.png""><img src=""photo.png""></body></html>")
            Dim links() As String = Regex.Matches(html, "src=""([^""]+)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray()
            Assert.All(links, Sub(l) Assert.StartsWith(Garmeria.My.MySettings.Default.UploadURL & "upload/", l))
            Assert.Equal(logo, New Net.WebClient().DownloadData(links(0)))
            Assert.Equal(photo, New Net.WebClient().DownloadData(links(1)))
        End Using
    End Sub

End Class
