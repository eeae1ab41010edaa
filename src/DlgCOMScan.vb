Imports Protocollo

''' <summary>
''' Looks for the device on COM1..COM32 at every baud rate. DialogResult is OK, with Com and
''' Baudrate set, when a probe answers; Cancel when nothing answers or the user cancels.
''' </summary>
Public Class DlgCOMScan

    Public Property Comm As Modbus
    ''' <summary>1-based port number found.</summary>
    Public Property Com As Integer
    Public Property Baudrate As ProtocolSettings.ProtocolBaudrate

    Private cancelled As Boolean = False

    Private Sub DlgCOMScan_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Scan() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Function Scan() As Boolean
        Dim result As Modbus.TestResult

        For port As Integer = 1 To 32
            ProgressScan.Value = port - 1
            For Each rate As ProtocolSettings.ProtocolBaudrate In [Enum].GetValues(GetType(ProtocolSettings.ProtocolBaudrate))
                LblScan.Text = My.Resources.Messages.ScanningPort & " COM" & port & ", " & _
                    My.Resources.Messages.Baudrate & " " & ProtocolSettings.BaudValue(rate)
                ' Lets the label repaint and the Cancel button be clicked between probes.
                Application.DoEvents()
                If cancelled Then Return False

                result = Comm.AutoBaudRate(port, rate)
                If result = Modbus.TestResult.OK Then
                    Com = port
                    Baudrate = rate
                    Return True
                End If
                ' A port that can't be opened is not tried at the other rates.
                If result = Modbus.TestResult.PortError Then Exit For
            Next
        Next
        Return False
    End Function

    Private Sub BttnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BttnCancel.Click
        cancelled = True
    End Sub

    ''' <summary>
    ''' Closing the window while the scan runs stops it, as Cancel does.
    ''' </summary>
    Private Sub DlgCOMScan_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        cancelled = True
    End Sub

End Class
