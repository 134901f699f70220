''' <summary>
''' G8 (Outlook contacts), G10 (saved to a mailing list), G12 (send by Outlook, offline mode) and
''' G13 (Outlook preview) against the Outlook stand-in, whose mailbox is a temporary folder holding
''' a contacts file of three people.
''' The user picks the Outlook source, selects the folder and the e-mail column.
''' </summary>
<Collection("Forms")>
Public Class OutlookTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own empty mailbox folder.
    ''' </summary>
    Private ReadOnly Store As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly Main As frmMain

    Public Sub New()
        ' The variable is set before the form is created, so the program's mail access uses this
        ' folder as its mailbox.
        Environment.SetEnvironmentVariable("GARMERIA_OUTLOOK_STORE", Store)
        ' The quoted "Cho, Mei" checks that a comma inside a quoted field stays in one value.
        File.WriteAllLines(Path.Combine(Store, "Friends.csv"), {"FullName,FirstName,Email1Address", "Ann Lee,Ann,ann@example.test", "Bob Ray,Bob,bob@example.test", """Cho, Mei"",Mei,mei@example.test"})
        ' Resetting the settings keeps preferences set by earlier tests, such as offline mode, out
        ' of this one.
        Garmeria.My.MySettings.Default.Reset()
        Main = New frmMain
        Main.Show()
        Main.TabControl1.SelectedTab = Main.Mailer
        WithDialogs(Sub() Main.radOutlook.PerformClick())
        Main.btnSelTable.PerformClick()
        Main.cboEmail.Text = "Email1Address"
        ' Plain text keeps the body exactly as typed, so %%FirstName%% becomes, for example, "Dear
        ' Ann".
        Main.radPLain.Checked = True
        Main.txtSubject.Text = "News"
        Main.RichTextBox1.Text = "Dear %%FirstName%%"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
        Garmeria.My.MySettings.Default.Reset()
        Environment.SetEnvironmentVariable("GARMERIA_OUTLOOK_STORE", Nothing)
        Directory.Delete(Store, True)
    End Sub

    ''' <summary>The messages in a folder of the mailbox, as text.</summary>
    Private Function Mails(ByVal folder As String) As String()
        ' A folder exists only once a message has been put there, so a missing folder means no
        ' messages.
        If Not Directory.Exists(Path.Combine(Store, folder)) Then Return {}
        Return Directory.GetFiles(Path.Combine(Store, folder), "*.eml").Select(Function(f) File.ReadAllText(f)).ToArray()
    End Function

    Private Sub Send(Optional ByVal answer As Action(Of Form) = Nothing)
        ' The wait for the button's caption to return to "Send" runs inside the dialog-answering
        ' action, so dialogs that open during the run are still answered.
        WithDialogs(Sub()
                        Main.btnSend.PerformClick()
                        Assert.True(WaitFor(Function() Main.btnSend.Text = "Send"))
                    End Sub, answer)
    End Sub

    <Fact>
    Public Sub G8_OutlookSourceListsTheContactsFolderAndLoadsItsPeople()
        ' The folder is listed as the mailbox folder's name, " - ", and the contacts file name
        ' without its extension.
        Assert.Equal(Path.GetFileName(Store) & " - Friends", Main.lstTable.Text)
        Assert.Equal({"Ann Lee", "Bob Ray", "Cho, Mei"}, Main.Contacts.Rows.Cast(Of DataRow).Select(Function(r) r("FullName").ToString()).ToArray())
        Assert.True(Main.btnSend.Enabled)
    End Sub

    <Fact>
    Public Sub G8_DatabaseAfterOutlookListsItsTablesAndLoadsOne()
        ' Switching to the database source opens the data-link prompt, which is answered with the
        ' DSN's connection string.
        WithDialogs(Sub() Main.radDatabase.Checked = True, Sub(d) RecipientsTests.Type(d, "Provider=MSDASQL.1;Data Source=garmeria"))
        Assert.Equal({"<SQL SELECT>", "contacts"}, Main.lstTable.Items.Cast(Of Object).Select(Function(i) Main.lstTable.GetItemText(i)).ToArray())
        Main.lstTable.SelectedItem = "contacts"
        Main.btnSelTable.PerformClick()
        Assert.Equal(3, Main.Contacts.Rows.Count)
    End Sub

    <Fact>
    Public Sub G10_ContactsSavedAsAMailingListLoadBackWithTheirRows()
        If Directory.Exists(GetMailingListPath) Then Directory.Delete(GetMailingListPath, True)
        RecipientsTests.SaveTo(Main, "New Mailing List", "Friends")
        Main.radMailing.Checked = True
        Main.btnSelTable.PerformClick()
        Assert.Equal({"ann@example.test", "bob@example.test", "mei@example.test"}, Main.Contacts.Rows.Cast(Of DataRow).Select(Function(r) r("Email1Address").ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub G12_SendByOutlookPutsAFilledMessageAContactIntoSentAndFailsABlockedAddress()
        ' Bob is blocked before the run, so two of the three contacts are sent.
        Dim blocked As New frmBlocked
        blocked.AddEmail("bob@example.test")
        blocked.SaveFile()
        Dim errors As DataTable = Nothing, full As DataTable = Nothing
        Try
            ' The errors dialog exposes two tables: the grid's short rows and FullData, which
            ' holds each failed contact's whole row.
            Send(Sub(f) If TypeOf f Is frmErrors Then errors = CType(f, frmErrors).dgErrs.DataSource : full = CType(f, frmErrors).FullData)
        Finally
            ' The blocked file is deleted even if the send throws, so it cannot affect other
            ' tests.
            File.Delete(GetBlockedFile())
        End Try

        Dim sent() As String = Mails("Sent")
        Assert.Equal(2, sent.Length)
        Assert.Single(sent, Function(m) m.Contains("To: ann@example.test") AndAlso m.Contains("Dear Ann"))
        Assert.Single(sent, Function(m) m.Contains("To: mei@example.test") AndAlso m.Contains("Dear Mei"))
        Assert.Equal({"bob@example.test", "Email Blocked"}, {errors.Rows(0)("Email"), errors.Rows(0)("Result")})
        Assert.Equal({"Bob Ray", "Email Blocked"}, {full.Rows(0)("FullName"), full.Rows(0)("Result")})
        ' With Importance left at its default, no message is marked low.
        Assert.All(sent, Sub(m) Assert.DoesNotContain("Importance: low", m))
    End Sub

    <Fact>
    Public Sub G12_EmbeddedImagesGoOutAsCidPartsOfTheOutlookMail()
        Main.radHTML.Checked = True
        Main.chkEmbed.Checked = True
        Send()
        ' The form leaves the images to the Outlook run's own embedding: no SMTP cid rewrite first.
        Assert.Null(Main.Images)
        ' All three contacts are sent, since nothing is blocked in this test.
        Assert.Equal(3, Mails("Sent").Length)

        ' Mono's RichTextBox holds no pictures: a body with one goes to a run set up as the form does.
        Dim images As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "images")).FullName
        ' A few bytes are enough; only the cid reference and the part header are checked.
        File.WriteAllBytes(Path.Combine(images, "logo.png"), {137, 80, 78, 71})
        ' Max is above the contact count, so a single run covers all three contacts.
        Dim run As New cCreateEmails(Main) With {.Subject = "Logo", .Body = "<p>Hi <img src=""logo.png""></p>", .EmailFormat = cCreateEmails.eEmailFormat.HTML,
            .Contacts = Main.Contacts, .EmailField = "Email1Address", .NameField = "FullName", .bStatic = True, .EmbedImages = True,
            .Attachments = New Collection, .Importance = Main.Importance, .Max = 100, .StartStop = cCreateEmails.eStartStop.Start}
        WithDialogs(Sub() run.CreateEmails())
        ' Sent already holds the three earlier messages, so only those with the new subject are
        ' counted.
        Dim logo = Mails("Sent").Where(Function(m) m.Contains("Subject: Logo")).ToArray()
        Assert.Equal(3, logo.Length)
        Assert.All(logo, Sub(m)
                             ' The img src becomes a cid named after the file without its
                             ' extension, matching the part's Content-Id.
                             Assert.Contains("src=""cid:logo""", m)
                             Assert.Contains("Content-Id: <logo>", m)
                         End Sub)
    End Sub

    <Fact>
    Public Sub G12_OfflineModeHoldsTheMailsInTheOutboxDuringTheRunAndDeliversThemAfter()
        Garmeria.My.MySettings.Default.OutlookOffline = True
        Dim offline As Boolean, outbox As Integer
        ' The answer runs when a dialog opens during the send, so the offline state and the Outbox
        ' are read mid-run.
        Send(Sub(f)
                 offline = CreateObject("Outlook.Application").Session.Offline
                 outbox = Mails("Outbox").Length
             End Sub)

        Assert.True(offline)
        Assert.Equal(3, outbox)
        ' After the run, offline mode is switched back off and the held messages have moved from
        ' the Outbox to Sent.
        Assert.False(CreateObject("Outlook.Application").Session.Offline)
        Assert.Empty(Mails("Outbox"))
        Assert.Equal(3, Mails("Sent").Length)
    End Sub

    <Fact>
    Public Sub G13_OutlookPreviewDisplaysTheFirstContactsMessageAndSendsNothing()
        Main.btnPrev.PerformClick()
        ' Preview runs in the background; the hidden progress bar marks its end.
        Assert.True(WaitFor(Function() Not Main.ProgressBar1.Visible))

        ' Preview leaves exactly one draft, for the first contact, and sends nothing.
        Assert.Single(Mails("Drafts"), Function(m) m.Contains("To: ann@example.test") AndAlso m.Contains("Dear Ann"))
        Assert.Empty(Mails("Sent"))
    End Sub

End Class
