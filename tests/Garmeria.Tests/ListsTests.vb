''' <summary>
''' G14-G16: logs, blocked addresses and mailing lists, each opened from the main window's menu.
''' </summary>
<Collection("Forms")>
Public Class ListsTests

    ''' <summary>Removes the program's logs, blocked list and mailing lists of earlier tests.</summary>
    Private Shared Sub Clean()
        ' Both spellings are tried because a case-sensitive file system treats them as separate
        ' folders; the recursive delete removes the logs, blocked list and mailing lists beneath
        ' each one in one call.
        For Each n In {"Garmeria", "garmeria"}
            Dim p As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), n)
            If Directory.Exists(p) Then Directory.Delete(p, True)
        Next
    End Sub

    ''' <summary>
    ''' Reads the saved blocked-list file back through a DataSet and returns its Email column
    ''' sorted. The assertions then compare against what is on disk, not the form's view, and do not
    ''' depend on the order the rows were written.
    ''' </summary>
    Private Shared Function Blocked() As String()
        Dim ds As New DataSet
        ds.ReadXml(GetBlockedFile())
        Return ds.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("Email").ToString).OrderBy(Function(s) s).ToArray()
    End Function

    ' Mono's timer does not tick again while its own tick runs, so a dialog opened from within an
    ' answer is answered by a WithDialogs of its own.

    <Fact>
    Public Sub G15_BlockedAddressesAreAddedFilteredByDomainAndRemoved()
        ' Cleaning first means no blocked file exists yet, which the empty-list filter step below
        ' relies on.
        Clean()
        ' These values are filled inside the dialog callback and asserted only after the window
        ' has closed.
        Dim added(), shown(), left() As String, said As New List(Of String)
        Using m As New frmMain
            m.Show()
            ' The second argument receives the form the menu click opens, which is cast to
            ' frmBlocked below.
            WithDialogs(Sub() m.BlockedEmailsToolStripMenuItem.PerformClick(),
                        Sub(f)
                            Dim b As frmBlocked = f
                            ' No list saved yet: typing a domain filters an empty list.
                            b.cboDomain.Text = "@two"
                            ' Clearing the domain text removes the filter again, so the add below
                            ' starts from the full list.
                            b.cboDomain.Text = ""
                            ' Each line of the input box is one address, so two lines give two
                            ' rows. Dialogs other than frmInput get no answer here.
                            WithDialogs(Sub() b.btnAdd.PerformClick(),
                                        Sub(i) If TypeOf i Is frmInput Then Find(Of TextBox)(i, "txtEmails").Lines = {"ann@one.com", "bob@two.net"})
                            ' The file is read right after the add, which shows that adding also
                            ' saves.
                            added = Blocked()
                            b.cboDomain.SelectedItem = "@two.net"
                            ' The list box holds DataRowView items, so the visible addresses are
                            ' read from the Email column of each row view.
                            shown = b.lstEmail.Items.Cast(Of DataRowView).Select(Function(r) r("Email").ToString).ToArray()
                            b.lstEmail.SelectedIndex = 0
                            WithDialogs(Sub() b.btnRemove.PerformClick())
                            left = Blocked()
                            ' A list file that can't be written: the add says so.
                            File.Delete(GetBlockedFile())
                            ' A directory at the file's path makes the next save fail and lets the
                            ' error message be checked.
                            Directory.CreateDirectory(GetBlockedFile())
                            ' A single address goes in through Text this time. Any dialog that is
                            ' not the input box is the error message, and its text is collected.
                            WithDialogs(Sub() b.btnAdd.PerformClick(),
                                        Sub(i) If TypeOf i Is frmInput Then Find(Of TextBox)(i, "txtEmails").Text = "cy@three.org" Else said.Add(MessageText(i)))
                            ' The directory is removed so it cannot get in the way of later steps
                            ' or tests.
                            Directory.Delete(GetBlockedFile())
                        End Sub)
        End Using
        Assert.Equal({"ann@one.com", "bob@two.net"}, added)
        Assert.Equal({"bob@two.net"}, shown)
        Assert.Equal({"ann@one.com"}, left)
        Assert.StartsWith("Could not save the blocked list", said.First())
    End Sub

    <Fact>
    Public Sub G16_MailingListContactsAndColumnsAreAddedRemovedExportedAndPurged()
        Clean()
        ' Prompts take answers in order: the list name first, then one address for each of the
        ' three contact adds. An extra prompt would make Dequeue throw on the empty queue.
        Dim answers As New Queue(Of String)({"Clients", "carl@three.org", "dora@four.com", "zoe@five.net"})
        ' Only the dialog's direct child text boxes are searched, and the first one gets the next
        ' queued answer.
        Dim prompt = Sub(i As Form) i.Controls.OfType(Of TextBox).First().Text = answers.Dequeue()
        ' purge starts True so that the False assertion proves the button state was actually read.
        Dim csv As String = "", asked As String = "", left() As String, purge As Boolean = True, failed As String = "", askedAgain As String = ""
        ' The schema file sits next to the list's .lst file; the folder path already ends with a
        ' separator, since the names are appended to it directly.
        Dim xsd As String = GetMailingListPath() & "Clients.xsd"
        Using m As New frmMain
            m.Show()
            WithDialogs(Sub() m.MailingListsToolStripMenuItem.PerformClick(),
                        Sub(f)
                            Dim ml As frmMailing = f
                            WithDialogs(Sub() ml.btnAdd.PerformClick(), prompt)
                            ' Edit is pressed in pairs: this press and the one before export
                            ' bracket the first editing session. Purge is read while editing and
                            ' is expected to be disabled.
                            ml.btnEdit.PerformClick()
                            purge = ml.btnPurge.Enabled
                            WithDialogs(Sub() ml.btnAddContact.PerformClick(), prompt)
                            WithDialogs(Sub() ml.btnAddContact.PerformClick(), prompt)
                            WithDialogs(Sub() ml.btnAddContact.PerformClick(), prompt)
                            ml.dgContacts.ClearSelection()
                            ' Only zoe's row is selected before removal, leaving dora and carl,
                            ' the two rows the export shows.
                            ml.dgContacts.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("Email Address").Value = "zoe@five.net").Selected = True
                            WithDialogs(Sub() ml.btnRemoveContact.PerformClick())
                            WithDialogs(Sub() ml.btnEditColumns.PerformClick(),
                                        Sub(c)
                                            ' Renames Phone as the user does (edits the cell, leaves it) and saves, then
                                            ' removes Job Title and closes without Save, answering Yes to "Save changes?".
                                            Dim g = Find(Of DataGridView)(c, "dgColumns")
                                            ' The column rows follow the table's column order. Row
                                            ' 4 is Phone here and row 2 is Job Title, which the
                                            ' removal below takes.
                                            g.CurrentCell = g.Rows(4).Cells(0)
                                            g.BeginEdit(True)
                                            g.EditingControl.Text = "Telephone"
                                            ' Moving the current cell commits the edit, as leaving
                                            ' the cell does for a user.
                                            g.CurrentCell = g.Rows(0).Cells(0)
                                            CType(c, frmCols).btnSave.PerformClick()
                                            g.ClearSelection()
                                            g.Rows(2).Selected = True
                                            CType(c, frmCols).btnRemove.PerformClick()
                                            ' The removal is still unsaved, so closing asks before
                                            ' discarding it. The question's text is kept. The
                                            ' export shows the result: Job Title gone and Phone
                                            ' renamed.
                                            WithDialogs(Sub() c.Close(), Sub(q) asked = MessageText(q))
                                        End Sub)
                            ml.btnEdit.PerformClick()
                            ' Export writes Clients.csv to the temp folder with every value
                            ' quoted, so empty cells come out as "".
                            ml.btnExport.PerformClick()
                            csv = File.ReadAllText(Path.GetTempPath() & "Clients.csv")
                            ' A separate frmBlocked writes the same blocked file the mailing
                            ' window reads, which puts dora on the blocked list before the purge.
                            Dim b As New frmBlocked
                            b.AddEmail("dora@four.com")
                            b.SaveFile()
                            WithDialogs(Sub() ml.btnPurge.PerformClick())
                            left = ml.Contacts.Rows.Cast(Of DataRow).Select(Function(r) r("Email Address").ToString).ToArray()
                            ml.btnEdit.PerformClick()
                            WithDialogs(Sub() ml.btnEditColumns.PerformClick(),
                                        Sub(c)
                                            ' A rename whose save can't write: closing asks again.
                                            Dim g = Find(Of DataGridView)(c, "dgColumns")
                                            g.CurrentCell = g.Rows(0).Cells(0)
                                            g.BeginEdit(True)
                                            g.EditingControl.Text = "Full Name"
                                            g.CurrentCell = g.Rows(1).Cells(0)
                                            File.Delete(xsd)
                                            ' Putting a directory in place of the schema file
                                            ' makes the column save fail.
                                            Directory.CreateDirectory(xsd)
                                            WithDialogs(Sub() CType(c, frmCols).btnSave.PerformClick(), Sub(q) failed = MessageText(q))
                                            Directory.Delete(xsd)
                                            ' The rename was never written, so closing still
                                            ' counts it as unsaved and asks again.
                                            WithDialogs(Sub() c.Close(), Sub(q) askedAgain = MessageText(q))
                                        End Sub)
                            ' This press leaves the second editing session before the list is
                            ' removed.
                            ml.btnEdit.PerformClick()
                            ' The only list is deleted: closing the window writes nothing back.
                            WithDialogs(Sub() ml.btnRemove.PerformClick())
                        End Sub)
        End Using
        Assert.Equal("Save changes?", asked)
        Assert.Equal("Name,Company Name,Email Address,Telephone" & vbNewLine &
                     """"","""",""dora@four.com"",""""" & vbNewLine &
                     """"","""",""carl@three.org"",""""" & vbNewLine, csv)
        Assert.Equal({"carl@three.org"}, left)
        Assert.False(purge)
        Assert.StartsWith("Could not save the mailing list", failed)
        Assert.Equal("Save changes?", askedAgain)
        ' Removing the only list deletes its file, and closing the window does not write it back.
        Assert.False(File.Exists(GetMailingListPath() & "Clients.lst"))
    End Sub

    <Fact>
    Public Sub G14_LogIsListedExportedAndItsFailuresBlocked()
        Clean()
        Dim log As New DataTable
        For Each c In {"Subject", "Name", "Email", "Result", "Status", "Body"}
            log.Columns.Add(c)
        Next
        log.Rows.Add("Hi", "Ann", "ann@one.com", "Success", "Sent", "<p>Hi</p>")
        ' The comma in this Body checks that the export quotes values containing commas.
        log.Rows.Add("Hi", "Bob", "bob@two.net", "Fail", "Email Blocked", "1,234")
        SaveLog(log)
        File.WriteAllText(GetLogPath() & "broken.log", "not a log")
        ' The unreadable log is dated a day back; the test expects it to be listed as row 1, which
        ' is selected for the failing export below.
        File.SetLastWriteTime(GetLogPath() & "broken.log", Now.AddDays(-1))
        Dim logs, results As Integer, csv As String = "", seen As New List(Of String), said As String = ""
        Using m As New frmMain
            m.Show()
            WithDialogs(Sub() m.LogsToolStripMenuItem.PerformClick(),
                        Sub(f)
                            Dim l As frmLog = f
                            ' Both log files are listed, while the results grid holds the two rows
                            ' of the active log.
                            logs = l.dgLogs.Rows.Count
                            results = l.dgResults.Rows.Count
                            l.btnExport.PerformClick()
                            ' The export is named after the active log file without its extension,
                            ' in the temp folder.
                            csv = File.ReadAllText(Path.GetTempPath() & GetFileNoExt(l.ActiveLogFile) & ".csv")
                            ' Blocking failures adds only rows whose Result is Fail, so Bob is
                            ' blocked and Ann, whose row succeeded, is not.
                            seen.AddRange(WithDialogs(Sub() l.btnFailed.PerformClick()))
                            ' The titles of the dialogs that open are collected; opening the
                            ' preview for results row 1 must produce one titled Preview.
                            seen.AddRange(WithDialogs(Sub() l.ShowPreview(1)))
                            l.dgLogs.ClearSelection()
                            l.dgLogs.Rows(1).Selected = True
                            ' Exporting the unreadable log must report an error rather than write
                            ' a file.
                            WithDialogs(Sub() l.btnExport.PerformClick(), Sub(q) said = MessageText(q))
                        End Sub)
        End Using
        Assert.Equal({2, 2}, {logs, results})
        Assert.Equal("Subject,Name,Email,Result,Status,Body" & vbNewLine &
                     """Hi"",""Ann"",""ann@one.com"",""Success"",""Sent"",""<p>Hi</p>""" & vbNewLine &
                     """Hi"",""Bob"",""bob@two.net"",""Fail"",""Email Blocked"",""1,234""" & vbNewLine, csv)
        Assert.Equal({"bob@two.net"}, Blocked())
        Assert.Contains("Preview", seen)
        Assert.Equal("Could not export the log file", said)
    End Sub

End Class
