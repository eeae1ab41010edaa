<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPlot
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
        Me.components = New System.ComponentModel.Container
        Me.ZedPlot = New ZedGraph.ZedGraphControl
        Me.PanelBottom = New System.Windows.Forms.Panel
        Me.BttnPause = New System.Windows.Forms.Button
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'ZedPlot
        '
        Me.ZedPlot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ZedPlot.Location = New System.Drawing.Point(0, 0)
        Me.ZedPlot.Name = "ZedPlot"
        Me.ZedPlot.Size = New System.Drawing.Size(684, 425)
        Me.ZedPlot.TabIndex = 0
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.BttnPause)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 425)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(684, 36)
        Me.PanelBottom.TabIndex = 1
        '
        'BttnPause
        '
        Me.BttnPause.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BttnPause.Location = New System.Drawing.Point(587, 6)
        Me.BttnPause.Name = "BttnPause"
        Me.BttnPause.Size = New System.Drawing.Size(85, 25)
        Me.BttnPause.TabIndex = 0
        Me.BttnPause.Text = "Pause"
        Me.BttnPause.UseVisualStyleBackColor = True
        '
        'FormPlot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 461)
        Me.Controls.Add(Me.ZedPlot)
        Me.Controls.Add(Me.PanelBottom)
        Me.Name = "FormPlot"
        Me.Text = "Plot"
        Me.PanelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ZedPlot As ZedGraph.ZedGraphControl
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents BttnPause As System.Windows.Forms.Button

End Class
