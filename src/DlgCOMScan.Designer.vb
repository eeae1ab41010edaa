<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgCOMScan
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblScan = New System.Windows.Forms.Label
        Me.ProgressScan = New System.Windows.Forms.ProgressBar
        Me.BttnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LblScan
        '
        Me.LblScan.Location = New System.Drawing.Point(12, 15)
        Me.LblScan.Name = "LblScan"
        Me.LblScan.Size = New System.Drawing.Size(300, 20)
        Me.LblScan.TabIndex = 0
        '
        'ProgressScan
        '
        Me.ProgressScan.Location = New System.Drawing.Point(12, 42)
        Me.ProgressScan.Maximum = 32
        Me.ProgressScan.Name = "ProgressScan"
        Me.ProgressScan.Size = New System.Drawing.Size(300, 20)
        Me.ProgressScan.TabIndex = 1
        '
        'BttnCancel
        '
        Me.BttnCancel.Location = New System.Drawing.Point(237, 75)
        Me.BttnCancel.Name = "BttnCancel"
        Me.BttnCancel.Size = New System.Drawing.Size(75, 25)
        Me.BttnCancel.TabIndex = 2
        Me.BttnCancel.Text = "Cancel"
        Me.BttnCancel.UseVisualStyleBackColor = True
        '
        'DlgCOMScan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 112)
        Me.Controls.Add(Me.LblScan)
        Me.Controls.Add(Me.ProgressScan)
        Me.Controls.Add(Me.BttnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgCOMScan"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Serial port scan"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblScan As System.Windows.Forms.Label
    Friend WithEvents ProgressScan As System.Windows.Forms.ProgressBar
    Friend WithEvents BttnCancel As System.Windows.Forms.Button

End Class
