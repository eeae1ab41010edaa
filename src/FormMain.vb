' Main window of a Modbus configuration tool. It loads a device description and a configuration
' file, builds rows of parameter, set point and process controls at run time from ActDevice, and
' moves values between those controls, the configuration in memory and the serial device. Editing
' a control stores a validated value into ActDevice's configuration, and RefreshData then redraws
' every control from it. Read copies device words into the configuration, and Write sends only the
' words that differ from what myModbus reports; TestCom and MatchDevice run before either one.
' Continuous reading drives TimerProc, which shows process values and can stream them to a
' FormPlot window, while Settings.Instance carries port, baud rate, slave ID, language, window
' size and the last configuration path between runs.
Imports Protocollo
Imports System.ComponentModel

Public Class FormMain

    ''' <summary>
    ''' Parallel arrays with one entry per laid-out parameter row, rebuilt by every LayoutParameters
    ''' call; position k of each array belongs to the same row.
    ''' </summary>
    Private ParLabels As Label()
    ''' <summary>
    ''' Typed as Control because a row holds a ComboBox for list parameters and a TextBox for all
    ''' others; each element's Tag holds the parameter's index into ActDevice.Parameters.
    ''' </summary>
    Private ParCombos As Control()
    Private ParPictures As PictureBox()

    ''' <summary>
    ''' Hold only the visible set points, packed from position 0, so the array position and the set
    ''' point index can differ: if set points 0 and 2 are visible, SP_Text(1).Tag is 2.
    ''' </summary>
    Private SP_Labels As Label()
    Private SP_Text As TextBox()

    ''' <summary>
    ''' Indexed the same way as ActDevice.Processes; TimerProc_Tick writes the live values into
    ''' ProcValueLabels.
    ''' </summary>
    Private ProcNameLabels As Label()
    Private ProcValueLabels As Label()

    ''' <summary>
    ''' Created in FormMain_Load and replaced whenever a device is reloaded, so it is always bound
    ''' to the current ActDevice.
    ''' </summary>
    Private myModbus As Modbus
    ''' <summary>
    ''' WithEvents so that plotClose can handle its FormClosed; it stays Nothing until the first
    ''' plot is opened, and TimerProc_Tick checks for that.
    ''' </summary>
    Private WithEvents frmPlot As FormPlot

    ''' <summary>
    ''' TxtConfig must hold exactly this text before FormSetDevice is opened.
    ''' </summary>
    Private Const enterConfig As String = "8932541"
    ''' <summary>
    ''' Counts clicks on Label1; it is reset only when the code in TxtConfig is accepted.
    ''' </summary>
    Private numConfClick As Integer = 0

    ''' <summary>
    ''' Set while RefreshData writes control text; assigning a combo's Text raises
    ''' SelectedIndexChanged, and StoreParameter exits on this flag so the displayed value is not
    ''' stored back into the configuration or refreshed again recursively.
    ''' </summary>
    Private doingRefresh As Boolean = False

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Application.Exit()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                           Handles OpenToolStripMenuItem.Click
        ' Limits the dialog to configuration files with the .atr extension.
        OpenFileDialog.Filter = "Configurations (*.atr)|*.atr"

        If OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Open(OpenFileDialog.FileName)

        End If
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                           Handles SaveToolStripMenuItem.Click
        ' Reuses the last configuration path when that file still exists; otherwise it asks for a
        ' name as Save As does.
        If System.IO.File.Exists(Settings.Instance.LastConfiguration) Then
            Save(Settings.Instance.LastConfiguration)
        Else
            SaveFileDialog.Filter = "Configurations (*.atr)|*.atr"
            If SaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Save(SaveFileDialog.FileName)
            End If
        End If
        ' Repaints the groups so that Form_Paint rebuilds the title from the saved path and the
        ' configuration's Modified flag.
        Me.Refresh()
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                           Handles SaveAsToolStripMenuItem.Click
        SaveFileDialog.Filter = "Configurations (*.atr)|*.atr"
        If SaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Save(SaveFileDialog.FileName)
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Loads a configuration file: it reloads the selected device, replaces ActDevice with the
    ''' device built from the file, rebuilds all three control groups and shows them again. The
    ''' groups stay hidden during the rebuild so the controls are not drawn one by one.
    ''' </summary>
    Private Sub Open(ByVal fileName As String)
        Dim c As Control

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        GroupParameters.Visible = False
        GroupSetPoints.Visible = False
        GroupProcesses.Visible = False

        ' Runs the same reload as picking a device in the combo, using its current text, before
        ' the file's device replaces ActDevice; this also rebuilds myModbus with the stored port,
        ' ID and baud rate.
        ComboBoxDevice_SelectedIndexChanged(0, Nothing)

        ' A corrupted file only raises a warning; loading goes on with whatever Configuration.Load
        ' returned.
        Dim conf As Configuration = Configuration.Load(fileName)
        If conf.CorruptedFile Then
            MsgBox(My.Resources.Messages.WrongConfFile & ".", MsgBoxStyle.Critical, Application.ProductName)
        End If

        'Store the selected device
        ActDevice = Device.LoadDevice(conf)
        Settings.Instance.LastConfiguration = fileName

        ' With no device files found, the combo shows a placeholder entry and the communication
        ' and process groups are disabled, but the layouts below still run against ActDevice.
        If ComboBoxDevice.Items.Count > 0 Then
            ComboBoxDevice.Text = conf.DeviceName
            ActDevice = Device.LoadDevice(conf)
            Settings.Instance.LastConfiguration = fileName
        Else
            ComboBoxDevice.Items.Add(My.Resources.Messages.NoDevices)
            ComboBoxDevice.Text = My.Resources.Messages.NoDevices
            GroupCommunication.Enabled = False
            GroupProcesses.Enabled = False
        End If

        ' Parameters are laid out first because LayoutSetPoints sizes its group from
        ' GroupParameters' position and height.
        LayoutParameters()
        LayoutSetPoints()
        LayoutProcesses()

        For Each c In GroupParameters.Controls
            If TypeOf c Is TextBox Or TypeOf c Is ComboBox Then
                c.Select()
            End If
        Next

        BttnRead.Focus()
        ' The groups are shown only once every control has been added.
        GroupParameters.Visible = True
        GroupSetPoints.Visible = True
        GroupProcesses.Visible = True
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes the current device family's configuration to fileName. If ActDevice is neither
    ''' family, nothing is written, yet LastConfiguration is still updated.
    ''' </summary>
    Private Sub Save(ByVal fileName As String)
        If TypeOf (ActDevice) Is DeviceFamily1 Then
            DirectCast(ActDevice, DeviceFamily1).Configuration.Save(fileName)
        ElseIf TypeOf (ActDevice) Is DeviceFamily2 Then
            DirectCast(ActDevice, DeviceFamily2).Configuration.Save(fileName)
        End If

        ' The title and the next plain Save use this path.
        Settings.Instance.LastConfiguration = fileName
    End Sub

    ''' <summary>
    ''' Builds one text box and one label per visible set point in a single column: boxes at x 6,
    ''' labels at x 108 beside them. Each row advances by the box height plus 10, and the label sits
    ''' 4 pixels below its box's top; with a box height of 20, boxes land at y 19, 49, 79 and labels
    ''' at 23, 53, 83.
    ''' </summary>
    Private Sub LayoutSetPoints()
        Dim locLbl As New Point(108, 23)
        Dim locText As New Point(6, 19)
        Dim indVisSetPoint As Integer = 0
        Dim sp As SetPoint
        Dim i As Integer

        ' With no device loaded, nothing is cleared, and the arrays keep their previous contents.
        If ActDevice Is Nothing Then Exit Sub

        GroupSetPoints.Controls.Clear()
        ' The group takes GroupCommunication's width and is stretched so its bottom lines up with
        ' GroupParameters' bottom.
        GroupSetPoints.Width = GroupCommunication.Width
        GroupSetPoints.Height = (GroupParameters.Location.Y + GroupParameters.Height) - GroupSetPoints.Location.Y

        ' The arrays are sized from VisibleSetPoints but filled only at set points whose Visible
        ' is set, so the two counts are expected to agree.
        ReDim SP_Labels(ActDevice.VisibleSetPoints - 1)
        ReDim SP_Text(ActDevice.VisibleSetPoints - 1)

        'First set the Textboxes, then the Labels    
        For i = 0 To ActDevice.SetPoints.Count - 1
            sp = ActDevice.SetPoints(i)
            'So, I can set the visible property to the label and textboxes
            If sp.Visible Then
                'Expand the groupbox size
                If locText.Y + ComboPar01.Size.Height > GroupSetPoints.Height Then GroupSetPoints.Height = locText.Y + ComboPar01.Size.Height + 10

                SP_Text(indVisSetPoint) = New TextBox
                SP_Text(indVisSetPoint).Location = locText
                SP_Text(indVisSetPoint).Size = New Size(100, LblPar01.Size.Height)
                locText = New Point(SP_Text(indVisSetPoint).Location.X, _
                SP_Text(indVisSetPoint).Location.Y + SP_Text(indVisSetPoint).Size.Height + 10)
                SP_Text(indVisSetPoint).BackColor = ComboPar01.BackColor
                SP_Text(indVisSetPoint).ForeColor = ComboPar01.ForeColor
                SP_Text(indVisSetPoint).Font = ComboPar01.Font
                SP_Text(indVisSetPoint).Tag = i 'I save the index to the tag field
                ' Family 2 formats from the set point definition plus the stored word; family 1
                ' formats from the word alone.
                If TypeOf ActDevice Is DeviceFamily2 Then
                    SP_Text(indVisSetPoint).Text = DirectCast(ActDevice, DeviceFamily2).FormatSetPoint(sp, _
                     DirectCast(ActDevice, DeviceFamily2).Configuration.SetPoints(i))
                ElseIf TypeOf ActDevice Is DeviceFamily1 Then
                    SP_Text(indVisSetPoint).Text = DirectCast(ActDevice, DeviceFamily1).FormatSetPoint( _
                    DirectCast(ActDevice, DeviceFamily1).Configuration.SetPoints(i))
                End If

                'Validate event
                AddHandler SP_Text(indVisSetPoint).Validating, _
                    New CancelEventHandler(AddressOf SP_Text_Validating)
                'KeyPress
                AddHandler SP_Text(indVisSetPoint).KeyPress, _
                    New KeyPressEventHandler(AddressOf Combo_KeyPress)

                ' Validating stores the typed value when focus leaves the box; KeyPress lets Enter
                ' move to the next control, which raises that Validating.
                GroupSetPoints.Controls.Add(SP_Text(indVisSetPoint))

                SP_Labels(indVisSetPoint) = New Label

                SP_Labels(indVisSetPoint).Location = locLbl
                ' The next label follows the next text box row, 4 pixels lower.
                locLbl = New Point(SP_Labels(indVisSetPoint).Location.X, locText.Y + 4)
                SP_Labels(indVisSetPoint).TextAlign = ContentAlignment.MiddleLeft
                SP_Labels(indVisSetPoint).Font = ComboPar01.Font
                ' The label stretches to 5 pixels short of the group's right edge.
                SP_Labels(indVisSetPoint).Size = New Size(GroupSetPoints.Size.Width - locLbl.X - 5, 18)
                SP_Labels(indVisSetPoint).Text = sp.Name
                GroupSetPoints.Controls.Add(SP_Labels(indVisSetPoint))

                indVisSetPoint = indVisSetPoint + 1
            End If
        Next i


    End Sub

    ''' <summary>
    ''' Builds one row per parameter, made of a two-digit number label, an input control and a
    ''' picture showing the name. Rows stack down a column and wrap into a new column to the right
    ''' once the group's height is reached, widening the group as needed. Row geometry is copied
    ''' from the designer controls LblPar01, ComboPar01 and PicturePar01, which are cleared from the
    ''' group along with everything else.
    ''' </summary>
    Private Sub LayoutParameters()
        Dim locLbl As Point = LblPar01.Location
        Dim locTxt As Point = ComboPar01.Location
        Dim locPic As Point = PicturePar01.Location
        Dim cont As Integer = 0
        Dim par As Parameter
        Dim nameFont As System.Drawing.Font
        Dim enabledBrush As System.Drawing.SolidBrush
        Dim disabledBrush As System.Drawing.SolidBrush
        Dim picgr As System.Drawing.Graphics

        If ActDevice Is Nothing Then Exit Sub

        ' The brushes and font serve only to draw names into generated bitmaps and are disposed
        ' after the loop.
        enabledBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        disabledBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Gray)

        ' Names are drawn at 17 points in the same font family as the input controls.
        nameFont = New System.Drawing.Font(ComboPar01.Font.FontFamily, 17, System.Drawing.FontStyle.Regular)

        GroupParameters.Controls.Clear()
        ' The starting width just covers the first column, from the group's left to the picture's
        ' right edge plus 8.
        GroupParameters.Width = PicturePar01.Location.X + PicturePar01.Size.Width + 8

        ReDim ParLabels(ActDevice.VisibleParameters - 1)
        ReDim ParCombos(ActDevice.VisibleParameters - 1)
        ReDim ParPictures(ActDevice.VisibleParameters - 1)

        Dim parType As Parameter.ParType

        For i As Integer = 0 To ActDevice.Parameters.Count - 1
            par = ActDevice.Parameters(i)

            ' A wrapped column whose picture would pass the right edge widens the group to fit it.
            If locPic.X + PicturePar01.Size.Width > GroupParameters.Width Then
                GroupParameters.Width = locPic.X + PicturePar01.Size.Width + 8
            End If

            ParLabels(cont) = New Label
            ParLabels(cont).Location = locLbl
            ' The next row starts one label height plus 2 lower; the input and the picture follow
            ' locLbl.Y.
            locLbl = New Point(ParLabels(cont).Location.X, ParLabels(cont).Location.Y + ParLabels(cont).Size.Height + 2)
            ParLabels(cont).TextAlign = LblPar01.TextAlign
            ParLabels(cont).Font = LblPar01.Font
            ParLabels(cont).Size = LblPar01.Size
            ' The row number is 1-based with two digits: index 0 shows "01" and index 11 shows
            ' "12".
            ParLabels(cont).Text = String.Format("{0:00}", (i + 1))
            BindTooltip(ParLabels(cont), i)
            ' A row is editable only when the parameter is writable and its type is defined; the
            ' same test is applied to the input control and to the picture.
            ParLabels(cont).Enabled = (par.IsReadOnly = False And par.Type <> Parameter.ParType.Undefined)
            GroupParameters.Controls.Add(ParLabels(cont))

            ' A MultiType parameter with Ref_Parameter 0 is shown as a list; any other
            ' Ref_Parameter keeps the MultiType type and falls through to a text box.
            If par.Type = Parameter.ParType.MultiType Then
                If par.Ref_Parameter = 0 Then parType = Parameter.ParType.Text Else parType = par.Type
            Else
                parType = par.Type
            End If

            Select Case parType
                Case Parameter.ParType.Text
                    Dim combo As New ComboBox

                    ParCombos(cont) = combo
                    ' DropDownList allows only the listed items, so a Text that matches no item
                    ' selects nothing.
                    combo.DropDownStyle = ComboBoxStyle.DropDownList
                    combo.Items.AddRange(par.ParListArr)
                    Try
                        ' Family 2 selects by formatted text; family 1 uses the stored value
                        ' directly as the list position, so a value past the list's end throws and
                        ' falls to the default below.
                        If TypeOf ActDevice Is DeviceFamily2 Then
                            combo.Text = DirectCast(ActDevice, DeviceFamily2).FormatPar( _
                             par, DirectCast(ActDevice, DeviceFamily2).Configuration(i))
                        ElseIf TypeOf ActDevice Is DeviceFamily1 Then
                            combo.SelectedIndex = DirectCast(ActDevice, DeviceFamily1).Configuration(i)
                        End If
                    Catch ex As Exception
                        ' A stored value outside the list (family 1) shows the default instead.
                        If TypeOf ActDevice Is DeviceFamily2 Then
                            combo.Text = DirectCast(ActDevice, DeviceFamily2).FormatPar(par, par.DefaultValue)
                        Else
                            combo.Text = DirectCast(ActDevice, DeviceFamily1).FormatPar(par, par.DefaultValue)
                        End If
                    End Try

                    ' The handler is attached only after the initial value has been set, so
                    ' filling the combo does not store anything back.
                    AddHandler combo.SelectedIndexChanged, _
                        AddressOf ParCombo_SelectedIndexChanged


                Case Else
                    Dim txt As New TextBox

                    ParCombos(cont) = txt
                    Try
                        If TypeOf ActDevice Is DeviceFamily2 Then
                            ParCombos(cont).Text = DirectCast(ActDevice, DeviceFamily2).FormatPar(par, _
                            DirectCast(ActDevice, DeviceFamily2).Configuration(i))
                        ElseIf TypeOf ActDevice Is DeviceFamily1 Then
                            ParCombos(cont).Text = DirectCast(ActDevice, DeviceFamily1).FormatPar(par, _
                            DirectCast(ActDevice, DeviceFamily1).Configuration(i))
                        End If
                    Catch ex As Exception
                        ' On failure the raw default is shown unformatted.
                        ParCombos(cont).Text = par.DefaultValue.ToString
                    End Try

                    ' Text boxes store their value on Validating, that is, when focus leaves the
                    ' box, not on each keystroke.
                    AddHandler txt.Validating, _
                        AddressOf ParText_Validating

            End Select

            'Common Actions for Textbox/Combobox
            AddHandler ParCombos(cont).KeyPress, AddressOf Combo_KeyPress
            ParCombos(cont).Location = locTxt
            ' The next input keeps the same x and moves to the next label's y.
            locTxt = New Point(ParCombos(cont).Location.X, locLbl.Y)
            ParCombos(cont).BackColor = ComboPar01.BackColor
            ParCombos(cont).ForeColor = ComboPar01.ForeColor
            ParCombos(cont).Font = ComboPar01.Font
            ParCombos(cont).Size = ComboPar01.Size
            ' StoreParameter and RefreshData read this Tag to find the parameter behind the
            ' control.
            ParCombos(cont).Tag = i
            BindTooltip(ParCombos(cont), i)
            ParCombos(cont).Enabled = (par.IsReadOnly = False And par.Type <> Parameter.ParType.Undefined)
            GroupParameters.Controls.Add(ParCombos(cont))

            ParPictures(cont) = New PictureBox
            ParPictures(cont).Location = locPic
            locPic = New Point(ParPictures(cont).Location.X, locLbl.Y)
            ' A parameter's own bitmap is used when it has one; otherwise the name is rendered
            ' into a 65-pixel-wide bitmap as high as the input control, in black when editable and
            ' in gray when not.
            If Not (par.Bitmap Is Nothing) Then
                ParPictures(cont).Image = par.Bitmap
                ParPictures(cont).SizeMode = PictureBoxSizeMode.AutoSize
            Else
                ParPictures(cont).Image = New System.Drawing.Bitmap(65, ComboPar01.Size.Height)
                picgr = Graphics.FromImage(ParPictures(cont).Image)
                picgr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
                If par.IsReadOnly = False And par.Type <> Parameter.ParType.Undefined Then
                    picgr.DrawString(par.Name, nameFont, enabledBrush, 0, 2)
                Else
                    picgr.DrawString(par.Name, nameFont, disabledBrush, 0, 2)
                End If
                ' Only the drawing surface is released here; the bitmap stays owned by the picture
                ' box.
                picgr.Dispose()

                ParPictures(cont).SizeMode = PictureBoxSizeMode.AutoSize
            End If

            BindTooltip(ParPictures(cont), i)
            ParPictures(cont).Enabled = (par.IsReadOnly = False And par.Type <> Parameter.ParType.Undefined)
            GroupParameters.Controls.Add(ParPictures(cont))

            'Group needs to be a little higher
            If locLbl.Y + LblPar01.Size.Height + 25 >= GroupParameters.Size.Height Then
                ' Wraps when the next row plus a label height plus 25 would reach the group's
                ' bottom. Depth spans from this column's label x to its picture's right edge plus
                ' 8: labels at x 6 with pictures at x 150 and 65 wide give 150 + 65 - 6 + 8 = 217,
                ' so the next column's labels start at x 223, all back at LblPar01's y.
                Dim depth As Integer = locPic.X + PicturePar01.Size.Width - locLbl.X + 8
                locLbl = New Point(locLbl.X + depth, LblPar01.Location.Y)
                locTxt = New Point(locTxt.X + depth, LblPar01.Location.Y)
                locPic = New Point(locPic.X + depth, LblPar01.Location.Y)
            End If

            ' Every parameter gets a row, so cont advances together with i.
            cont = cont + 1
        Next i

        ' The font and brushes are disposed once all names are drawn.
        enabledBrush.Dispose()
        disabledBrush.Dispose()
        nameFont.Dispose()

    End Sub

    ''' <summary>
    ''' Rebuilds the process group as pairs of name and value labels, colored with each process's
    ''' line color. After the Clear it puts back ChkReadProc and BttnPlot, which live in the same
    ''' group. It wraps into columns in the same way as LayoutParameters.
    ''' </summary>
    Private Sub LayoutProcesses()
        GroupProcesses.Controls.Clear()
        GroupProcesses.Controls.Add(ChkReadProc)
        GroupProcesses.Controls.Add(BttnPlot)

        ' With zero processes these become empty arrays, and the loop below does not run.
        ReDim ProcNameLabels(ActDevice.Processes.Count - 1)
        ReDim ProcValueLabels(ActDevice.Processes.Count - 1)

        Dim locLbl As Point = LblProcName.Location
        Dim locTxt As Point = LblProcValue.Location
        Dim pro As Process
        Dim width As Integer

        For i As Integer = 0 To ActDevice.Processes.Count - 1
            pro = ActDevice.Processes(i)

            If locTxt.X + LblProcValue.Size.Width > GroupProcesses.Width Then
                GroupProcesses.Width = locTxt.X + LblProcValue.Size.Width + 10
            End If

            ProcNameLabels(i) = New Label
            ProcNameLabels(i).Location = locLbl
            ' Rows are one label height plus 10 apart.
            locLbl = New Point(ProcNameLabels(i).Location.X, ProcNameLabels(i).Location.Y + ProcNameLabels(i).Size.Height + 10)
            ProcNameLabels(i).TextAlign = LblProcName.TextAlign
            ProcNameLabels(i).Font = LblProcName.Font
            ProcNameLabels(i).ForeColor = pro.LineColor
            ProcNameLabels(i).Size = LblProcName.Size
            ProcNameLabels(i).Text = pro.Name
            GroupProcesses.Controls.Add(ProcNameLabels(i))

            ProcValueLabels(i) = New Label
            ProcValueLabels(i).Location = locTxt
            locTxt = New Point(ProcValueLabels(i).Location.X, ProcValueLabels(i).Location.Y + ProcValueLabels(i).Size.Height + 10)
            ProcValueLabels(i).TextAlign = LblProcValue.TextAlign
            ProcValueLabels(i).Font = LblProcValue.Font
            ProcValueLabels(i).ForeColor = pro.LineColor
            ProcValueLabels(i).Size = LblProcValue.Size
            ' "---" stays until TimerProc_Tick writes a value, and is put back when reading stops.
            ProcValueLabels(i).Text = "---"
            GroupProcesses.Controls.Add(ProcValueLabels(i))

            'Group needs to be a little higher
            If locLbl.Y + LblProcName.Size.Height >= GroupProcesses.Size.Height Then
                ' A new column starts past this column's value labels: their right edge minus the
                ' name x, plus 10.
                width = locTxt.X + LblProcValue.Size.Width - locLbl.X + 10
                locLbl = New Point(locLbl.X + width, LblProcName.Location.Y)
                locTxt = New Point(locTxt.X + width, LblProcName.Location.Y)
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Rewrites every parameter and set point control from the values stored in ActDevice's
    ''' configuration, so after an edit, a read or a validation the screen shows what is actually
    ''' stored. Both loops find their item through each control's Tag.
    ''' </summary>
    Private Sub RefreshData()
        Dim parIndex As Integer
        Dim spIndex As Integer
        Dim cont As Integer
        Dim par As Parameter
        Dim sp As SetPoint

        ' Guards StoreParameter against the change events raised by the assignments below.
        doingRefresh = True

        'Refresh the combobox
        For cont = 0 To ParCombos.Length - 1
            parIndex = ParCombos(cont).Tag
            par = ActDevice.Parameters(parIndex)
            ' Controls of undefined parameters keep their current text.
            If par.Type <> Parameter.ParType.Undefined Then
                'Common Actions
                If TypeOf ActDevice Is DeviceFamily2 Then
                    ParCombos(cont).Text = DirectCast(ActDevice, DeviceFamily2).FormatPar(par, DirectCast(ActDevice, DeviceFamily2).Configuration(parIndex))
                ElseIf TypeOf ActDevice Is DeviceFamily1 Then
                    ParCombos(cont).Text = DirectCast(ActDevice, DeviceFamily1).FormatPar(par, DirectCast(ActDevice, DeviceFamily1).Configuration(parIndex))
                End If
            End If
        Next

        'Refresh the Setpoints
        For cont = 0 To SP_Text.Length - 1
            ' The Tag maps the packed text box position back to the set point index.
            spIndex = SP_Text(cont).Tag
            If TypeOf ActDevice Is DeviceFamily2 Then
                sp = ActDevice.SetPoints(spIndex)
                SP_Text(cont).Text = DirectCast(ActDevice, DeviceFamily2).FormatSetPoint(sp, _
                   DirectCast(ActDevice, DeviceFamily2).Configuration.SetPoints(spIndex))
            ElseIf TypeOf ActDevice Is DeviceFamily1 Then
                SP_Text(cont).Text = DirectCast(ActDevice, DeviceFamily1).FormatSetPoint(DirectCast(ActDevice, DeviceFamily1).Configuration.SetPoints(spIndex))
            End If
        Next

        doingRefresh = False

        ' The title's modified mark may have changed, so the groups are repainted.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Mono's Refresh repaints only the direct children; the groups whose Paint recomputes the
    ''' title sit deeper, inside SplitContainer1.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        GroupDevice.Refresh()
    End Sub

    ''' <summary>
    ''' Tooltips are matched to parameters by index; an index outside ActDevice.ToolTips leaves the
    ''' control without a tooltip.
    ''' </summary>
    Private Sub BindTooltip(ByVal control As Control, ByVal indPar As Integer)
        If indPar < 0 OrElse indPar >= ActDevice.ToolTips.Count Then Exit Sub
        ToolTipParam.SetToolTip(control, ActDevice.ToolTips(indPar).Text)
    End Sub

    ''' <summary>
    ''' Lets DlgCOMScan search ports and baud rates through myModbus. On success, the found values
    ''' are written into the toolbar combos, whose SelectedIndexChanged handlers then pass them on
    ''' to Settings and myModbus. Returns False when the scan is cancelled or finds nothing.
    ''' </summary>
    Private Function Autobaudrate() As Boolean
        Dim dlg As DlgCOMScan = New DlgCOMScan
        'Set the property
        dlg.Comm = myModbus

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            MsgBox(My.Resources.Messages.OK_excl_COM & ", " & My.Resources.Messages.Baudrate & " " & dlg.Baudrate.ToString, MsgBoxStyle.OkOnly, Application.ProductName)
            ' Com is 1-based while the list index is 0-based, so COM3 selects index 2.
            ToolStripComboSerial.SelectedIndex = dlg.Com - 1
            ' The baud rate value is used directly as the list position, matching the order in
            ' which FormMain_Load filled the list from the enum.
            ToolStripComboBaudRate.SelectedIndex = dlg.Baudrate
            LblStatus.Text = My.Resources.Messages.Status_colon_Ready
            Autobaudrate = True
        Else
            MsgBox(My.Resources.Messages.NoConnection, MsgBoxStyle.OkOnly, Application.ProductName)
            Autobaudrate = False
        End If

        dlg.Dispose()
    End Function

    Private Function TestCom() As Boolean
        ' Tests the link with the current port and baud rate. On failure it falls back to a scan
        ' only in automatic mode; it returns True only when the link works.
        If myModbus.AutoBaudRate(myModbus.COM, myModbus.BaudRate) <> Modbus.TestResult.OK Then
            LblStatus.Text = My.Resources.Messages.Status_colon_SerialPortError
            If Settings.Instance.AutoBaudRate = True Then
                If (Autobaudrate() = True) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes the configuration to the device. Each defined, writable parameter whose stored word
    ''' differs from the device's word is written and its row label turned lime; visible set points
    ''' are handled the same way. A failed write asks whether to go on, and No stops the whole write
    ''' with an interrupted status.
    ''' </summary>
    Private Sub Write()
        Dim spIndex As Integer = 0
        Dim i As Integer
        Dim par As Parameter
        Dim sp As SetPoint

        LblStatus.Text = My.Resources.Messages.WritingSlave & " " & Settings.Instance.ID
        LblStatus.Refresh()

        ' Both the parameters and the set points must be fetched before any comparison; AndAlso
        ' skips the set points when the parameters fail.
        If myModbus.ReadParameters AndAlso myModbus.ReadSetPoints Then
            For i = 0 To ActDevice.Parameters.Count - 1
                par = ActDevice.Parameters(i)
                If par.Type <> Parameter.ParType.Undefined Then
                    ' Read-only parameters are never sent.
                    If par.IsReadOnly OrElse par.Type = Parameter.ParType.Undefined Then GoTo NextPar
                    If TypeOf ActDevice Is DeviceFamily2 Then
                        If CType(ActDevice, DeviceFamily2).Configuration(i) <> myModbus.GetWordModbus(par.ModbusAddress) Then
                            If myModbus.WriteParameter(i, CType(ActDevice, DeviceFamily2).Configuration(i)) Then
                                'Write done
                                ParLabels(i).BackColor = Color.Lime
                                ' Repaints at once so the lime mark shows while the loop keeps
                                ' running.
                                Me.Refresh()
                            Else
                                If MsgBox(My.Resources.Messages.ErrorWritingParameter & " " & par.Name & "." & vbCrLf & _
                                             My.Resources.Messages.WrongValueOrSettings & "." & vbCrLf & _
                                             My.Resources.Messages.Continue_interr, _
                                             MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.No Then
                                    LblStatus.Text = My.Resources.Messages.Status_colon_InterruptedWrite
                                    Exit Sub
                                End If
                            End If
                        End If
                    ElseIf TypeOf ActDevice Is DeviceFamily1 Then
                        If CType(ActDevice, DeviceFamily1).Configuration(i) <> myModbus.GetWordModbus(par.ModbusAddress) Then
                            If myModbus.WriteParameter(i, CType(ActDevice, DeviceFamily1).Configuration(i)) Then
                                'Write done
                                ParLabels(i).BackColor = Color.Lime
                                Me.Refresh()
                            Else
                                If MsgBox(My.Resources.Messages.ErrorWritingParameter & " " & par.Name & "." & vbCrLf & _
                                             My.Resources.Messages.WrongValueOrSettings & "." & vbCrLf & _
                                             My.Resources.Messages.Continue_interr, _
                                             MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.No Then
                                    LblStatus.Text = My.Resources.Messages.Status_colon_InterruptedWrite
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
NextPar:
                End If
            Next

            ' Hidden set points are neither written nor counted, which keeps spIndex aligned with
            ' the packed SP_Labels array.
            For i = 0 To ActDevice.SetPoints.Count - 1
                sp = ActDevice.SetPoints(i)
                If sp.Visible Then
                    If TypeOf ActDevice Is DeviceFamily2 Then
                        If CType(ActDevice, DeviceFamily2).Configuration.SetPoints(i) <> myModbus.GetWordModbus(sp.ModbusAddress) Then
                            If myModbus.WriteSetPoint(i, CType(ActDevice, DeviceFamily2).Configuration.SetPoints(i)) Then
                                SP_Labels(spIndex).BackColor = Color.Lime
                                Me.Refresh()
                            Else
                                If MsgBox(My.Resources.Messages.ErrorWritingSetpoint & " " & sp.Name & "." & vbCrLf & _
                                                  My.Resources.Messages.WrongValueOrSettings & "." & vbCrLf & _
                                                  My.Resources.Messages.Continue_interr, _
                                                  MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.No Then
                                    LblStatus.Text = My.Resources.Messages.Status_colon_InterruptedWrite
                                    Exit Sub
                                End If
                            End If
                        End If
                    ElseIf TypeOf ActDevice Is DeviceFamily1 Then
                        If CType(ActDevice, DeviceFamily1).Configuration.SetPoints(i) <> myModbus.GetWordModbus(sp.ModbusAddress) Then
                            If myModbus.WriteSetPoint(i, CType(ActDevice, DeviceFamily1).Configuration.SetPoints(i)) Then
                                SP_Labels(spIndex).BackColor = Color.Lime
                                Me.Refresh()
                            Else
                                If MsgBox(My.Resources.Messages.ErrorWritingSetpoint & " " & sp.Name & "." & vbCrLf & _
                                                  My.Resources.Messages.WrongValueOrSettings & "." & vbCrLf & _
                                                  My.Resources.Messages.Continue_interr, _
                                                  MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.No Then
                                    LblStatus.Text = My.Resources.Messages.Status_colon_InterruptedWrite
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                    'Next Setpoint
                    spIndex = spIndex + 1
                End If
            Next
            ' This status is reached even when the user chose to continue past failed writes.
            LblStatus.Text = My.Resources.Messages.Status_colon_SuccessfulWrite
        Else
            LblStatus.Text = My.Resources.Messages.Status_colon_ReadError
        End If
    End Sub

    ''' <summary>
    ''' The mirror of Write: takes the words of the defined parameters and of every set point from
    ''' the device into the configuration.
    ''' </summary>
    Private Sub Read()
        Dim conf As Configuration = ActDevice.Configuration
        Dim i As Integer
        Dim par As Parameter

        LblStatus.Text = My.Resources.Messages.ReadingSlave & " " & Settings.Instance.ID
        LblStatus.Refresh()

        If myModbus.ReadParameters AndAlso myModbus.ReadSetPoints Then
            For i = 0 To ActDevice.Parameters.Count - 1
                par = ActDevice.Parameters(i)
                ' Parameters of undefined type keep their configuration value.
                If par.Type <> Parameter.ParType.Undefined Then conf(i) = myModbus.GetWordModbus(par.ModbusAddress)
            Next
            ' Unlike Write, this covers hidden set points too.
            For i = 0 To ActDevice.SetPoints.Count - 1
                conf.SetPoints(i) = myModbus.GetWordModbus(ActDevice.SetPoints(i).ModbusAddress)
            Next
            LblStatus.Text = My.Resources.Messages.Status_colon_SuccessfulRead
        Else
            LblStatus.Text = My.Resources.Messages.Status_colon_ReadError
        End If
    End Sub

    ''' <summary>
    ''' Called for a single edited parameter while continuous reading runs. If the stored word
    ''' differs from the device's word, the user is asked to write it now. Returns True when the
    ''' values already match or the write succeeds; it returns False when the user declines, when
    ''' the write fails, or when ActDevice is neither family.
    ''' </summary>
    Private Function ManageWriteOnly(ByVal thisParIndex As Integer) As Boolean
        'Controllo parametri di sola scrittura
        Dim par As Parameter = ActDevice.Parameters(thisParIndex)
        ' The question names the device from the combo and the changed parameter.
        Dim msg As String = My.Resources.Messages.DeviceOpReading & " " & ComboBoxDevice.Text & vbCrLf & _
                        My.Resources.Messages.ParModify & " " & par.Name & "." & vbCrLf & _
                        My.Resources.Messages.Continue_interr

        If TypeOf ActDevice Is DeviceFamily2 Then
            If CType(ActDevice, DeviceFamily2).Configuration(thisParIndex) <> myModbus.GetWordModbus(par.ModbusAddress) Then
                If MsgBox(msg, MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.Yes Then
                    'Write The parameter
                    If myModbus.WriteParameter(thisParIndex, CType(ActDevice, DeviceFamily2).Configuration(thisParIndex)) Then
                        'Write done
                        Return True
                    Else
                        If MsgBox(My.Resources.Messages.ErrorWritingParameter & " " & par.Name & "." & vbCrLf & _
                                     My.Resources.Messages.WrongValueOrSettings & "." & vbCrLf & _
                                     My.Resources.Messages.Continue_interr, _
                                     MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.No Then
                            LblStatus.Text = My.Resources.Messages.Status_colon_InterruptedWrite
                        End If
                    End If
                End If
            Else
                Return True
            End If
        ElseIf TypeOf ActDevice Is DeviceFamily1 Then
            If CType(ActDevice, DeviceFamily1).Configuration(thisParIndex) <> myModbus.GetWordModbus(par.ModbusAddress) Then
                If MsgBox(msg, MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.Yes Then
                    'Write The parameter
                    If myModbus.WriteParameter(thisParIndex, CType(ActDevice, DeviceFamily1).Configuration(thisParIndex)) Then
                        'Write done
                        Return True
                    Else
                        If MsgBox(My.Resources.Messages.ErrorWritingParameter & " " & par.Name & "." & vbCrLf & _
                                     My.Resources.Messages.WrongValueOrSettings & "." & vbCrLf & _
                                     My.Resources.Messages.Continue_interr, _
                                     MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.No Then
                            LblStatus.Text = My.Resources.Messages.Status_colon_InterruptedWrite
                        End If
                    End If
                End If
            Else
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Continuous reading starts only when TestCom passes.
    ''' </summary>
    Private Sub StartReadProcesses()
        If TestCom() Then
            myModbus.StartContinuousReading()
        End If
    End Sub

    Private Sub StopReadProcesses()
        myModbus.StopContinuousReading()
    End Sub

    ''' <summary>
    ''' Compares each of ActDevice's identification words with the first value DevTypeRead returns
    ''' at the same index. The first mismatch warns and returns False, except that expected 360
    ''' against read 290 is accepted and returns True at once, without checking the remaining words.
    ''' A device with no identification words always matches.
    ''' </summary>
    Private Function MatchDevice() As Boolean
        Dim val As Short
        Dim devVal As Short
        Dim i As Integer

        For i = 0 To ActDevice.IdWords.Count - 1
            devVal = myModbus.DevTypeRead(i)(0)
            val = ActDevice.IdWords(i).Value
            If val <> devVal Then
                If val = 360 And devVal = 290 Then Return True
                MsgBox(My.Resources.Messages.Warning_colon_SelDeviceNotCorr & ".", MsgBoxStyle.OkOnly, Application.ProductName)
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Ticks the menu item for the stored language and clears the other two; it runs as the menu
    ''' opens, so the ticks always follow Settings.
    ''' </summary>
    Private Sub UpdateLanguageMenu()
        Select Case Settings.Instance.Language
            Case Settings.LanguageEnum.Deutsch
                EnglishMenuItem.Checked = False
                DeutschMenuItem.Checked = True
                ItalianoMenuItem.Checked = False
            Case Settings.LanguageEnum.English
                EnglishMenuItem.Checked = True
                DeutschMenuItem.Checked = False
                ItalianoMenuItem.Checked = False
            Case Settings.LanguageEnum.Italiano
                EnglishMenuItem.Checked = False
                DeutschMenuItem.Checked = False
                ItalianoMenuItem.Checked = True
        End Select
    End Sub

#Region "Form Events"

    ''' <summary>
    ''' Restores the window size, lists the device files, loads the last configuration, creates
    ''' myModbus, fills the port, baud rate and ID lists from Settings, and finally lays out every
    ''' group.
    ''' </summary>
    Private Sub FormMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim conf As Configuration
        Dim dirInfo As System.IO.DirectoryInfo
        Dim fileExtension As String
        Dim fInfo As System.IO.FileInfo()
        Dim j As Integer
        Dim screenBounds As Rectangle
        Dim baudName As String
        Dim comNumber As Integer

        ' The size is restored only when the saved array has at least two entries and both are
        ' positive. The window is then centred on the screen that contains it: a 1920x1080 screen
        ' and an 800x600 window give location (560, 240).
        If Not (Settings.Instance.Size Is Nothing) AndAlso (Settings.Instance.Size.Length > 1) AndAlso (Settings.Instance.Size(0) > 0) AndAlso (Settings.Instance.Size(1) > 0) Then
            Me.Size = New Size(Settings.Instance.Size(0), Settings.Instance.Size(1))
            screenBounds = System.Windows.Forms.Screen.GetBounds(Me.Location)
            Me.Location = New Point((screenBounds.Width - Me.Size.Width) \ 2, (screenBounds.Height - Me.Size.Height) \ 2)
        End If

        LblStatus.Text = My.Resources.Messages.Status_colon_Ready
        PictureBox1.Image = My.Resources.banner_solleria
        Label1.Visible = False
        Label2.Visible = False
        WebLink.Text = "www.vendor.example"
        LblPdf.Visible = False

        Me.Icon = My.Resources.IconaSolleria

        'Fill the combo box
        dirInfo = New System.IO.DirectoryInfo(DevicePath)
        fInfo = dirInfo.GetFiles
        ComboBoxDevice.Items.Clear()
        For j = 0 To fInfo.Length - 1
            fileExtension = fInfo(j).Extension
            ' Files with either extension, in any letter case, become entries named without it:
            ' "Pump.dv1" is listed as "Pump".
            If fileExtension.Equals(".dv1", StringComparison.CurrentCultureIgnoreCase) OrElse fileExtension.Equals(".dv2", StringComparison.CurrentCultureIgnoreCase) Then ComboBoxDevice.Items.Add(Replace(fInfo(j).Name, fileExtension, ""))
        Next

        ' Same loading steps as Open, using the path kept in Settings.
        conf = Configuration.Load(Settings.Instance.LastConfiguration)
        If conf.CorruptedFile Then
            MsgBox(My.Resources.Messages.WrongConfFile & ".", MsgBoxStyle.Critical, Application.ProductName)
        End If

        ActDevice = Device.LoadDevice(conf)

        If ComboBoxDevice.Items.Count > 0 Then
            ComboBoxDevice.Text = conf.DeviceName
            ActDevice = Device.LoadDevice(conf)
        Else
            ComboBoxDevice.Items.Add(My.Resources.Messages.NoDevices)
            ComboBoxDevice.Text = My.Resources.Messages.NoDevices
            GroupCommunication.Enabled = False
            GroupProcesses.Enabled = False
        End If

        ' myModbus must exist before the list selections below, because their SelectedIndexChanged
        ' handlers write port, baud rate and ID into it.
        myModbus = New Modbus(ActDevice)

        ' Automatic mode locks the manual port and baud rate lists.
        If Settings.Instance.AutoBaudRate Then
            BttnAutoMan.Checked = True
            'New with resource
            BttnAutoMan.Text = My.Resources.Messages.Auto_
            ToolStripComboSerial.Enabled = False
            ToolStripComboBaudRate.Enabled = False
        Else
            BttnAutoMan.Checked = False
            'New with Resources
            BttnAutoMan.Text = My.Resources.Messages.Man
            ToolStripComboSerial.Enabled = True
            ToolStripComboBaudRate.Enabled = True
        End If

        'Fill the Combo Serial Port
        For comNumber = 1 To 32
            ToolStripComboSerial.Items.Add("COM" & comNumber.ToString)
        Next
        ' COM1 to COM32 occupy indexes 0 to 31, so the stored COM must lie between 1 and 32.
        ToolStripComboSerial.SelectedIndex = Settings.Instance.COM - 1

        'Fill the Baudrate
        Dim aBaud() As String = [Enum].GetNames(GetType(ProtocolSettings.ProtocolBaudrate))
        For Each baudName In aBaud
            ' Each enum name of the form X_Y is shown as Y. The list order follows the enum's
            ' names, and the baud rate handler casts the index back to the enum, so the values are
            ' assumed to run 0, 1, 2 in that order.
            ToolStripComboBaudRate.Items.Add(baudName.Split("_"c)(1))
        Next
        ToolStripComboBaudRate.SelectedIndex = Settings.Instance.BaudRate

        'Fill the ID
        For j = 1 To 255
            ' IDs 1 to 255 occupy indexes 0 to 254.
            ToolStripComboID.Items.Add(j.ToString)
        Next
        ToolStripComboID.SelectedIndex = Settings.Instance.ID - 1

        LayoutProcesses()

        LayoutParameters()
        LayoutSetPoints()

        Dim c As Control
        For Each c In GroupParameters.Controls
            If TypeOf c Is TextBox Or TypeOf c Is ComboBox Then
                c.Select()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets the window title to the product name and the last configuration path, adding " *" when
    ''' the current configuration is modified. It handles the Paint of three groups, so any repaint
    ''' of them rebuilds the title.
    ''' </summary>
    Private Sub Form_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GroupSetPoints.Paint, GroupParameters.Paint, GroupDevice.Paint
        Dim Title As String

        Title = System.Windows.Forms.Application.ProductName & " - " & Settings.Instance.LastConfiguration
        If TypeOf ActDevice Is DeviceFamily2 Then
            If DirectCast(ActDevice, DeviceFamily2).Configuration.Modified Then Title = Title & " *"
        ElseIf TypeOf ActDevice Is DeviceFamily1 Then
            If DirectCast(ActDevice, DeviceFamily1).Configuration.Modified Then Title = Title & " *"
        End If
        Me.Text = Title
    End Sub

    ''' <summary>
    ''' Offers to save a modified configuration before closing. Yes saves to the existing path, or
    ''' through the save dialog when that file is gone; No closes without saving; Cancel keeps the
    ''' form open and also skips saving Settings. Dismissing the save dialog still lets the form
    ''' close.
    ''' </summary>
    Private Sub FormMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim res As MsgBoxResult

        If TypeOf (ActDevice) Is DeviceFamily2 Then
            If DirectCast(ActDevice, DeviceFamily2).Configuration.Modified Then
                If System.IO.File.Exists(Settings.Instance.LastConfiguration) Then
                    res = MsgBox(My.Resources.Messages.SaveChangesIn & " " & Settings.Instance.LastConfiguration & "?", MsgBoxStyle.YesNoCancel, Application.ProductName)
                    If res = MsgBoxResult.Yes Then
                        Save(Settings.Instance.LastConfiguration)
                    ElseIf res = MsgBoxResult.Cancel Then
                        e.Cancel = True
                        Exit Sub
                    End If
                Else
                    res = MsgBox(My.Resources.Messages.SaveChangesInActualConfiguration & "?", MsgBoxStyle.YesNoCancel, Application.ProductName)
                    If res = MsgBoxResult.Yes Then
                        SaveFileDialog.Filter = "Configurations (*.atr)|*.atr"
                        If SaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            Save(SaveFileDialog.FileName)
                        End If
                    ElseIf res = MsgBoxResult.Cancel Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If

            End If
        ElseIf TypeOf ActDevice Is DeviceFamily1 Then
            If DirectCast(ActDevice, DeviceFamily1).Configuration.Modified Then
                If System.IO.File.Exists(Settings.Instance.LastConfiguration) Then
                    res = MsgBox(My.Resources.Messages.SaveChangesIn & " " & Settings.Instance.LastConfiguration & "?", MsgBoxStyle.YesNoCancel, Application.ProductName)
                    If res = MsgBoxResult.Yes Then
                        Save(Settings.Instance.LastConfiguration)
                    ElseIf res = MsgBoxResult.Cancel Then
                        e.Cancel = True
                        Exit Sub
                    End If
                Else
                    res = MsgBox(My.Resources.Messages.SaveChangesInActualConfiguration & "?", MsgBoxStyle.YesNoCancel, Application.ProductName)
                    If res = MsgBoxResult.Yes Then
                        SaveFileDialog.Filter = "Configurations (*.atr)|*.atr"
                        If SaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            Save(SaveFileDialog.FileName)
                        End If
                    ElseIf res = MsgBoxResult.Cancel Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If

            End If

        End If

        ' Window size, port and language set during the session are stored here.
        Settings.SaveSettings()
    End Sub

#End Region

#Region "Read/Write"

    ''' <summary>
    ''' Locks the communication group and toolbar while reading. With continuous reading already on,
    ''' the port has been tested, so TestCom is skipped. A failed TestCom reads nothing but still
    ''' reaches RefreshData; a device mismatch returns early without it.
    ''' </summary>
    Private Sub BttnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BttnRead.Click
        GroupCommunication.Enabled = False
        'Disable all toolbar
        ToolStripMain.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        If ChkReadProc.Checked Then
            'Checkmatching
            If MatchDevice() Then
                Read()
            Else
                GroupCommunication.Enabled = True
                'Enable all toolbar, unless continuous reading runs
                ToolStripMain.Enabled = Not ChkReadProc.Checked
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        Else
            If TestCom() Then
                'Checkmatching
                If MatchDevice() Then
                    Read()
                Else
                    GroupCommunication.Enabled = True
                    'Enable all toolbar
                    ToolStripMain.Enabled = True
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
        End If

        GroupCommunication.Enabled = True
        ' The toolbar stays disabled as long as continuous reading runs.
        ToolStripMain.Enabled = Not ChkReadProc.Checked
        Me.Cursor = Cursors.Default

        RefreshData()

    End Sub

    ''' <summary>
    ''' Same gating as BttnRead_Click, followed by Write; afterwards every label's background is
    ''' reset, so the lime marks are visible only while the write is in progress.
    ''' </summary>
    Private Sub BttnWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BttnWrite.Click
        GroupCommunication.Enabled = False
        'Disable all toolbar
        ToolStripMain.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        If ChkReadProc.Checked Then
            If MatchDevice() Then
                Write()
            Else
                GroupCommunication.Enabled = True
                'Enable all toolbar, unless continuous reading runs
                ToolStripMain.Enabled = Not ChkReadProc.Checked
                Me.Cursor = Cursors.Default

                Exit Sub
            End If
        Else
            If TestCom() Then
                If MatchDevice() Then
                    Write()
                Else
                    GroupCommunication.Enabled = True
                    'Enable all toolbar
                    ToolStripMain.Enabled = True
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
        End If

        ' Restores the designer label's background on every parameter row.
        For i As Integer = 0 To ParLabels.Length - 1
            ParLabels(i).BackColor = LblPar01.BackColor
        Next

        ' SP_Labels is packed like SP_Text, so each label's set point is found through the
        ' matching text box's Tag.
        For i As Integer = 0 To SP_Labels.Length - 1
            'Remove the background color only if visible
            If ActDevice.SetPoints(SP_Text(i).Tag).Visible = True Then
                SP_Labels(i).BackColor = LblPar01.BackColor
            Else : Exit For
            End If
        Next

        GroupCommunication.Enabled = True
        'Enable all toolbar, unless continuous reading runs
        ToolStripMain.Enabled = Not ChkReadProc.Checked
        Me.Cursor = Cursors.Default

    End Sub

#End Region

    ''' <summary>
    ''' Checking the box locks the toolbar and device group, so neither device nor port can change
    ''' during reading, then starts reading and the display timer. Unchecking stops the timer before
    ''' the reading and resets the values to "---".
    ''' </summary>
    Private Sub ChkReadProc_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkReadProc.CheckedChanged
        If ChkReadProc.Checked Then
            'Disable the config toolbar
            ToolStripMain.Enabled = False
            GroupDevice.Enabled = False

            StartReadProcesses()
            'Show the value inside the textbox (inside the timer)
            TimerProc.Enabled = True
        Else
            TimerProc.Enabled = False
            StopReadProcesses()
            ToolStripMain.Enabled = True
            GroupDevice.Enabled = True

            For i As Integer = 0 To ActDevice.Processes.Count - 1
                ProcValueLabels(i).Text = "---"
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads each process word, formats it through the device family and shows it. While a plot
    ''' exists, it fills one row with a time and a value per process: with two processes, columns 0
    ''' and 2 hold the OLE date and columns 1 and 3 the values. The row is handed over only while
    ''' the plot is running.
    ''' </summary>
    Private Sub TimerProc_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerProc.Tick
        Dim valueText As String = ""
        Dim val16 As Integer
        Dim pro As Process
        ' One row, two columns per process.
        Dim arr(0, (ActDevice.Processes.Count * 2) - 1) As Double

        For i As Integer = 0 To ActDevice.Processes.Count - 1
            pro = ActDevice.Processes(i)
            val16 = myModbus.GetWordModbus(pro.ModbusAddress)
            If TypeOf ActDevice Is DeviceFamily2 Then
                valueText = DirectCast(ActDevice, DeviceFamily2).FormatProcess(pro, val16)
            ElseIf TypeOf ActDevice Is DeviceFamily1 Then
                valueText = DirectCast(ActDevice, DeviceFamily1).FormatSetPoint(val16)
            End If
            ProcValueLabels(i).Text = valueText

            'Scrivi valore in arr
            If Not (frmPlot Is Nothing) Then
                arr(0, (i * 2)) = Now.ToOADate()

                ' The plotted value is the formatted text parsed back, so it carries the family's
                ' scaling; words at or beyond ±32767 are plotted as 1.79E+308 instead.
                If val16 < Short.MaxValue AndAlso val16 > -Short.MaxValue Then
                    arr(0, (i * 2) + 1) = CSng(valueText)
                Else : arr(0, (i * 2) + 1) = 1.79E+308
                End If
            End If
        Next

        If Not (frmPlot Is Nothing) AndAlso (frmPlot.Running) Then frmPlot.AddData(arr)
    End Sub

    ''' <summary>
    ''' Opening a plot turns continuous reading on, which runs ChkReadProc_CheckedChanged, and locks
    ''' the plot button and checkbox until plotClose frees them. The plot window takes the device
    ''' name as title and the main window's size.
    ''' </summary>
    Private Sub BttnPlot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BttnPlot.Click
        If ActDevice.Processes.Count > 0 Then
            ChkReadProc.Checked = True
            BttnPlot.Enabled = False
            ChkReadProc.Enabled = False

            frmPlot = New FormPlot()
            frmPlot.Text = ComboBoxDevice.SelectedItem.ToString
            frmPlot.Size = Me.Size
            frmPlot.Show()

        End If
    End Sub

    ''' <summary>
    ''' Any error while starting the browser is ignored.
    ''' </summary>
    Private Sub WebLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles WebLink.LinkClicked
        WebLink.LinkVisited = True
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/")

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ForumLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ForumLink.LinkClicked
        ForumLink.LinkVisited = True
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim frmAbout As About = New About()
        frmAbout.Show()
    End Sub

    Private Sub LblPdf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblPdf.Click
        Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' From the eighth click on, TxtConfig becomes visible.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        numConfClick = numConfClick + 1
        If numConfClick >= 8 Then
            TxtConfig.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Checked on every change; on an exact match the box is cleared and hidden, the click count
    ''' restarts, and FormSetDevice opens modally. Clearing raises this handler again, but empty
    ''' text does not match.
    ''' </summary>
    Private Sub TxtConfig_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtConfig.TextChanged
        If TxtConfig.Text.Equals(enterConfig) Then
            TxtConfig.Text = ""
            TxtConfig.Visible = False
            numConfClick = 0
            Dim frmSetDev As FormSetDevice = New FormSetDevice()
            frmSetDev.ShowDialog()
        End If
    End Sub

    Private Sub LanguageToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles LanguageToolStripMenuItem.DropDownOpening
        UpdateLanguageMenu()
    End Sub

    ''' <summary>
    ''' Picks the language by the clicked item's name. Only a real change stores and saves the
    ''' setting, switches the UI culture, reapplies this form's resources and restarts the
    ''' application so every form starts in the new language. An unknown name always switches to
    ''' English.
    ''' </summary>
    Private Sub LanguageMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeutschMenuItem.Click, EnglishMenuItem.Click, ItalianoMenuItem.Click
        Select Case DirectCast(sender, ToolStripMenuItem).Name
            Case "EnglishMenuItem"
                If Settings.Instance.Language <> Settings.LanguageEnum.English Then
                    Settings.Instance.Language = Settings.LanguageEnum.English
                    Settings.SaveSettings()
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en", True)
                    Dim ComponentResourceManager1 As New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
                    ComponentResourceManager1.ApplyResources(Me, Me.Name)
                    Application.Restart()
                End If
            Case "ItalianoMenuItem"
                If Settings.Instance.Language <> Settings.LanguageEnum.Italiano Then
                    Settings.Instance.Language = Settings.LanguageEnum.Italiano
                    Settings.SaveSettings()
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("it", True)
                    Dim ComponentResourceManager1 As New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
                    ComponentResourceManager1.ApplyResources(Me, Me.Name)
                    Application.Restart()
                End If
            Case "DeutschMenuItem"
                If Settings.Instance.Language <> Settings.LanguageEnum.Deutsch Then
                    Settings.Instance.Language = Settings.LanguageEnum.Deutsch
                    Settings.SaveSettings()
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("de", True)
                    Dim ComponentResourceManager1 As New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
                    ComponentResourceManager1.ApplyResources(Me, Me.Name)
                    Application.Restart()
                End If
            Case Else
                Settings.Instance.Language = Settings.LanguageEnum.English
                Settings.SaveSettings()
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en", True)
                Dim ComponentResourceManager1 As New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
                ComponentResourceManager1.ApplyResources(Me, Me.Name)
                Application.Restart()
        End Select
    End Sub

#Region "Resize and Size Changed"
    ''' <summary>
    ''' Set by SizeChanged and cleared by Move, so ResizeEnd lays the groups out again only when a
    ''' drag changed the size, not when it only moved the window.
    ''' </summary>
    Private resized As Boolean
    'FormSizeChanged
    Private Sub FormMain_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Kept as a two-element array that FormMain_Load reads back; sizes are recorded only while
        ' the form is visible.
        If Me.Visible Then Settings.Instance.Size = New Integer(1) {Me.Size.Width, Me.Size.Height}
        resized = True
    End Sub

    ''' <summary>
    ''' Remembers a maximized state, so that returning to Normal triggers one more layout; ResizeEnd
    ''' does not run for these changes.
    ''' </summary>
    Private maximized As Boolean
    Private Sub FormMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'recompute Location to set labels
        'Maximized
        If Me.WindowState = FormWindowState.Maximized Then
            LayoutParameters()
            LayoutSetPoints()
            maximized = True
        End If
        If Me.WindowState = FormWindowState.Normal And maximized = True Then
            LayoutParameters()
            LayoutSetPoints()
            maximized = False
        End If
    End Sub

    Private Sub FormMain_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeBegin

    End Sub

    Private Sub FormMain_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        If resized = True Then
            LayoutParameters()
            LayoutSetPoints()
            resized = False
        End If
    End Sub

    Private Sub FormMain_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        resized = False
    End Sub

#End Region

    ''' <summary>
    ''' Each list change goes to Settings and then to the current myModbus; list index 0 means COM1.
    ''' </summary>
    Private Sub ToolStripComboSerial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboSerial.SelectedIndexChanged
        Settings.Instance.COM = ToolStripComboSerial.SelectedIndex + 1
        myModbus.COM = Settings.Instance.COM
    End Sub

    Private Sub ToolStripComboID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboID.SelectedIndexChanged
        ' Index 0 means slave ID 1.
        Settings.Instance.ID = ToolStripComboID.SelectedIndex + 1
        myModbus.SlaveID = Settings.Instance.ID
    End Sub

    Private Sub ToolStripComboBaudRate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBaudRate.SelectedIndexChanged
        ' The list index is cast straight to the baud rate enum.
        Settings.Instance.BaudRate = CType(ToolStripComboBaudRate.SelectedIndex, Protocollo.ProtocolSettings.ProtocolBaudrate)
        myModbus.BaudRate = Settings.Instance.BaudRate
    End Sub

    ''' <summary>
    ''' Reloads the device named in the combo when it differs from the device of the loaded
    ''' configuration, or when the type test against Device holds. The new device gets a new Modbus
    ''' object carrying the stored slave ID, port and baud rate, and all three groups are rebuilt.
    ''' </summary>
    Private Sub ComboBoxDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxDevice.SelectedIndexChanged
        If (TypeOf ActDevice Is DeviceFamily2 AndAlso ComboBoxDevice.Text <> DirectCast(ActDevice, DeviceFamily2).Configuration.DeviceName) OrElse (TypeOf ActDevice Is DeviceFamily1 AndAlso ComboBoxDevice.Text <> DirectCast(ActDevice, DeviceFamily1).Configuration.DeviceName) OrElse TypeOf ActDevice Is Device Then
            Me.Cursor = Cursors.WaitCursor
            'Reload The Device
            Settings.Instance.Device = ComboBoxDevice.Text
            ActDevice = Device.LoadDevice(ComboBoxDevice.Text)
            GroupProcesses.Enabled = True
            GroupCommunication.Enabled = True

            ' A new Modbus object starts without the stored settings, so they are copied onto it.
            myModbus = New Modbus(ActDevice)
            With Settings.Instance
                myModbus.SlaveID = .ID
                myModbus.COM = .COM
                myModbus.BaudRate = .BaudRate
            End With

            LayoutParameters()
            LayoutSetPoints()
            LayoutProcesses()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Same action as the Open menu item.
    ''' </summary>
    Private Sub BttnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BttnOpen.Click
        OpenFileDialog.Filter = "Configurations (*.atr)|*.atr"
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then Open(OpenFileDialog.FileName)
    End Sub

    ''' <summary>
    ''' Same action as the Save menu item.
    ''' </summary>
    Private Sub BttnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BttnSave.Click

        If System.IO.File.Exists(Settings.Instance.LastConfiguration) Then
            Save(Settings.Instance.LastConfiguration)
        Else
            SaveFileDialog.Filter = "Configurations (*.atr)|*.atr"
            If SaveFileDialog.ShowDialog() = DialogResult.OK Then Save(SaveFileDialog.FileName)
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Toggles between manual and automatic mode. Manual unlocks the port and baud rate lists;
    ''' automatic locks them and lets TestCom fall back to a port scan.
    ''' </summary>
    Private Sub BttnAutoMan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BttnAutoMan.Click
        If BttnAutoMan.Checked Then
            'Auto->man
            BttnAutoMan.Checked = False
            BttnAutoMan.Text = My.Resources.Messages.Man
            ToolStripComboSerial.Enabled = True
            ToolStripComboBaudRate.Enabled = True
            Settings.Instance.AutoBaudRate = False
        Else
            'Man->Auto
            BttnAutoMan.Checked = True
            BttnAutoMan.Text = My.Resources.Messages.Auto_
            ToolStripComboSerial.Enabled = False
            ToolStripComboBaudRate.Enabled = False
            Settings.Instance.AutoBaudRate = True
        End If
    End Sub

    ''' <summary>
    ''' List parameters are stored as soon as a new item is picked.
    ''' </summary>
    Private Sub ParCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        StoreParameter(sender)
    End Sub

    Private Sub ParText_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        StoreParameter(sender)
    End Sub

    ''' <summary>
    ''' Stores what the family's validation makes of the edited text, then RefreshData shows the
    ''' stored value. While continuous reading is on, the parameter is offered for writing at once.
    ''' </summary>
    Private Sub StoreParameter(ByVal ctrl As Control)
        ' Family 2 validates the text against the current stored value, while family 1 validates
        ' the text alone; either way the validated result replaces the stored word.
        Dim index As Integer = ctrl.Tag
        Dim par As Parameter = ActDevice.Parameters(index)

        ' Skips changes that RefreshData itself causes.
        If doingRefresh Then Exit Sub
        If TypeOf ActDevice Is DeviceFamily2 Then
            DirectCast(ActDevice, DeviceFamily2).Configuration(index) = DirectCast(ActDevice, DeviceFamily2).ValidatePar(par, ctrl.Text, DirectCast(ActDevice, DeviceFamily2).Configuration(index))
        ElseIf TypeOf ActDevice Is DeviceFamily1 Then
            DirectCast(ActDevice, DeviceFamily1).Configuration(index) = DirectCast(ActDevice, DeviceFamily1).ValidatePar(par, ctrl.Text)
        End If

        RefreshData()
        ' The return value is not used; a declined or failed write leaves the new value stored in
        ' the configuration only.
        If ChkReadProc.Checked Then ManageWriteOnly(index)
    End Sub

    ''' <summary>
    ''' Stores a set point's validated text and redraws the controls. It needs no doingRefresh
    ''' guard, because setting a text box's Text does not raise Validating.
    ''' </summary>
    Private Sub SP_Text_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim txt As TextBox = sender
        Dim index As Integer = txt.Tag
        Dim sp As SetPoint = ActDevice.SetPoints(index)

        'Force every time a refresh
        If TypeOf ActDevice Is DeviceFamily2 Then
            DirectCast(ActDevice, DeviceFamily2).Configuration.SetPoints(index) = DirectCast(ActDevice, DeviceFamily2).ValidateSetPoint(sp, txt.Text, DirectCast(ActDevice, DeviceFamily2).Configuration.SetPoints(index))
        ElseIf TypeOf ActDevice Is DeviceFamily1 Then
            DirectCast(ActDevice, DeviceFamily1).Configuration.SetPoints(index) = DirectCast(ActDevice, DeviceFamily1).ValidateSetPoint(sp, txt.Text)
        End If

        RefreshData()
    End Sub

    Private Sub Combo_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Enter moves focus to the next control, which also raises Validating on set point
        ' boxes. Handled stops the default Enter handling.
        If e.KeyChar = ControlChars.Cr Then
            ' The focus moves to the next control on the Enter key press.
            Me.SelectNextControl(DirectCast(sender, Control), True, True, True, True)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' When the plot closes, the plot button and checkbox are freed again, and the toolbar is
    ''' unlocked only if continuous reading is off; reading itself keeps running.
    ''' </summary>
    Private Sub plotClose(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles frmPlot.FormClosed
        Me.ToolStripMain.Enabled = Not Me.ChkReadProc.Checked
        frmPlot.Dispose()
        Me.BttnPlot.Enabled = True
        Me.ChkReadProc.Enabled = True
    End Sub

    Private WithEvents m_PrintDocument As System.Drawing.Printing.PrintDocument
    Private m_PrintBitmap As System.Drawing.Bitmap
    ''' <summary>
    ''' The form is captured before the print dialog opens, so the dialog does not appear in the
    ''' image; landscape is offered as the default.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        m_PrintBitmap = GetFormImage()
        PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape = True
        If PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            m_PrintDocument = New System.Drawing.Printing.PrintDocument
            m_PrintDocument.PrinterSettings = Me.PrintDialog1.PrinterSettings
            m_PrintDocument.DocumentName = "LabSoftView"
            ' Print raises PrintPage, handled below through the WithEvents field.
            m_PrintDocument.Print()
        End If
    End Sub


    ''' <summary>
    ''' Draws the window title at the top left and the captured image one font height below it. Each
    ''' side larger than the page is cut to the page size minus 60, without keeping the aspect
    ''' ratio: a 1200-pixel-wide image on an 1100-pixel page prints 1040 wide.
    ''' </summary>
    Private Sub m_PrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles m_PrintDocument.PrintPage
        Dim bitmapToPrintWidth As Integer
        Dim bitmapToPrintHeight As Integer

        If m_PrintBitmap.Width > e.PageBounds.Width Then
            'Print bitmap with maximum width 
            bitmapToPrintWidth = e.PageBounds.Width - 60
        Else
            'Bitmap is smaller then PageBounds.Width, therefore fit exactly 
            bitmapToPrintWidth = m_PrintBitmap.Width
        End If

        If m_PrintBitmap.Height > e.PageBounds.Height Then
            'Print bitmap with maximum height
            bitmapToPrintHeight = e.PageBounds.Height - 60
        Else
            'Bitmap is smaller that PageBounds.Height, therefore fit exactly
            bitmapToPrintHeight = m_PrintBitmap.Height
        End If

        e.Graphics.DrawString(Me.Text, Me.Font, Brushes.Black, 0, 0)

        e.Graphics.DrawImage(m_PrintBitmap, 0, Me.Font.Height, bitmapToPrintWidth, bitmapToPrintHeight)

        ' Everything fits on one page.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Copies the form's client area into a new bitmap with BitBlt between the form's device
    ''' context and the bitmap's. Neither Graphics object can be used while its HDC is held, so both
    ''' HDCs are released before the objects are disposed; the caller owns the returned bitmap.
    ''' </summary>
    Private Function GetFormImage() As System.Drawing.Bitmap

        'let's create objects we need: 
        Dim formGraphics As Graphics = Me.CreateGraphics() 'form as source device context 
        Dim myBitmap As New Bitmap(ClientSize.Width, ClientSize.Height, formGraphics)
        'bitmap which will be the result of this code 
        Dim myBitmapGraph As Graphics = Graphics.FromImage(myBitmap)
        'graphics context to draw on bitmap 
        Dim hdcImage As IntPtr = myBitmapGraph.GetHdc() 'we need these to 
        Dim hdcSource As IntPtr = formGraphics.GetHdc() 'to copy images using win api 

        'copy source image to destination using win api 
        BitBlt(hdcImage, 0, 0, ClientSize.Width, ClientSize.Height, hdcSource, 0, 0, SRCCOPY)

        formGraphics.ReleaseHdc(hdcSource)
        myBitmapGraph.ReleaseHdc(hdcImage)
        formGraphics.Dispose()
        myBitmapGraph.Dispose()
        Return myBitmap
    End Function

#Region "GdiApi"
    'BitBlt - win api function to copying bitmap from one device to another 
    Private Declare Auto Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, _
                                                          ByVal nXDest As Integer, _
                                                          ByVal nYDest As Integer, _
                                                          ByVal nWidth As Integer, _
                                                          ByVal nHeight As Integer, _
                                                          ByVal hdcSrc As IntPtr, _
                                                          ByVal nXSrc As Integer, _
                                                          ByVal nYSrc As Integer, _
                                                          ByVal dwRop As Integer) As Boolean

    'BitBlt parameters - for details see http://msdn2.microsoft.com/en-us/library/ms532278(VS.85).aspx 
    'SRCCOPY flag means copy source bitmap to destination bitmap 
    Const SRCCOPY As Integer = &HCC0020
#End Region


    ''' <summary>
    ''' Scales an image into size. When the ratio is preserved, the smaller of the two scale factors
    ''' is used, so the result fits inside size: 400x200 into 100x100 gives factors 0.25 and 0.5, so
    ''' the result is 100x50. Otherwise the image is stretched to exactly size.
    ''' </summary>
    Public Shared Function ResizeImage(ByVal image As Drawing.Image, ByVal size As Size, Optional ByVal preserveAspectRatio As Boolean = True) As Drawing.Image

        Dim newWidth As Integer
        Dim newHeight As Integer

        If preserveAspectRatio Then

            Dim originalWidth As Integer = image.Width

            Dim originalHeight As Integer = image.Height

            Dim percentWidth As Single = CSng(size.Width) / CSng(originalWidth)

            Dim percentHeight As Single = CSng(size.Height) / CSng(originalHeight)

            Dim percent As Single = If((percentHeight < percentWidth), percentHeight, percentWidth)

            newWidth = CInt((originalWidth * percent))

            newHeight = CInt((originalHeight * percent))

        Else

            newWidth = size.Width

            newHeight = size.Height

        End If

        ' The result is a new bitmap owned by the caller, drawn with bicubic interpolation; the
        ' source image is left unchanged.
        Dim newImage As System.Drawing.Image = New System.Drawing.Bitmap(newWidth, newHeight)

        Using graphicsHandle = Drawing.Graphics.FromImage(newImage)

            graphicsHandle.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic

            graphicsHandle.DrawImage(image, 0, 0, newWidth, newHeight)
        End Using
        Return newImage
    End Function

End Class
