''' <summary>
''' Shows an HTML string in a WebBrowser. The constructor stores the string, Load starts a
''' navigation, and the Navigated handler writes the string into the document body.
''' </summary>
Public Class frmPreview
    Dim HTML As String


    Public Sub New(ByVal HTML As String)
        MyBase.New()
        InitializeComponent()
        Me.HTML = HTML
    End Sub

    Private Sub frmPreview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Navigating first gives the control a Document whose Body can be filled once Navigated
        ' fires.
        Me.WebBrowser1.Navigate("")

    End Sub

    Private Sub WebBrowser1_Navigated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser1.Navigated
        Try
            Me.WebBrowser1.Document.Body.InnerHtml = HTML
        Catch ex As Exception
            MsgBox("Could not show the preview: " & ex.Message, MsgBoxStyle.Information)

        End Try
    End Sub
End Class
