' Handles the main form's commands: starting, pausing and stopping a send run, choosing the name
' and email columns, inserting dynamic fields, preparing message HTML by embedding or uploading
' its images, importing templates from HTML or Word files, filtering the contacts grid, saving
' contacts as mailing lists, and polling bounce-backs through Outlook. Send and Pause share the
' thread Th and the flag iStartStop, so Stop must also clear a pause. EmbedImages, UploadImages
' and GetImagePath each reset T and Timer1, then wait for HTMLDOM to finish parsing. The Contacts
' table feeds both the grid filter and mailing-list creation, and BusyBounce gates the bounce
' timer.
Partial Public Class frmMain

    ''' <summary>
    ''' Pairs a display file name with the file's location on disk.
    ''' </summary>
    Public Structure Attachment
        Public FileName As String
        Public Path As String
    End Structure

    ''' <summary>
    ''' Describes one inline image: the temp file that holds it and the id used in the cid:
    ''' reference that replaces its src.
    ''' </summary>
    Public Structure EmbeddedImage
        Public Path As String
        Public ContentId As String
    End Structure

    Public Delegate Sub NameChangedEventHandler()

    ''' <summary>
    ''' Set by each completed navigation of the Web browser control.
    ''' </summary>
    Private bNavigated As Boolean
    ''' <summary>
    ''' The field chooser that InsertDynamicField opened last; it is replaced on each call after
    ''' CloseFields runs.
    ''' </summary>
    Private frmFields As frmFieldChooser

    ''' <summary>
    ''' Thread that Pause suspends and resumes and that Stop resumes so it can finish.
    ''' </summary>
    Private Th As System.Threading.Thread

    ''' <summary>
    ''' Pause state: 0 means running (the button shows Pause) and 1 means suspended (the button
    ''' shows Resume).
    ''' </summary>
    Private iStartStop As Integer
    ''' <summary>
    ''' While True, tBounce_Tick skips its poll; it is set when the bounce-back dialog opens.
    ''' </summary>
    Public BusyBounce As Boolean

    ''' <summary>
    ''' Shared by the three HTML-parsing waits: each resets it to 0 and gives up once it exceeds 10,
    ''' with Timer1 ticking every 1000 ms.
    ''' </summary>
    Dim T As Single

#Region " Send "
    ''' <summary>
    ''' The button's caption is the mode: "Send" starts a run and becomes "Stop", and any other
    ''' caption stops the current run.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        If btnSend.Text = "Send" Then
            btnSend.Text = "Stop"
            btnPause.Enabled = True
            Try
                ' False marks a real send; btnPreview_Click passes True for a preview.
                CreateEmails(False)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information)
            End Try
        Else
            ' Sets the finish request before the thread is woken, so it sees the request once it
            ' runs.
            SendMail.StartStop = cCreateEmails.eStartStop.Finish
            ' A paused run is resumed through btnPause, which also resets it: left in its Resume
            ' state, the next run's first Pause called Resume on a running thread, which throws.
            If iStartStop = 1 Then btnPause_Click(btnPause, e)
            ' Exceptions are swallowed, so resuming a thread that was not suspended has no effect
            ' here.
            Try
                Th.Resume()
            Catch ex As Exception

            End Try
            btnPause.Enabled = False
        End If
    End Sub
#End Region

#Region " Fields "
    ''' <summary>
    ''' Both events copy the text, so a typed column name and a picked one are treated alike.
    ''' </summary>
    Private Sub cboName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboName.SelectedIndexChanged
        Me.NameField = cboName.Text
    End Sub

    Private Sub cboName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboName.TextChanged
        Me.NameField = cboName.Text
    End Sub

    ''' <summary>
    ''' Send and preview are enabled only while an email column is chosen; TextChanged updates the
    ''' field but not the buttons.
    ''' </summary>
    Private Sub cboEmail_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEmail.SelectedIndexChanged
        Me.EmailField = cboEmail.Text

        If cboEmail.Text <> "" Then
            btnSend.Enabled = True
            btnPrev.Enabled = True
        Else
            btnSend.Enabled = False
            btnPrev.Enabled = False
        End If
    End Sub

    Private Sub cboEmail_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEmail.TextChanged
        Me.EmailField = cboEmail.Text
    End Sub
#End Region

#Region " Dynamic Fields "
    Private Sub InsertDynamicFieldToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertDynamic2.Click
        Me.InsertDynamicField()

    End Sub

    ''' <summary>
    ''' Lists every contact grid column except the checkbox column "Select", plus "Fname", and shows
    ''' the chooser as a top-level window at the mouse position.
    ''' </summary>
    Public Sub InsertDynamicField()
        CloseFields()
        Me.frmFields = New frmFieldChooser(Me)
        Me.frmFields.TopLevel = True

        For Each Col As DataGridViewColumn In dgContacts.Columns
            If Col.Name <> "Select" Then
                Me.frmFields.lstFields.Items.Add(Col.Name)
            End If
        Next
        frmFields.lstFields.Items.Add("Fname")

        ' The window is positioned after Show, so it appears at the cursor's screen coordinates.
        Me.frmFields.Show()
        Me.frmFields.Left = Cursor.Position.X
        Me.frmFields.Top = Cursor.Position.Y
    End Sub

    Private Sub InsertDynamic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertDynamic.Click
        Me.InsertDynamicField()
    End Sub
#End Region

#Region " Images "
    ''' <summary>
    ''' Rewrites each img src to "cid:" plus an id taken from the image's temp path, and records
    ''' every image in Me.Images so the send code can attach it. Returns the body's inner HTML, or
    ''' Nothing if parsing does not complete within the wait.
    ''' </summary>
    Function EmbedImages(ByVal HTML As String) As String
        Dim Web As New HTMLDOM(HTML)
        Dim Path As String

        T = 0
        Timer1 = New Timer()
        Timer1.Interval = 1000
        Timer1.Enabled = True

        ' DoEvents keeps the form responsive while HTMLDOM loads the markup; the loop ends on
        ' Complete or on timeout.
        Do Until Web.DocStatus = HTMLDOM.eDocStatus.Complete
            Application.DoEvents()
            If T > 10 Then
                MsgBox("Unable to embed images", MsgBoxStyle.Information)
                Timer1.Enabled = False
                Exit Function
            End If
        Loop

        Timer1.Enabled = False

        Dim ImgEmbed As EmbeddedImage

        ' The collection is rebuilt on each call, so it holds only the images of the HTML just
        ' processed.
        Me.Images = New Collection 'Clear Images inc collection

        With Web.Document.body
            For Each img As mshtml.HTMLImg In .GetElementsByTagName("img")
                ' Images are expected under the temp folder's "images" subfolder, named by GetFile
                ' of the src. Two img tags whose src gives the same GetFile result get the same
                ' path and ContentId.
                Path = System.IO.Path.GetTempPath & "images\" & GetFile(img.getAttribute("src"))

                ImgEmbed = New EmbeddedImage
                ImgEmbed.Path = Path
                ImgEmbed.ContentId = GetFileNoExt(Path)

                Me.Images.Add(ImgEmbed)

                Dim Src As String
                Src = "cid:" & ImgEmbed.ContentId
                img.setAttribute("src", Src)
            Next
        End With
        Return Web.docBodyInnerHtml
    End Function

    ''' <summary>
    ''' Gives every img a copy under a fresh name from GetUniqueImgName, uploads that copy with
    ''' FileUploadSvc, and points src at the uploaded location. Fresh names keep the uploads from
    ''' overwriting each other on the server.
    ''' </summary>
    Function UploadImages(ByVal HTML As String) As String
        Dim U As New FileUploadSvc.FileUpload

        Dim Web As New HTMLDOM(HTML)
        Dim Path As String

        T = 0
        Timer1 = New Timer()
        Timer1.Interval = 1000
        Timer1.Enabled = True

        Do Until Web.DocStatus = HTMLDOM.eDocStatus.Complete
            Application.DoEvents()
            If T > 10 Then
                MsgBox("Unable to embed imags", MsgBoxStyle.Information)
                Timer1.Enabled = False
                Exit Function
            End If
        Loop

        Timer1.Enabled = False

        With Web.Document
            For Each img As mshtml.HTMLImg In .getElementsByTagName("img")
                Path = System.IO.Path.GetTempPath & "images\" & GetFile(img.getAttribute("src"))

                Dim NewLink As String
                Dim NewPath As String = System.IO.Path.GetTempPath & "images\" & GetUniqueImgName()

                Try
                    ' If the copy fails, the exception is ignored and the upload still reads
                    ' NewPath.
                    System.IO.File.Copy(Path, NewPath)

                Catch ex As Exception
                End Try

                ' Each image is sent in one synchronous call inside the loop, so the form waits on
                ' every upload in turn.
                U.UploadFile(IO.File.ReadAllBytes(NewPath), GetFile(NewPath), "upload")

                ' No separator is added before "upload/", so UploadURL must already end with one.
                NewLink = My.Settings.UploadURL.Trim & "upload/" & GetFile(NewPath)
                ' Collapses doubled backslashes that can come from the setting or the file name.
                NewLink = NewLink.Replace("\\", "\")

                Dim Src As String
                Src = NewLink
                img.setAttribute("src", Src)
            Next
        End With
        Return Web.docBodyInnerHtml
    End Function
#End Region

#Region " Preview "

    Private Sub Web_Navigated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles Web.Navigated
        bNavigated = True
    End Sub

    ''' <summary>
    ''' Sets the Send button to "Stop" before building the preview, so a click on it during the
    ''' preview takes the stop path in btnSend_Click.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        btnSend.Text = "Stop"
        Me.CreateEmails(True)
    End Sub

    ''' <summary>
    ''' "&lt;SQL SELECT&gt;" opens a query dialog; any other non-empty choice loads that table by
    ''' name.
    ''' </summary>
    Private Sub btnSelTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelTable.Click
        If lstTable.Text <> "" Then
            If lstTable.Text = "<SQL SELECT>" Then
                Dim frm As New frmSQL(Me)

                ' Cleared first so that a dialog closed without a query leaves it empty and
                ' nothing is loaded.
                Me.SQL = ""
                frm.ShowDialog()
                If Me.SQL <> "" Then LoadRecipients(, Me.SQL)
            Else
                LoadRecipients(lstTable.Text)
            End If
        End If
    End Sub
#End Region

#Region " Logs & Activation "
    Private Sub LogsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogsToolStripMenuItem.Click
        Dim f As New frmLog
        f.WindowState = FormWindowState.Maximized
        f.ShowDialog()
    End Sub

    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        ' The radio choice decides the source: an Excel file through LoadFile, otherwise LoadData.
        If radExcel.Checked Then
            LoadFile()
        Else
            LoadData()
        End If
    End Sub

    Private Sub ActivateProductToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActivateProductToolStripMenuItem.Click
        Dim f As New frmRegister(Me)
        f.ShowDialog()
    End Sub
#End Region

#Region " Blocked Emails "
    Private Sub BlockedEmailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlockedEmailsToolStripMenuItem.Click
        Dim f As New frmBlocked
        f.ShowDialog()
    End Sub
#End Region

#Region " Mailing Lists "

    ''' <summary>
    ''' Builds a mailing list file from the contacts now shown (filtered rows when a filter is
    ''' typed), keeping only rows with a valid, non-blank email, then creates a new list, merges
    ''' into an existing one, or overwrites it after confirmation.
    ''' </summary>
    Private Sub btnMailing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMailing.Click
        If cboEmail.Text.Trim = "" Then
            MsgBox("Please select the email field", MsgBoxStyle.Information)
            cboEmail.Focus()
            Exit Sub
        End If

        Dim frm As New frmSelectMailing(Me)
        frm.ShowDialog()

        ' Read after the dialog closes. Nothing ends the command; "new" (any case) asks for a
        ' name; any other value is an existing list to update.
        Dim MailingList As String = Me.SelectMailingList
        Dim bUpdate As Boolean

        If MailingList = Nothing Then Exit Sub

        If MailingList.ToLower = "new" Then
            MailingList = InputBox("New Mailing List", "New Mailing List")
        Else
            bUpdate = True
        End If

        ' An empty name, for example from a cancelled InputBox, skips everything and only resets
        ' the status.
        If MailingList <> "" Then
            lblStatus.Text = "Creating Mailing List"
            Me.Refresh()
            Application.DoEvents()

            Dim dt As DataTable

            If txtFilter.Text.Trim <> "" Then
                ' Both branches give a separate table, so the removals below do not touch Contacts
                ' or the grid.
                dt = Contacts.DefaultView.ToTable
            Else
                dt = Contacts.Copy
            End If

            Dim i As Integer
            Dim iLoop As Integer
            ' iLoop only counts passes; i is the real row index. After a removal, i is decremented
            ' and then incremented, so it stays on the same index, which now holds the next row.
            ' For example, rows A, B and C with B invalid check A at 0, B at 1 and C again at 1.
            For iLoop = 0 To dt.Rows.Count - 1
                Dim Row As DataRow = dt.Rows.Item(i)

                If Row.RowState = DataRowState.Deleted Then
                Else
                    ' A row is dropped if its email fails IsValidEmail or is blank after trimming.
                    If Not IsValidEmail(Row(Me.EmailField).ToString) Or Row(Me.EmailField).ToString.Trim = "" Then
                        Try
                            dt.Rows.Remove(Row)
                            Try
                                i = i - 1
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                    End If
                End If
                i = i + 1
            Next

            Dim rows As Integer

            Try
                ' The count reported to the user is taken after invalid rows have been removed.
                rows = dt.Rows.Count
            Catch ex As Exception
                rows = 0
            End Try

            If MailingExists(MailingList) = False Then
                'Mailing doesn't exist add
                If AddMailing(dt, GetMailingListPath() & MailingList & ".lst") Then
                    MsgBox(rows & " contacts added", MsgBoxStyle.Information)
                End If

            Else
                If bUpdate Then
                    'Mailing has been specified to update
                    Dim iAdded As Integer = CombineMailing(MailingList, dt, Me.EmailField)
                    ' CombineMailing's return of 0 is read as a column mismatch, and the command
                    ' stops without reloading.
                    If iAdded = 0 Then
                        MsgBox("The columns of the current contact list do not match with those of the mailing list.", MsgBoxStyle.Information)
                        lblStatus.Text = "Ready"
                        Exit Sub
                    End If
                    MsgBox(iAdded & " contacts added", MsgBoxStyle.Information)
                Else
                    If MsgBox("Mailing List already exists, overwrite?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        'Mailing Exists see if user wants to overwrite
                        If AddMailing(dt, GetMailingListPath() & MailingList & ".lst") Then
                            MsgBox(rows & " contacts added", MsgBoxStyle.Information)
                        End If
                    End If
                End If
            End If

            If radMailing.Checked Then 'If we have added a mailing list whilst looking at the current screen reload
                LoadMailings()
            End If
        End If
        lblStatus.Text = "Ready"
    End Sub

    Private Sub MailingListsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailingListsToolStripMenuItem.Click
        Dim f As New frmMailing
        f.ShowDialog()
    End Sub
#End Region

#Region " Bounce Backs "
    Private Sub BounceBacksToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BounceBacksToolStripMenuItem.Click
        Dim bouncer As frmBounceBacks

        ' Outlook is created by late binding on first use; if creation fails, Outlook stays
        ' Nothing and the dialog receives that.
        If Me.Outlook Is Nothing Then
            Try
                Me.Outlook = CreateObject("Outlook.Application")
            Catch ex As Exception

            End Try
        End If

        bouncer = New frmBounceBacks(Me)
        bouncer.StartPosition = FormStartPosition.CenterScreen
        bouncer.Outlook = Me.Outlook
        ' Pauses the background bounce polling in tBounce_Tick; nothing in this method sets it
        ' back to False.
        BusyBounce = True
        bouncer.ShowDialog()

    End Sub

    ''' <summary>
    ''' Each tick reads bounces from Outlook with a new cBounces and then, as the settings allow,
    ''' blocks the bounced addresses and updates subscriptions. Each step has its own handler, so a
    ''' failure in one still lets the other run.
    ''' </summary>
    Private Sub tBounce_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tBounce.Tick
        If Me.BusyBounce Then Exit Sub

        If Me.Outlook Is Nothing Then
            Try
                Me.Outlook = CreateObject("Outlook.Application")
            Catch ex As Exception

            End Try
        End If

        Dim Bounces As New cBounces
        Bounces.Outlook = Me.Outlook
        Bounces.RetrieveBounces()

        If My.Settings.AutoAddBounceToBlocked Then
            Try
                Bounces.AddBouncesToBlocked()
            Catch ex As Exception

            End Try
        End If

        If My.Settings.AutoManageSubs Then
            Try
                Bounces.ProcessSubscriptions()
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region

#Region " Pause "
    ''' <summary>
    ''' Toggles between suspended and running, and the button text and icon follow iStartStop.
    ''' Refresh and DoEvents repaint the button at once.
    ''' </summary>
    Private Sub btnPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPause.Click
        If iStartStop = 0 Then
            Th.Suspend()
            iStartStop = 1
            btnPause.Text = "Resume"
            btnPause.Image = My.Resources.play
        Else
            Th.Resume()
            iStartStop = 0
            btnPause.Text = "Pause"
            btnPause.Image = My.Resources.pause2
        End If
        Me.Refresh()
        Application.DoEvents()
    End Sub
#End Region

#Region " Filter "

    Private Sub txtFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilter.TextChanged
        ' Restarting the timer on every keystroke means the filter is applied only once typing
        ' pauses for a full interval.
        FilterTimer.Enabled = False
        FilterTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Builds a DataView RowFilter that matches the text in any string column, or clears the filter
    ''' when the box is empty. The timer then turns itself off, so it runs once per restart.
    ''' </summary>
    Private Sub FilterTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterTimer.Tick
        Dim filter As String
        If txtFilter.Text <> "" And Contacts IsNot Nothing Then
            ' Only string columns are searched. Quotes are doubled for the DataView expression.
            ' For example, text o'b with "begins with" selected and columns Name and Email gives
            ' "[Name] LIKE 'o''b%' OR [Email] LIKE 'o''b%' " once the trailing OR is cut.
            For Each Col As Data.DataColumn In Contacts.Columns
                ' Type identity check, so only columns typed exactly as String are included.
                If Col.DataType Is System.Type.GetType("System.String") Then
                    If radBegin.Checked Then
                        filter = filter & "[" & Col.ColumnName & "] LIKE '" & txtFilter.Text.Replace("'", "''") & "%' OR "
                    Else
                        filter = filter & "[" & Col.ColumnName & "] LIKE '%" & txtFilter.Text.Replace("'", "''") & "%' OR "
                    End If
                End If
            Next
            ' Cuts from the last "OR " to the end, removing the final connector.
            filter = filter.Substring(0, filter.LastIndexOf("OR "))
        Else
            filter = ""
        End If

        ' An invalid expression or a missing table is ignored, and the previous filter stays in
        ' place.
        Try
            Contacts.DefaultView.RowFilter = filter
        Catch ex As Exception

        End Try

        FilterTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Changing the match mode starts the timer, so the current text is filtered again with the new
    ''' mode.
    ''' </summary>
    Private Sub radContains_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radContains.CheckedChanged, radBegin.CheckedChanged
        FilterTimer.Enabled = True
    End Sub

#End Region

#Region " Import "
    ''' <summary>
    ''' Imports a template into RichTextBox1: HTML files are converted to RTF using the folder that
    ''' holds their images, and .doc files are converted to a temp .rtf by Word and then loaded.
    ''' Unsaved work must be saved first, and the command stops if that save does not succeed.
    ''' </summary>
    Private Sub ImportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportToolStripMenuItem.Click
        Dim objOpenFileDialog As New OpenFileDialog()

        If Me.IsDirty = True Then
            ' SaveDoc returning False, for example when the user cancels, ends the import and
            ' restores the status and cursor.
            If SaveDoc(True) = False Then
                lblStatus.Text = "Ready"
                Me.Cursor = Cursors.Default
                Application.DoEvents()
                Exit Sub
            End If
        End If

        lblStatus.Text = "Importing template..."
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        objOpenFileDialog.Filter = "HTML | *.htm;*.html|Word Documents | *.doc"

        If objOpenFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim objFileInfo As New System.IO.FileInfo(objOpenFileDialog.FileName)

            Dim HTML, RealPath, rtf As String

            Select Case objFileInfo.Extension.Trim.ToLower
                Case ".htm", ".html"
                    Try
                        ' read the file to a string
                        HTML = IO.File.ReadAllText(objOpenFileDialog.FileName)
                        ' The image folder is found before conversion so that ConvertToRTF can
                        ' resolve the HTML's relative image paths.
                        RealPath = GetImagePath(HTML, GetPath(objOpenFileDialog.FileName))
                        rtf = ConvertToRTF(HTML, RealPath)


                    Catch ex As Exception
                        MsgBox("Error importing file: " & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Information)
                        lblStatus.Text = "Ready"
                        Me.Cursor = Cursors.Default
                        Application.DoEvents()
                        Exit Sub
                    End Try


                    Me.RichTextBox1.Rtf = rtf

                ' Uses Word through late binding: it opens the file without a conversion prompt
                ' and read-only, then saves a copy under the temp folder.
                Case ".doc"
                    Dim _Path As String
                    Dim ApplicationObj As Object

                    Try
                        ApplicationObj = CreateObject("Word.Application")
                        ApplicationObj.Documents.Open(objOpenFileDialog.FileName, False, True)
                        ' The name is the part of GetFile's result before its last dot, plus
                        ' ".rtf", so GetFile giving "report.v2.doc" yields "report.v2.rtf".
                        _Path = IO.Path.GetTempPath & GetFile(objOpenFileDialog.FileName).Substring(0, GetFile(objOpenFileDialog.FileName).LastIndexOf(".")) & ".rtf"
                        ApplicationObj.ActiveDocument.SaveAs(_Path, 6)
                    Catch ex As Exception
                        MsgBox("Error importing file: " & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Information)
                        lblStatus.Text = "Ready"
                        Me.Cursor = Cursors.Default
                        Application.DoEvents()
                        Exit Sub
                    End Try

                    Try
                        ' Word is closed without saving; failures here are ignored because the RTF
                        ' copy already exists.
                        ApplicationObj.Quit(False)
                    Catch ex As Exception
                    End Try

                    Try
                        ApplicationObj = Nothing
                    Catch ex As Exception
                    End Try

                    ' wait 3 seconds
                    Dim wait As New cTimer

                    ' DoEvents keeps the form responsive while cTimer counts up to 3.
                    Do Until wait.iElapsed >= 3
                        Application.DoEvents()
                    Loop

                    ' load the RTF in the RichTextBox control
                    Try
                        Me.RichTextBox1.LoadFile(_Path, RichTextBoxStreamType.RichText)
                    Catch ex As Exception
                        MsgBox("Error importing file: " & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Information)
                    End Try
            End Select
        End If
        lblStatus.Text = "Ready"
        Me.Cursor = Cursors.Default
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Finds the folder holding the HTML's images. It tries the directory of each parsed img src
    ''' first, then scans the raw text for src values and joins each directory to TempPath. It
    ''' returns the first existing folder, or Nothing on timeout or when none exists.
    ''' </summary>
    Function GetImagePath(ByVal HTML As String, ByVal TempPath As String) As String
        Dim web As New HTMLDOM(HTML)
        Dim sPath As String

        T = 0
        Timer1 = New Timer()
        Timer1.Interval = 1000
        Timer1.Enabled = True

        Do Until web.DocStatus = HTMLDOM.eDocStatus.Complete
            Application.DoEvents()
            If T > 10 Then
                Timer1.Enabled = False
                Exit Function
            End If
        Loop

        Timer1.Enabled = False

        With web.Document
            ' Absolute src paths that exist on disk are returned as they are, without TempPath.
            For Each img As mshtml.HTMLImg In .getElementsByTagName("img")
                Dim Path As String
                Path = img.getAttribute("src")
                sPath = GetPath(Path)
                If IO.Directory.Exists(sPath) Then
                    Return sPath
                End If
            Next
        End With

        Dim S1 As String
        S1 = HTML
        ' Each pass drops everything up to and including the found "src", so the loop ends once no
        ' "src" text remains; any "src" in the text matches, not only attributes.
        Do While HTML.IndexOf("src") <> -1
            S1 = HTML

            Dim i As Integer
            i = S1.IndexOf("src")
            S1 = S1.Substring(i + 3, S1.Length - (i + 3))
            HTML = S1

            ' Takes the text between the next two double quotes, so only double-quoted values are
            ' read. For example, src="img/a.png" gives img/a.png.
            i = S1.IndexOf(Chr(34))
            S1 = S1.Substring(i + 1, S1.Length - (i + 1))
            S1 = S1.Substring(0, S1.IndexOf(Chr(34)))

            ' Joins with "/" and then collapses "//", so a GetPath result that starts with "/"
            ' does not double the separator.
            sPath = TempPath & "/" & GetPath(S1)
            sPath = sPath.Replace("//", "/")
            If IO.Directory.Exists(sPath) Then
                Return sPath
            End If
        Loop
    End Function
#End Region

End Class
