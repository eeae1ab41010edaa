<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.GroupProcesses = New System.Windows.Forms.GroupBox
        Me.BttnPlot = New System.Windows.Forms.Button
        Me.ChkReadProc = New System.Windows.Forms.CheckBox
        Me.LblProcValue = New System.Windows.Forms.Label
        Me.LblProcName = New System.Windows.Forms.Label
        Me.GroupDevice = New System.Windows.Forms.GroupBox
        Me.LblPdf = New System.Windows.Forms.Label
        Me.AssistanceLabel = New System.Windows.Forms.Label
        Me.ForumLink = New System.Windows.Forms.LinkLabel
        Me.GroupParameters = New System.Windows.Forms.GroupBox
        Me.PicturePar01 = New System.Windows.Forms.PictureBox
        Me.ComboPar01 = New System.Windows.Forms.ComboBox
        Me.LblPar01 = New System.Windows.Forms.Label
        Me.TxtConfig = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupSetPoints = New System.Windows.Forms.GroupBox
        Me.WebLink = New System.Windows.Forms.LinkLabel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupCommunication = New System.Windows.Forms.GroupBox
        Me.LblStatus = New System.Windows.Forms.Label
        Me.BttnWrite = New System.Windows.Forms.Button
        Me.BttnRead = New System.Windows.Forms.Button
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnglishMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeutschMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ItalianoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMain = New System.Windows.Forms.ToolStrip
        Me.BttnOpen = New System.Windows.Forms.ToolStripButton
        Me.BttnSave = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLblSerial = New System.Windows.Forms.ToolStripLabel
        Me.BttnAutoMan = New System.Windows.Forms.ToolStripButton
        Me.ToolStripComboSerial = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripComboBaudRate = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripLblIDslave = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripComboID = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.ToolTipParam = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerProc = New System.Windows.Forms.Timer(Me.components)
        Me.PrintForm1 = New Microsoft.VisualBasic.PowerPacks.Printing.PrintForm(Me.components)
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog
        Me.ComboBoxDevice = New LabSoftView.NoWheelCombobox
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupProcesses.SuspendLayout()
        Me.GroupDevice.SuspendLayout()
        Me.GroupParameters.SuspendLayout()
        CType(Me.PicturePar01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupCommunication.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        resources.ApplyResources(Me.SplitContainer1.Panel1, "SplitContainer1.Panel1")
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupProcesses)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupDevice)
        Me.SplitContainer1.Panel1.ForeColor = System.Drawing.Color.Black
        '
        'SplitContainer1.Panel2
        '
        resources.ApplyResources(Me.SplitContainer1.Panel2, "SplitContainer1.Panel2")
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel2.Controls.Add(Me.AssistanceLabel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ForumLink)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupParameters)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TxtConfig)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupSetPoints)
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebLink)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PictureBox1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupCommunication)
        '
        'GroupProcesses
        '
        resources.ApplyResources(Me.GroupProcesses, "GroupProcesses")
        Me.GroupProcesses.BackColor = System.Drawing.SystemColors.Control
        Me.GroupProcesses.Controls.Add(Me.BttnPlot)
        Me.GroupProcesses.Controls.Add(Me.ChkReadProc)
        Me.GroupProcesses.Controls.Add(Me.LblProcValue)
        Me.GroupProcesses.Controls.Add(Me.LblProcName)
        Me.GroupProcesses.Name = "GroupProcesses"
        Me.GroupProcesses.TabStop = False
        '
        'BttnPlot
        '
        Me.BttnPlot.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.BttnPlot, "BttnPlot")
        Me.BttnPlot.Name = "BttnPlot"
        Me.BttnPlot.UseVisualStyleBackColor = True
        '
        'ChkReadProc
        '
        resources.ApplyResources(Me.ChkReadProc, "ChkReadProc")
        Me.ChkReadProc.ForeColor = System.Drawing.Color.Black
        Me.ChkReadProc.Name = "ChkReadProc"
        Me.ChkReadProc.UseVisualStyleBackColor = True
        '
        'LblProcValue
        '
        resources.ApplyResources(Me.LblProcValue, "LblProcValue")
        Me.LblProcValue.ForeColor = System.Drawing.Color.Red
        Me.LblProcValue.Name = "LblProcValue"
        '
        'LblProcName
        '
        resources.ApplyResources(Me.LblProcName, "LblProcName")
        Me.LblProcName.ForeColor = System.Drawing.Color.Red
        Me.LblProcName.Name = "LblProcName"
        '
        'GroupDevice
        '
        Me.GroupDevice.BackColor = System.Drawing.SystemColors.Control
        Me.GroupDevice.Controls.Add(Me.LblPdf)
        Me.GroupDevice.Controls.Add(Me.ComboBoxDevice)
        resources.ApplyResources(Me.GroupDevice, "GroupDevice")
        Me.GroupDevice.Name = "GroupDevice"
        Me.GroupDevice.TabStop = False
        '
        'LblPdf
        '
        Me.LblPdf.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LblPdf.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.LblPdf, "LblPdf")
        Me.LblPdf.Name = "LblPdf"
        '
        'AssistanceLabel
        '
        resources.ApplyResources(Me.AssistanceLabel, "AssistanceLabel")
        Me.AssistanceLabel.BackColor = System.Drawing.Color.White
        Me.AssistanceLabel.ForeColor = System.Drawing.Color.Blue
        Me.AssistanceLabel.Name = "AssistanceLabel"
        '
        'ForumLink
        '
        resources.ApplyResources(Me.ForumLink, "ForumLink")
        Me.ForumLink.BackColor = System.Drawing.Color.White
        Me.ForumLink.Name = "ForumLink"
        Me.ForumLink.TabStop = True
        '
        'GroupParameters
        '
        resources.ApplyResources(Me.GroupParameters, "GroupParameters")
        Me.GroupParameters.Controls.Add(Me.PicturePar01)
        Me.GroupParameters.Controls.Add(Me.ComboPar01)
        Me.GroupParameters.Controls.Add(Me.LblPar01)
        Me.GroupParameters.Name = "GroupParameters"
        Me.GroupParameters.TabStop = False
        '
        'PicturePar01
        '
        resources.ApplyResources(Me.PicturePar01, "PicturePar01")
        Me.PicturePar01.Name = "PicturePar01"
        Me.PicturePar01.TabStop = False
        '
        'ComboPar01
        '
        Me.ComboPar01.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ComboPar01, "ComboPar01")
        Me.ComboPar01.ForeColor = System.Drawing.Color.Black
        Me.ComboPar01.FormattingEnabled = True
        Me.ComboPar01.Name = "ComboPar01"
        '
        'LblPar01
        '
        resources.ApplyResources(Me.LblPar01, "LblPar01")
        Me.LblPar01.Name = "LblPar01"
        '
        'TxtConfig
        '
        resources.ApplyResources(Me.TxtConfig, "TxtConfig")
        Me.TxtConfig.Name = "TxtConfig"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Name = "Label1"
        '
        'GroupSetPoints
        '
        resources.ApplyResources(Me.GroupSetPoints, "GroupSetPoints")
        Me.GroupSetPoints.Name = "GroupSetPoints"
        Me.GroupSetPoints.TabStop = False
        '
        'WebLink
        '
        resources.ApplyResources(Me.WebLink, "WebLink")
        Me.WebLink.BackColor = System.Drawing.Color.White
        Me.WebLink.Name = "WebLink"
        Me.WebLink.TabStop = True
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'GroupCommunication
        '
        Me.GroupCommunication.Controls.Add(Me.LblStatus)
        Me.GroupCommunication.Controls.Add(Me.BttnWrite)
        Me.GroupCommunication.Controls.Add(Me.BttnRead)
        resources.ApplyResources(Me.GroupCommunication, "GroupCommunication")
        Me.GroupCommunication.Name = "GroupCommunication"
        Me.GroupCommunication.TabStop = False
        '
        'LblStatus
        '
        resources.ApplyResources(Me.LblStatus, "LblStatus")
        Me.LblStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblStatus.Name = "LblStatus"
        '
        'BttnWrite
        '
        Me.BttnWrite.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.BttnWrite, "BttnWrite")
        Me.BttnWrite.Name = "BttnWrite"
        Me.BttnWrite.UseVisualStyleBackColor = True
        '
        'BttnRead
        '
        Me.BttnRead.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.BttnRead, "BttnRead")
        Me.BttnRead.Name = "BttnRead"
        Me.BttnRead.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.OptionsMenuItem, Me.AboutToolStripMenu})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ToolStripMenuItem1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        resources.ApplyResources(Me.FileToolStripMenuItem, "FileToolStripMenuItem")
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        resources.ApplyResources(Me.OpenToolStripMenuItem, "OpenToolStripMenuItem")
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        resources.ApplyResources(Me.SaveToolStripMenuItem, "SaveToolStripMenuItem")
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        resources.ApplyResources(Me.SaveAsToolStripMenuItem, "SaveAsToolStripMenuItem")
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        resources.ApplyResources(Me.ExitToolStripMenuItem, "ExitToolStripMenuItem")
        '
        'OptionsMenuItem
        '
        Me.OptionsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LanguageToolStripMenuItem})
        Me.OptionsMenuItem.Name = "OptionsMenuItem"
        resources.ApplyResources(Me.OptionsMenuItem, "OptionsMenuItem")
        '
        'LanguageToolStripMenuItem
        '
        Me.LanguageToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnglishMenuItem, Me.DeutschMenuItem, Me.ItalianoMenuItem})
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        resources.ApplyResources(Me.LanguageToolStripMenuItem, "LanguageToolStripMenuItem")
        '
        'EnglishMenuItem
        '
        Me.EnglishMenuItem.Name = "EnglishMenuItem"
        resources.ApplyResources(Me.EnglishMenuItem, "EnglishMenuItem")
        '
        'DeutschMenuItem
        '
        Me.DeutschMenuItem.Name = "DeutschMenuItem"
        resources.ApplyResources(Me.DeutschMenuItem, "DeutschMenuItem")
        '
        'ItalianoMenuItem
        '
        Me.ItalianoMenuItem.Name = "ItalianoMenuItem"
        resources.ApplyResources(Me.ItalianoMenuItem, "ItalianoMenuItem")
        '
        'AboutToolStripMenu
        '
        Me.AboutToolStripMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.AboutToolStripMenu.Name = "AboutToolStripMenu"
        resources.ApplyResources(Me.AboutToolStripMenu, "AboutToolStripMenu")
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        resources.ApplyResources(Me.AboutToolStripMenuItem, "AboutToolStripMenuItem")
        '
        'ToolStripMain
        '
        Me.ToolStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BttnOpen, Me.BttnSave, Me.ToolStripButton1, Me.ToolStripSep1, Me.ToolStripLblSerial, Me.BttnAutoMan, Me.ToolStripComboSerial, Me.ToolStripComboBaudRate, Me.ToolStripLblIDslave, Me.ToolStripComboID, Me.ToolStripSep2})
        resources.ApplyResources(Me.ToolStripMain, "ToolStripMain")
        Me.ToolStripMain.Name = "ToolStripMain"
        '
        'BttnOpen
        '
        Me.BttnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BttnOpen, "BttnOpen")
        Me.BttnOpen.Name = "BttnOpen"
        '
        'BttnSave
        '
        Me.BttnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BttnSave, "BttnSave")
        Me.BttnSave.Name = "BttnSave"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'ToolStripSep1
        '
        Me.ToolStripSep1.Name = "ToolStripSep1"
        resources.ApplyResources(Me.ToolStripSep1, "ToolStripSep1")
        '
        'ToolStripLblSerial
        '
        Me.ToolStripLblSerial.Name = "ToolStripLblSerial"
        resources.ApplyResources(Me.ToolStripLblSerial, "ToolStripLblSerial")
        '
        'BttnAutoMan
        '
        resources.ApplyResources(Me.BttnAutoMan, "BttnAutoMan")
        Me.BttnAutoMan.Checked = True
        Me.BttnAutoMan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BttnAutoMan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.BttnAutoMan.Name = "BttnAutoMan"
        '
        'ToolStripComboSerial
        '
        Me.ToolStripComboSerial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboSerial.Name = "ToolStripComboSerial"
        resources.ApplyResources(Me.ToolStripComboSerial, "ToolStripComboSerial")
        '
        'ToolStripComboBaudRate
        '
        Me.ToolStripComboBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBaudRate.Name = "ToolStripComboBaudRate"
        resources.ApplyResources(Me.ToolStripComboBaudRate, "ToolStripComboBaudRate")
        '
        'ToolStripLblIDslave
        '
        Me.ToolStripLblIDslave.Name = "ToolStripLblIDslave"
        resources.ApplyResources(Me.ToolStripLblIDslave, "ToolStripLblIDslave")
        '
        'ToolStripComboID
        '
        Me.ToolStripComboID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboID.Name = "ToolStripComboID"
        resources.ApplyResources(Me.ToolStripComboID, "ToolStripComboID")
        '
        'ToolStripSep2
        '
        Me.ToolStripSep2.Name = "ToolStripSep2"
        resources.ApplyResources(Me.ToolStripSep2, "ToolStripSep2")
        '
        'TimerProc
        '
        Me.TimerProc.Interval = 1000
        '
        'PrintForm1
        '
        Me.PrintForm1.DocumentName = "document"
        Me.PrintForm1.Form = Me
        Me.PrintForm1.PrintAction = System.Drawing.Printing.PrintAction.PrintToPrinter
        Me.PrintForm1.PrinterSettings = CType(resources.GetObject("PrintForm1.PrinterSettings"), System.Drawing.Printing.PrinterSettings)
        Me.PrintForm1.PrintFileName = Nothing
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'ComboBoxDevice
        '
        Me.ComboBoxDevice.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxDevice, "ComboBoxDevice")
        Me.ComboBoxDevice.Name = "ComboBoxDevice"
        '
        'FormMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStripMain)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FormMain"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupProcesses.ResumeLayout(False)
        Me.GroupProcesses.PerformLayout()
        Me.GroupDevice.ResumeLayout(False)
        Me.GroupParameters.ResumeLayout(False)
        Me.GroupParameters.PerformLayout()
        CType(Me.PicturePar01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupCommunication.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStripMain.ResumeLayout(False)
        Me.ToolStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMain As System.Windows.Forms.ToolStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupDevice As System.Windows.Forms.GroupBox
    Friend WithEvents BttnOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents BttnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripComboSerial As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripComboID As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripComboBaudRate As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLblSerial As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLblIDslave As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ComboBoxDevice As NoWheelCombobox
    Friend WithEvents GroupParameters As System.Windows.Forms.GroupBox
    Friend WithEvents PicturePar01 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboPar01 As System.Windows.Forms.ComboBox
    Friend WithEvents LblPar01 As System.Windows.Forms.Label
    Friend WithEvents GroupSetPoints As System.Windows.Forms.GroupBox
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupCommunication As System.Windows.Forms.GroupBox
    Friend WithEvents BttnWrite As System.Windows.Forms.Button
    Friend WithEvents BttnRead As System.Windows.Forms.Button
    Friend WithEvents LblStatus As System.Windows.Forms.Label
    Friend WithEvents BttnAutoMan As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolTipParam As System.Windows.Forms.ToolTip
    Friend WithEvents TimerProc As System.Windows.Forms.Timer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents WebLink As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupProcesses As System.Windows.Forms.GroupBox
    Friend WithEvents LblProcValue As System.Windows.Forms.Label
    Friend WithEvents LblProcName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BttnPlot As System.Windows.Forms.Button
    Friend WithEvents ChkReadProc As System.Windows.Forms.CheckBox
    Friend WithEvents AboutToolStripMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LblPdf As System.Windows.Forms.Label
    Friend WithEvents TxtConfig As System.Windows.Forms.TextBox
    Friend WithEvents OptionsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnglishMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeutschMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItalianoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintForm1 As Microsoft.VisualBasic.PowerPacks.Printing.PrintForm
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents ForumLink As System.Windows.Forms.LinkLabel
    Friend WithEvents AssistanceLabel As System.Windows.Forms.Label

End Class
