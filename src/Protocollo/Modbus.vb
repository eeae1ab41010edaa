Imports System.IO.Ports
Imports System.Threading
Imports LabSoftView

Namespace Global.Protocollo

    ''' <summary>
    ''' Modbus RTU master on a serial port: function 03 (read holding registers) and 06 (write
    ''' single register). Words read or written are kept in a cache read by GetWordModbus.
    ''' </summary>
    Public Class Modbus

        Public Enum TestResult
            OK
            PortError
            NoAnswer
            BadAnswer
        End Enum

        ''' <summary>1-based, the port is "COM" & COM. Takes effect on the next exchange.</summary>
        Public Property COM As Integer = 1
        Public Property SlaveID As Integer = 1
        Public Property BaudRate As ProtocolSettings.ProtocolBaudrate = ProtocolSettings.ProtocolBaudrate.Baud_9600

        ' One serial link for the whole program, so a new Modbus for a new device reuses it.
        Private Shared port As SerialPort
        Private Shared portLock As New Object

        Private myDevice As Device
        ' Word cache indexed by register address.
        Private words(65535) As Short
        Private readThread As Thread
        Private stopEvent As New ManualResetEvent(False)

        Public Sub New(ByVal device As Device)
            myDevice = device
        End Sub

        ''' <summary>
        ''' One probe on that port and rate: reads the first ID word's register (0 if none).
        ''' </summary>
        Public Function AutoBaudRate(ByVal com As Integer, ByVal baudrate As ProtocolSettings.ProtocolBaudrate) As TestResult
            Dim address As Integer = 0
            Dim reply As Byte() = Nothing
            If myDevice.IdWords.Count > 0 Then address = myDevice.IdWords(0).ModbusAddress
            Return Exchange(com, baudrate, BuildReadFrame(SlaveID, address, 1), 7, reply)
        End Function

        Public Function ReadParameters() As Boolean
            Return ReadAddresses(myDevice.Parameters.Where(Function(p) p.Type <> Parameter.ParType.Undefined).Select(Function(p) p.ModbusAddress))
        End Function

        Public Function ReadSetPoints() As Boolean
            Return ReadAddresses(myDevice.SetPoints.Select(Function(s) s.ModbusAddress))
        End Function

        ''' <summary>The last word read or written at that address (0 if none yet).</summary>
        Public Function GetWordModbus(ByVal address As Integer) As Short
            Return words(address)
        End Function

        Public Function WriteParameter(ByVal index As Integer, ByVal value As Short) As Boolean
            Return WriteRegister(myDevice.Parameters(index).ModbusAddress, value)
        End Function

        Public Function WriteSetPoint(ByVal index As Integer, ByVal value As Short) As Boolean
            Return WriteRegister(myDevice.SetPoints(index).ModbusAddress, value)
        End Function

        ''' <summary>Reads ID word i; on failure the array holds 0.</summary>
        Public Function DevTypeRead(ByVal i As Integer) As Short()
            Dim address As Integer = myDevice.IdWords(i).ModbusAddress
            If ReadRegisters(address, 1) Then Return New Short() {words(address)}
            Return New Short() {0}
        End Function

        Public Function DevTypeWrite(ByVal i As Integer, ByVal value As Short) As Boolean
            Return WriteRegister(myDevice.IdWords(i).ModbusAddress, value)
        End Function

        ''' <summary>Polls the process registers into the cache every 500 ms on a background thread.</summary>
        Public Sub StartContinuousReading()
            If readThread IsNot Nothing Then Exit Sub
            stopEvent.Reset()
            readThread = New Thread(AddressOf ReadLoop)
            readThread.IsBackground = True
            readThread.Start()
        End Sub

        ''' <summary>Stops the poll and waits for it to end.</summary>
        Public Sub StopContinuousReading()
            If readThread Is Nothing Then Exit Sub
            stopEvent.Set()
            readThread.Join()
            readThread = Nothing
        End Sub

        Private Sub ReadLoop()
            Do
                ReadAddresses(myDevice.Processes.Select(Function(p) p.ModbusAddress))
            Loop Until stopEvent.WaitOne(500)
        End Sub

        ' Reads the addresses in runs of consecutive addresses, at most 125 words a request.
        Private Function ReadAddresses(ByVal addresses As IEnumerable(Of Integer)) As Boolean
            Dim sorted As List(Of Integer) = addresses.Distinct().OrderBy(Function(a) a).ToList()
            Dim i As Integer = 0
            Dim n As Integer
            Do While i < sorted.Count
                n = 1
                Do While i + n < sorted.Count AndAlso n < 125 AndAlso sorted(i + n) = sorted(i) + n
                    n += 1
                Loop
                If Not ReadRegisters(sorted(i), n) Then Return False
                i += n
            Loop
            Return True
        End Function

        Private Function ReadRegisters(ByVal address As Integer, ByVal count As Integer) As Boolean
            Dim reply As Byte() = Nothing
            Dim v As Integer
            If Exchange(COM, BaudRate, BuildReadFrame(SlaveID, address, count), 5 + 2 * count, reply) <> TestResult.OK Then Return False
            For i As Integer = 0 To count - 1
                v = reply(3 + 2 * i) * 256 + reply(4 + 2 * i)
                If v > Short.MaxValue Then v -= 65536
                words(address + i) = CShort(v)
            Next
            Return True
        End Function

        Private Function WriteRegister(ByVal address As Integer, ByVal value As Short) As Boolean
            Dim reply As Byte() = Nothing
            If Exchange(COM, BaudRate, BuildWriteFrame(SlaveID, address, value), 8, reply) <> TestResult.OK Then Return False
            words(address) = value
            Return True
        End Function

        ' Sends a frame and reads a reply of replyLen bytes (5 for an exception reply). The port
        ' stays open; it is reopened when port or rate changed and closed on any error.
        Private Function Exchange(ByVal com As Integer, ByVal rate As ProtocolSettings.ProtocolBaudrate, ByVal frame As Byte(), ByVal replyLen As Integer, ByRef reply As Byte()) As TestResult
            Dim n As Integer = 0
            SyncLock portLock
                Try
                    If port Is Nothing OrElse port.PortName <> "COM" & com OrElse port.BaudRate <> ProtocolSettings.BaudValue(rate) Then
                        ClosePort()
                        port = New SerialPort("COM" & com, ProtocolSettings.BaudValue(rate), Parity.None, 8, StopBits.One)
                        port.ReadTimeout = 300
                        port.Open()
                    End If
                Catch ex As Exception
                    ClosePort()
                    Return TestResult.PortError
                End Try
                Try
                    port.DiscardInBuffer()
                    port.Write(frame, 0, frame.Length)
                    reply = New Byte(replyLen - 1) {}
                    ' The first 5 bytes tell an exception reply (5 bytes long) from a normal one.
                    Do While n < reply.Length
                        n += port.Read(reply, n, If(n < 5, 5, reply.Length) - n)
                        If n = 5 AndAlso (reply(1) And &H80) <> 0 Then ReDim Preserve reply(4)
                    Loop
                Catch ex As TimeoutException
                    ClosePort()
                    Return TestResult.NoAnswer
                Catch ex As Exception
                    ClosePort()
                    Return TestResult.PortError
                End Try
                If CheckReply(frame, reply) Then Return TestResult.OK
                ClosePort()
                Return TestResult.BadAnswer
            End SyncLock
        End Function

        Private Shared Sub ClosePort()
            Try
                If port IsNot Nothing Then port.Close()
            Catch ex As Exception
            End Try
            port = Nothing
        End Sub

        ''' <summary>Modbus CRC-16 (polynomial A001, start FFFF) of the first count bytes.</summary>
        Public Shared Function Crc16(ByVal data As Byte(), ByVal count As Integer) As Integer
            Dim crc As Integer = &HFFFF
            For i As Integer = 0 To count - 1
                crc = crc Xor data(i)
                For b As Integer = 1 To 8
                    If (crc And 1) <> 0 Then crc = (crc >> 1) Xor &HA001 Else crc >>= 1
                Next
            Next
            Return crc
        End Function

        ''' <summary>Function 03 request for count registers from address.</summary>
        Public Shared Function BuildReadFrame(ByVal id As Integer, ByVal address As Integer, ByVal count As Integer) As Byte()
            Return AddCrc(New Byte() {CByte(id), 3, CByte(address >> 8), CByte(address And &HFF), CByte(count >> 8), CByte(count And &HFF), 0, 0})
        End Function

        ''' <summary>Function 06 request writing value at address.</summary>
        Public Shared Function BuildWriteFrame(ByVal id As Integer, ByVal address As Integer, ByVal value As Short) As Byte()
            Dim v As Integer = value And &HFFFF
            Return AddCrc(New Byte() {CByte(id), 6, CByte(address >> 8), CByte(address And &HFF), CByte(v >> 8), CByte(v And &HFF), 0, 0})
        End Function

        ' Fills the last two bytes with the CRC, low byte first.
        Private Shared Function AddCrc(ByVal frame As Byte()) As Byte()
            Dim crc As Integer = Crc16(frame, frame.Length - 2)
            frame(frame.Length - 2) = CByte(crc And &HFF)
            frame(frame.Length - 1) = CByte(crc >> 8)
            Return frame
        End Function

        ''' <summary>
        ''' True when reply answers request: same id and function (an exception reply fails), good
        ''' CRC, for 03 the byte count asked for, for 06 the exact echo.
        ''' </summary>
        Public Shared Function CheckReply(ByVal request As Byte(), ByVal reply As Byte()) As Boolean
            Dim crc As Integer
            If reply.Length < 5 OrElse reply(0) <> request(0) OrElse reply(1) <> request(1) Then Return False
            crc = Crc16(reply, reply.Length - 2)
            If reply(reply.Length - 2) <> (crc And &HFF) OrElse reply(reply.Length - 1) <> (crc >> 8) Then Return False
            If request(1) = 3 Then Return reply(2) = 2 * (request(4) * 256 + request(5)) AndAlso reply.Length = reply(2) + 5
            Return reply.SequenceEqual(request)
        End Function

    End Class

End Namespace
