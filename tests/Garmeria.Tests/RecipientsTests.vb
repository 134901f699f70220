''' <summary>
''' G8-G10: recipients from a database (data-link prompt, ODBC DSN "garmeria" that
''' stubs/start-services.sh sets up) and from mailing lists, the filter, and saving to a list.
''' </summary>
<Collection("Forms")>
Public Class RecipientsTests

    ''' <summary>Types text into the dialog's one text box (the InputBox).</summary>
    Friend Shared Sub Type(ByVal f As Form, ByVal text As String)
        Dim boxes As New List(Of TextBox)
        Dim walk As Action(Of Control) = Sub(c)
                                             If TypeOf c Is TextBox Then boxes.Add(c)
                                             For Each k As Control In c.Controls : walk(k) : Next
                                         End Sub
        walk(f)
        boxes.Single().Text = text
    End Sub

    Private Shared Function People(ParamArray nameEmail() As String) As DataTable
        Dim t As New DataTable("Table") ' named as DataAdapter.Fill names the table it loads
        t.Columns.Add("Name") : t.Columns.Add("Email")
        For i As Integer = 0 To nameEmail.Length - 1 Step 2
            t.Rows.Add(nameEmail(i), nameEmail(i + 1))
        Next
        Return t
    End Function

    Private Shared Function Shown(ByVal f As frmMain, ByVal column As String) As String()
        Return f.dgContacts.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(column).Value.ToString).ToArray()
    End Function

    Private Shared Function MainForm() As frmMain
        Dim f As New frmMain
        f.Show()
        f.TabControl1.SelectedTab = f.Mailer
        Return f
    End Function

    <Fact>
    Public Sub G8_DatabaseListsItsTablesAndLoadsATableAndSqlThroughTheForm()
        Using f = MainForm()
            Dim seen = WithDialogs(Sub() f.radDatabase.Checked = True, Sub(d) Type(d, "Provider=MSDASQL.1;Data Source=garmeria"))
            Assert.Equal({"Data Link Properties"}, seen)
            Assert.Equal({"<SQL SELECT>", "contacts"}, f.lstTable.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray())

            f.lstTable.SelectedItem = "contacts"
            f.btnSelTable.PerformClick()
            Assert.Equal({"Alice Archer", "Bob Baker", "Carol Alden"}, Shown(f, "Name"))
            Assert.Equal({"Email", "Name"}, {f.cboEmail.Text, f.cboName.Text})
            ' The field boxes stay clear of the grid, so the user can reach them.
            Assert.False(f.cboEmail.RectangleToScreen(f.cboEmail.ClientRectangle).IntersectsWith(f.dgContacts.RectangleToScreen(f.dgContacts.ClientRectangle)))

            ' "<SQL SELECT>" asks for the statement in frmSQL.
            f.lstTable.SelectedIndex = 0
            WithDialogs(Sub() f.btnSelTable.PerformClick(), Sub(d) Find(Of TextBox)(d, "txtSQL").Text = "SELECT Email FROM contacts WHERE Name LIKE 'B%'")
            Assert.Equal({"bob@example.org"}, Shown(f, "Email"))
            ' SQL the database rejects loads nothing, and nothing is offered to save as a list.
            WithDialogs(Sub() f.btnSelTable.PerformClick(), Sub(d) Find(Of TextBox)(d, "txtSQL").Text = "SELECT Nope FROM contacts")
            Assert.Empty(f.dgContacts.Rows)
            Assert.False(f.btnMailing.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub G9_FilterShowsRowsBeginningWithOrContainingTheText()
        If IO.Directory.Exists(GetMailingListPath) Then IO.Directory.Delete(GetMailingListPath, True)
        IO.Directory.CreateDirectory(GetMailingListPath)
        ' A list with the spaced column names of the program's own lists.
        Dim list As New DataTable("Contacts")
        list.Columns.Add("Name") : list.Columns.Add("Company Name") : list.Columns.Add("Email Address")
        list.Rows.Add("Alice Archer", "Acme", "alice@example.com")
        list.Rows.Add("Bob Baker", "Bakery", "bob@example.org")
        list.Rows.Add("Carol Alden", "Carol Co", "carol@example.net")
        AddMailing(list, GetMailingListPath() & "Clients.lst")
        Using f = MainForm()
            ' Typed before any recipients are loaded: there is nothing to filter yet.
            f.txtFilter.Text = "al"
            Assert.True(WaitFor(Function() Not f.FilterTimer.Enabled))
            f.txtFilter.Text = ""
            f.radMailing.Checked = True
            f.btnSelTable.PerformClick()
            f.txtFilter.Text = "al"
            Assert.True(WaitFor(Function() Shown(f, "Name").Length = 1))
            Assert.Equal({"Alice Archer"}, Shown(f, "Name"))
            f.radContains.Checked = True
            Assert.True(WaitFor(Function() Shown(f, "Name").Length = 2))
            Assert.Equal({"Alice Archer", "Carol Alden"}, Shown(f, "Name"))
        End Using
    End Sub

    ''' <summary>Clicks "Mailing list", picks the list (or "New Mailing List" and types name); said gets the messages.</summary>
    Friend Shared Sub SaveTo(ByVal f As frmMain, ByVal pick As String, Optional ByVal name As String = "", Optional ByVal said As List(Of String) = Nothing)
        WithDialogs(Sub() f.btnMailing.PerformClick(),
                    Sub(d)
                        If TypeOf d Is frmSelectMailing Then
                            Dim g = Find(Of DataGridView)(d, "dgMailingLists")
                            g.ClearSelection()
                            g.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("MailingListName").Value.ToString = pick).Selected = True
                            Find(Of Button)(d, "btnOK").PerformClick()
                        ElseIf d.Text = "New Mailing List" Then
                            Type(d, name)
                        ElseIf said IsNot Nothing Then
                            said.Add(MessageText(d))
                        End If
                    End Sub)
    End Sub

    <Fact>
    Public Sub G10_ContactsSavedAsANewListUpdatedAndOverwrittenLoadBack()
        If IO.Directory.Exists(GetMailingListPath) Then IO.Directory.Delete(GetMailingListPath, True)
        Using f = MainForm()
            f.radMailing.Checked = True ' before any list is saved: no folder yet
            Assert.Empty(f.lstTable.Items)
            f.Contacts = People("Alice Archer", "alice@example.com", "Bob Baker", "bob@example.org")
            SaveTo(f, "New Mailing List", "Clients")
            Assert.Equal("Clients", f.lstTable.Text)
            f.btnSelTable.PerformClick()
            Assert.Equal({"alice@example.com", "bob@example.org"}, Shown(f, "Email"))

            ' Update: only the address not in the list yet is added.
            f.Contacts = People("Bob Baker", "bob@example.org", "Carol Alden", "carol@example.net")
            SaveTo(f, "Clients")
            f.btnSelTable.PerformClick()
            Assert.Equal({"alice@example.com", "bob@example.org", "carol@example.net"}, Shown(f, "Email"))

            ' A new list under the same name, answered Yes to "overwrite?", replaces it.
            f.Contacts = People("Dave Dale", "dave@example.com")
            SaveTo(f, "New Mailing List", "Clients")
            f.btnSelTable.PerformClick()
            Assert.Equal({"dave@example.com"}, Shown(f, "Email"))

            ' A list whose file can't be written says so, and not that contacts were added.
            Dim said As New List(Of String)
            IO.Directory.CreateDirectory(GetMailingListPath() & "Locked.xsd")
            SaveTo(f, "New Mailing List", "Locked", said)
            Assert.StartsWith("Could not save the mailing list", said.Single())
        End Using
    End Sub

End Class
