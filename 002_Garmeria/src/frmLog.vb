''' <summary>
''' Lists the .log files in the log folder, newest first, and shows the selected log's XML as rows
''' with a success or fail icon. Each change of log selection reloads the Contacts DataSet, which
''' AddToBlocked later scans to add failed addresses to the list held by frmBlocked. ActiveLogFile
''' reads the full path from the hidden Log column and is used both for loading and for naming the
''' CSV export. Clicking the Prev column or double-clicking a row opens that row's hidden Body in a
''' preview dialog.
''' </summary>
Public Class frmLog

    Dim Contacts As DataSet

    Private Sub frmLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtLog As DataTable

        dtLog = New DataTable("Logs")
        ' Created is typed as DateTime so the descending sort orders by time, not by text.
        dtLog.Columns.Add("Created", Type.GetType("System.DateTime"))
        dtLog.Columns.Add("Log")
        dtLog.Columns.Add("LogName")

        Try
            For Each file As String In System.IO.Directory.GetFiles(GetLogPath)
                Dim fil As New System.IO.FileInfo(file)
                If fil.Extension = ".log" Then
                    Dim logrow As DataRow = dtLog.NewRow
                    logrow("Created") = fil.LastWriteTime
                    logrow("Log") = fil.FullName
                    logrow("LogName") = fil.Name
                    dtLog.Rows.Add(logrow)
                End If
            Next
            dgLogs.DataSource = dtLog
        Catch ex As Exception

        End Try
        Try
            dgLogs.Sort(dgLogs.Columns("Created"), System.ComponentModel.ListSortDirection.Descending)
            dgLogs.Columns("LogName").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            ' Log holds the full path for ActiveLogFile, so it stays in the grid but hidden, while
            ' LogName takes the width.
            dgLogs.Columns("Log").Visible = False
        Catch ex As Exception

        End Try
        Try
            ' Selects the first result row; with no rows the exception is swallowed.
            dgResults.Rows(0).Selected = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmLog_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        dgLogs.Width = Me.ClientSize.Width
        dgResults.Width = Me.ClientSize.Width
        ' dgResults stretches from its own top down to the bottom of the client area.
        dgResults.Height = Me.ClientSize.Height - dgResults.Top
    End Sub

    Private Sub dgLogs_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgLogs.SelectionChanged


        ' A fresh DataSet per selection means Contacts only ever holds the currently selected log,
        ' and clearing the grid first stops the previous log's rows from staying visible if
        ' reading fails.
        Contacts = New DataSet
        dgResults.DataSource = Nothing
        Try
            Contacts.ReadXml(Me.ActiveLogFile)
            dgResults.DataSource = Contacts.Tables(0)
            ' Body stays in the table because ShowPreview reads it, and Prev is moved to the last
            ' position.
            dgResults.Columns("Body").Visible = False

            dgResults.Columns("Prev").DisplayIndex = dgResults.Columns.Count - 1
            Me.SetColumns()
        Catch ex As Exception

        End Try

        For Each dr As DataGridViewRow In dgResults.Rows
            ' Any Result containing "success" in any case, such as "Success", gets the success
            ' icon; every other value gets the fail icon.
            If dr.Cells("Result").Value.ToString.ToLower.IndexOf("success") > -1 Then
                dr.Cells("Image").Value = ImageList1.Images("success")
            Else
                dr.Cells("Image").Value = ImageList1.Images("fail")
            End If

        Next
        ' Export is only possible when exactly one log is selected.
        btnExport.Enabled = dgLogs.SelectedRows.Count = 1

    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim Results As DataTable
        Try
            Results = dgResults.DataSource
        Catch ex As Exception
            MsgBox("Could not export the log file", MsgBoxStyle.Information)
            Exit Sub
        End Try

        Dim file As String
        Dim ds As New DataSet
        file = System.IO.Path.GetTempPath & GetFileNoExt(Me.ActiveLogFile) & ".csv"
        If Results Is Nothing Then MsgBox("Could not export the log file", MsgBoxStyle.Information) : Exit Sub
        ' A copy is added because a DataTable can belong to just one DataSet, and the original
        ' stays bound to the grid.
        ds.Tables.Add(Results.Copy)
        ConvertToCSV(ds, file)
        Shell("Explorer " & file, AppWinStyle.MaximizedFocus)
    End Sub

    Public Function ActiveLogFile() As String
        Try
            ' With no selected row the exception is swallowed and the function returns Nothing.
            Return dgLogs.SelectedRows(0).Cells("Log").Value
        Catch ex As Exception
        End Try
    End Function

    Private Sub dgResults_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgResults.CellClick
        If dgResults.Columns(e.ColumnIndex).Name = "Prev" Then
            ShowPreview(e.RowIndex)
        End If
    End Sub

    Public Sub ShowPreview(ByVal Row As Integer)
        ' Clicking a header gives a row index of -1, which opens no preview.
        If Row < 0 Then Exit Sub
        Dim frmPrev As New frmPreview(dgResults.Rows(Row).Cells("Body").Value)
        frmPrev.ShowDialog()
    End Sub

    Private Sub dgResults_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgResults.CellDoubleClick
        ShowPreview(e.RowIndex)
    End Sub

    ''' <summary>
    ''' Columns are first sized to their content and the visible widths summed; for example, 150 +
    ''' 200 + 100 = 450 on a 600-wide grid switches to Fill so columns stretch, while Subject, Image
    ''' and Prev keep content width.
    ''' </summary>
    Public Sub SetColumns()
        dgResults.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        Dim wid As Integer
        For Each Column As DataGridViewColumn In dgResults.Columns
            If Column.Visible Then wid = wid + Column.Width
        Next
        If wid < dgResults.Width Then
            dgResults.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            dgResults.Columns("Subject").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

        End If
        dgResults.Columns("Image").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        dgResults.Columns("Prev").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    End Sub

    Private Sub btnFailed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFailed.Click
        Try
            MsgBox(AddToBlocked() & " emails added to blocked list", MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox("Nothing added", MsgBoxStyle.Information)
        End Try
    End Sub

    Public Function AddToBlocked() As Integer
        Dim frmBlocked As New frmBlocked
        Dim BlockedData As New DataSet
        Dim email As String
        Dim added As Integer
        ' Before any log is loaded Contacts is Nothing, so this throws and btnFailed_Click shows
        ' "Nothing added".
        If Contacts.Tables(0).Rows.Count < 1 Then
            Return 0
        End If
        ' The stored list is loaded first so EmailExists can skip addresses already blocked.
        frmBlocked.LoadData()
        ' BlockedData is not used further; before the first blocked address there is no file, and
        ' reading it unguarded threw, so nothing was added.
        If IO.File.Exists(GetBlockedFile) Then BlockedData.ReadXml(GetBlockedFile)

        For Each row As DataRow In Contacts.Tables(0).Rows
            ' Only an exact, case-sensitive "Fail" counts here, so a row with the fail icon but
            ' another Result text is not added.
            If row("Result").ToString = "Fail" Then
                email = row("Email").ToString
                If Not frmBlocked.EmailExists(email) Then
                    added = added + frmBlocked.AddEmail(email)
                End If
            End If
        Next
        ' The hidden form is only used for its data, so it is saved, then closed and disposed
        ' without being shown.
        frmBlocked.SaveFile()
        Try
            frmBlocked.Close()
            frmBlocked.Dispose()
        Catch ex As Exception

        End Try
        Return added
    End Function

End Class
