Public Class frmFieldChooser
    Private MainForm As frmMain

    Public Sub New(ByVal Main As frmMain)
        MyBase.New()
        InitializeComponent()
        Me.MainForm = Main
    End Sub

    ''' <summary>
    ''' Puts the chosen field as %%Field%% at the caret of the main form's editor; cCreateEmails
    ''' replaces it per contact.
    ''' </summary>
    Private Sub lstFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.DoubleClick
        If lstFields.SelectedItem Is Nothing Then Exit Sub
        MainForm.RichTextBox1.SelectedText = "%%" & lstFields.SelectedItem.ToString & "%%"
        Me.Close()
    End Sub
End Class
