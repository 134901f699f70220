' Loads recipient rows into the dgContacts grid from one of four sources picked by radio buttons:
' an xls sheet or other file, a database table or SQL query, a saved mailing list, or an Outlook
' contacts folder. The shared dReader field carries an opened reader between calls. LoadData or
' LoadSheets opens it and fills lstTable, and LoadRecipients later reads the chosen table through
' it. LoadRecipients adds a ticked Select column and binds the table. The grid's
' DataBindingComplete handler then sizes the columns, guesses the email and name columns and
' enables the buttons that act on recipients. Most load failures are swallowed, leaving the grid
' without data.
Partial Public Class frmMain

    ''' <summary>
    ''' LoadData sets this for databases, LoadSheets for xls files and LoadRecipients for other
    ''' files; LoadRecipients expects it already open for xls and database sources.
    ''' </summary>
    Private dReader As cDataReader

    Public Function LoadOutlookContacts(ByVal EntryID As String) As DataTable
        Dim c
        ' From here a failing statement does not stop the method but resumes at the next one, so a
        ' contact whose property read fails still gets a row with the columns that did succeed.
        On Error Resume Next
        ' Leaving early returns Nothing, so LoadRecipients ends up binding no table.
        If Outlook Is Nothing Then
            MsgBox("Error connecting to Outlook", MsgBoxStyle.Information)
            Exit Function
        End If

        If Err.Number > 0 Then
            MsgBox("Error connecting to Outlook", MsgBoxStyle.Information)
            Exit Function
        End If

        Dim dt As DataTable = GetOutlookContactsTable()

        ProgressBar1.Visible = True

        Dim i As Integer
        Dim x As Single

        For Each c In Outlook.GetNameSpace("MAPI").GetFolderFromID(EntryID).Items

            Dim SCI
            ' Each folder item is wrapped in a SafeContactItem COM object, and every field below
            ' is read through that wrapper rather than from the item itself.
            SCI = CreateObject("Redemption.SafeContactItem")
            SCI.Item = c

            Dim dr As DataRow

            dr = dt.NewRow()

            dr("Birthday") = SCI.Birthday
            dr("BusinessAddress") = SCI.BusinessAddress
            dr("BusinessAddressCity") = SCI.BusinessAddressCity
            dr("BusinessAddressCountry") = SCI.BusinessAddressCountry
            dr("BusinessAddressPostalCode") = SCI.BusinessAddressPostalCode
            dr("BusinessAddressState") = SCI.BusinessAddressState
            dr("BusinessAddressStreet") = SCI.BusinessAddressStreet
            dr("BusinessTelephoneNumber") = SCI.BusinessTelephoneNumber
            dr("CompanyMainTelephoneNumber") = SCI.CompanyMainTelephoneNumber
            dr("CompanyName") = SCI.CompanyName
            dr("Department") = SCI.Department
            dr("Email1Address") = SCI.Email1Address
            dr("Email1DisplayName") = SCI.Email1DisplayName
            dr("Email2Address") = SCI.Email2Address
            dr("Email2DisplayName") = SCI.Email2DisplayName
            dr("FirstName") = SCI.FirstName
            dr("FullName") = SCI.FullName
            dr("Gender") = SCI.Gender
            dr("Hobby") = SCI.Hobby
            dr("Home2TelephoneNumber") = SCI.Home2TelephoneNumber
            dr("HomeAddress") = SCI.HomeAddress
            dr("HomeAddressCity") = SCI.HomeAddressCity
            dr("HomeAddressCountry") = SCI.HomeAddressCountry
            dr("HomeAddressPostalCode") = SCI.HomeAddressPostalCode
            dr("HomeAddressState") = SCI.HomeAddressState
            dr("HomeAddressStreet") = SCI.HomeAddressStreet
            dr("HomeTelephoneNumber") = SCI.HomeTelephoneNumber
            dr("Initials") = SCI.Initials
            dr("JobTitle") = SCI.JobTitle
            dr("LastName") = SCI.LastName
            dr("MailingAddress") = SCI.MailingAddress
            dr("MailingAddressCity") = SCI.MailingAddressCity
            dr("MailingAddressCountry") = SCI.MailingAddressCountry
            dr("MailingAddressPostalCode") = SCI.MailingAddressPostalCode
            dr("MailingAddressPostOfficeBox") = SCI.MailingAddressPostOfficeBox
            dr("MailingAddressState") = SCI.MailingAddressState
            dr("MailingAddressStreet") = SCI.MailingAddressStreet
            dr("MobileTelephoneNumber") = SCI.MobileTelephoneNumber
            dr("Title") = SCI.Title
            dr("WebPage") = SCI.WebPage

            dt.Rows.Add(dr)

            ' Because i counts rows before this one, the bar lags by one item: with Maximum 100
            ' and 4 items it shows 0, 25, 50 and 75, and it is hidden once the loop ends.
            x = ProgressBar1.Maximum * (i / Outlook.GetNameSpace("MAPI").GetFolderFromID(EntryID).items.count)
            ProgressBar1.Value = x

            ' Repainting and pumping messages lets the bar move during a long folder, but it also
            ' lets other UI events run in the middle of the load.
            Refresh()
            Application.DoEvents()


            i += 1
        Next

        ProgressBar1.Visible = False

        Return dt

    End Function


    ''' <summary>
    ''' Shows the controls that fit the chosen source: the file box and Browse for Excel, or the
    ''' table list and its buttons for the other sources. Only the database source has its list
    ''' filled here.
    ''' </summary>
    Public Sub LoadData()
        Dim dr As New cDataReader
        txtDataFile.Visible = radExcel.Checked
        btnBrowse.Visible = radExcel.Checked

        lstTable.Visible = radDatabase.Checked Or radMailing.Checked Or radOutlook.Checked
        btnChange.Visible = radDatabase.Checked Or radMailing.Checked Or radOutlook.Checked
        btnSelTable.Visible = radDatabase.Checked Or radMailing.Checked Or radOutlook.Checked


        If radDatabase.Checked Then
            Try
                ' dReader is replaced only when the database reports at least one table. On an
                ' error or an empty database, the earlier reader and list stay as they were.
                dr.OpenDb()
                If dr.Tables(0).count > 0 Then
                    dReader = dr
                    Dim d As String
                    lstTable.Items.Clear()
                    lstTable.Text = ""
                    For Each d In dReader.Tables(0)
                        lstTable.Items.Add(d)
                    Next
                    lstTable.Sorted = True
                    ' The <SQL SELECT> entry is placed at the top and selected, ahead of the table
                    ' names.
                    lstTable.Items.Insert(0, "<SQL SELECT>")
                    lstTable.SelectedIndex = 0
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Table names an xls sheet or a database table. SQL is used only for the database source, and
    ''' only when Table is empty. The buttons disabled here are turned back on by the
    ''' DataBindingComplete handler.
    ''' </summary>
    Public Sub LoadRecipients(Optional ByVal Table As String = "", Optional ByVal SQL As String = "")
        Dim dt As DataTable

        ' Must run before Columns.Clear; see ScrollContactsBack.
        ScrollContactsBack()
        dgContacts.Columns.Clear()
        cboEmail.Items.Clear()
        cboName.Items.Clear()

        btnSend.Enabled = False
        btnPrev.Enabled = False
        btnMailing.Enabled = False
        lblStatus.Text = "Loading data..."
        Cursor = Cursors.WaitCursor
        Refresh()
        Application.DoEvents()

        If radExcel.Checked Then
            Try


                Select Case GetExtension(txtDataFile.Text)
                    Case "xls"
                        ' An xls file must already be open in dReader through LoadSheets, and
                        ' Table is the sheet picked in lstTable.
                        dt = dReader.GetData(Table).Tables(0)
                    Case Else
                        ' Any other file gets a fresh reader, and the empty name reads the file's
                        ' single table.
                        dReader = New cDataReader
                        dReader.OpenFile(txtDataFile.Text)
                        dt = dReader.GetData("").Tables(0)
                End Select

            Catch ex As Exception
                MsgBox("Could not read the file: " & ex.Message, MsgBoxStyle.Information)
            End Try
        ElseIf radDatabase.Checked Then

            If Table <> "" Then
                Try
                    ' Bracketing the name keeps a table name with spaces as one identifier.
                    dt = dReader.GetData("[" & Table & "]", cDataReader.eQueryType.Table).Tables(0)
                Catch ex As Exception

                End Try
            ElseIf SQL <> "" Then
                Try
                    dt = dReader.GetData(SQL, cDataReader.eQueryType.SQL).Tables(0)
                Catch ex As Exception


                End Try
            End If
        ElseIf radMailing.Checked Then
            Try
                ' A mailing list is XML stored under the list entry's name plus .lst. Its schema
                ' is read first from the file GetSchema names, so the column types are set before
                ' ReadXml loads the rows.
                Dim s As String = lstTable.Text & ".lst"
                dt = New DataTable
                dt.ReadXmlSchema(GetMailingListPath & GetSchema(s))
                dt.ReadXml(GetMailingListPath & s)
            Catch ex As Exception
            End Try
        ElseIf radOutlook.Checked Then
            ' The selected value is used as the EntryID of the Outlook folder.
            Dim s As String = lstTable.SelectedValue.ToString
            If s <> "" Then
                Try
                    dt = LoadOutlookContacts(s)
                Catch ex As Exception

                End Try
            End If
        End If

        ' Every source gets a boolean Select column, ticked on each row, so all rows start
        ' selected. If nothing loaded, dt is Nothing and the Add fails inside the Try.
        Dim dc As New DataColumn("Select", System.Type.GetType("System.Boolean"))


        Try

            dt.Columns.Add(dc)
            For Each dr As DataRow In dt.Rows
                ' Rows marked deleted are skipped because their fields cannot be written.
                If dr.RowState <> DataRowState.Deleted Then dr("Select") = True
            Next
        Catch ex As Exception
        End Try

        dgContacts.DataSource = dt

        Try
            ' The Select column was added last, so it is the last grid column; here it is moved to
            ' show first and sized to its cells.
            dgContacts.Columns.Item(dgContacts.Columns.Count - 1).DisplayIndex = 0
            dgContacts.Columns.Item(dgContacts.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Catch ex As Exception
        End Try

        ' Every column is locked, then only the Select column is unlocked, so users can tick rows
        ' but not edit their data.
        Dim d As DataGridViewColumn
        For Each d In dgContacts.Columns
            d.ReadOnly = True
        Next
        Try
            dgContacts.Columns.Item(dgContacts.Columns.Count - 1).ReadOnly = False
        Catch ex As Exception
        End Try

        lblStatus.Text = "Ready"
        Cursor = Cursors.Default
        Refresh()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A grid scrolled sideways keeps its scrolled first column through Columns.Clear on Mono and
    ''' then fails painting, so a cell of the first shown column is made current, scrolling back.
    ''' The filter is lifted first, so that a row is there to be made current.
    ''' </summary>
    Private Sub ScrollContactsBack()
        If Contacts IsNot Nothing Then Contacts.DefaultView.RowFilter = ""
        ' The RowCount check guarantees Rows(0) exists. The target column is the one shown
        ' leftmost, found by DisplayIndex rather than by its position in Columns.
        If dgContacts.RowCount > 0 Then dgContacts.CurrentCell = dgContacts.Rows(0).Cells(dgContacts.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DisplayIndex = 0).Index)
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        LoadFile()
    End Sub

    ''' <summary>
    ''' An xls choice lists its sheets and loads the first one, while any other file is loaded
    ''' directly as a single table.
    ''' </summary>
    Public Sub LoadFile()
        Dim d As New OpenFileDialog
        Dim ext As String
        d.FileName = ""
        d.Filter = "Excel Spreadsheets / CSV Files | *.csv;*.xls"

        If d.ShowDialog = DialogResult.OK Then
            ' The handler is detached while the path is set so TextChanged does not also call
            ' LoadSheets, which would load an xls file twice.
            RemoveHandler txtDataFile.TextChanged, AddressOf txtDataFile_TextChanged
            txtDataFile.Text = d.FileName
            AddHandler txtDataFile.TextChanged, AddressOf txtDataFile_TextChanged
            ext = GetExtension(txtDataFile.Text)
            Select Case ext
                Case "xls"
                    LoadSheets()
                Case Else
                    LoadRecipients()
            End Select
        End If

    End Sub

    ''' <summary>
    ''' A typed or pasted path triggers a load only for an existing xls file; other files load only
    ''' through Browse.
    ''' </summary>
    Private Sub txtDataFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDataFile.TextChanged
        If IO.File.Exists(txtDataFile.Text) Then
            Select Case GetExtension(txtDataFile.Text)
                Case "xls"
                    LoadSheets()
            End Select
        End If

    End Sub

    Public Sub LoadSheets()
        Dim d As String
        dReader = New cDataReader
        dReader.OpenFile(txtDataFile.Text)
        lstTable.Visible = True
        btnChange.Visible = True
        btnSelTable.Visible = True
        lstTable.Items.Clear()
        lstTable.Text = ""
        ' The reader's item 0 is enumerated for the sheet names shown in lstTable.
        For Each d In dReader(0)
            lstTable.Items.Add(d)
        Next
        lstTable.Sorted = True
        Try
            ' With no sheets, setting SelectedIndex to 0 throws and is caught, so no data is
            ' loaded.
            lstTable.SelectedIndex = 0
            LoadRecipients(lstTable.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        PrintNow()
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        ' The settings dialog gets this form and the Outlook object, and it is shown modally.
        Dim d As New frmSettings(Me)
        d.Outlook = Outlook
        d.ShowDialog()
    End Sub

    Private Sub dgContacts_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles dgContacts.DataBindingComplete
        Dim d As DataGridViewColumn

        ' Both guessed fields are reset on every binding, so a new source never keeps the previous
        ' source's columns.
        EmailField = ""
        NameField = ""

        Try
            ' Sizing to cells first measures the natural width. If the columns total 600 and the
            ' grid is 800 wide, Fill stretches them to the edge; otherwise cell sizing stays and
            ' the grid scrolls sideways.
            dgContacts.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

            dgContacts.Refresh()
            If GetColWidth() < dgContacts.Width Then
                dgContacts.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            Else
                dgContacts.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            End If

        Catch ex As Exception
        End Try

        cboEmail.Items.Clear()
        cboName.Items.Clear()

        Try
            For Each d In dgContacts.Columns
                ' The email test comes first, so a column such as Email1DisplayName counts as
                ' email, not name. Later matches overwrite earlier ones, so the last matching
                ' column in Columns order wins. Every column is still offered in both boxes.
                Select Case True
                    Case d.Name.ToLower.IndexOf("email") > -1, d.Name.ToLower.IndexOf("e-mail") > -1
                        EmailField = d.Name
                    Case d.Name.ToLower.IndexOf("name") > -1
                        NameField = d.Name
                End Select
                cboEmail.Items.Add(d.Name)
                cboName.Items.Add(d.Name)
            Next
        Catch ex As Exception
        End Try

        cboEmail.Text = EmailField
        cboName.Text = NameField
        InsertDynamic.Enabled = dgContacts.RowCount > 0
        InsertDynamic2.Enabled = dgContacts.RowCount > 0
        btnMailing.Enabled = dgContacts.RowCount > 0
        ' Preview and Send are enabled only when an email column was guessed and there are rows;
        ' otherwise they stay disabled.
        If EmailField <> "" Then
            EnableSend()
        End If

    End Sub

    Public Sub EnableSend()
        btnPrev.Enabled = dgContacts.RowCount > 0
        btnSend.Enabled = dgContacts.RowCount > 0
    End Sub

    ''' <summary>
    ''' Sums the widths of every column, hidden ones included, and returns the Long total through an
    ''' Object result.
    ''' </summary>
    Public Function GetColWidth()
        Dim d As DataGridViewColumn
        Dim TotWidth As Long
        For Each d In dgContacts.Columns
            TotWidth += d.Width
        Next
        Return TotWidth
    End Function


    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        Try
            ' Any error from building the emails is shown in a message box instead of propagating
            ' out of the click handler.
            CreateEmails(True)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub
End Class
