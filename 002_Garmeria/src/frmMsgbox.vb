''' <summary>
''' Lets the user decide about static content by writing one eStaticContentAllowed value to the
''' cCreateEmails object given to the constructor and then closing. The caller can read
''' AllowStaticContent from that object after the form closes.
''' </summary>
Public Class frmMsgbox

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        ' YesOnce and NoOnce differ from Yes and No, which the all-buttons set.
        Me.cEmails.AllowStaticContent = cCreateEmails.eStaticContentAllowed.YesOnce
        Me.Close()
    End Sub


    Public Sub New(ByVal P As cCreateEmails)
        MyBase.New()
        InitializeComponent()
        Me.cEmails = P
    End Sub


    ''' <summary>
    ''' Set only by the constructor. Every button handler dereferences it, so the form must be built
    ''' through New(P).
    ''' </summary>
    Dim cEmails As cCreateEmails
    Private Sub btnYesAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYesAll.Click
        cEmails.AllowStaticContent = cCreateEmails.eStaticContentAllowed.Yes
        Me.Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        cEmails.AllowStaticContent = cCreateEmails.eStaticContentAllowed.NoOnce
        Me.Close()
    End Sub

    Private Sub btnNoAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNoAll.Click
        cEmails.AllowStaticContent = cCreateEmails.eStaticContentAllowed.No
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel is recorded as its own value, so closing through this button is distinguishable
        ' from any yes or no answer.
        cEmails.AllowStaticContent = cCreateEmails.eStaticContentAllowed.Cancel
        Me.Close()
    End Sub
End Class
