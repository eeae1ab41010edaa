<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSetDevice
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
        Me.LblDevice = New System.Windows.Forms.Label
        Me.ComboDevice = New System.Windows.Forms.ComboBox
        Me.BttnWrite = New System.Windows.Forms.Button
        Me.BttnClose = New System.Windows.Forms.Button
        Me.LblStatus = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LblDevice
        '
        Me.LblDevice.Location = New System.Drawing.Point(12, 15)
        Me.LblDevice.Name = "LblDevice"
        Me.LblDevice.Size = New System.Drawing.Size(60, 20)
        Me.LblDevice.TabIndex = 0
        Me.LblDevice.Text = "Device"
        '
        'ComboDevice
        '
        Me.ComboDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDevice.Location = New System.Drawing.Point(78, 12)
        Me.ComboDevice.Name = "ComboDevice"
        Me.ComboDevice.Size = New System.Drawing.Size(194, 21)
        Me.ComboDevice.TabIndex = 1
        '
        'BttnWrite
        '
        Me.BttnWrite.Location = New System.Drawing.Point(78, 45)
        Me.BttnWrite.Name = "BttnWrite"
        Me.BttnWrite.Size = New System.Drawing.Size(90, 25)
        Me.BttnWrite.TabIndex = 2
        Me.BttnWrite.Text = "Write"
        Me.BttnWrite.UseVisualStyleBackColor = True
        '
        'BttnClose
        '
        Me.BttnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BttnClose.Location = New System.Drawing.Point(182, 45)
        Me.BttnClose.Name = "BttnClose"
        Me.BttnClose.Size = New System.Drawing.Size(90, 25)
        Me.BttnClose.TabIndex = 3
        Me.BttnClose.Text = "Close"
        Me.BttnClose.UseVisualStyleBackColor = True
        '
        'LblStatus
        '
        Me.LblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblStatus.Location = New System.Drawing.Point(12, 82)
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.Size = New System.Drawing.Size(260, 22)
        Me.LblStatus.TabIndex = 4
        Me.LblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormSetDevice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BttnClose
        Me.ClientSize = New System.Drawing.Size(284, 116)
        Me.Controls.Add(Me.LblDevice)
        Me.Controls.Add(Me.ComboDevice)
        Me.Controls.Add(Me.BttnWrite)
        Me.Controls.Add(Me.BttnClose)
        Me.Controls.Add(Me.LblStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSetDevice"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Device setup"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblDevice As System.Windows.Forms.Label
    Friend WithEvents ComboDevice As System.Windows.Forms.ComboBox
    Friend WithEvents BttnWrite As System.Windows.Forms.Button
    Friend WithEvents BttnClose As System.Windows.Forms.Button
    Friend WithEvents LblStatus As System.Windows.Forms.Label

End Class
