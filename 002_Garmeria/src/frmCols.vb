''' <summary>
''' Lets the user rename, add and remove the columns of a mailing list's contact table through a
''' grid, then hands the result back to the mailing form. The constructor copies the contact table's
''' column names, minus any named select, into a one-column Columns table that the grid edits. Each
''' rename, add or remove calls SaveChanges, which rebuilds Contacts from Columns, and then sets
''' Dirty. SaveAll writes Contacts through AddMailing and clears Dirty. On closing, unsaved changes
''' prompt the user, and the mailing form is told to reload its list.
''' </summary>
Public Class frmCols

    ''' <summary>
    ''' Set by every column rename, add or remove; cleared only in SaveMailing, and checked when the
    ''' form closes.
    ''' </summary>
    Dim Dirty As Boolean
    Dim MailingList As String
    Dim Contacts As DataTable
    Dim Columns As DataTable
    Dim FrmMailing As frmMailing

    Private Sub frmCols_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Dirty Then
            Dim result As MsgBoxResult = MsgBox("Save changes?", MsgBoxStyle.YesNoCancel)
            Select Case result
                Case MsgBoxResult.No

                Case MsgBoxResult.Yes
                    SaveAll()

                Case MsgBoxResult.Cancel
                    e.Cancel = True


            End Select
        End If
        ' Runs on every close path, including Cancel, so the mailing form reloads even when this
        ' form stays open.
        FrmMailing.LoadList()
    End Sub

    Private Sub frmCols_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The validator is detached while the table is bound, so binding does not run the rename
        ' checks or SaveChanges; it is reattached afterwards.
        RemoveHandler dgColumns.CellValidating, AddressOf dgColumns_CellValidating
        dgColumns.DataSource = Columns
        AddHandler dgColumns.CellValidating, AddressOf dgColumns_CellValidating

    End Sub

    Private Sub frmCols_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Fills the full width and stretches from the grid's top down to the status strip.
        dgColumns.Height = Me.ClientSize.Height - (dgColumns.Top + StatusStrip1.Height)
        dgColumns.Width = Me.ClientSize.Width
        dgColumns.Left = 0
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveAll()

    End Sub

    Public Sub New(ByVal MailingList As String, ByVal Contacts As DataTable, ByVal MailingForm As frmMailing)
        InitializeComponent()
        Me.Contacts = Contacts
        Me.MailingList = MailingList
        Columns = GetColumns()
        FrmMailing = MailingForm
    End Sub

    Public Function GetColumns() As DataTable
        Dim Dt As New DataTable("Columns")
        Dt.Columns.Add("ColumnName")
        Dim dc As DataColumn
        ' Skips any column named select, whatever its case or padding, so that name never reaches
        ' the grid; because SaveChanges rebuilds Contacts from this list, such a column is dropped
        ' on the first rebuild.
        For Each dc In Contacts.Columns
            If dc.ColumnName.Trim.ToLower = "select" Then Continue For
            Dim dr As DataRow = Dt.NewRow
            dr.Item("ColumnName") = dc.ColumnName
            Dt.Rows.Add(dr)
        Next

        Return Dt
    End Function

    Public Sub AddColumn()
        Dim colname As String = "New Column"
        ' Repeats while the name is taken or is select. An empty answer, which InputBox gives on
        ' Cancel, ends the loop. Entering select repeats the prompt with no message.
        Do
            colname = InputBox("New Column", "New Column")
            If ColumnExists(colname) Then MsgBox("Column name already exists", MsgBoxStyle.Information)
        Loop Until ((ColumnExists(colname) = False Or colname = "") And colname.Trim.ToLower <> "select")

        If colname = "" Then Exit Sub
        Dim newrow As DataRow = Columns.NewRow
        newrow.Item("ColumnName") = colname
        Columns.Rows.Add(newrow)

        Me.Refresh()
        Application.DoEvents()

    End Sub

    Public Function ColumnExists(ByVal Column As String) As Boolean
        Dim dr As DataRow
        For Each dr In Columns.Rows
            ' The match ignores case and padding, and includes the row being edited, whose value
            ' is not yet committed during validation; so renaming email to Email is rejected as a
            ' duplicate.
            If Column.ToLower.Trim = dr.Item("ColumnName").ToString.ToLower.Trim Then Return True
        Next
        Return False
    End Function

    Public Sub SaveMailing()
        If Contacts Is Nothing = False And MailingList <> "" Then
            Try
                ' A failed write keeps the form changed, so closing asks again.
                If Not AddMailing(Contacts, MailingList) Then Exit Sub
            Catch ex As Exception

            End Try

        End If
        Dirty = False
    End Sub

    Private Sub dgColumns_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgColumns.CellValidating
        If e.FormattedValue.ToString.Trim.ToLower = "select" Then
            MsgBox("Invalid column name", MsgBoxStyle.Information)
            e.Cancel = True
            Exit Sub
        End If

        ' CurrentCell still holds the old name here, which lets SaveChanges find the row to
        ' rename; unchanged text skips all the work.
        If dgColumns.CurrentCell.Value.ToString <> e.FormattedValue Then
            If ColumnExists(CStr(e.FormattedValue)) Then
                MsgBox("Column Name already exists", MsgBoxStyle.Information)
                e.Cancel = True
                Exit Sub
            End If
            SaveChanges(dgColumns.CurrentCell.Value.ToString, CStr(e.FormattedValue))
            Dirty = True
        End If
    End Sub

    Public Sub SaveAll()
        SaveMailing()
    End Sub

    Public Sub SaveChanges(Optional ByVal OldName As String = "", Optional ByVal NewName As String = "")
        Me.Cursor = Cursors.WaitCursor
        lblStatus.Text = "Saving changes..."
        Me.Refresh()
        Application.DoEvents()

        Dim dc As DataColumn
        Dim NewContacts As DataTable = New DataTable("Contacts")
        GetColumns()

        For Each dr As DataRow In Columns.Rows
            ' Example: renaming Email to Mail gives the new table a Mail column in Email's place.
            ' With no names given, the list is copied as it stands.
            If dr("ColumnName").ToString.ToLower.Trim = OldName.Trim.ToLower Then
                NewContacts.Columns.Add(NewName)
            Else
                NewContacts.Columns.Add(dr("ColumnName"))
            End If
        Next

        Try
            For Each dr As DataRow In Contacts.Rows
                Dim ndr As DataRow = NewContacts.NewRow()
                For Each dc In NewContacts.Columns
                    Try
                        ' A column absent from the old table, whether new or renamed, throws here
                        ' and is left empty.
                        ndr(dc.ColumnName) = dr(dc.ColumnName).ToString
                    Catch ex As Exception

                    End Try
                Next
                ' Carries over the renamed column's data, which the loop above could not find
                ' under the new name.
                If OldName <> "" And NewName <> "" Then ndr(NewName) = dr(OldName).ToString
                NewContacts.Rows.Add(ndr)
            Next
        Catch ex As Exception

        End Try


        ' An exception part-way through the copy leaves fewer rows, so the old Contacts is kept
        ' unchanged.
        If NewContacts.Rows.Count = Contacts.Rows.Count Then
            Contacts = NewContacts
        End If
        dgColumns.DataSource = Columns

        Me.Cursor = Cursors.Default
        lblStatus.Text = "Ready"
        Me.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        RemoveItem()
    End Sub

    Public Sub RemoveItem()
        If dgColumns.SelectedRows.Count > 0 Then
            Dim s As DataGridViewRow
            For Each s In dgColumns.SelectedRows
                Try
                    ' Rows without a bound DataRowView, such as the grid's new-row placeholder,
                    ' fail here and are skipped.
                    Columns.Rows.Remove(CType(s.DataBoundItem, DataRowView).Row)
                Catch ex As Exception

                End Try

            Next
        End If
        ' Rebuilds Contacts without the removed columns; this and Dirty also run when nothing was
        ' selected.
        SaveChanges()
        Dirty = True
    End Sub


    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddItem()
    End Sub

    Private Sub dgColumns_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgColumns.CellContentClick

    End Sub

    Private Sub dgColumns_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgColumns.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveItem()
        End If

    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        AddItem()
    End Sub

    Public Sub AddItem()
        AddColumn()
        ' Runs even when the prompt was cancelled and nothing was added.
        SaveChanges()
        Dirty = True
    End Sub
End Class
