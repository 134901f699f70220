<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InsertDynamic = New System.Windows.Forms.ToolStripMenuItem
        Me.InsertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InsertDynamic2 = New System.Windows.Forms.ToolStripMenuItem
        Me.InsertImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MailingListsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BlockedEmailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BounceBacksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ActivateProductToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblSuccess = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblFail = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblTotal = New System.Windows.Forms.ToolStripStatusLabel
        Me.ProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.Editor = New System.Windows.Forms.TabPage
        Me.Mailer = New System.Windows.Forms.TabPage
        Me.RichTextBox1 = New Global.RichTextBoxPrintCtrl.RichTextBoxPrintCtrl.RichTextBoxPrintCtrl
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.dgContacts = New System.Windows.Forms.DataGridView
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.BottomToolStripPanel = New System.Windows.Forms.ToolStripPanel
        Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel
        Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel
        Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel
        Me.ContentPanel = New System.Windows.Forms.ToolStripContentPanel
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.btnNew = New System.Windows.Forms.ToolStripButton
        Me.btnOpen = New System.Windows.Forms.ToolStripButton
        Me.btnSave = New System.Windows.Forms.ToolStripButton
        Me.btnPreview = New System.Windows.Forms.ToolStripButton
        Me.btnPrint = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.btnBold = New System.Windows.Forms.ToolStripButton
        Me.btnItalic = New System.Windows.Forms.ToolStripButton
        Me.btnUnderline = New System.Windows.Forms.ToolStripButton
        Me.txtFont = New System.Windows.Forms.ToolStripTextBox
        Me.btnFont = New System.Windows.Forms.ToolStripButton
        Me.btnBackColor = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.LeftAlign = New System.Windows.Forms.ToolStripButton
        Me.Centered = New System.Windows.Forms.ToolStripButton
        Me.RightAlign = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.cboIndent = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.btnIndentDec = New System.Windows.Forms.ToolStripButton
        Me.btnIndentInc = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.btnImage = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.btnAttachments = New System.Windows.Forms.ToolStripButton
        Me.btnImportant = New System.Windows.Forms.ToolStripButton
        Me.btnLow = New System.Windows.Forms.ToolStripButton
        Me.lstAttach = New System.Windows.Forms.ListView
        Me.grpData = New System.Windows.Forms.GroupBox
        Me.radExcel = New System.Windows.Forms.RadioButton
        Me.radDatabase = New System.Windows.Forms.RadioButton
        Me.radMailing = New System.Windows.Forms.RadioButton
        Me.radOutlook = New System.Windows.Forms.RadioButton
        Me.picExcel = New System.Windows.Forms.Button
        Me.picDB = New System.Windows.Forms.Button
        Me.picMailing = New System.Windows.Forms.Button
        Me.picOutlook = New System.Windows.Forms.Button
        Me.txtDataFile = New System.Windows.Forms.TextBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.lstTable = New System.Windows.Forms.ComboBox
        Me.btnChange = New System.Windows.Forms.Button
        Me.btnSelTable = New System.Windows.Forms.Button
        Me.grpFilter = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtFilter = New System.Windows.Forms.TextBox
        Me.radBegin = New System.Windows.Forms.RadioButton
        Me.radContains = New System.Windows.Forms.RadioButton
        Me.grpSend = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboEmail = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboName = New System.Windows.Forms.ComboBox
        Me.radHTML = New System.Windows.Forms.RadioButton
        Me.radPLain = New System.Windows.Forms.RadioButton
        Me.chkStatic = New System.Windows.Forms.CheckBox
        Me.chkEmbed = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnPrev = New System.Windows.Forms.Button
        Me.btnSend = New System.Windows.Forms.Button
        Me.btnPause = New System.Windows.Forms.Button
        Me.btnMailing = New System.Windows.Forms.Button
        Me.FilterTimer = New System.Windows.Forms.Timer(Me.components)
        Me.tBounce = New System.Windows.Forms.Timer(Me.components)
        CType(Me.dgContacts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditToolStripMenuItem, Me.InsertToolStripMenuItem, Me.ViewToolStripMenuItem, Me.ToolsToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.EditToolStripMenuItem.Text = "&Edit"
        Me.EditToolStripMenuItem.DropDownItems.Add(Me.InsertDynamic)
        Me.InsertDynamic.Text = "Insert &Dynamic Field"
        Me.InsertDynamic.Enabled = False
        Me.InsertToolStripMenuItem.Text = "&Insert"
        Me.InsertToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertDynamic2, Me.InsertImageToolStripMenuItem, Me.ToolStripMenuItem3, Me.ImportToolStripMenuItem})
        Me.InsertDynamic2.Text = "&Dynamic Field"
        Me.InsertDynamic2.Enabled = False
        Me.InsertImageToolStripMenuItem.Text = "I&mage..."
        Me.ImportToolStripMenuItem.Text = "I&mport..."
        Me.ViewToolStripMenuItem.Text = "&View"
        Me.ViewToolStripMenuItem.DropDownItems.Add(Me.LogsToolStripMenuItem)
        Me.LogsToolStripMenuItem.Text = "&Logs"
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MailingListsToolStripMenuItem, Me.BlockedEmailsToolStripMenuItem, Me.BounceBacksToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.ActivateProductToolStripMenuItem})
        Me.MailingListsToolStripMenuItem.Text = "&Mailing Lists"
        Me.BlockedEmailsToolStripMenuItem.Text = "&Blocked Emails"
        Me.BounceBacksToolStripMenuItem.Text = "Bounce B&acks"
        Me.OptionsToolStripMenuItem.Text = "&Options"
        Me.ActivateProductToolStripMenuItem.Text = "A&ctivate Product"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.lblSuccess, Me.lblFail, Me.lblTotal, Me.ProgressBar1})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Spring = True
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblStatus.Text = "Ready"
        Me.lblSuccess.Name = "lblSuccess"
        Me.lblFail.Name = "lblFail"
        Me.lblTotal.Name = "lblTotal"
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Visible = False
        '
        'PrintDialog1, PrintPreviewDialog1, PageSetupDialog1
        '
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintPreviewDialog1.Document = Me.PrintDocument1
        Me.PageSetupDialog1.Document = Me.PrintDocument1
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.Images.Add("attachment", My.Resources.Resources.save)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNew, Me.btnOpen, Me.btnSave, Me.btnPreview, Me.btnPrint, Me.ToolStripSeparator5, Me.btnBold, Me.btnItalic, Me.btnUnderline, Me.txtFont, Me.btnFont, Me.btnBackColor, Me.ToolStripSeparator3, Me.LeftAlign, Me.Centered, Me.RightAlign, Me.ToolStripSeparator2, Me.ToolStripButton1, Me.cboIndent, Me.ToolStripSeparator4, Me.btnIndentDec, Me.btnIndentInc, Me.ToolStripSeparator6, Me.btnImage, Me.ToolStripSeparator1, Me.btnAttachments, Me.btnImportant, Me.btnLow})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.btnNew.Text = "New"
        Me.btnOpen.Text = "Open"
        Me.btnSave.Text = "Save"
        Me.btnPreview.Text = "Preview"
        Me.btnPrint.Text = "Print"
        Me.btnBold.Text = "B"
        Me.btnItalic.Text = "I"
        Me.btnUnderline.Text = "U"
        Me.txtFont.Name = "txtFont"
        Me.txtFont.ReadOnly = True
        Me.btnFont.Text = "Font"
        Me.btnBackColor.Text = "Back Color"
        Me.LeftAlign.Text = "Left"
        Me.Centered.Text = "Center"
        Me.RightAlign.Text = "Right"
        Me.ToolStripButton1.Text = "Bullets"
        Me.cboIndent.Name = "cboIndent"
        Me.cboIndent.Items.AddRange(New Object() {"0", "10", "20", "30", "40", "50"})
        Me.cboIndent.Size = New System.Drawing.Size(50, 23)
        Me.btnIndentDec.Text = "Indent -"
        Me.btnIndentInc.Text = "Indent +"
        Me.btnImage.Text = "Image"
        Me.btnAttachments.Text = "Attach"
        Me.btnImportant.Text = "High"
        Me.btnImportant.CheckOnClick = True
        Me.btnLow.Image = My.Resources.Resources.low
        Me.btnLow.Text = "Low"
        Me.btnLow.CheckOnClick = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Editor)
        Me.TabControl1.Controls.Add(Me.Mailer)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'Editor
        '
        Me.Editor.Controls.Add(Me.ToolStrip1)
        Me.Editor.Controls.Add(Me.Label2)
        Me.Editor.Controls.Add(Me.txtSubject)
        Me.Editor.Controls.Add(Me.Label3)
        Me.Editor.Controls.Add(Me.lstAttach)
        Me.Editor.Controls.Add(Me.RichTextBox1)
        Me.Editor.Name = "Editor"
        Me.Editor.Text = "Editor"
        Me.Editor.UseVisualStyleBackColor = True
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 34)
        Me.Label2.Text = "Subject:"
        Me.txtSubject.Location = New System.Drawing.Point(80, 31)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(600, 20)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 60)
        Me.Label3.Text = "Attachments:"
        Me.lstAttach.AllowDrop = True
        Me.lstAttach.Location = New System.Drawing.Point(80, 57)
        Me.lstAttach.Name = "lstAttach"
        Me.lstAttach.Size = New System.Drawing.Size(600, 40)
        Me.lstAttach.SmallImageList = Me.ImageList1
        Me.lstAttach.LargeImageList = Me.ImageList1
        Me.lstAttach.View = System.Windows.Forms.View.SmallIcon
        Me.RichTextBox1.Location = New System.Drawing.Point(0, 103)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(700, 400)
        Me.RichTextBox1.AcceptsTab = True
        '
        'Mailer
        '
        Me.Mailer.Controls.Add(Me.grpData)
        Me.Mailer.Controls.Add(Me.grpFilter)
        Me.Mailer.Controls.Add(Me.dgContacts)
        Me.Mailer.Controls.Add(Me.grpSend)
        Me.Mailer.Name = "Mailer"
        Me.Mailer.Text = "Mailer"
        Me.Mailer.UseVisualStyleBackColor = True
        '
        'grpData
        '
        Me.grpData.Controls.AddRange(New System.Windows.Forms.Control() {Me.radExcel, Me.picExcel, Me.radDatabase, Me.picDB, Me.radMailing, Me.picMailing, Me.radOutlook, Me.picOutlook, Me.txtDataFile, Me.btnBrowse, Me.lstTable, Me.btnChange, Me.btnSelTable})
        Me.grpData.Location = New System.Drawing.Point(6, 6)
        Me.grpData.Name = "grpData"
        Me.grpData.Size = New System.Drawing.Size(500, 80)
        Me.grpData.Text = "Recipients"
        Me.radExcel.Location = New System.Drawing.Point(10, 18)
        Me.radExcel.Size = New System.Drawing.Size(90, 20)
        Me.radExcel.Name = "radExcel"
        Me.radExcel.Text = "File"
        Me.picExcel.Location = New System.Drawing.Point(100, 16)
        Me.picExcel.Size = New System.Drawing.Size(24, 24)
        Me.picExcel.Enabled = False
        Me.radDatabase.Location = New System.Drawing.Point(130, 18)
        Me.radDatabase.Size = New System.Drawing.Size(90, 20)
        Me.radDatabase.Name = "radDatabase"
        Me.radDatabase.Text = "Database"
        Me.picDB.Location = New System.Drawing.Point(220, 16)
        Me.picDB.Size = New System.Drawing.Size(24, 24)
        Me.picDB.Enabled = False
        Me.radMailing.Location = New System.Drawing.Point(250, 18)
        Me.radMailing.Size = New System.Drawing.Size(90, 20)
        Me.radMailing.Name = "radMailing"
        Me.radMailing.Text = "Mailing List"
        Me.picMailing.Location = New System.Drawing.Point(340, 16)
        Me.picMailing.Size = New System.Drawing.Size(24, 24)
        Me.picMailing.Enabled = False
        Me.radOutlook.Location = New System.Drawing.Point(370, 18)
        Me.radOutlook.Size = New System.Drawing.Size(90, 20)
        Me.radOutlook.Name = "radOutlook"
        Me.radOutlook.Text = "Outlook"
        Me.picOutlook.Location = New System.Drawing.Point(460, 16)
        Me.picOutlook.Size = New System.Drawing.Size(24, 24)
        Me.picOutlook.Enabled = False
        Me.txtDataFile.Location = New System.Drawing.Point(10, 48)
        Me.txtDataFile.Name = "txtDataFile"
        Me.txtDataFile.Size = New System.Drawing.Size(400, 20)
        Me.txtDataFile.Visible = False
        Me.btnBrowse.Location = New System.Drawing.Point(416, 46)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.Visible = False
        Me.lstTable.Location = New System.Drawing.Point(10, 48)
        Me.lstTable.Name = "lstTable"
        Me.lstTable.Size = New System.Drawing.Size(300, 21)
        Me.lstTable.Visible = False
        Me.btnChange.Location = New System.Drawing.Point(316, 46)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Text = "Change"
        Me.btnChange.Visible = False
        Me.btnSelTable.Location = New System.Drawing.Point(396, 46)
        Me.btnSelTable.Name = "btnSelTable"
        Me.btnSelTable.Text = "Select"
        Me.btnSelTable.Visible = False
        '
        'grpFilter
        '
        Me.grpFilter.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label5, Me.txtFilter, Me.radBegin, Me.radContains})
        Me.grpFilter.Location = New System.Drawing.Point(512, 6)
        Me.grpFilter.Name = "grpFilter"
        Me.grpFilter.Size = New System.Drawing.Size(229, 80)
        Me.grpFilter.Text = "Filter"
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 20)
        Me.Label5.Text = "Text:"
        Me.txtFilter.Location = New System.Drawing.Point(50, 17)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(160, 20)
        Me.radBegin.Checked = True
        Me.radBegin.Location = New System.Drawing.Point(10, 48)
        Me.radBegin.Name = "radBegin"
        Me.radBegin.Size = New System.Drawing.Size(100, 20)
        Me.radBegin.Text = "Begins with"
        Me.radContains.Location = New System.Drawing.Point(110, 48)
        Me.radContains.Name = "radContains"
        Me.radContains.Size = New System.Drawing.Size(100, 20)
        Me.radContains.Text = "Contains"
        '
        'dgContacts
        '
        Me.dgContacts.AllowUserToAddRows = False
        Me.dgContacts.Location = New System.Drawing.Point(6, 90)
        Me.dgContacts.Name = "dgContacts"
        Me.dgContacts.Size = New System.Drawing.Size(700, 250)
        '
        'grpSend
        '
        Me.grpSend.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.cboEmail, Me.Label1, Me.cboName, Me.radHTML, Me.radPLain, Me.chkStatic, Me.chkEmbed, Me.Button1, Me.btnPrev, Me.btnSend, Me.btnPause, Me.btnMailing})
        Me.grpSend.Location = New System.Drawing.Point(6, 395)
        Me.grpSend.Name = "grpSend"
        Me.grpSend.Size = New System.Drawing.Size(700, 80)
        Me.grpSend.Text = "Send"
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 20)
        Me.Label4.Text = "Email field:"
        Me.cboEmail.Location = New System.Drawing.Point(80, 17)
        Me.cboEmail.Name = "cboEmail"
        Me.cboEmail.Size = New System.Drawing.Size(150, 21)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(240, 20)
        Me.Label1.Text = "Name field:"
        Me.cboName.Location = New System.Drawing.Point(310, 17)
        Me.cboName.Name = "cboName"
        Me.cboName.Size = New System.Drawing.Size(150, 21)
        Me.radHTML.Checked = True
        Me.radHTML.Location = New System.Drawing.Point(10, 48)
        Me.radHTML.Name = "radHTML"
        Me.radHTML.Size = New System.Drawing.Size(60, 20)
        Me.radHTML.Text = "HTML"
        Me.radPLain.Location = New System.Drawing.Point(70, 48)
        Me.radPLain.Name = "radPLain"
        Me.radPLain.Size = New System.Drawing.Size(80, 20)
        Me.radPLain.Text = "Plain text"
        Me.chkStatic.Location = New System.Drawing.Point(150, 48)
        Me.chkStatic.Name = "chkStatic"
        Me.chkStatic.Size = New System.Drawing.Size(100, 20)
        Me.chkStatic.Text = "Static content"
        Me.chkEmbed.Checked = True
        Me.chkEmbed.Location = New System.Drawing.Point(250, 48)
        Me.chkEmbed.Name = "chkEmbed"
        Me.chkEmbed.Size = New System.Drawing.Size(110, 20)
        Me.chkEmbed.Text = "Embed images"
        Me.Button1.Location = New System.Drawing.Point(470, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Visible = False
        Me.btnPrev.Enabled = False
        Me.btnPrev.Location = New System.Drawing.Point(370, 45)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Text = "Preview"
        Me.btnSend.Enabled = False
        Me.btnSend.Image = My.Resources.Resources.forward
        Me.btnSend.Location = New System.Drawing.Point(450, 45)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Text = "Send"
        Me.btnPause.Enabled = False
        Me.btnPause.Image = My.Resources.Resources.pause2
        Me.btnPause.Location = New System.Drawing.Point(530, 45)
        Me.btnPause.Name = "btnPause"
        Me.btnPause.Text = "Pause"
        Me.btnMailing.Enabled = False
        Me.btnMailing.Location = New System.Drawing.Point(610, 45)
        Me.btnMailing.Name = "btnMailing"
        Me.btnMailing.Text = "Save List"
        '
        'FilterTimer, tBounce
        '
        Me.FilterTimer.Interval = 500
        Me.tBounce.Interval = 60000
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(760, 580)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "Garmeria"
        CType(Me.dgContacts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip

    Friend WithEvents InsertImageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Editor As System.Windows.Forms.TabPage
    Friend WithEvents RichTextBox1 As Global.RichTextBoxPrintCtrl.RichTextBoxPrintCtrl.RichTextBoxPrintCtrl
    Friend WithEvents Mailer As System.Windows.Forms.TabPage
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents dgContacts As System.Windows.Forms.DataGridView
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BottomToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents TopToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents RightToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents LeftToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ContentPanel As System.Windows.Forms.ToolStripContentPanel
    Friend WithEvents btnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnBold As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnItalic As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnUnderline As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtFont As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents btnFont As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnBackColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LeftAlign As System.Windows.Forms.ToolStripButton
    Friend WithEvents Centered As System.Windows.Forms.ToolStripButton
    Friend WithEvents RightAlign As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents cboIndent As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnIndentDec As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnIndentInc As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnAttachments As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnImportant As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnLow As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents lstAttach As System.Windows.Forms.ListView
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
