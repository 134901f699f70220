Partial Public Class frmMain

    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel

    Private FileName As String
    ''' <summary>
    ''' Kept in step with lstAttach: the list item at index n matches Attachments(n + 1), because a
    ''' VB Collection is 1-based. AddAttachment appends to both, and RemoveAttachment removes from
    ''' both.
    ''' </summary>
    Private Attachments As Collection


#Region " Methods "

    ''' <summary>
    ''' Converts the HTML in Text to RTF and writes any embedded images into ImagePath as png files.
    ''' The converter's options are passed as "yes"/"no" strings. Any exception during conversion
    ''' returns the literal text "Error" instead of RTF, so callers must test for that value.
    ''' </summary>
    Public Function ConvertToRTF(ByVal Text As String, ByVal ImagePath As String) As String
        Dim rtfBox As New EasyByte.RTF2HTMLv8
        rtfBox.HTML_Text = Text
        rtfBox.Generator = "Ixtafen Query"
        rtfBox.CleanRTF = "no"
        rtfBox.CleanHTML = "no"
        rtfBox.XHTMLOutput = "no"
        rtfBox.Links = "yes"
        rtfBox.DoDebug = "no"
        rtfBox.ConvertImages = "yes"
        rtfBox.ImageFolder = ImagePath
        rtfBox.ImageFormat = "png"
        rtfBox.ImageName = "image"
        rtfBox.LicenseKey = "YOUR_LICENSE_KEY"

        Try
            ConvertToRTF = rtfBox.ConvertHTML2RTF
        Catch ex As Exception
            ConvertToRTF = "Error"
        End Try

        rtfBox = Nothing
    End Function

#End Region

#Region " Events "

    ''' <summary>
    ''' Low and Important act as an exclusive pair over Importance: 0 is low, 1 is normal and 2 is
    ''' important. Checking Low while Important is checked unchecks Important and gives 0, and
    ''' unchecking either button goes back to 1.
    ''' </summary>
    Private Sub btnLow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLow.Click
        If btnLow.Checked Then
            btnImportant.Checked = False
            Importance = 0
        Else
            Importance = 1
        End If
    End Sub

    Private Sub btnImportant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportant.Click
        If btnImportant.Checked Then
            btnLow.Checked = False
            Importance = 2
        Else
            Importance = 1
        End If
    End Sub

    ''' <summary>
    ''' Send stays disabled until ValidUserSettings passes, and the status bar says why.
    ''' </summary>
    Friend Sub CheckSettings()
        If Not ValidUserSettings() Then
            lblStatus.Text = "Warning: please go to preferences and edit your user settings and server configuration settings"
            btnSend.Enabled = False
        Else
            lblStatus.Text = "Ready"
            btnSend.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Probes for the Redemption COM library by creating one of its objects through late binding.
    ''' CreateObject throws when the class is not registered, which gives False. The object created
    ''' is not used.
    ''' </summary>
    Public Function RedemptionInstalled() As Boolean
        Try
            Dim SafeMail = CreateObject("Redemption.SafeMailItem")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The 12 and 19 pixel margins keep right edges inside the tab page. grpSend is pinned 40
    ''' pixels above the bottom, and the grid fills the height left between grpData and grpSend.
    ''' Example: height 600, grpData 100 and grpSend 80 put grpSend's top at 480 and make the grid
    ''' 364 high.
    ''' </summary>
    Private Sub TabControl1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Resize
        txtSubject.Width = TabControl1.Width - (txtSubject.Left + 12)
        lstAttach.Width = TabControl1.Width - (lstAttach.Left + 12)
        RichTextBox1.Width = TabControl1.Width
        RichTextBox1.Height = TabControl1.Height - RichTextBox1.Top
        ToolStrip1.Width = TabControl1.Width

        dgContacts.Width = TabControl1.Width - (dgContacts.Left + 19)
        grpSend.Top = TabControl1.Height - (grpSend.Height + 40)
        grpSend.Width = TabControl1.Width - (grpSend.Left + 19)
        dgContacts.Height = TabControl1.Height - (grpData.Height + grpSend.Height + 56)
        grpFilter.Width = TabControl1.Width - (grpFilter.Left + 19)
    End Sub

#Region " Attachment "

    Private Sub btnAttachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttachments.Click
        Dim OpenDialog As New OpenFileDialog
        If OpenDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            AddAttachment(OpenDialog.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Paths that are not existing files, directories included, are ignored without a message. The
    ''' same file can be added more than once.
    ''' </summary>
    Public Sub AddAttachment(ByVal Path As String)
        Dim Item As Attachment = Nothing

        If System.IO.File.Exists(Path) Then
            Item.FileName = GetFile(Path)
            Item.Path = Path
            Attachments.Add(Item)
            lstAttach.Items.Add(Item.FileName)
            ' The new item is the last one, and its image key picks the attachment icon.
            lstAttach.Items(lstAttach.Items.Count - 1).ImageKey = "attachment"
            lstAttach.ArrangeIcons(ListViewAlignment.SnapToGrid)
        End If
    End Sub

    ''' <summary>
    ''' Index is the 0-based ListView index, so 0 removes Attachments(1). The collection entry goes
    ''' first, then the list item. Any error is swallowed.
    ''' </summary>
    Public Function RemoveAttachment(ByVal Index As Integer)
        Try
            Attachments.Remove(Index + 1)
            lstAttach.Items(Index).Remove()
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Every dropped path goes through AddAttachment, so dropped folders are skipped.
    ''' </summary>
    Private Sub lstAttach_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstAttach.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim Paths() As String = e.Data.GetData(DataFormats.FileDrop, True)
            For Each Path As String In Paths
                AddAttachment(Path)
            Next
        End If
    End Sub

    Private Sub lstAttach_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAttach.DragLeave
        Me.Cursor = Cursors.Default
        Me.Refresh()
    End Sub

    Private Sub lstAttach_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstAttach.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then 'check if the dragged object contains the FileDrop format, if contains use Copy effect on the cursor
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None 'If the data does not have the FileDrop format, don't allow a drop. 
        End If
    End Sub


    ''' <summary>
    ''' The Insert and Edit menus apply only to the Editor tab. Other tabs leave them as they were.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Select Case TabControl1.SelectedTab.Name
            Case "Editor"
                InsertToolStripMenuItem.Enabled = True
                EditToolStripMenuItem.Enabled = True
            Case "Mailer"
                InsertToolStripMenuItem.Enabled = False
                EditToolStripMenuItem.Enabled = False

            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Delete acts only when exactly one attachment is selected.
    ''' </summary>
    Private Sub lstAttach_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstAttach.KeyDown
        If e.KeyCode = Keys.Delete AndAlso lstAttach.SelectedItems.Count = 1 Then
            RemoveAttachment(lstAttach.SelectedItems(0).Index)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' One handler serves all four source buttons. It runs both for the button losing the check and
    ''' the one gaining it.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radExcel.CheckedChanged, radDatabase.CheckedChanged, radMailing.CheckedChanged, radOutlook.CheckedChanged
        Try
            ' Lifts the filter and scrolls the grid back before the old contacts are dropped. The
            ' Try absorbs the failure when Contacts was never set.
            ScrollContactsBack()
            Contacts.Clear()
        Catch ex As Exception

        End Try

        btnMailing.Enabled = False

        EnableSend()

        Try
            ' The Outlook folders are bound to the list; the other sources fill its items.
            lstTable.DataSource = Nothing
            ' A bound list's Items cannot be changed, so DataSource is released before Clear.
            lstTable.Items.Clear()
            lstTable.Text = ""
        Catch ex As Exception

        End Try

        ' Only the picture for the chosen source stays enabled.
        picExcel.Enabled = radExcel.Checked
        picDB.Enabled = radDatabase.Checked
        picMailing.Enabled = radMailing.Checked
        picOutlook.Enabled = radOutlook.Checked

        ' The late-bound sender.checked limits LoadData to the newly checked button. LoadData also
        ' shows or hides lstTable, which the lists below fill.
        If sender.checked Then LoadData()
        If radMailing.Checked Then
            LoadMailings()
        ElseIf radOutlook.Checked Then
            LoadOutlookContactFolders()
        End If

    End Sub

    ''' <summary>
    ''' Lists the .lst files in the mailing-list folder without their extension, creating the folder
    ''' if absent. LoadRecipients appends ".lst" again to open the chosen list.
    ''' </summary>
    Sub LoadMailings()
        Dim ListFile As System.IO.FileInfo
        Dim Mailings As New DataTable

        Try
            lstTable.Items.Clear()
        Catch ex As Exception

        End Try

        Try
            lstTable.DataSource = Nothing
        Catch ex As Exception

        End Try
        lstTable.Text = ""

        If Not System.IO.Directory.Exists(GetMailingListPath) Then System.IO.Directory.CreateDirectory(GetMailingListPath)
        For Each FilePath As String In System.IO.Directory.GetFiles(GetMailingListPath)
            ListFile = New System.IO.FileInfo(FilePath)
            If ListFile.Extension = ".lst" Then
                ' LastIndexOf strips only the last extension, so "a.b.lst" shows as "a.b".
                lstTable.Items.Add(ListFile.Name.Substring(0, ListFile.Name.LastIndexOf(".")))
            End If
        Next

        lstTable.Sorted = True
        If lstTable.Items.Count > 0 Then
            lstTable.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Reuses the form's Outlook object or creates it. It fills OutlookFolders with display names
    ''' and EntryIDs and binds lstTable, so SelectedValue carries the EntryID that LoadRecipients
    ''' hands to LoadOutlookContacts.
    ''' </summary>
    Public Sub LoadOutlookContactFolders()
        Try
            ' Outlook is created on first use, as for bounces; a failure shows the message below.
            If Outlook Is Nothing Then Outlook = CreateObject("Outlook.Application")
            If Outlook Is Nothing Then
                MsgBox("Error connecting to Outlook", MsgBoxStyle.Information)
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("Error connecting to Outlook", MsgBoxStyle.Information)
            Exit Sub
        End Try

        ' The wait cursor and DoEvents get the status text painted before the slow folder walk.
        Me.Cursor = Cursors.WaitCursor
        lblStatus.Text = "Retrieving Outlook Folders..."
        Me.Refresh()
        Application.DoEvents()


        OutlookFolders = New DataTable
        OutlookFolders.Columns.Add("Name")
        OutlookFolders.Columns.Add("EntryID")

        ' A COM error stops the walk but keeps the rows gathered so far.
        Try
            For Each Folder In Outlook.GetNamespace("MAPI").Folders
                GetFolders(Folder)
            Next
        Catch ex As Exception

        End Try

        ' A nonzero count converts to True. With no rows the list stays unbound and empty.
        If OutlookFolders.Rows.Count Then
            lstTable.DataSource = OutlookFolders
            lstTable.DisplayMember = "Name"
            lstTable.ValueMember = "EntryID"
        End If

        Me.Cursor = Cursors.Default
        lblStatus.Text = "Ready"
        Me.Refresh()
        Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Adds Fold itself when its DefaultItemType is 2. It adds direct subfolders whose first item
    ''' has Class 40, and subfolders without items are neither checked nor descended into. The
    ''' recursive call drops the SubFolders flag, and LoadOutlookContactFolders passes none, so from
    ''' there only Fold and its direct children are examined.
    ''' </summary>
    Sub GetFolders(ByVal Fold As Object, Optional ByVal SubFolders As Boolean = False)
        Dim subFold
        Dim newRow As DataRow

        Select Case Fold.DefaultItemType
            Case 2
                newRow = OutlookFolders.NewRow
                ' For example, parent "Mailbox" and folder "Contacts" give "Mailbox - Contacts".
                newRow("Name") = Fold.Parent.NAME & " - " & Fold.name
                newRow("EntryID") = Fold.EntryID
                OutlookFolders.Rows.Add(newRow)
        End Select

        For Each subFold In Fold.Folders
            If subFold.items.Count > 0 Then
                ' Outlook item collections are 1-based, so items(1) is the first item.
                Select Case subFold.items(1).Class
                    Case 40 'Exchange personal contacts folder
                        newRow = OutlookFolders.NewRow
                        newRow("Name") = subFold.Parent.NAME & " - " & subFold.name
                        newRow("EntryID") = subFold.EntryID
                        OutlookFolders.Rows.Add(newRow)
                End Select
                If SubFolders AndAlso subFold.Folders.Count > 0 Then
                    GetFolders(subFold)
                End If
            End If
        Next
    End Sub

#End Region

End Class
