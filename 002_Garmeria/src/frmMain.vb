Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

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
    Public Event NameChanged As NameChangedEventHandler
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
    Private WithEvents Timer1 As Timer
End Class
