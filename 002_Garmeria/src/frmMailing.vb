' Keeps the mailing-list files (".lst") found in one folder, shows them newest first in
' dgMailingLists and shows the contacts of the selected list in dgContacts. LoadMailings rebuilds
' the list table from disk and selects the newest row, which leads to LoadList; LoadList reads
' that file's schema and XML into Contacts and sets ActiveMailingList. Contacts and
' ActiveMailingList are the shared state that SaveMailing writes back through AddMailing when the
' form closes, when edit mode ends and when a list is created. The AllowEdit property switches
' between managing lists and editing contacts by raising EditChanged, which enables one set of
' buttons and disables the other. Event handlers are detached during loads and bulk changes and
' reattached afterwards.
Imports System.IO
Public Class frmMailing
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Table of the ".lst" files built by LoadMailings and bound to dgMailingLists; AddContact,
    ''' DeleteMailing and MailingListExists read it, so it must be loaded before they are called.
    ''' </summary>
    Dim Mailings As DataTable
    ''' <summary>
    ''' Rows of the active list, either read from disk by LoadList or built empty by AddNewMailing;
    ''' this is the table SaveMailing writes.
    ''' </summary>
    Public Contacts As DataTable
    Dim EmailField As String
    ''' <summary>
    ''' Full path of the open list file; an empty string means no list is open, and SaveMailing then
    ''' writes nothing.
    ''' </summary>
    Public ActiveMailingList As String

    ''' <summary>
    ''' The setter raises EditChanged on every assignment, even when the value is unchanged, so the
    ''' controls are always brought back in line with the mode.
    ''' </summary>
    Private Property AllowEdit() As Boolean
        Get
            Return _AllowEdit
        End Get
        Set(ByVal value As Boolean)
            _AllowEdit = value
            RaiseEvent EditChanged()
        End Set
    End Property
    Private _AllowEdit As Boolean
    ''' <summary>
    ''' In edit mode only the contact buttons work, and the list grid is disabled and greyed so the
    ''' active list cannot change during an edit; outside edit mode the reverse holds.
    ''' </summary>
    Private Sub frmMailing_EditChanged() Handles Me.EditChanged
        btnAddContact.Enabled = AllowEdit
        btnRemoveContact.Enabled = AllowEdit
        btnEditColumns.Enabled = AllowEdit
        btnAdd.Enabled = Not AllowEdit
        btnRemove.Enabled = Not AllowEdit
        btnExport.Enabled = Not AllowEdit
        btnPurge.Enabled = Not AllowEdit
        dgContacts.ReadOnly = Not AllowEdit
        dgMailingLists.Enabled = Not AllowEdit
        If AllowEdit Then
            dgMailingLists.ForeColor = Color.Gray
        Else
            dgMailingLists.ForeColor = Color.Black
        End If

        If AllowEdit Then
            Me.Text = "Mailing Lists (Edit Mode)"
        Else
            Me.Text = "Mailing Lists"
        End If

    End Sub
    Public Event EditChanged()

    ''' <summary>
    ''' Closing always tries to save the active list; SaveMailing swallows any error, so a failed
    ''' save does not stop the form from closing.
    ''' </summary>
    Private Sub frmMailing_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        SaveMailing()

    End Sub

    Private Sub frmMailing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub


    ''' <summary>
    ''' Rebuilds the list table from the folder on each call; "Created" is typed DateTime so that
    ''' the sort below is by time rather than by text.
    ''' </summary>
    Sub LoadMailings()
        Dim MailingInfo As FileInfo
        Dim Row As DataRow
        Dim FilePath As String
        Dim TblMailingLists As New DataTable("MailingLists")

        TblMailingLists.Columns.Add("Created", System.Type.GetType("System.DateTime"))
        TblMailingLists.Columns.Add("MailingListPath")
        TblMailingLists.Columns.Add("Mailing List")

        ' If the folder cannot be created, GetFiles below throws, the exception is caught, and the
        ' grid ends up with an empty table.
        If Not Directory.Exists(GetMailingListPath()) Then
            Try
                Directory.CreateDirectory(GetMailingListPath)
            Catch ex As Exception

            End Try
        End If

        ' Detached so that rebinding and sorting do not load a list for each intermediate
        ' selection; it is reattached before the newest row is selected.
        RemoveHandler dgMailingLists.SelectionChanged, AddressOf dgMailingLists_SelectionChanged
        lblStatus.Text = "Loading data..."
        Me.Cursor = Cursors.WaitCursor
        Me.Refresh()
        ' DoEvents lets the status text and wait cursor paint before the blocking file reads.
        Application.DoEvents()

        Try


            For Each FilePath In Directory.GetFiles(GetMailingListPath())
                MailingInfo = New FileInfo(FilePath)
                ' Files with any other extension in the folder, such as schema files, are not
                ' listed.
                If MailingInfo.Extension = ".lst" Then
                    Row = TblMailingLists.NewRow
                    Row.Item("Created") = MailingInfo.LastWriteTime
                    Row.Item("MailingListPath") = MailingInfo.FullName
                    ' Strips the last extension only: "Clients.lst" shows as "Clients" and
                    ' "a.b.lst" as "a.b".
                    Row.Item("Mailing List") = MailingInfo.Name.Substring(0, MailingInfo.Name.LastIndexOf("."))

                    TblMailingLists.Rows.Add(Row)
                End If
            Next
        Catch ex As Exception

        End Try

        Try
            dgMailingLists.DataSource = TblMailingLists
        Catch ex As Exception

        End Try
        Try
            Mailings = TblMailingLists

        Catch ex As Exception

        End Try

        ' Newest first, so row 0 below is the most recently written list.
        dgMailingLists.Sort(dgMailingLists.Columns.Item("Created"), System.ComponentModel.ListSortDirection.Descending)
        dgMailingLists.Columns.Item("Mailing List").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dgMailingLists.Columns.Item("MailingListPath").Visible = False
        AddHandler dgMailingLists.SelectionChanged, AddressOf dgMailingLists_SelectionChanged

        ' With an empty folder, Rows.Item(0) throws and is caught, so no list is loaded and
        ' ActiveMailingList keeps its previous value.
        Try
            dgMailingLists.Rows.Item(0).Selected = True
            ActiveMailingList = dgMailingLists.SelectedRows(0).Cells("MailingListPath").Value
            LoadList()
        Catch ex As Exception

        End Try


        lblStatus.Text = "Ready"
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub frmMailing_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        dgContacts.Width = Me.ClientSize.Width
        dgMailingLists.Width = Me.ClientSize.Width
        dgContacts.Height = Me.ClientSize.Height - (dgContacts.Top + StatusStrip1.Height)
        toolContacts.Width = Me.ClientSize.Width
    End Sub

    Private Sub dgMailingLists_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgMailingLists.KeyDown
        If AllowEdit = False And e.KeyCode = Keys.Delete Then
            RemoveMailings()
        End If
    End Sub

    ''' <summary>
    ''' Each new selection loads that list from disk; while in edit mode the grid is disabled, so
    ''' this fires only when managing lists.
    ''' </summary>
    Private Sub dgMailingLists_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgMailingLists.SelectionChanged
        If dgMailingLists.SelectedRows.Count > 0 Then
            ActiveMailingList = dgMailingLists.SelectedRows(0).Cells("MailingListPath").Value
            LoadList()
        End If
    End Sub

    ''' <summary>
    ''' Runs only when a grid row is selected; LoadList reads the given file but then resets
    ''' ActiveMailingList to the selected row's path.
    ''' </summary>
    Sub LoadList(ByVal MailingList As String)

        If dgMailingLists.SelectedRows.Count > 0 Then
            ActiveMailingList = MailingList
            LoadList()
        End If
    End Sub

    ''' <summary>
    ''' Saves only when both a table and a path exist; any exception from AddMailing is ignored.
    ''' </summary>
    Sub SaveMailing()
        If Not Contacts Is Nothing And Not ActiveMailingList = "" Then

            Try
                AddMailing(Contacts, ActiveMailingList)
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns what AddMailing returns; if it throws, the function falls through and returns False,
    ''' which btnPurge_Click relies on.
    ''' </summary>
    Function SaveMailing(ByVal TblContacts As DataTable, ByVal MailingList As String) As Boolean

        Try
            Return AddMailing(TblContacts, MailingList)
        Catch ex As Exception

        End Try


    End Function



    ''' <summary>
    ''' The validating and selection handlers are detached so that rebinding the grid does not run
    ''' validation or row selection on half-loaded data.
    ''' </summary>
    Sub LoadList()
        RemoveHandler dgContacts.CellValidating, AddressOf ValidateCell
        RemoveHandler dgContacts.SelectionChanged, AddressOf dgContacts_SelectionChanged

        lblStatus.Text = "Loading data..."
        Me.Cursor = Cursors.WaitCursor
        Me.Refresh()
        Application.DoEvents()
        Try

            ' The schema is read before the data so that columns get their declared types; without
            ' a schema, ReadXml infers the columns from the data.
            Dim Ds As New DataSet

            ' The grid is cleared first so that it shows nothing, rather than the previous list,
            ' if reading fails.
            dgContacts.DataSource = Nothing
            Try
                Ds.ReadXmlSchema(GetSchema(ActiveMailingList))
            Catch ex As Exception
            End Try
            Try

                Ds.ReadXml(ActiveMailingList)
                ' Only the first table in the file is used; a file with no table throws here and
                ' leaves the grid unbound.
                Contacts = Ds.Tables(0)
                dgContacts.DataSource = Contacts
                SetColumns()
            Catch ex As Exception
            End Try

            ' Export needs at least one contact; toggling edit mode later sets this button again
            ' regardless of the row count.
            btnExport.Enabled = (dgContacts.Rows.Count >= 1)

            Try
                ActiveMailingList = dgMailingLists.SelectedRows(0).Cells("MailingListPath").Value.ToString
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        Try
            ' Hides a "Select" column when the list has one; lists without it throw here, and the
            ' exception is ignored.
            dgContacts.Columns.Item("Select").Visible = False
        Catch ex As Exception
        End Try

        lblStatus.Text = "Ready..."
        Me.Cursor = Cursors.Default
        Me.Refresh()
        Application.DoEvents()

        ' Each RemoveHandler is paired with one AddHandler, so the number of subscriptions the
        ' Handles clauses created stays the same after a load.
        AddHandler dgContacts.CellValidating, AddressOf ValidateCell
        AddHandler dgContacts.SelectionChanged, AddressOf dgContacts_SelectionChanged

    End Sub

    ''' <summary>
    ''' Reads a list the same way LoadList does but leaves the grid and shared state untouched; if
    ''' the file yields no table, Tables(0) throws and the function returns Nothing.
    ''' </summary>
    Public Function GetList(ByVal MailingList As String) As DataTable
        Try

            Dim Ds As New DataSet


            Try
                Ds.ReadXmlSchema(GetSchema(MailingList))
            Catch ex As Exception
            End Try

            Try
                Ds.ReadXml(MailingList)
            Catch ex As Exception
            End Try

            Return Ds.Tables(0)

        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Writes the shown contacts to a CSV file in the temp folder named after the list, for example
    ''' "Clients.csv", then opens it through Explorer.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim Tbl As DataTable

        Try
            Tbl = dgContacts.DataSource
        Catch ex As Exception
            MsgBox("Could not export the Mailing List", MsgBoxStyle.Information)
            Exit Sub
        End Try

        Dim DsExport As New DataSet
        Dim File As String = Path.GetTempPath & GetFileNoExt(ActiveMailingList) & ".csv"


        ' A copy is added because a DataTable can belong to only one DataSet, and the bound table
        ' already belongs to the one LoadList created.
        DsExport.Tables.Add(Tbl.Copy)

        ConvertToCSV(DsExport, File)

        Shell("Explorer """ & File & """", AppWinStyle.MaximizedFocus)


    End Sub

    ''' <summary>
    ''' Sizes columns to their content first and then measures them; for example, visible widths 120
    ''' + 200 + 150 = 470 in a 600-pixel grid leave spare room, so Fill stretches them.
    ''' </summary>
    Sub SetColumns()

        Dim ColsWidth As Integer
        dgContacts.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        For Each Col As DataGridViewColumn In dgContacts.Columns
            If Col.Visible Then
                ColsWidth += Col.Width
            End If
        Next

        If ColsWidth < dgContacts.Width Then
            dgContacts.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End If

        ' A list without an "Image" column throws here; when called from LoadList, that exception
        ' is caught there.
        dgContacts.Columns.Item("Image").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

    End Sub
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        RemoveMailings()
    End Sub

    ''' <summary>
    ''' Asks once for any number of selected lists, but passes only the first selected row to
    ''' DeleteMailing; with nothing selected it returns silently.
    ''' </summary>
    Sub RemoveMailings()
        Dim msg As String
        Dim DialogResult As MsgBoxResult
        Dim SenderUnread As Boolean

        Dim SelectionCount As Integer = dgMailingLists.SelectedRows.Count
        If SelectionCount = 1 Then
            msg = "Are you sure you want to delete the selected Mailing List?"
        ElseIf SelectionCount > 1 Then
            msg = "Are you sure you want to delete the selected Mailing Lists?"
        Else
            Exit Sub
        End If

        Try
            dgContacts.DataSource = Nothing

        Catch ex As Exception

        End Try

        ' Whatever the answer, the lists are reloaded below, which selects the newest list again.
        DialogResult = MsgBox(msg, MsgBoxStyle.YesNo)

        If DialogResult = MsgBoxResult.Yes Then
            RemoveHandler dgContacts.CellValidating, AddressOf ValidateCell
            DeleteMailing(dgMailingLists.SelectedRows.Item(0).Index)
            ' LoadList, run for the list selected next, may have attached it already.
            RemoveHandler dgContacts.CellValidating, AddressOf ValidateCell
            AddHandler dgContacts.CellValidating, AddressOf ValidateCell

        End If

        LoadMailings()


    End Sub

    ''' <summary>
    ''' Removes the row at Index from Mailings, then deletes the file at ActiveMailingList and its
    ''' schema file; LoadList set that path from the selected row.
    ''' </summary>
    Sub DeleteMailing(ByVal Index As Integer)
        Dim Row As DataRow

        RemoveHandler dgMailingLists.SelectionChanged, AddressOf dgMailingLists_SelectionChanged

        ' If removing the row fails, the method returns before any file is touched; failures
        ' deleting the files are shown but do not stop the rest.
        Row = Mailings.Rows.Item(Index)

        Try
            Mailings.Rows.Remove(Row)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
            Exit Sub
        End Try

        Try
            File.Delete(ActiveMailingList)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try

        Try
            File.Delete(GetSchema(ActiveMailingList))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
        ' Nothing is open until the next list is selected, so closing writes no deleted list back.
        ActiveMailingList = ""

        AddHandler dgMailingLists.SelectionChanged, AddressOf dgMailingLists_SelectionChanged

        ' Reloads the lists; RemoveMailings reloads them again after this returns.
        LoadMailings()

    End Sub
    Private Sub btnRemoveContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveContact.Click

        RemoveItems()

    End Sub

    ''' <summary>
    ''' Has two modes: with no Email and no Details it deletes the selected grid rows after
    ''' confirmation; otherwise it deletes the first contact whose address matches. It returns how
    ''' many rows were removed.
    ''' </summary>
    Public Function RemoveItems(Optional ByVal Email As String = "", Optional ByVal Details As String = "") As Integer

        Dim Cnt As Integer
        Dim ContactMsg As String
        Dim Msg As String
        Dim RowCount As Integer
        Dim SplitDetails() As String = New String() {""}
        Dim SplitField() As String = New String() {""}
        Dim Field As String
        Dim Value As String
        Dim RemoveResult As MsgBoxResult

        ' With no Email and no selected rows, the function returns 0 here even if Details holds an
        ' address.
        If Email = "" Then
            RowCount = dgContacts.SelectedRows.Count

            If RowCount = 1 Then
                ContactMsg = "Are you sure you want to delete the selected Contact?"
            ElseIf RowCount > 1 Then
                ContactMsg = "Are you sure you want to delete the selected Contacts?"
            Else
                Exit Function
            End If
        End If

        RemoveHandler dgContacts.CellValidating, AddressOf ValidateCell
        RemoveHandler dgContacts.SelectionChanged, AddressOf dgContacts_SelectionChanged

        Dim i As Integer = 0

        SplitDetails = New String() {""}
        SplitField = New String() {""}

        SplitDetails = Details.Split(Chr(13))

        For i = 0 To SplitDetails.Length - 1
            SplitField = SplitDetails(i).Split(":")
            If SplitField.Length = 2 Then
                Field = SplitField(0).Trim
                Value = SplitField(1).Trim

                If Value.IndexOf("@") > -1 Then
                    If IsValidEmail(Value) Then
                        Email = Value
                        Exit For
                    End If
                End If

            End If
        Next
        If Email = "" Then

            RemoveResult = MsgBox(ContactMsg, MsgBoxStyle.YesNo)

            If RemoveResult = MsgBoxResult.Yes Then
                Dim Row As DataGridViewRow

                For Each Row In dgContacts.SelectedRows

                    Try
                        ' A row whose bound item is not a DataRowView fails the cast; it is
                        ' skipped and not counted.
                        Contacts.Rows.Remove(CType(Row.DataBoundItem, DataRowView).Row)
                        Cnt = Cnt + 1
                    Catch ex As Exception

                    End Try

                Next
            End If
        Else
            Dim Row As DataRow

            ' The loop stops after the first match, which also keeps it from enumerating Rows
            ' after removing from it.
            For Each Row In Contacts.Rows
                If Row.Item(GetEmailField).ToString.Trim.ToLower = Email.ToLower.Trim Then
                    Contacts.Rows.Remove(Row)
                    Cnt = Cnt + 1
                    Exit For
                End If
            Next

        End If

        AddHandler dgContacts.CellValidating, AddressOf ValidateCell
        AddHandler dgContacts.SelectionChanged, AddressOf dgContacts_SelectionChanged

        Return Cnt

    End Function

    ''' <summary>
    ''' Guesses the address column by scanning rows, then columns, for valid email values. It needs
    ''' two hits in the same column when the table has two or more rows, and one hit otherwise; the
    ''' table is rescanned on every call. If nothing qualifies it falls back to "Email Address".
    ''' </summary>
    Function GetEmailField(Optional ByVal Tbl As DataTable = Nothing) As String
        Dim Field As String
        Dim EmailField As String
        Dim Cnt As Integer
        Dim EmailCnt As Integer

        If Tbl Is Nothing Then
            Tbl = Contacts
        End If

        If Tbl.Rows.Count >= 2 Then
            EmailCnt = 2
        Else
            EmailCnt = 1
        End If

        For Each Row As DataRow In Tbl.Rows
            ' Detached and deleted rows are skipped because their values cannot be read.
            If Row.RowState <> DataRowState.Detached And Row.RowState <> DataRowState.Deleted Then

                For Each Col As DataColumn In Tbl.Columns
                    If Row.Item(Col.ColumnName).ToString.IndexOf("@") > -1 And IsValidEmail(Row.Item(Col.ColumnName).ToString()) Then
                        ' Trace: row 0 has a valid address in "Mail", so EmailField is "Mail" and
                        ' Cnt is 1; row 1 has one in "Mail" too, so Cnt is 2 and "Mail" is
                        ' returned. A hit in another column switches EmailField without resetting
                        ' Cnt.
                        If EmailField = "" Then
                            EmailField = Col.ColumnName
                            Cnt = Cnt + 1
                        ElseIf EmailField = Col.ColumnName Then
                            Cnt = Cnt + 1
                        Else
                            EmailField = Col.ColumnName
                        End If

                        If Cnt >= EmailCnt Then
                            Return EmailField
                        End If
                    End If
                Next

            End If
        Next
        Return "Email Address"


    End Function

    Private Sub btnAddContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddContact.Click
        AddItem()
    End Sub

    ''' <summary>
    ''' Prompts until the user cancels or enters a valid address that is not yet listed; the
    ''' starting value "New Email" only makes the loop run at least once.
    ''' </summary>
    Sub AddItem()
        Dim Row As DataRow
        Dim Email As String
        Dim EmailField As String

        Email = "New Email"

        ' And binds tighter than Or, so this reads as Not (empty Or (valid And new)).
        While Not (Email = "" Or IsValidEmail(Email) And Not EmailExists(Email))

            Email = InputBox("Please enter the new contact's email address", "New Contact")

            If Email <> "" AndAlso Not IsValidEmail(Email) Then
                MsgBox("Invalid email address", MsgBoxStyle.Information)
            ElseIf EmailExists(Email) Then
                MsgBox("Email is already in the list", MsgBoxStyle.Information)
            End If


        End While

        ' A cancelled prompt passes "", which AddContact rejects, so nothing is added.
        AddContact(Email, "")
    End Sub
    ''' <summary>
    ''' Adds one contact and returns 1, or 0 when nothing is added. A valid address in Details
    ''' replaces Email; other "Field: Value" pairs, including ones whose value contains an invalid
    ''' address, fill matching columns.
    ''' </summary>
    Public Function AddContact(ByVal Email As String, Optional ByVal Details As String = "") As Integer
        Dim Cnt As Integer
        Dim Added As Integer
        Dim Col As DataColumn
        Dim EmailField As String
        Dim SplitDetails() As String
        Dim Row As DataRow

        ' Adding requires that at least one mailing list has been loaded.
        If Mailings Is Nothing Then
            Exit Function
        End If

        If Mailings.Rows.Count < 1 Then
            Exit Function
        End If

        If Not IsValidEmail(Email) Or Email = "" Then
            Exit Function
        End If

        RemoveHandler dgContacts.CellValidating, AddressOf ValidateCell

        Dim DetailFields As New Collection
        Dim DetailField As Field
        Dim SplitField As String()
        SplitField = New String() {""}

        SplitDetails = New String() {""}


        SplitDetails = Details.Split(Chr(13))

        For Cnt = 0 To SplitDetails.Length - 1
            SplitField = SplitDetails(Cnt).Split(":")
            If SplitField.Length = 2 Then

                DetailField = New Field

                DetailField.Field = SplitField(0).Trim
                DetailField.Value = SplitField(1).Trim

                If DetailField.Value.IndexOf("@") > -1 Then
                    If IsValidEmail(DetailField.Value) Then
                        Email = DetailField.Value

                    Else
                        DetailFields.Add(DetailField)
                    End If
                Else
                    DetailFields.Add(DetailField)

                End If
            End If
        Next

        ' Duplicates are checked against the grid rows, so the address found in Details is the one
        ' tested.
        If Not EmailExists(Email) Then

            Try
                Row = Contacts.NewRow
                Row.Item(GetEmailField) = Email
                For Cnt = 1 To DetailFields.Count
                    DetailField = DetailFields.Item(Cnt)
                    Try
                        ' A field name that is not a column of Contacts throws; that value is
                        ' dropped and the rest are kept.
                        Row.Item(DetailField.Field) = DetailField.Value
                    Catch ex As Exception

                    End Try
                Next
                ' Inserted at position 0, so the new contact appears first.
                Contacts.Rows.InsertAt(Row, 0)
                Added = Added + 1
            Catch ex As Exception

            End Try

            dgContacts.Refresh()
        End If


        AddHandler dgContacts.CellValidating, AddressOf ValidateCell


        Return Added

    End Function

    ''' <summary>
    ''' Counts grid rows whose address column matches, ignoring case and surrounding spaces, and
    ''' skips the row at Index so a row being edited does not match itself; with no match the
    ''' function returns False.
    ''' </summary>
    Public Function EmailExists(ByVal Email As String, Optional ByVal Index As Integer = -1) As Boolean
        Dim EmailCount As Integer

        For Each Row As DataGridViewRow In dgContacts.Rows
            If Index > -1 Then
                If Row.Index <> Index Then
                    If Row.Cells(GetEmailField).Value.ToString.Trim.ToLower = Email.Trim.ToLower Then
                        EmailCount = EmailCount + 1
                    End If
                End If
            Else
                If Row.Cells(GetEmailField).Value.ToString.Trim.ToLower = Email.Trim.ToLower Then
                    EmailCount = EmailCount + 1
                End If
            End If
        Next

        If EmailCount >= 1 Then
            Return True
        End If

    End Function
    ''' <summary>
    ''' Checks only the address column: an invalid or empty value, or one already used by another
    ''' row, shows a message and sets Cancel, which keeps the user in the cell.
    ''' </summary>
    Private Sub ValidateCell(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgContacts.CellValidating

        If dgContacts.Columns.Item(e.ColumnIndex).Name = GetEmailField Then
            Try
                If Not IsValidEmail(e.FormattedValue.ToString.Trim) Or e.FormattedValue = "" Then
                    MsgBox("Invalid email address", MsgBoxStyle.Information)
                    e.Cancel = True
                End If

                ' Passing e.RowIndex lets a row keep its own address; for example, re-entering row
                ' 3's unchanged address is not reported as a duplicate.
                If EmailExists(e.FormattedValue.ToString, e.RowIndex) Then
                    MsgBox("Email is already in the list", MsgBoxStyle.Information)
                    e.Cancel = True
                End If
            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Raised when a typed column, such as one declared by the schema, rejects the entered text;
    ''' Cancel keeps the edit in the cell.
    ''' </summary>
    Private Sub dgContacts_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgContacts.DataError
        e.Cancel = True
        MsgBox("Invalid value", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Delete removes contacts only in edit mode; outside it, Delete on the list grid removes lists
    ''' instead.
    ''' </summary>
    Private Sub dgContacts_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgContacts.KeyDown
        If AllowEdit = True And e.KeyCode = Keys.Delete Then
            RemoveItems()
        End If
    End Sub


    ''' <summary>
    ''' Selecting any cell in the first column selects its whole row.
    ''' </summary>
    Private Sub dgContacts_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgContacts.SelectionChanged
        Dim Cell As DataGridViewCell

        For Each Cell In dgContacts.SelectedCells
            If Cell.ColumnIndex = 0 Then
                dgContacts.Rows(Cell.RowIndex).Selected = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Compares display names, ignoring case and surrounding spaces, so "clients " matches
    ''' "Clients"; it returns False when nothing matches.
    ''' </summary>
    Function MailingListExists(ByVal MailingList As String) As Boolean


        For Each Row As DataRow In Mailings.Rows
            If Row.Item("Mailing List").ToString.ToLower.Trim = MailingList.ToLower.Trim Then
                Return True
            End If
        Next
    End Function

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddNewMailing()
    End Sub

    ''' <summary>
    ''' A new list starts with five empty columns, including "Email Address", which is
    ''' GetEmailField's fallback, so an empty list still has an address column. It is written at
    ''' once by SaveMailing and then shown by LoadMailings.
    ''' </summary>
    Sub AddNewMailing()
        Dim MailingName As String

        MailingName = InputBox("New Mailing List", "New Maling List")

        ' An empty name (cancel) skips creation, but SaveMailing below still writes the current
        ' list back.
        If MailingName <> "" Then
            If MailingListExists(MailingName) Then
                MsgBox("A mailing list with that name already exists", MsgBoxStyle.Information)
                Exit Sub
            Else
                ' The name is appended directly to the path GetMailingListPath returns.
                ActiveMailingList = GetMailingListPath() & MailingName & ".lst"

                Contacts = New DataTable("Contacts")
                Contacts.Columns.Add("Name")
                Contacts.Columns.Add("Company Name")
                Contacts.Columns.Add("Job Title")
                Contacts.Columns.Add("Email Address")
                Contacts.Columns.Add("Phone")
            End If
        End If

        SaveMailing()
        LoadMailings()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Leaving edit mode saves first; entering it saves nothing.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If AllowEdit = True Then
            SaveMailing()
            AllowEdit = False
        Else
            AllowEdit = True
        End If
    End Sub

    ''' <summary>
    ''' Loading runs once the form is shown, so the status text and wait cursor are visible during
    ''' the reads.
    ''' </summary>
    Private Sub frmMailing_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        LoadMailings()
    End Sub

    ''' <summary>
    ''' For every list in the grid, reads the file, removes addresses found in the blocked table,
    ''' writes the list back, and reports the total removed.
    ''' </summary>
    Private Sub btnPurge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPurge.Click
        Dim MailingList As String
        Dim Cnt As Integer
        Dim RetCnt As Integer
        Dim RowIndex As Integer
        Dim Blocked As DataTable
        Dim TblContacts As DataTable
        Dim Row As DataRow
        Dim i As Integer
        Dim CurrentMailingList As String

        lblStatus.Text = "Purging Mailing Lists..."
        Me.Cursor = Cursors.WaitCursor
        Me.Refresh()
        Application.DoEvents()

        ' If GetBlocked returns Nothing, IsBlocked fails inside its own Try and returns False, so
        ' nothing is purged.
        Blocked = GetBlocked()
        For i = 0 To dgMailingLists.Rows.Count - 1
            Try
                MailingList = dgMailingLists.Rows(i).Cells("MailingListPath").Value
                TblContacts = GetList(MailingList)
                RowIndex = 0
                Dim Purged As Integer = Cnt
                ' RetCnt only counts the original number of rows; RowIndex steps back after a
                ' removal. For rows [a, b blocked, c]: a is kept and RowIndex becomes 1, b is
                ' removed and RowIndex stays 1, and c, now at index 1, is checked next.
                For RetCnt = 0 To TblContacts.Rows.Count - 1
                    Row = TblContacts.Rows(RowIndex)
                    If IsBlocked(Blocked, Row.Item(GetEmailField(TblContacts)).ToString) Then
                        TblContacts.Rows.Remove(Row)
                        Cnt = Cnt + 1
                        RowIndex = RowIndex - 1
                    End If
                    RowIndex = RowIndex + 1
                Next

                Try
                    ' A list that could not be written keeps its rows, so they are not counted.
                    If Not SaveMailing(TblContacts, MailingList) Then Cnt = Purged
                Catch ex As Exception

                End Try


            Catch ex As Exception
            End Try
        Next

        lblStatus.Text = "Ready"
        Me.Cursor = Cursors.Default
        Me.Refresh()
        Application.DoEvents()

        ' The selected name is remembered because LoadMailings selects the newest list; the loop
        ' below selects the remembered one again by name.
        Try
            CurrentMailingList = dgMailingLists.SelectedRows(0).Cells("Mailing List").Value.ToString
        Catch ex As Exception

        End Try

        MsgBox(Cnt & " blocked emails purged successfully", MsgBoxStyle.Information)
        LoadMailings()

        Try


            For Each GridRow As DataGridViewRow In dgMailingLists.Rows
                If GridRow.Cells("Mailing List").Value.ToString = CurrentMailingList Then
                    GridRow.Selected = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns Nothing when the folder had to be created or the file cannot be read; otherwise it
    ''' returns the first table, with "Email" as primary key when that column exists.
    ''' </summary>
    Function GetBlocked() As DataTable
        If Not Directory.Exists(GetBlockedPath) Then
            Try
                Directory.CreateDirectory(GetBlockedPath)
                Exit Function
            Catch ex As Exception
            End Try

        End If

        Dim Ds As New DataSet
        Try
            Ds.ReadXml(GetBlockedFile)
        Catch ex As Exception
            Exit Function
        End Try

        Dim PK(0) As DataColumn

        Try
            PK(0) = Ds.Tables(0).Columns("Email")
            Ds.Tables(0).PrimaryKey = PK
        Catch ex As Exception

        End Try

        Try
            Return Ds.Tables(0)
        Catch ex As Exception

        End Try


    End Function
    Function IsBlocked(ByVal Tbl As DataTable, ByVal Email As String) As Boolean

        Try
            Dim dView As DataView
            dView = Tbl.DefaultView
            dView.RowFilter = "Email = '" & Email.Replace("'", "''") & "'"

            If dView.Count > 0 Then
                Return True
            End If

        Catch ex As Exception

        End Try

    End Function

    Private Sub btnEditColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditColumns.Click
        ' Opens frmCols modally with the active path, the Contacts table and this form.
        Dim Frm As New frmCols(ActiveMailingList, Contacts, Me)
        Frm.ShowDialog()


    End Sub

    ''' <summary>
    ''' The same menu item adds a contact in edit mode and adds a new list otherwise.
    ''' </summary>
    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        If AllowEdit Then
            AddItem()
        Else
            AddNewMailing()
        End If
    End Sub

    ''' <summary>
    ''' Holds one "Field: Value" pair taken from a Details line in AddContact.
    ''' </summary>
    Public Structure Field
        Public Field As String
        Public Value As String
    End Structure
End Class
