''' <summary>
''' Keeps a list of blocked email addresses in a DataSet whose single "Emails" table is keyed on the
''' Email column, saved as XML at GetBlockedFile and shown in lstEmail. LoadData runs on form load
''' and either reads the file or starts an empty table through CreateEmails. AddNew passes the form
''' to frmInput and then reads NewEmails, which AddEmails splits, filters for existing entries,
''' saves and turns into the domain list. RemoveMail deletes the selected rows after confirmation
''' and saves. The table's DefaultView is shared: EmailExists, FilterDomain and AddNew all overwrite
''' its RowFilter, so each caller resets or reapplies it.
''' </summary>
Public Class frmBlocked
    Dim Names As Collection
    Public NewEmails As String
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddNew()
    End Sub
    Public Sub AddNew()
        ' NewEmails is cleared first, so if the dialog closes without input it stays empty and
        ' nothing is added.
        NewEmails = ""
        Dim NewFrm As New frmInput(Me)
        NewFrm.ShowDialog()
        If NewEmails <> "" Then
            AddEmails(NewEmails)
        End If
        Try
            ' EmailExists leaves an exact-match filter on DefaultView, and clearing it here shows
            ' the whole list again. Errors are ignored, for example when no table exists yet.
            DsEmail.Tables(0).DefaultView.RowFilter = ""
            Me.lstEmail.Refresh()

        Catch ex As Exception

        End Try
    End Sub
    Private DsEmail As DataSet
    Public Function AddEmail(ByVal Email As String) As Integer
        Try
            ' Or evaluates both operands, so when DsEmail is Nothing the Tables access throws and
            ' the Catch creates the table instead.
            If DsEmail Is Nothing Or DsEmail.Tables.Count = 0 Then CreateEmails()
        Catch ex As Exception
            CreateEmails()
        End Try
        ' When an address is empty or invalid, or Rows.Add throws on a duplicate key, nothing is
        ' returned, so the Integer default of 0 is returned. AddEmails adds up these 1s and 0s.
        If IsValidEmail(Email) = True And Email <> "" Then
            Dim NewRow As DataRow = DsEmail.Tables(0).NewRow
            NewRow("Email") = Email
            Try
                DsEmail.Tables(0).Rows.Add(NewRow)
                Return 1
            Catch ex As Exception
            End Try
        End If
    End Function
    Public Function DeleteEmail(ByVal Email As String) As Integer
        If DsEmail Is Nothing Or DsEmail.Tables.Count = 0 Then
        Else
            Try
                ' Rows.Find looks up the Email primary key. The function returns 1 only when the
                ' removal succeeds and 0 otherwise.
                DsEmail.Tables(0).Rows.Remove(DsEmail.Tables(0).Rows.Find(Email))
                Return 1
            Catch ex As Exception
            End Try
        End If
    End Function
    Public Function EmailExists(ByVal Email As String) As Boolean
        Try
            Dim vEmails As DataView = DsEmail.Tables(0).DefaultView
            vEmails.RowFilter = "Email = '" & Replace(Email, "'", "''") & "'"
            If vEmails.Count > 0 Then Return True

        Catch ex As Exception
        End Try
    End Function
    Public Sub AddEmails(ByVal Emails As String)
        ' The input holds one address per line. Blank lines are rejected later by AddEmail.
        Dim aEmails() As String = Split(Emails, vbCrLf)
        Dim refCount, Added As Integer
        Try
            If aEmails.Length > 0 Then
                For refCount = 0 To aEmails.Length - 1
                    ' With three lines, where one already exists and one is invalid, Added ends at
                    ' 1 and the singular message is shown.
                    If Not EmailExists(aEmails(refCount)) Then Added = Added + AddEmail(aEmails(refCount))
                Next refCount
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        ' The list is rebound here because AddEmail may have just created a new DataSet.
        lstEmail.DataSource = DsEmail.Tables(0)
        lstEmail.DisplayMember = "Email"
        Application.DoEvents()

        SaveFile()
        Try
            DsEmail.Tables(0).DefaultView.Sort = "Email"
        Catch ex As Exception

        End Try

        LoadDomains()
        If Added = 1 Then
            MsgBox(Added & " email added", MsgBoxStyle.Information)
        Else
            MsgBox(Added & " emails added", MsgBoxStyle.Information)
        End If
    End Sub
    Public Sub SaveFile()
        If IO.Directory.Exists(GetBlockedPath) = False Then
            Try
                IO.Directory.CreateDirectory(GetBlockedPath)
            Catch ex As Exception
            End Try
        End If
        Try
            ' The old file is removed so that WriteXml writes a fresh copy.
            IO.File.Delete(GetBlockedFile)
        Catch ex As Exception

        End Try
        Try
            DsEmail.WriteXml(GetBlockedFile)
        Catch ex As Exception
            MsgBox("Could not save the blocked list: " & ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    Private Sub frmBlocked_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadData()
    End Sub

    Public Sub CreateEmails()
        DsEmail = New DataSet
        DsEmail.Tables.Add("Emails")
        DsEmail.Tables(0).Columns.Add("Email")
        Dim key(0) As DataColumn
        Try
            key(0) = DsEmail.Tables(0).Columns("Email")
            ' The key makes Rows.Add reject duplicate addresses and lets DeleteEmail use
            ' Rows.Find.
            DsEmail.Tables(0).PrimaryKey = key
        Catch ex As Exception
        End Try
    End Sub
    Public Sub LoadData()
        If IO.Directory.Exists(GetBlockedPath) = False Then
            Try
                IO.Directory.CreateDirectory(GetBlockedPath)
                ' On first run the list starts as an empty table.
                CreateEmails()
                ' Exiting skips the read and the binding, so lstEmail stays unbound until the
                ' first AddEmails.
                Exit Sub
            Catch ex As Exception
            End Try
        End If
        DsEmail = New DataSet
        Try
            ' WriteXml in SaveFile writes no schema, so ReadXml infers the columns and the primary
            ' key has to be set again below.
            DsEmail.ReadXml(GetBlockedFile)
        Catch ex As Exception
            ' If the file is missing, the list starts as an empty table.
            CreateEmails()
            Exit Sub
        End Try
        Dim key(0) As DataColumn
        Try
            ' A file with no rows may yield no table, in which case Tables(0) throws and the error
            ' is ignored.
            key(0) = DsEmail.Tables(0).Columns("Email")
            DsEmail.Tables(0).PrimaryKey = key
        Catch ex As Exception

        End Try
        Application.DoEvents()
        Try
            lstEmail.DataSource = DsEmail.Tables(0)
            lstEmail.DisplayMember = "Email"
        Catch ex As Exception
            Exit Sub
        End Try
        LoadDomains()
        Try
            DsEmail.Tables(0).DefaultView.Sort = "Email"
            DsEmail.Tables(0).DefaultView.RowFilter = ""
        Catch ex As Exception

        End Try

    End Sub
    Public Sub LoadDomains()
        Dim Domains As New Collection
        Dim row As DataRow
        Try
            For Each row In DsEmail.Tables(0).Rows
                Try
                    ' The domain is also the Collection key, so adding a repeated domain throws
                    ' and is skipped. This leaves each domain once.
                    Domains.Add(GetDomain(row("Email")), GetDomain(row("Email")))
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        Me.cboDomain.Items.Clear()
        Dim i As Integer
        For i = 1 To Domains.Count
            Me.cboDomain.Items.Add(Domains.Item(i).ToString.ToLower)
        Next
        cboDomain.Sorted = True
    End Sub
    Private Sub frmBlocked_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The list fills the client width and runs from its top edge to the bottom of the form.
        Me.lstEmail.Left = 1
        Me.lstEmail.Width = Me.ClientSize.Width
        Me.lstEmail.Height = Me.ClientSize.Height - Me.lstEmail.Top
    End Sub
    Public Function GetDomain(ByVal Email As String) As String
        Return Email.Substring(Email.LastIndexOf("@"), Email.Length - Email.LastIndexOf("@"))
    End Function

    Private Sub cboDomain_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDomain.SelectedIndexChanged
        FilterDomain()
    End Sub
    Private Sub cboDomain_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDomain.TextChanged
        FilterDomain()
    End Sub
    Public Sub FilterDomain()
        If cboDomain.Text <> "" Then
            ' The % wildcards on both sides match the text anywhere in the address. Because
            ' TextChanged also calls this, the list narrows with each keystroke.
            DsEmail.Tables(0).DefaultView.RowFilter = "Email LIKE '%" & Replace(Me.cboDomain.Text, "'", "''") & "%'"
        Else
            DsEmail.Tables(0).DefaultView.RowFilter = ""
        End If
        Me.lstEmail.Refresh()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        RemoveMail()
    End Sub
    Public Sub RemoveMail()
        Dim Mails As New Collection
        Dim refCount, Deleted As Integer
        If lstEmail.SelectedItems.Count > 0 Then
            Dim msg As String
            If lstEmail.SelectedItems.Count = 1 Then
                msg = "Are you sure you want to delete the selected item?"
            Else
                msg = "Are you sure you want to delete the selected items?"
            End If
            If MsgBox(msg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' The selected items are DataRowViews and are indexed from zero. Their addresses
                ' are copied out before any deletion, so removals don't alter the selection being
                ' read.
                For refCount = 1 To lstEmail.SelectedItems.Count
                    Try
                        Mails.Add(lstEmail.SelectedItems.Item(refCount - 1).Item("Email"))
                    Catch ex As Exception
                    End Try
                Next
            End If

            ' If the user answered No, Mails is empty, but FilterDomain and SaveFile still run.
            For refCount = 1 To Mails.Count
                Try
                    If DeleteEmail(Mails(refCount)) = 1 Then Deleted = Deleted + 1
                Catch ex As Exception
                End Try
            Next
            If Deleted > 0 Then
                ' Clearing DataSource and setting it again makes the list box rebind after rows
                ' were removed.
                Me.lstEmail.DataSource = Nothing
                Me.lstEmail.DataSource = DsEmail.Tables(0)
                Me.lstEmail.DisplayMember = "Email"
            End If
            FilterDomain()
            SaveFile()
        End If

    End Sub

    Private Sub lstEmail_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstEmail.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveMail()
        End If
    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        AddNew()
    End Sub
End Class
