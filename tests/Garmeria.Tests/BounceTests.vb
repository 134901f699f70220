''' <summary>
''' G17: bounce backs read by POP3 from the local server (stubs/ServiceHost/Pop3Server.vb, mailbox
''' "bounces": two bounces, a subscribe and an unsubscribe mail) and matched against the lists of
''' the local bounceinfo service.
''' </summary>
<Collection("Forms")>
Public Class BounceTests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so these shared settings are set again before
    ''' every test. This undoes changes by earlier tests, such as the Outlook method or the
    ''' "removal" user. Leaving mail on the server lets each test find the same four messages.
    ''' </summary>
    Public Sub New()
        WebServiceTests.UseAppConfig()
        With Garmeria.My.MySettings.Default
            .RetrievalMethod = "POP3"
            .POPServer = "127.0.0.1"
            .POPPort = "1110"
            .POPUser = "bounces"
            .POPPass = "secret"
            .AutoRemoveFromServer = False
        End With
    End Sub

    ''' <summary>Runs RetrieveBounces as the program does and waits for its worker to finish.</summary>
    Private Function Retrieve(Optional ByVal outlook As Object = Nothing) As cBounces
        ' The completion event sets done. WaitFor pumps messages meanwhile and gives up after its
        ' default 20 seconds, which fails the Assert.
        Dim bounces As New cBounces With {.Outlook = outlook}
        Dim done As Boolean
        AddHandler bounces.BouncesAddedComplete, Sub() done = True
        bounces.RetrieveBounces()
        Assert.True(WaitFor(Function() done))
        Return bounces
    End Function

    <Fact>
    Public Sub G17_AddressesBouncedBySubjectOrSenderAreFoundAndBlocked()
        Dim bounces As cBounces = Retrieve()
        ' anna's bounce is known by its subject, ben's by its sender (MAILER-DAEMON).
        Assert.Equal({"anna@example.net", "ben@example.org"}, bounces.Bounces.Rows.Cast(Of DataRow).Select(Function(r) r("Email").ToString()).OrderBy(Function(m) m))
        ' Only the two bounced addresses become blocked. Carla, who only sends a subscribe mail,
        ' must stay unblocked.
        bounces.AddBouncesToBlocked()
        Assert.True(IsEmailBlocked("anna@example.net"))
        Assert.True(IsEmailBlocked("ben@example.org"))
        Assert.False(IsEmailBlocked("carla@example.com"))
    End Sub

    <Fact>
    Public Sub G17_SubscribeAddsTheSenderToTheNamedListAndUnsubscribeRemovesIt()
        ' The list starts with dan and eve and must end with carla and eve. So the mailbox's
        ' subscribe mail comes from carla and its unsubscribe mail from dan.
        Dim news As New DataTable("Contacts")
        news.Columns.Add("Email")
        news.Rows.Add("dan@example.com")
        news.Rows.Add("eve@example.com")
        Directory.CreateDirectory(GetMailingListPath())
        AddMailing(news, GetMailingListPath() & "News.lst")

        Retrieve().ProcessSubscriptions()
        ' The list is read back from News.lst, so the check sees what ProcessSubscriptions wrote
        ' to disk.
        Dim list = New frmMailing().GetList(GetMailingListPath() & "News.lst").Rows.Cast(Of DataRow).Select(Function(r) r("Email").ToString())
        Assert.Equal({"carla@example.com", "eve@example.com"}, list.OrderBy(Function(m) m))
    End Sub

    <Fact>
    Public Sub G17_OutlookRetrievalReadsTheInboxOfTheOutlookMailbox()
        ' The same two bounce mails as in the POP3 mailbox go into Inbox, so the expected
        ' addresses match the POP3 test above.
        Dim store As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Inbox")).Parent.FullName
        File.Copy(Path.Combine(ServiceMailbox, "1-undelivered.eml"), Path.Combine(store, "Inbox", "1.eml"))
        File.Copy(Path.Combine(ServiceMailbox, "2-report.eml"), Path.Combine(store, "Inbox", "2.eml"))
        Environment.SetEnvironmentVariable("GARMERIA_OUTLOOK_STORE", store)
        Garmeria.My.MySettings.Default.RetrievalMethod = "Outlook"
        Try
            Dim bounces As cBounces = Retrieve(CreateObject("Outlook.Application"))
            Assert.Equal({"anna@example.net", "ben@example.org"}, bounces.Bounces.Rows.Cast(Of DataRow).Select(Function(r) r("Email").ToString()).OrderBy(Function(m) m))
        Finally
            ' The variable is cleared and the folder deleted even when the Assert fails, so no
            ' later test sees this store.
            Environment.SetEnvironmentVariable("GARMERIA_OUTLOOK_STORE", Nothing)
            Directory.Delete(store, True)
        End Try
    End Sub

    ''' <summary>
    ''' Five levels up from the test's output folder is the tree that holds stubs. The sample mails
    ''' are read from the host's source folder.
    ''' </summary>
    Private Shared ReadOnly ServiceMailbox As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "ServiceHost", "mailbox", "bounces")

    <Fact>
    Public Sub G17_RemoveFromServerDeletesTheMailFound()
        ' Copies of the sample mails go to a mailbox of their own, so "bounces" keeps its mail: the
        ' host that stubs/start-services.sh starts from this tree serves the mailboxes beside it.
        Dim removal As String = Directory.CreateDirectory(Path.Combine(ServiceMailbox, "..", "..", "bin", "Debug", "net48", "mailbox", "removal")).FullName
        ' Each run copies all four mails back, overwriting any left over, because the previous
        ' run's QUIT deleted them.
        For Each f As String In Directory.GetFiles(ServiceMailbox)
            File.Copy(f, Path.Combine(removal, Path.GetFileName(f)), True)
        Next
        Garmeria.My.MySettings.Default.POPUser = "removal"
        Garmeria.My.MySettings.Default.AutoRemoveFromServer = True
        ' BounceBacks holds all four mails read, not only the two bounces. The first retrieval
        ' marks them with DELE, and the server removes them at QUIT, so the second retrieval finds
        ' none.
        Assert.Equal(4, Retrieve().BounceBacks.Rows.Count)
        Assert.Equal(0, Retrieve().BounceBacks.Rows.Count)
    End Sub

    <Fact>
    Public Sub G17_BounceBacksDialogListsWhatItFindsAndClearsBusyBounceOnClose()
        Using main As New frmMain
            main.Show()
            Dim rows As Integer
            ' The handler waits until btnBlock is enabled before it counts the grid rows.
            ' WithDialogs then closes the modal dialog, through its AcceptButton or Close.
            WithDialogs(Sub() main.BounceBacksToolStripMenuItem.PerformClick(),
                        Sub(d)
                            WaitFor(Function() Find(Of Button)(d, "btnBlock").Enabled)
                            rows = Find(Of DataGridView)(d, "dgBounces").Rows.Count
                        End Sub)
            ' Four rows: every mail in the "bounces" mailbox, the same count as BounceBacks in the
            ' removal test.
            Assert.Equal(4, rows)
            ' Closing the dialog must have reset BusyBounce on the main form.
            Assert.False(main.BusyBounce)
        End Using
    End Sub

End Class
