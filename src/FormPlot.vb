Imports ZedGraph

''' <summary>
''' Live plot of ActDevice's processes: one curve per process, time on a date axis.
''' </summary>
Public Class FormPlot

    ''' <summary>
    ''' FormMain passes data to AddData only while this is True. BttnPause toggles it; closing
    ''' the window clears it.
    ''' </summary>
    Public Running As Boolean = True

    Private Sub FormPlot_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Running = False
    End Sub

    Private Sub FormPlot_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim pane As GraphPane = ZedPlot.GraphPane

        BttnPause.Text = My.Resources.Messages.PlotPause
        pane.Title.IsVisible = False
        pane.XAxis.Title.IsVisible = False
        pane.YAxis.Title.IsVisible = False
        pane.XAxis.Type = AxisType.Date
        pane.XAxis.Scale.Format = "HH:mm:ss"
        pane.XAxis.MajorGrid.IsVisible = True
        pane.YAxis.MajorGrid.IsVisible = True

        For Each pro As Process In ActDevice.Processes
            pane.AddCurve(pro.Name, New PointPairList, pro.LineColor, SymbolType.None)
        Next
        ZedPlot.AxisChange()
    End Sub

    ''' <summary>
    ''' Adds one point to each curve: arr(0, 2i) is the OADate time and arr(0, 2i+1) the value of
    ''' process i. A value of 1.79E+308 is a gap in the line.
    ''' </summary>
    Public Sub AddData(ByVal arr As Double(,))
        Dim y As Double

        For i As Integer = 0 To ZedPlot.GraphPane.CurveList.Count - 1
            y = arr(0, (i * 2) + 1)
            If y >= 1.79E+308 Then y = PointPairBase.Missing
            ZedPlot.GraphPane.CurveList(i).AddPoint(arr(0, i * 2), y)
        Next
        ZedPlot.AxisChange()
        ZedPlot.Invalidate()
    End Sub

    Private Sub BttnPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BttnPause.Click
        Running = Not Running
        If Running Then
            BttnPause.Text = My.Resources.Messages.PlotPause
        Else
            BttnPause.Text = My.Resources.Messages.PlotResume
        End If
    End Sub

End Class
