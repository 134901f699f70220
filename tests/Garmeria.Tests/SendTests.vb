''' <summary>
''' G11 and G13: a mailing sent by SMTP from the main form, and its preview, against a local SMTP
''' server. The copy is not activated, as on a fresh install.
''' </summary>
<Collection("Forms")>
Public Class SendTests

    ''' <summary>Points the program at the test's SMTP server, as Tools > Options would.</summary>
    Private Shared Sub UseServer(ByVal smtp As SmtpListener)
        With Garmeria.My.MySettings.Default
            .Reset()
            .Server = "127.0.0.1"
            .Port = smtp.Port.ToString()
            .Username = "user"
            .Password = "secret"
            .SenderName = "Sender"
            .SenderEmail = "sender@example.com"
            .DeliveryMethod = "SMTP"
            .SSL = False
        End With
    End Sub

    ''' <summary>The main form on its Mailer tab with these contacts, all selected, and a personal body.</summary>
    Private Shared Function Mailing(ByVal ParamArray emails() As String) As frmMain
        ' The form is shown before the tab is switched, so its Load handler has already run. Index
        ' 1 is the Mailer tab.
        Dim f As New frmMain
        f.Show()
        f.TabControl1.SelectedIndex = 1
        ' The Name, Email and Select columns are filled from the addresses alone. The mailer reads
        ' these columns for personal fields and for the choice of recipients.
        Dim t As New DataTable
        t.Columns.Add("Name")
        t.Columns.Add("Email")
        t.Columns.Add("Select", GetType(Boolean))
        For Each e As String In emails
            t.Rows.Add(e.Split("@"c)(0), e, True)
        Next
        f.Contacts = t
        f.txtSubject.Text = "News"
        ' The %%Name%% field is filled from each contact's Name column. The tests expect "Dear
        ' ann, hello." for ann's mail.
        f.RichTextBox1.Text = "Dear %%Name%%, hello."
        Return f
    End Function

    ''' <summary>True once the run has ended and the mailer has an answer for every mail it sent.</summary>
    Private Shared Function Ended(ByVal f As frmMain) As Boolean
        ' Finish alone is not enough. The progress bar must also be hidden, and the mailer must be
        ' off Busy, so that the last mail's server answer is in before a test reads the listener
        ' or the log.
        Return f.SendMail IsNot Nothing AndAlso f.SendMail.StartStop = cCreateEmails.eStartStop.Finish AndAlso Not f.ProgressBar1.Visible AndAlso f.SendMail.cMailer.State <> cMailer.eState.Busy
    End Function

    ''' <summary>
    ''' Clicks the button, waits until the run has ended, and returns the titles of the dialogs
    ''' seen; answer sees each dialog first.
    ''' </summary>
    Private Shared Function Run(ByVal f As frmMain, ByVal button As Button, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        ' WithDialogs lets answer handle each dialog that opens during the click and the wait.
        Return WithDialogs(Sub()
                               button.PerformClick()
                               ' The assertion fails the test if the run has not ended within the
                               ' limit of 60.
                               Assert.True(WaitFor(Function() Ended(f), 60))
                           End Sub, answer)
    End Function

    <Fact>
    Public Sub G11_SendsOnePersonalMailPerSelectedContactAndLogsTheResults()
        ' Three contacts give three selected rows, so the test expects three mails.
        Using smtp As New SmtpListener, f As frmMain = Mailing("ann@example.com", "bob@example.com", "cy@example.com")
            UseServer(smtp)
            ' Removing the old log folder lets the later wait see only this run's log, and
            ' Single() finds exactly one file.
            If Directory.Exists(GetLogPath()) Then Directory.Delete(GetLogPath(), True)
            Run(f, f.btnSend)

            ' The listener serves each connection on its own thread, so mails may arrive in any
            ' order. Sorting by recipient puts ann at index 0 and cy at index 2.
            Dim sent = smtp.Messages.OrderBy(Function(m) m.Recipients(0)).ToList()
            ' Single() also proves that each mail had exactly one recipient: one mail per contact,
            ' not one mail to all.
            Assert.Equal({"ann@example.com", "bob@example.com", "cy@example.com"}, sent.Select(Function(m) m.Recipients.Single()))
            Assert.All(sent, Sub(m) Assert.Equal("sender@example.com", m.From))
            Assert.Contains("Subject: News", sent(0).Data)
            Assert.Contains("Dear ann, hello.", sent(0).Data)
            Assert.Contains("Dear cy, hello.", sent(2).Data)

            ' The mailer writes the results log once the last answer is in.
            Assert.True(WaitFor(Function() Directory.Exists(GetLogPath()) AndAlso Directory.GetFiles(GetLogPath(), "*.log").Any()))
            Dim log As New DataSet
            log.ReadXml(Directory.GetFiles(GetLogPath(), "*.log").Single())
            ' The log is XML read into a DataSet. Each of the three contacts should have a Success
            ' row.
            Assert.Equal(3, log.Tables(0).Select("Result = 'Success'").Length)
        End Using
    End Sub

    ''' <summary>The rows of the newest results log.</summary>
    Private Shared Function LogRows() As DataRow()
        Dim log As New DataSet
        ' Max() takes the path that sorts last as a string among the *.log files.
        log.ReadXml(Directory.GetFiles(GetLogPath(), "*.log").Max())
        Return log.Tables(0).Rows.Cast(Of DataRow).ToArray()
    End Function

    <Fact>
    Public Sub G11_BlockedAndInvalidAddressesAreFailuresCountedOnceAndEachLogRowHasItsOwnMail()
        ' dan is put on the blocked list and saved before the run starts.
        Using b As New frmBlocked
            b.AddEmail("dan@example.com")
            b.SaveFile()
        End Using
        ' ann and cy can be delivered. dan is blocked, and "no-address" has no "@".
        Using smtp As New SmtpListener, f As frmMain = Mailing("ann@example.com", "dan@example.com", "cy@example.com", "no-address")
            UseServer(smtp)
            If Directory.Exists(GetLogPath()) Then Directory.Delete(GetLogPath(), True)
            ' These are filled in by the dialog callback, which runs while the run is going on.
            Dim errors As DataTable = Nothing, full As DataTable = Nothing, result As String = Nothing
            Dim seen = Run(f, f.btnSend, Sub(d)
                                             If TypeOf d Is frmErrors Then
                                                 errors = CType(CType(d, frmErrors).dgErrs.DataSource, DataTable)
                                                 full = CType(d, frmErrors).FullData
                                             End If
                                             ' Only the first dialog's text is kept as the run's
                                             ' summary message.
                                             If result Is Nothing Then result = MessageText(d)
                                         End Sub)

            Assert.Equal({"ann@example.com", "cy@example.com"}, smtp.Messages.Select(Function(m) m.Recipients.Single()).OrderBy(Function(s) s))
            ' Two sent and two failed: the blocked contact and the invalid one are each counted
            ' once.
            Assert.Equal("2 emails sent successfully" & vbCrLf & "2 emails failed", result)
            Assert.Contains("Failed Emails", seen)
            Assert.Equal({"dan@example.com", "no-address"}, errors.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Email"))).OrderBy(Function(s) s))
            Assert.Equal("Email Blocked", errors.Select("Email = 'dan@example.com'").Single()("Result"))
            ' FullData keeps each failed contact's Name. For the address with no "@", the Name is
            ' the whole string.
            Assert.Equal({"dan", "no-address"}, full.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))).OrderBy(Function(s) s))
            ' Each row of the results log holds the mail of its own contact.
            Assert.Equal(4, LogRows().Length)
            ' The expected name comes from the Email column, split as in Mailing, so each log row
            ' is checked against its own contact's greeting.
            Assert.All(LogRows(), Sub(r) Assert.Contains("Dear " & CStr(r("Email")).Split("@"c)(0) & ", hello.", CStr(r("Body"))))
        End Using
    End Sub

    <Fact>
    Public Sub G11_ARunWhoseContactsAreAllRefusedAtTheStaticPromptEndsAndLogsThem()
        Using smtp As New SmtpListener, f As frmMain = Mailing("ann@example.com", "bob@example.com")
            UseServer(smtp)
            If Directory.Exists(GetLogPath()) Then Directory.Delete(GetLogPath(), True)
            ' This body has no %%Name%% field, so the program asks about it in a frmMsgbox before
            ' sending.
            f.RichTextBox1.Text = "Hello all."
            ' No to All refuses every contact at that prompt.
            Run(f, f.btnSend, Sub(d) If TypeOf d Is frmMsgbox Then CType(d, frmMsgbox).btnNoAll.PerformClick())

            Assert.Empty(smtp.Messages)
            ' No mail reaches the server, yet each refused contact still gets a Fail row in the
            ' log.
            Assert.Equal({"Fail", "Fail"}, LogRows().Select(Function(r) r("Result")))
        End Using
    End Sub

    <Fact>
    Public Sub G11_SendWithoutRecipientsSaysSoAndStartsNoRun()
        ' This form is built without Mailing, so it has no Contacts table.
        Using smtp As New SmtpListener, f As New frmMain
            f.Show()
            f.TabControl1.SelectedIndex = 1
            UseServer(smtp)
            ' The settings were changed after Show, so CheckSettings applies them before Send is
            ' clicked.
            f.CheckSettings()
            Dim said As String = Nothing
            WithDialogs(Sub() f.btnSend.PerformClick(), Sub(d) said = MessageText(d))

            Assert.Equal("Please load the recipients first", said)
            ' No run object is created, the Send caption stays unchanged, and Pause stays
            ' disabled.
            Assert.Null(f.SendMail)
            Assert.Equal("Send", f.btnSend.Text)
            Assert.False(f.btnPause.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub G13_PreviewSendsOneMailToTheSender()
        Using smtp As New SmtpListener, f As frmMain = Mailing("ann@example.com", "bob@example.com", "cy@example.com")
            UseServer(smtp)
            ' Preview sends a single mail to the sender's own address. It is built from the first
            ' contact, ann.
            Run(f, f.btnPrev)

            Dim sent = smtp.Messages.Single()
            Assert.Equal("sender@example.com", sent.Recipients.Single())
            Assert.Contains("Dear ann, hello.", sent.Data)
        End Using
    End Sub

    <Fact>
    Public Sub G11_AnUnactivatedCopyStopsAfterTenContacts()
        ' Twelve contacts, c1 to c12, are two more than the limit the test expects for a copy that
        ' is not activated.
        Dim emails = Enumerable.Range(1, 12).Select(Function(i) "c" & i & "@example.com").ToArray()
        Using smtp As New SmtpListener, f As frmMain = Mailing(emails)
            UseServer(smtp)
            Dim seen = Run(f, f.btnSend)

            ' The Trial Version dialog appears, and only the first ten contacts are mailed.
            Assert.Contains("Trial Version", seen)
            Assert.Equal(10, smtp.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub G11_MailsTheServerCannotTakeAreFailuresListedInTheErrors()
        Dim closed As New SmtpListener
        ' The listener is stopped before the run, so it accepts no connection and every send is
        ' expected to fail.
        closed.Dispose()
        Using f As frmMain = Mailing("ann@example.com", "bob@example.com", "cy@example.com")
            UseServer(closed)
            Dim errors As DataTable = Nothing
            Run(f, f.btnSend, Sub(d) If TypeOf d Is frmErrors Then errors = CType(CType(d, frmErrors).dgErrs.DataSource, DataTable))

            ' All three contacts count as failures in the mailer, and each one is listed in the
            ' errors dialog.
            Assert.Equal(3, f.SendMail.cMailer.iFail)
            Assert.Equal({"ann@example.com", "bob@example.com", "cy@example.com"}, errors.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Email"))).OrderBy(Function(s) s))
        End Using
    End Sub

    <Fact>
    Public Sub G11_StopWhilePausedLeavesPauseReadyForTheNextRun()
        Using smtp As New SmtpListener, f As frmMain = Mailing("ann@example.com", "bob@example.com")
            UseServer(smtp)
            ' Paused, then stopped; the next run then pauses and resumes and sends to both.
            WithDialogs(Sub()
                            f.btnSend.PerformClick()
                            ' Clicking Send again while the run is paused stops that run.
                            f.btnPause.PerformClick()
                            f.btnSend.PerformClick()
                            Assert.True(WaitFor(Function() Ended(f)))
                            ' The count is taken here because the stopped run may already have
                            ' sent some mails.
                            Dim before As Integer = smtp.Messages.Count

                            f.btnSend.PerformClick()
                            f.btnPause.PerformClick()
                            ' While paused, the Pause button reads Resume, and a second click
                            ' resumes the run.
                            Assert.Equal("Resume", f.btnPause.Text)
                            f.btnPause.PerformClick()
                            Assert.True(WaitFor(Function() Ended(f)))
                            ' The resumed run delivers to both contacts.
                            Assert.Equal(before + 2, smtp.Messages.Count)
                        End Sub)
        End Using
    End Sub

End Class
