' Shows the ".lst" files from the mailing-list folder in a grid, newest first, with an extra "New
' Mailing List" row, and returns the chosen one to the main form. The constructor stores the main
' form. Load fills the grid. OK, double-click and Enter all go through SelectMailing, which stores
' the hidden path and closes the form. FormClosing then always copies MailingList to
' MainForm.SelectMailingList, so Cancel passes back whatever is stored, which is Nothing if no row
' was picked.
Imports System.IO
Public Class frmSelectMailing

    Private MailingList As String
    Dim MainForm As frmMain

#Region "Mailing Lists"
    Private Sub frmSelectMailing_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This runs on every close, whichever button or key caused it, and is the only place the
        ' result reaches the main form.
        MainForm.SelectMailingList = MailingList
    End Sub

    Private Sub frmSelectMailing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadMailings()
        Try
            ' The Try swallows the error when the grid has no rows and the index would be -1.
            dgMailingLists.Rows(dgMailingLists.Rows.Count - 1).Selected = True
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmSelectMailing_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        dgMailingLists.Width = Me.ClientSize.Width
        ' The 42 pixels left below the grid are the strip where the buttons sit.
        dgMailingLists.Height = Me.ClientSize.Height - 42
        btnOK.Top = Me.ClientSize.Height - (btnOK.Height + 8)
        ' Both buttons use btnOK's height, which keeps them on one baseline.
        btnCancel.Top = Me.ClientSize.Height - (btnOK.Height + 8)
        btnCancel.Left = Me.ClientSize.Width - (btnCancel.Width + 6)
        btnOK.Left = btnCancel.Left - (btnOK.Width + 6)

    End Sub

    Public Sub New(ByRef P As frmMain)

        ' This call is required by the designer.
        InitializeComponent()
        MainForm = P
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub LoadMailings()
        Dim tblMailings As New System.Data.DataTable("MailingLists")
        ' Typing Created as DateTime makes the later sort order by time rather than by text.
        tblMailings.Columns.Add("Created", System.Type.GetType("System.DateTime"))
        tblMailings.Columns.Add("MailingList")
        tblMailings.Columns.Add("MailingListName")

        If Not IO.Directory.Exists(GetMailingListPath) Then
            Try
                IO.Directory.CreateDirectory(GetMailingListPath)
            Catch ex As Exception

            End Try
        End If

        Dim NewRow As DataRow = Nothing
        Try
            Dim File As String
            Dim FI As System.IO.FileInfo
            For Each File In System.IO.Directory.GetFiles(GetMailingListPath)
                FI = New FileInfo(File)
                If FI.Extension = ".lst" Then
                    NewRow = tblMailings.NewRow
                    NewRow("Created") = FI.LastWriteTime
                    NewRow("MailingList") = FI.FullName
                    ' Drops the extension, so "Customers.lst" shows as "Customers".
                    NewRow("MailingListName") = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
                    tblMailings.Rows.Add(NewRow)
                End If
            Next
            dgMailingLists.DataSource = tblMailings
        Catch ex As Exception

        End Try

        NewRow = tblMailings.NewRow
        NewRow("MailingListName") = "New Mailing List"
        ' "New" is the value SelectMailing returns for this row instead of a file path.
        NewRow("MailingList") = "New"
        tblMailings.Rows.Add(NewRow)

        dgMailingLists.Sort(dgMailingLists.Columns("Created"), ComponentModel.ListSortDirection.Descending)

        dgMailingLists.Columns("MailingListName").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dgMailingLists.Columns("MailingList").Visible = False
        Try
            dgMailingLists.Rows(0).Selected = True
        Catch ex As Exception

        End Try


    End Sub
#End Region

    Private Sub dgMailingLists_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgMailingLists.DoubleClick
        SelectMailing()
    End Sub

    Private Sub dgMailingLists_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgMailingLists.SelectionChanged
        ' OK is enabled only when exactly one row is selected, which matches the check in
        ' SelectMailing.
        btnOK.Enabled = dgMailingLists.SelectedRows.Count = 1
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SelectMailing()
    End Sub

    Private Sub dgMailingLists_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgMailingLists.CellContentClick

    End Sub

    Public Sub SelectMailing()
        If dgMailingLists.SelectedRows.Count = 1 Then
            ' Reads the hidden full-path column. Closing the form then triggers FormClosing, which
            ' hands this value to the main form.
            MailingList = dgMailingLists.SelectedRows(0).Cells("MailingList").Value.ToString
            Me.Close()
        End If
    End Sub

    Private Sub dgMailingLists_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgMailingLists.KeyDown
        If e.KeyCode = Keys.Enter Then SelectMailing()
    End Sub
End Class
