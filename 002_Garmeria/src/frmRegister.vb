''' <summary>
''' Activates the product with the typed key and email, retrying until the activation call returns
''' something other than "Fail" or about eleven seconds pass. On success the returned text is saved
''' under the machine fingerprint in the application-data folder, and the main form from the
''' constructor is marked activated.
''' </summary>
Public Class frmRegister

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Dim MC As New activatepuppy.activate
        ' T counts one-second timer ticks, and the loop stops once T exceeds 10, after about 11
        ' ticks.
        T = 0
        Tim = New System.Windows.Forms.Timer
        Tim.Interval = 1000
        Tim.Enabled = True
        Dim r As String
        Me.Cursor = Cursors.WaitCursor
        r = "Fail"
        Do Until r <> "Fail" Or T > 10
            r = MC.ActivateProduct(Me.txtRegistration.Text, Me.txtEmail.Text, GetFingerPrint())
            If r <> "Fail" Then
                Try
                    Dim P As String
                    P = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & GetFingerPrint() & ".pcf"
                    ' If writing or updating the main form throws, the error is ignored and the
                    ' loop calls ActivateProduct again.
                    System.IO.File.WriteAllText(P, r)
                    MsgBox("Product Activation successful!", MsgBoxStyle.Information)
                    Me.MainForm.Activated = True
                    Me.MainForm.ActivateProductToolStripMenuItem.Enabled = False
                    Me.Close()
                    Me.Cursor = Cursors.Default
                    Exit Sub
                Catch ex As Exception
                End Try

            End If
            ' Tick events are processed only here, so without this call T never grows and the loop
            ' ends only on success.
            Application.DoEvents()

        Loop

        ' Reached only when every attempt returned "Fail" until the tick limit.
        MsgBox("Product Activation failed.", MsgBoxStyle.Information)
        Me.Cursor = Cursors.Default


    End Sub
    Dim MainForm As frmMain
    Public Sub New(ByVal P As frmMain)
        MyBase.New()
        InitializeComponent()
        Me.MainForm = P
    End Sub
    ''' <summary>
    ''' A new timer is created on every click.
    ''' </summary>
    Dim WithEvents Tim As Timer
    Dim T As Single
    Private Sub Tim_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tim.Tick
        T = T + 1

    End Sub
End Class
