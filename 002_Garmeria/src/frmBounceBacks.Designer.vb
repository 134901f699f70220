<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBounceBacks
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
        Me.dgBounces = New System.Windows.Forms.DataGridView
        Me.colEmail = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAction = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colMailingList = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDetails = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pbProgress = New System.Windows.Forms.ProgressBar
        Me.lblStatus = New System.Windows.Forms.Label
        Me.btnBlock = New System.Windows.Forms.Button
        Me.btnSubscriptions = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        CType(Me.dgBounces, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgBounces
        '
        Me.dgBounces.AllowUserToAddRows = False
        Me.dgBounces.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgBounces.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colEmail, Me.colAction, Me.colMailingList, Me.colDetails})
        Me.dgBounces.Location = New System.Drawing.Point(12, 12)
        Me.dgBounces.Name = "dgBounces"
        Me.dgBounces.ReadOnly = True
        Me.dgBounces.Size = New System.Drawing.Size(616, 290)
        Me.dgBounces.TabIndex = 0
        '
        'colEmail
        '
        Me.colEmail.HeaderText = "Email"
        Me.colEmail.Name = "colEmail"
        Me.colEmail.Width = 180
        '
        'colAction
        '
        Me.colAction.HeaderText = "Action"
        Me.colAction.Name = "colAction"
        '
        'colMailingList
        '
        Me.colMailingList.HeaderText = "Mailing List"
        Me.colMailingList.Name = "colMailingList"
        '
        'colDetails
        '
        Me.colDetails.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDetails.HeaderText = "Details"
        Me.colDetails.Name = "colDetails"
        '
        'pbProgress
        '
        Me.pbProgress.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pbProgress.Location = New System.Drawing.Point(12, 310)
        Me.pbProgress.Name = "pbProgress"
        Me.pbProgress.Size = New System.Drawing.Size(616, 16)
        Me.pbProgress.TabIndex = 1
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Location = New System.Drawing.Point(12, 332)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(616, 20)
        Me.lblStatus.TabIndex = 2
        '
        'btnBlock
        '
        Me.btnBlock.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.btnBlock.Enabled = False
        Me.btnBlock.Location = New System.Drawing.Point(12, 362)
        Me.btnBlock.Name = "btnBlock"
        Me.btnBlock.Size = New System.Drawing.Size(160, 23)
        Me.btnBlock.TabIndex = 3
        Me.btnBlock.Text = "Add Bounces to Blocked"
        '
        'btnSubscriptions
        '
        Me.btnSubscriptions.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.btnSubscriptions.Enabled = False
        Me.btnSubscriptions.Location = New System.Drawing.Point(178, 362)
        Me.btnSubscriptions.Name = "btnSubscriptions"
        Me.btnSubscriptions.Size = New System.Drawing.Size(160, 23)
        Me.btnSubscriptions.TabIndex = 4
        Me.btnSubscriptions.Text = "Process Subscriptions"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(553, 362)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        '
        'frmBounceBacks
        '
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(640, 397)
        Me.Controls.Add(Me.dgBounces)
        Me.Controls.Add(Me.pbProgress)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnBlock)
        Me.Controls.Add(Me.btnSubscriptions)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "frmBounceBacks"
        Me.Text = "Bounce Backs"
        CType(Me.dgBounces, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents dgBounces As System.Windows.Forms.DataGridView
    Friend WithEvents colEmail As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAction As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMailingList As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDetails As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pbProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnBlock As System.Windows.Forms.Button
    Friend WithEvents btnSubscriptions As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
