Imports Protocollo

''' <summary>
''' The forms that the main window opens: port scan, device identity, plot, About.
''' </summary>
<Collection("Instrument")> Public Class FormsTests

    Private ReadOnly inst As Instrument

    ''' <summary>
    ''' Messages is shared across tests, so it is cleared for each one.
    ''' </summary>
    Public Sub New(ByVal inst As Instrument)
        Me.inst = inst
        Messages.Clear()
    End Sub

    <Fact()> Public Sub ScanFindsThePortOfTheInstrument()
        RunUi(Sub()
                  Dim dlg As New DlgCOMScan
                  dlg.Comm = New Modbus(Device.LoadDevice("Sample1"))
                  Assert.Equal(DialogResult.OK, dlg.ShowDialog())
                  Assert.Equal(Instrument.Com, dlg.Com)
              End Sub)
    End Sub

    <Fact()> Public Sub SetDeviceWritesTheIdWordsOfTheChosenDevice()
        Settings.Instance.COM = Instrument.Com
        Settings.Instance.ID = 1
        Settings.Instance.BaudRate = ProtocolSettings.ProtocolBaudrate.Baud_9600
        inst.TakeWrites()
        RunUi(Sub()
                  Dim frm As New FormSetDevice
                  frm.Show()
                  frm.ComboDevice.SelectedItem = "Sample2"
                  frm.BttnWrite.PerformClick()
              End Sub)
        ' Writing Sample2's identity sends words 0 and 1 as 202 and 2 and reports success once;
        ' the words are then put back to Sample1's.
        Assert.Equal(New String() {"0=202", "1=2"}, inst.TakeWrites())
        Assert.Equal(New String() {Global.LabSoftView.My.Resources.Messages.DeviceIdWritten}, Messages.ToArray)
        inst.SetWord(0, 101)
        inst.SetWord(1, 1)
    End Sub

    <Fact()> Public Sub PlotTakesEachProcessAndBreaksTheLineAtAGap()
        RunUi(Sub()
                  ' The plot takes its curves from ActDevice, set before the form is built, and
                  ' Sample2 gives three.
                  ActDevice = Device.LoadDevice("Sample2")
                  Dim plot As New FormPlot
                  plot.Show()
                  Dim t As Double = Now.ToOADate
                  ' Each row holds a time and a value for each process in turn.
                  plot.AddData(New Double(,) {{t, 1, t, 2, t, 3}})
                  ' A value of 1.79E+308 becomes a missing point, which breaks the first curve's
                  ' line, and after data arrives the plot reports Running.
                  plot.AddData(New Double(,) {{t + 0.0001, 1.79E+308, t + 0.0001, 2, t + 0.0001, 3}})
                  Dim pane As ZedGraph.GraphPane = plot.ZedPlot.GraphPane
                  Assert.Equal(3, pane.CurveList.Count)
                  Assert.Equal("Ambient", pane.CurveList(2).Label.Text)
                  Assert.Equal(Color.Red, pane.CurveList(0).Color)
                  Assert.Equal(ZedGraph.PointPairBase.Missing, pane.CurveList(0).Points(1).Y)
                  Assert.True(plot.Running)
              End Sub)
    End Sub

    <Fact()> Public Sub AboutShowsNameAndVersion()
        RunUi(Sub()
                  Dim frm As New About
                  frm.Show()
                  Assert.Equal("LabSoftView", frm.LblProduct.Text)
                  Assert.Contains("1.0.0", frm.LblVersion.Text)
              End Sub)
    End Sub

End Class
