Imports System.Globalization
Imports System.Threading

''' <summary>
''' The main window's jobs, run as the program runs them, against the instrument stand-in.
''' </summary>
<Collection("Instrument")> Public Class FormMainTests

    Private ReadOnly inst As Instrument

    ''' <summary>
    ''' Messages is a shared list, cleared here so that each test sees only its own message boxes.
    ''' </summary>
    Public Sub New(ByVal inst As Instrument)
        Me.inst = inst
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Messages.Clear()
    End Sub

    ''' <summary>
    ''' On close the window stores its size and toolbar choices, and the second StartMain rereads
    ''' them from the settings file. List index 4 shows COM5, index 16 shows 17, and index 5 shows
    ''' 38400.
    ''' </summary>
    <Fact()> Public Sub FirstStartListsDevicesAndSecondStartRestoresSettings()
        RunUi(Sub()
                  Dim form As FormMain = StartMain(True)
                  Assert.True(form.ComboBoxDevice.Items.Contains("Sample1"))
                  Assert.True(form.ComboBoxDevice.Items.Contains("Sample2"))
                  form.Size = New Size(900, 650)
                  form.ToolStripComboSerial.SelectedIndex = 4
                  form.ToolStripComboID.SelectedIndex = 16
                  form.ToolStripComboBaudRate.SelectedIndex = 5
                  ' The fresh start sets automatic baud rate off, so this click turns it on.
                  form.BttnAutoMan.PerformClick()
                  form.Close()

                  form = StartMain()
                  Assert.Equal(New Size(900, 650), form.Size)
                  Assert.Equal("COM5", form.ToolStripComboSerial.Text)
                  Assert.Equal("17", form.ToolStripComboID.Text)
                  Assert.Equal("38400", form.ToolStripComboBaudRate.Text)
                  Assert.True(form.BttnAutoMan.Checked)
              End Sub)
    End Sub

    ''' <summary>
    ''' The editors are reached through the private arrays, and the Validating handler is called
    ''' directly, as the event would call it.
    ''' </summary>
    <Fact()> Public Sub EditedValuesAreStoredThroughTheFamilyValidation()
        RunUi(Sub()
                  Dim form As FormMain = StartMain(True)
                  ChooseDevice(form, "Sample2")
                  Dim editors As Control() = Field(form, "ParCombos")
                  Dim dev As DeviceFamily2 = ActDevice

                  editors(2).Text = "1.5"
                  CallPrivate(form, "ParText_Validating", editors(2), New ComponentModel.CancelEventArgs)
                  ' The text "1.5" is stored through family 2's validation as 150 and shown back
                  ' with two decimals. The wait lets the title gain the unsaved mark " *".
                  Assert.Equal(150S, dev.Configuration(2))
                  Assert.Equal("1.50", editors(2).Text)
                  Pump(200)
                  Assert.EndsWith(" *", form.Text)
                  ' Unparsable text is rejected, and the editor shows the stored value again.
                  editors(2).Text = "abc"
                  CallPrivate(form, "ParText_Validating", editors(2), New ComponentModel.CancelEventArgs)
                  Assert.Equal("1.50", editors(2).Text)

                  ' Item index 2 of this list carries code 4.
                  DirectCast(editors(5), ComboBox).SelectedIndex = 2
                  Assert.Equal(4S, dev.Configuration(5))

                  Dim spText As TextBox() = Field(form, "SP_Text")
                  ' An out-of-range set point falls back to the value already held, shown as 25.0.
                  spText(0).Text = "99999"
                  CallPrivate(form, "SP_Text_Validating", spText(0), New ComponentModel.CancelEventArgs)
                  Assert.Equal("25.0", spText(0).Text)
                  form.Close()
              End Sub)
        ' Exactly one message box came up during the run, and RunUi's default answered it No.
        Assert.Single(Messages)
    End Sub

    <Fact()> Public Sub ReadFillsEditorsAndWriteSendsOnlyChangedWordsMarkingTheirRows()
        inst.SetWord(0, 101)
        inst.SetWord(1, 1)
        inst.SetWord(106, 1)
        inst.SetWord(201, 555)
        inst.SetWord(100, 5)
        RunUi(Sub()
                  Dim form As FormMain = StartMain(True)
                  ChooseDevice(form, "Sample1")
                  Dim dev As DeviceFamily1 = ActDevice
                  Dim editors As Control() = Field(form, "ParCombos")
                  Dim labels As Label() = Field(form, "ParLabels")

                  ' Read fills the editors: word 106 = 1 selects "Cool", and the configuration
                  ' holds 1.
                  form.BttnRead.PerformClick()
                  Assert.Equal("Cool", editors(6).Text)
                  Assert.Equal("55.5", DirectCast(Field(form, "SP_Text"), TextBox())(1).Text)
                  Assert.Equal(1S, dev.Configuration(6))

                  ' This drains the writes seen so far, so the next call returns only those that
                  ' Write sends.
                  inst.TakeWrites()
                  DirectCast(editors(6), ComboBox).SelectedIndex = 0
                  ' Write sends only the word that changed, 106=0, and marks that row lime while
                  ' the neighbouring rows stay unmarked.
                  CallPrivate(form, "Write")
                  Assert.Equal(New String() {"106=0"}, inst.TakeWrites())
                  Assert.Equal(Color.Lime, labels(6).BackColor)
                  Assert.NotEqual(Color.Lime, labels(5).BackColor)
                  Assert.NotEqual(Color.Lime, labels(7).BackColor)

                  ' After a resize, a list index beyond the items is laid out as the default item.
                  form.Size = New Size(1000, 700)
                  CallPrivate(form, "FormMain_ResizeEnd", form, EventArgs.Empty)
                  ' Word 100 was set to 5 above, an index beyond parameter 0's items.
                  Assert.Equal(dev.Parameters(0).Items(0).Text, DirectCast(Field(form, "ParCombos"), Control())(0).Text)

                  form.ToolStripComboID.SelectedIndex = 1
                  CallPrivate(form, "Write")
                  Assert.Equal(Global.LabSoftView.My.Resources.Messages.Status_colon_ReadError, form.LblStatus.Text)
              End Sub)
        inst.SetWord(100, 0)
    End Sub

    <Fact()> Public Sub WriteClearsTheMarksOfSetPointsAfterAHiddenOne()
        inst.SetWord(0, 202)
        inst.SetWord(1, 2)
        RunUi(Sub()
                  Dim form As FormMain = StartMain(True)
                  ChooseDevice(form, "Sample2")
                  ' This change is made on the configuration directly, to set point 2, which Write
                  ' sends as word 201.
                  DirectCast(ActDevice, DeviceFamily2).Configuration.SetPoints(2) = 321
                  inst.TakeWrites()
                  form.BttnWrite.PerformClick()
                  Assert.Contains("201=321", inst.TakeWrites())
                  ' After the write no set-point label keeps a mark: each one has the plain
                  ' background of a parameter label.
                  For Each lbl As Label In DirectCast(Field(form, "SP_Labels"), Label())
                      Assert.Equal(form.LblPar01.BackColor, lbl.BackColor)
                  Next
              End Sub)
        ' This restores the Sample1 identity that the other tests expect.
        inst.SetWord(0, 101)
        inst.SetWord(1, 1)
    End Sub

    <Fact()> Public Sub WrongDeviceWarnsAndReadsNothing()
        RunUi(Sub()
                  Dim form As FormMain = StartMain(True)
                  ChooseDevice(form, "Sample2")
                  form.BttnRead.PerformClick()
                  Assert.Equal("25.0", DirectCast(Field(form, "SP_Text"), TextBox())(0).Text)
              End Sub)
        Assert.Equal(New String() {Global.LabSoftView.My.Resources.Messages.Warning_colon_SelDeviceNotCorr & "."}, Messages.ToArray)
    End Sub

    ''' <summary>
    ''' Saving clears the unsaved mark, and the next start reopens the last configuration with its
    ''' device and its values.
    ''' </summary>
    <Fact()> Public Sub SavedConfigurationComesBackAndAGarbageFileOnlyWarns()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "test.atr")
        RunUi(Sub()
                  Dim form As FormMain = StartMain(True)
                  ChooseDevice(form, "Sample2")
                  Dim editors As Control() = Field(form, "ParCombos")
                  editors(1).Text = "4.2"
                  CallPrivate(form, "ParText_Validating", editors(1), New ComponentModel.CancelEventArgs)
                  CallPrivate(form, "Save", file)
                  form.Refresh()
                  Assert.False(form.Text.EndsWith(" *"))
                  form.Close()

                  form = StartMain()
                  Assert.Equal("Sample2", form.ComboBoxDevice.Text)
                  Assert.Equal("4.2", DirectCast(Field(form, "ParCombos"), Control())(1).Text)
                  form.Close()

                  IO.File.WriteAllText(file & ".bad", "garbage")
                  form = StartMain()
                  ' Opening a garbage file only warns, yet the file is still recorded as the last
                  ' configuration.
                  CallPrivate(form, "Open", file & ".bad")
                  Assert.Equal(file & ".bad", Settings.Instance.LastConfiguration)
              End Sub)
        ' This warning is the only message of the whole run, so saving and closing asked nothing.
        Assert.Equal(New String() {Global.LabSoftView.My.Resources.Messages.WrongConfFile & "."}, Messages.ToArray)
    End Sub

    ''' <summary>
    ''' The save question is answered Cancel, so closing is cancelled and the window stays shown.
    ''' </summary>
    <Fact()> Public Sub ClosingWithUnsavedChangesAsksToSave()
        RunUi(Sub()
                  Dim form As FormMain = StartMain(True)
                  ChooseDevice(form, "Sample1")
                  DirectCast(ActDevice, DeviceFamily1).Configuration(2) = 7
                  form.Close()
                  Assert.True(form.Visible)
              End Sub, DialogResult.Cancel)
        Assert.Equal(New String() {Global.LabSoftView.My.Resources.Messages.SaveChangesInActualConfiguration & "?"}, Messages.ToArray)
    End Sub

    ''' <summary>
    ''' The Plot button starts live reading, and the 2500 ms wait lets it poll, so word 300 = 321
    ''' shows as 32.1 and the plot's first curve gets points.
    ''' </summary>
    <Fact()> Public Sub LiveReadingShowsProcessWordsFeedsThePlotAndOffersEditsForWriting()
        RunUi(Sub()
                  Dim form As FormMain = StartMain(True)
                  ChooseDevice(form, "Sample1")
                  form.BttnPlot.PerformClick()
                  inst.SetWord(300, 321)
                  Pump(2500)
                  Assert.Equal("32.1", DirectCast(Field(form, "ProcValueLabels"), Label())(0).Text)
                  Dim plot As FormPlot = Field(form, "_frmPlot")
                  Assert.True(plot.ZedPlot.GraphPane.CurveList(0).Points.Count > 0)

                  inst.TakeWrites()
                  Dim editors As Control() = Field(form, "ParCombos")
                  ' While reading live, a validated edit is written at once as 103=9, without the
                  ' Write button.
                  editors(3).Text = "9"
                  CallPrivate(form, "ParText_Validating", editors(3), New ComponentModel.CancelEventArgs)
                  Assert.Contains("103=9", inst.TakeWrites())

                  ' Closing the plot leaves live reading running, so the next value, 330, shows as
                  ' 33.0. Message boxes in this run are answered Yes.
                  plot.Close()
                  inst.SetWord(300, 330)
                  Pump(2500)
                  Assert.Equal("33.0", DirectCast(Field(form, "ProcValueLabels"), Label())(0).Text)
                  form.ChkReadProc.Checked = False
              End Sub, DialogResult.Yes)
    End Sub

    ''' <summary>
    ''' The PreviewPrintController renders the page to an image instead of a printer, and the window
    ''' image is put into m_PrintBitmap before the page handler runs.
    ''' </summary>
    <Fact()> Public Sub PrintDrawsTheTitleAndTheWindowImage()
        RunUi(Sub()
                  Dim form As FormMain = StartMain(True)
                  ChooseDevice(form, "Sample1")
                  Pump(300)
                  Dim image As Bitmap = CallPrivate(form, "GetFormImage")
                  Dim doc As New Drawing.Printing.PrintDocument
                  Dim preview As New Drawing.Printing.PreviewPrintController
                  doc.PrintController = preview
                  form.GetType().GetField("m_PrintBitmap", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, image)
                  AddHandler doc.PrintPage, Sub(s, e) CallPrivate(form, "m_PrintDocument_PrintPage", s, e)
                  doc.Print()
                  Dim page As Bitmap = preview.GetPreviewPageInfo()(0).Image
                  ' The image must cover the client area, and both it and the page must show more
                  ' than three colours, so that neither is blank.
                  Assert.Equal(form.ClientSize, image.Size)
                  Assert.True(Colours(image) > 3, "the window image is blank")
                  Assert.True(Colours(page) > 3, "the printed page is blank")
              End Sub)
    End Sub

    ''' <summary>
    ''' This counts distinct colours on a grid of every 7th pixel in each direction; for example, a
    ''' 100 by 100 image gives 15 by 15, so 225 samples.
    ''' </summary>
    Private Shared Function Colours(ByVal image As Bitmap) As Integer
        Dim seen As New HashSet(Of Integer)
        For x As Integer = 0 To image.Width - 1 Step 7
            For y As Integer = 0 To image.Height - 1 Step 7
                seen.Add(image.GetPixel(x, y).ToArgb)
            Next
        Next
        Return seen.Count
    End Function

    ''' <summary>
    ''' The UI culture is set before the window is built, so its texts come out in German; the test
    ''' only checks that they differ from the English ones.
    ''' </summary>
    <Fact()> Public Sub GermanCultureGivesGermanTexts()
        RunUi(Sub()
                  Thread.CurrentThread.CurrentUICulture = New CultureInfo("de")
                  Dim form As FormMain = StartMain(True)
                  Assert.NotEqual("Read", form.BttnRead.Text)
                  Assert.NotEqual("Status: Ready", form.LblStatus.Text)
              End Sub)
    End Sub

End Class
