<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFieldChooser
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
        Me.lstFields = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'lstFields
        '
        Me.lstFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFields.Name = "lstFields"
        Me.lstFields.TabIndex = 0
        '
        'frmFieldChooser
        '
        Me.ClientSize = New System.Drawing.Size(180, 200)
        Me.Controls.Add(Me.lstFields)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmFieldChooser"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Dynamic Fields"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
End Class
