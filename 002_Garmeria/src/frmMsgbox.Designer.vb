<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMsgbox
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnNoAll = New System.Windows.Forms.Button
        Me.btnNo = New System.Windows.Forms.Button
        Me.btnYesAll = New System.Windows.Forms.Button
        Me.btnYes = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(14, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(411, 35)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "No dynamic content was created. Are you sure you want to send the email with stat" & _
            "ic content?"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(355, 55)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel Send"
        '
        'btnNoAll
        '
        Me.btnNoAll.Location = New System.Drawing.Point(270, 55)
        Me.btnNoAll.Name = "btnNoAll"
        Me.btnNoAll.Size = New System.Drawing.Size(79, 23)
        Me.btnNoAll.TabIndex = 9
        Me.btnNoAll.Text = "No to All"
        '
        'btnNo
        '
        Me.btnNo.Location = New System.Drawing.Point(185, 55)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(79, 23)
        Me.btnNo.TabIndex = 8
        Me.btnNo.Text = "No"
        '
        'btnYesAll
        '
        Me.btnYesAll.Location = New System.Drawing.Point(100, 55)
        Me.btnYesAll.Name = "btnYesAll"
        Me.btnYesAll.Size = New System.Drawing.Size(79, 23)
        Me.btnYesAll.TabIndex = 7
        Me.btnYesAll.Text = "Yes to All"
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(15, 55)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(79, 23)
        Me.btnYes.TabIndex = 6
        Me.btnYes.Text = "Yes"
        '
        'frmMsgbox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(449, 101)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNoAll)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnYesAll)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMsgbox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Garmeria"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNoAll As System.Windows.Forms.Button
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnYesAll As System.Windows.Forms.Button
    Friend WithEvents btnYes As System.Windows.Forms.Button
End Class
