Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that any method with a Handles clause naming one of these controls is
    ''' wired to it whenever the field is assigned.
    ''' </summary>
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grpData As System.Windows.Forms.GroupBox
    Friend WithEvents radExcel As System.Windows.Forms.RadioButton
    Friend WithEvents radDatabase As System.Windows.Forms.RadioButton
    Friend WithEvents picDB As System.Windows.Forms.Button
    Friend WithEvents picExcel As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtDataFile As System.Windows.Forms.TextBox
    Friend WithEvents grpSend As System.Windows.Forms.GroupBox
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents radHTML As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents chkStatic As System.Windows.Forms.CheckBox
    Friend WithEvents radPLain As System.Windows.Forms.RadioButton
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboName As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboEmail As System.Windows.Forms.ComboBox
    Friend WithEvents InsertDynamic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InsertDynamic2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkEmbed As System.Windows.Forms.CheckBox
    Friend WithEvents lblSuccess As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblFail As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnSelTable As System.Windows.Forms.Button
    Friend WithEvents lblTotal As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents ActivateProductToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BlockedEmailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MailingListsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnMailing As System.Windows.Forms.Button
    Friend WithEvents picMailing As System.Windows.Forms.Button
    Friend WithEvents radMailing As System.Windows.Forms.RadioButton
    Friend WithEvents lstTable As System.Windows.Forms.ComboBox
    Friend WithEvents BounceBacksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Started by frmMain_Load only when the bounce interval setting is above zero. Otherwise it
    ''' keeps whatever Enabled state it already had.
    ''' </summary>
    Friend WithEvents tBounce As System.Windows.Forms.Timer
    Friend WithEvents picOutlook As System.Windows.Forms.Button
    Friend WithEvents radOutlook As System.Windows.Forms.RadioButton
    Friend WithEvents btnPause As System.Windows.Forms.Button
    Friend WithEvents FilterTimer As System.Windows.Forms.Timer
    Friend WithEvents grpFilter As System.Windows.Forms.GroupBox
    Friend WithEvents radContains As System.Windows.Forms.RadioButton
    Friend WithEvents radBegin As System.Windows.Forms.RadioButton
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Backing fields for the public properties below. The methods shown reach them only through
    ''' those properties.
    ''' </summary>
    Private _SQL As String
    Private _OutlookFolders As DataTable
    Private _SelectMailingList As String
    Private _Outlook As Object
    ''' <summary>
    ''' Starts at 1, so a send passes 1 to cCreateEmails.Importance unless the Importance property
    ''' was set beforehand.
    ''' </summary>
    Private _Importance As Integer = 1
    ''' <summary>
    ''' Replaced by a new cCreateEmails on each CreateEmails call, so it refers to the most recently
    ''' started run.
    ''' </summary>
    Private _Sendmail As cCreateEmails
    Private _Activated As Boolean
    ''' <summary>
    ''' Handed to cCreateEmails only for HTML bodies with embedding checked and SMTP as the delivery
    ''' method; see CreateEmails.
    ''' </summary>
    Private _Images As Collection
    ''' <summary>
    ''' CreateEmails takes its own Preview argument, so the value stored here does not reach a send
    ''' through that method.
    ''' </summary>
    Private _Preview As Boolean
    ''' <summary>
    ''' Column names handed to cCreateEmails in CreateEmails alongside the Contacts table.
    ''' </summary>
    Private _EmailField As String
    Private _NameField As String

    ''' <summary>
    ''' Like the other properties here except Contacts, this only stores the value; setting it does
    ''' not update any control.
    ''' </summary>
    Public Property SQL() As String
        Get
            Return _SQL
        End Get
        Set(ByVal Value As String)
            _SQL = Value
        End Set
    End Property
    Public Property OutlookFolders() As DataTable
        Get
            Return _OutlookFolders
        End Get
        Set(ByVal Value As DataTable)
            _OutlookFolders = Value
        End Set
    End Property
    Public Property SelectMailingList() As String
        Get
            Return _SelectMailingList
        End Get
        Set(ByVal Value As String)
            _SelectMailingList = Value
        End Set

    End Property
    ''' <summary>
    ''' No field backs this property; it reads and writes the grid's DataSource directly, so setting
    ''' it rebinds dgContacts at once. The getter converts the DataSource object to DataTable at run
    ''' time, so a grid bound to anything else fails here; an unbound grid returns Nothing.
    ''' </summary>
    Public Property Contacts() As DataTable
        Get
            Return dgContacts.DataSource

        End Get
        Set(ByVal Value As DataTable)
            dgContacts.DataSource = Value

        End Set

    End Property
    ''' <summary>
    ''' Typed as Object, so every member call on it is late-bound and resolved only at run time.
    ''' </summary>
    Public Property Outlook() As Object
        Get
            Return _Outlook
        End Get
        Set(ByVal value As Object)
            _Outlook = value

        End Set

    End Property
    ''' <summary>
    ''' Stored as given, with no range check.
    ''' </summary>
    Public Property Importance() As Integer
        Get
            Return _Importance
        End Get
        Set(ByVal value As Integer)
            _Importance = value

        End Set
    End Property
    ''' <summary>
    ''' Handlers must match the NameChangedEventHandler delegate signature.
    ''' </summary>
    Public Event NameChanged As NameChangedEventHandler
    ''' <summary>
    ''' CreateEmails sets this before starting the worker thread, and that thread runs this
    ''' instance's CreateEmails method. Reading it during a send therefore gives the running
    ''' instance.
    ''' </summary>
    Public Property SendMail() As cCreateEmails
        Get
            Return _Sendmail
        End Get

        Set(ByVal Value As cCreateEmails)
            _Sendmail = Value
        End Set
    End Property
    Public Property Activated() As Boolean
        Get
            Return _Activated
        End Get
        Set(ByVal Value As Boolean)
            _Activated = Value
        End Set
    End Property
    ''' <summary>
    ''' Microsoft.VisualBasic.Collection indexes from 1, not 0.
    ''' </summary>
    Public Property Images() As Collection
        Get
            Return _Images
        End Get
        Set(ByVal Value As Collection)
            _Images = Value
        End Set

    End Property
    Public Property Preview() As Boolean
        Get
            Return _Preview
        End Get
        Set(ByVal Value As Boolean)
            _Preview = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the string as given and does not check it against the columns of Contacts.
    ''' </summary>
    Public Property EmailField() As String
        Get
            Return _EmailField
        End Get
        Set(ByVal Value As String)
            _EmailField = Value

        End Set
    End Property
    Public Property NameField() As String
        Get
            Return _NameField
        End Get
        Set(ByVal Value As String)
            _NameField = Value
        End Set
    End Property
    ''' <summary>
    ''' Because of WithEvents, assigning a new instance moves any Handles-clause handlers to it and
    ''' detaches them from the old one; setting it to Nothing stops its events.
    ''' </summary>
    Private WithEvents Web As WebBrowser
    ''' <summary>
    ''' Its Tick handler adds one to T on each tick.
    ''' </summary>
    Private WithEvents Timer1 As Timer

#Region " Start "
    ''' <summary>
    ''' Attachments is given a new empty collection before anything else, so a later send has a
    ''' collection to pass even if nothing was attached. CheckSettings then runs before the bounce
    ''' timer is set up.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Attachments = New Collection
        CheckSettings()
        ' BounceInterval is in minutes.
        If My.Settings.BounceInterval > 0 Then
            ' Timer intervals are in milliseconds, so 5 minutes gives 5 * 60000 = 300000. Settings
            ' above 35791 minutes do not fit the Integer Interval.
            tBounce.Interval = My.Settings.BounceInterval * 60000
            tBounce.Enabled = True
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' T grows by one per tick. The time this stands for depends on Timer1.Interval.
        T += 1
    End Sub
#End Region

#Region " Send "
    ''' <summary>
    ''' Hands what the form holds to a new cCreateEmails and runs it on Th, so that Pause and Stop
    ''' act on that thread.
    ''' </summary>
    Public Sub CreateEmails(ByVal Preview As Boolean)
        ' Send and Preview need rows (EnableSend): without them no run starts.
        If dgContacts.RowCount = 0 Then
            btnSend.Text = "Send"
            btnPause.Enabled = False
            MsgBox("Please load the recipients first", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' A fresh instance for every run, constructed with a reference to this form.
        SendMail = New cCreateEmails(Me)
        Dim Body As String

        ' HTML bodies are converted from the RTF and then have their images either embedded or
        ' uploaded, and each step's result replaces Body. Plain text takes RichTextBox1.Text,
        ' which drops all formatting and pictures.
        If radHTML.Checked Then
            Body = ConvertToHTML(RichTextBox1.Rtf)
            If chkEmbed.Checked Then
                ' Outlook embeds its own images (cCreateEmails.EmbedImagesOutlook) from the src.
                If My.Settings.DeliveryMethod = "SMTP" Then
                    Body = EmbedImages(Body)
                    SendMail.Images = Me.Images
                End If
            Else
                ' Without embedding, UploadImages rewrites the body instead, and the Images
                ' collection is not handed to cCreateEmails in this branch.
                Body = UploadImages(Body)
            End If
            SendMail.EmailFormat = cCreateEmails.eEmailFormat.HTML
        Else
            Body = RichTextBox1.Text
            SendMail.EmailFormat = cCreateEmails.eEmailFormat.PlainText
        End If

        SendMail.Subject = txtSubject.Text
        SendMail.Body = Body
        SendMail.Contacts = Contacts
        SendMail.EmailField = EmailField
        SendMail.NameField = NameField
        SendMail.bStatic = chkStatic.Checked
        SendMail.EmbedImages = chkEmbed.Checked
        SendMail.Attachments = Attachments
        SendMail.Importance = Importance
        SendMail.Outlook = Outlook
        ' ProgressBar1.Maximum is read at this moment, so it needs its final value before
        ' CreateEmails is called.
        SendMail.Max = ProgressBar1.Maximum
        ' Preview here is the method parameter, which shadows the form's Preview property.
        SendMail.bPreview = Preview
        ' Set before Th.Start so the state is already in place when the worker begins.
        SendMail.StartStop = cCreateEmails.eStartStop.Start

        ProgressBar1.Visible = True
        ' The thread runs SendMail.CreateEmails with no arguments, so everything it needs has to
        ' be set on the instance above. Th is replaced on every call, and CreateEmails returns
        ' right after Start without waiting for the run to finish.
        Th = New System.Threading.Thread(AddressOf SendMail.CreateEmails)
        Th.Start()
    End Sub

    ''' <summary>
    ''' Returns the converter's HTML. If conversion throws, it returns the literal text "Error",
    ''' which CreateEmails then uses as the body instead of raising an exception.
    ''' </summary>
    Public Function ConvertToHTML(ByVal Rtf As String) As String
        Dim rtfBox As New EasyByte.RTF2HTMLv8
        rtfBox.RTF_Text = Rtf
        rtfBox.LicenseKey = "YOUR_LICENSE_KEY"

        Try
            ConvertToHTML = rtfBox.ConvertRTF2HTML
        Catch ex As Exception
            ConvertToHTML = "Error"
        End Try

        rtfBox = Nothing
    End Function
#End Region

#Region " Dynamic Fields "
    ''' <summary>
    ''' Does nothing when frmFields is Nothing. Otherwise it closes the window and clears the
    ''' reference, so later checks see no window.
    ''' </summary>
    Public Sub CloseFields()
        If frmFields IsNot Nothing Then
            frmFields.Close()
            frmFields = Nothing
        End If
    End Sub
#End Region

#Region " Document "
    Private bDirty As Boolean
    ''' <summary>
    ''' Index of the next character to print. BeginPrint resets it and each PrintPage advances it.
    ''' </summary>
    Private iPrintChar As Integer

    ''' <summary>
    ''' True once the text changed since the last new, open or save.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return bDirty
        End Get
    End Property

    Private Sub RichTextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox1.TextChanged
        ' Fires for every change, including LoadFile and Clear. That is why OpenDoc and
        ' btnNew_Click reset bDirty only after those calls.
        bDirty = True
    End Sub

    ''' <summary>
    ''' Saves the document, to FileName or a chosen file. With Ask it first asks whether to save
    ''' the changes. False when the user cancels or the save fails.
    ''' </summary>
    Public Function SaveDoc(ByVal Ask As Boolean) As Boolean
        ' Yes falls through to the save below. No returns True, so the caller carries on and the
        ' changes are dropped. Cancel returns False, so the caller stops.
        If Ask Then
            Select Case MsgBox("Save the changes to the document?", MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.No
                    Return True
                Case MsgBoxResult.Cancel
                    Return False
            End Select
        End If

        ' An empty FileName means nothing has been opened or saved yet, so a dialog picks the
        ' path. FileName keeps the chosen path even if the save below then fails.
        If FileName = "" Then
            Dim d As New SaveFileDialog
            d.Filter = "Rich Text Format | *.rtf"
            If d.ShowDialog <> DialogResult.OK Then Return False
            FileName = d.FileName
        End If

        Try
            RichTextBox1.SaveFile(FileName, RichTextBoxStreamType.RichText)
        Catch ex As Exception
            MsgBox("Error saving file: " & ex.Message, MsgBoxStyle.Information)
            Return False
        End Try
        ' Cleared only after a successful save, so a failed save leaves the document marked as
        ' changed.
        bDirty = False
        Return True
    End Function

    Public Sub OpenDoc(ByVal Path As String)
        ' LoadFile throws on a missing or non-RTF file before FileName or bDirty change, and
        ' btnOpen_Click catches that.
        RichTextBox1.LoadFile(Path, RichTextBoxStreamType.RichText)
        FileName = Path
        bDirty = False
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ' AndAlso skips SaveDoc when nothing changed. A False result, meaning cancel or a failed
        ' save, leaves the current document in place.
        If Me.IsDirty AndAlso SaveDoc(True) = False Then Exit Sub
        RichTextBox1.Clear()
        FileName = ""
        bDirty = False
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        ' The same guard as btnNew_Click, run before the file dialog opens.
        If Me.IsDirty AndAlso SaveDoc(True) = False Then Exit Sub
        Dim d As New OpenFileDialog
        d.Filter = "Rich Text Format | *.rtf"
        If d.ShowDialog = DialogResult.OK Then
            Try
                OpenDoc(d.FileName)
            Catch ex As Exception
                MsgBox("Error opening file: " & ex.Message, MsgBoxStyle.Information)
            End Try
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' With Ask False there is no question first. The result is ignored here because SaveDoc
        ' reports its own failures.
        SaveDoc(False)
    End Sub
#End Region

#Region " Format "
    Private Sub ToggleStyle(ByVal Style As FontStyle)
        ' SelectionFont is Nothing when the selection mixes fonts, and the control's font is then
        ' used as the base.
        Dim f As Font = RichTextBox1.SelectionFont
        If f Is Nothing Then f = RichTextBox1.Font
        ' Xor flips only the given flag: Bold Or Italic, Xor Bold, gives Italic. The whole
        ' selection receives one font built from the base, so mixed faces or sizes become one.
        RichTextBox1.SelectionFont = New Font(f, f.Style Xor Style)
        ShowSelection()
    End Sub

    Private Sub btnBold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBold.Click
        ToggleStyle(FontStyle.Bold)
    End Sub

    Private Sub btnItalic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnItalic.Click
        ToggleStyle(FontStyle.Italic)
    End Sub

    Private Sub btnUnderline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnderline.Click
        ToggleStyle(FontStyle.Underline)
    End Sub

    Private Sub btnFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFont.Click, txtFont.Click
        Dim d As New FontDialog
        ' If returns RichTextBox1.Font when SelectionFont is Nothing, so a mixed selection opens
        ' the dialog on the control font.
        d.Font = If(RichTextBox1.SelectionFont, RichTextBox1.Font)
        If d.ShowDialog = DialogResult.OK Then
            RichTextBox1.SelectionFont = d.Font
            ShowSelection()
        End If
    End Sub

    Private Sub btnBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackColor.Click
        Dim d As New ColorDialog
        ' No toolbar button reflects the back color, so ShowSelection is not called after it.
        If d.ShowDialog = DialogResult.OK Then RichTextBox1.SelectionBackColor = d.Color
    End Sub

    Private Sub LeftAlign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftAlign.Click
        RichTextBox1.SelectionAlignment = HorizontalAlignment.Left
        ShowSelection()
    End Sub

    Private Sub Centered_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Centered.Click
        RichTextBox1.SelectionAlignment = HorizontalAlignment.Center
        ShowSelection()
    End Sub

    Private Sub RightAlign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightAlign.Click
        RichTextBox1.SelectionAlignment = HorizontalAlignment.Right
        ShowSelection()
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        RichTextBox1.SelectionBullet = Not RichTextBox1.SelectionBullet
    End Sub

    Private Sub cboIndent_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboIndent.TextChanged
        ' Val reads the leading number and yields 0 when there is none, so "25px" gives 25 and
        ' "abc" gives 0, which removes the indent.
        RichTextBox1.SelectionIndent = Val(cboIndent.Text)
    End Sub

    Private Sub btnIndentInc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIndentInc.Click
        ' SelectionIndent is in pixels, so each click adds ten.
        RichTextBox1.SelectionIndent += 10
    End Sub

    Private Sub btnIndentDec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIndentDec.Click
        ' Math.Max keeps the indent at zero or above, so an indent of 5 goes to 0 rather than -5.
        RichTextBox1.SelectionIndent = Math.Max(0, RichTextBox1.SelectionIndent - 10)
    End Sub

    Private Sub btnImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImage.Click, InsertImageToolStripMenuItem.Click
        Dim d As New OpenFileDialog
        d.Filter = "Images | *.bmp;*.gif;*.jpg;*.jpeg;*.png"
        If d.ShowDialog = DialogResult.OK Then
            ' The picture is pasted at the caret through the clipboard, as the control has no
            ' other way to take an image.
            Clipboard.SetImage(Image.FromFile(d.FileName))
            RichTextBox1.Paste()
        End If
    End Sub

    ''' <summary>
    ''' Shows the selection's state on the toolbar.
    ''' </summary>
    Private Sub ShowSelection() Handles RichTextBox1.SelectionChanged, RichTextBox1.Click
        ' When the selection mixes fonts, the buttons show the control font's style rather than
        ' the selection's.
        Dim f As Font = If(RichTextBox1.SelectionFont, RichTextBox1.Font)
        btnBold.Checked = f.Bold
        btnItalic.Checked = f.Italic
        btnUnderline.Checked = f.Underline
        txtFont.Text = f.Name
        ' Each button is compared with the same alignment value, so at most one of the three ends
        ' up checked.
        LeftAlign.Checked = RichTextBox1.SelectionAlignment = HorizontalAlignment.Left
        Centered.Checked = RichTextBox1.SelectionAlignment = HorizontalAlignment.Center
        RightAlign.Checked = RichTextBox1.SelectionAlignment = HorizontalAlignment.Right
    End Sub
#End Region

#Region " Print "
    Public Sub PrintNow()
        ' Printing starts only on OK, and BeginPrint then resets the character position before the
        ' first page.
        If PrintDialog1.ShowDialog = DialogResult.OK Then PrintDocument1.Print()
    End Sub

    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        ' Without this reset, a second print would start where the previous one ended.
        iPrintChar = 0
    End Sub

    ''' <summary>
    ''' Draws the document page by page; each page starts where the last one stopped.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' The returned index becomes the next page's start. With 5000 characters and a return of
        ' 1800, HasMorePages is True and the next page begins at 1800.
        iPrintChar = RichTextBox1.Print(iPrintChar, RichTextBox1.TextLength, e)
        ' Printing ends once the returned index reaches TextLength. An empty document ends after
        ' one page.
        e.HasMorePages = iPrintChar < RichTextBox1.TextLength
    End Sub
#End Region

End Class
