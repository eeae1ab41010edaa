' Stands in for the instrument: a Modbus RTU slave on a serial line (under Linux a pty made
' by socat, see stubs/instrument.sh) with 65536 holding registers for one slave id.
' Usage: ModbusSlave <port path> <slave id> <baud rate> [address=value ...]
' Lines "address=value" on standard input set words while it runs; EOF ends it.
Imports System.IO.Ports

Module ModbusSlave

    Private words(65535) As Integer
    Private slaveId As Integer
    Private inputEnded As Boolean

    Sub Main(ByVal args As String())
        Dim port As New SerialPort(args(0), CInt(args(2)), Parity.None, 8, StopBits.One)
        Dim buf(511) As Byte
        Dim frame As New List(Of Byte)
        Dim n As Integer

        slaveId = CInt(args(1))
        For i As Integer = 3 To args.Length - 1
            SetWord(args(i))
        Next
        Dim input As New Threading.Thread(AddressOf ReadInput)
        input.IsBackground = True
        input.Start()

        ' A frame ends with a silence: a read that times out after bytes came.
        port.ReadTimeout = 20
        port.Open()
        Console.WriteLine("Modbus slave " & slaveId & " on " & args(0) & " at " & args(2))
        Do Until inputEnded
            Try
                n = port.Read(buf, 0, buf.Length)
                frame.AddRange(buf.Take(n))
            Catch ex As TimeoutException
                If frame.Count > 0 Then
                    Dim reply As Byte() = Answer(frame.ToArray)
                    If reply IsNot Nothing Then port.Write(reply, 0, reply.Length)
                    frame.Clear()
                End If
            End Try
        Loop
        port.Close()
    End Sub

    ' Stdin lines "address=value" set words; EOF ends the program (Environment.Exit hangs in
    ' Mono while a thread waits on the port, so the main loop stops by itself).
    Private Sub ReadInput()
        Dim line As String = Console.ReadLine()
        Do While line IsNot Nothing
            If line.Trim <> "" Then SetWord(line)
            line = Console.ReadLine()
        Loop
        inputEnded = True
    End Sub

    Private Sub SetWord(ByVal text As String)
        Try
            Dim parts As String() = text.Split("="c)
            words(CInt(parts(0))) = CInt(parts(1)) And &HFFFF
        Catch ex As Exception
            Console.Error.WriteLine("Not address=value: " & text)
        End Try
    End Sub

    ' The reply to a request, or Nothing (another slave id, bad CRC, too short).
    Private Function Answer(ByVal req As Byte()) As Byte()
        Dim reply As New List(Of Byte)
        If req.Length < 4 OrElse req(0) <> slaveId Then Return Nothing
        Dim crc As Integer = Crc16(req, req.Length - 2)
        If req(req.Length - 2) <> (crc And &HFF) OrElse req(req.Length - 1) <> (crc >> 8) Then Return Nothing

        Dim address As Integer = req(2) * 256 + req(3)
        Dim value As Integer = req(4) * 256 + req(5)
        reply.Add(req(0))
        If req.Length = 8 AndAlso req(1) = 3 AndAlso value >= 1 AndAlso value <= 125 AndAlso address + value <= 65536 Then
            ' Read holding registers: value is the count.
            reply.AddRange(New Byte() {3, CByte(value * 2)})
            For a As Integer = address To address + value - 1
                reply.Add(CByte(words(a) >> 8))
                reply.Add(CByte(words(a) And &HFF))
            Next
        ElseIf req.Length = 8 AndAlso req(1) = 6 Then
            ' Write single register: the echo is the request.
            words(address) = value
            Console.WriteLine(address & "=" & value)
            Return req
        ElseIf req(1) = 3 Then
            reply.AddRange(New Byte() {&H83, 3})
        Else
            reply.AddRange(New Byte() {CByte(req(1) Or &H80), 1})
        End If
        crc = Crc16(reply.ToArray, reply.Count)
        reply.Add(CByte(crc And &HFF))
        reply.Add(CByte(crc >> 8))
        Return reply.ToArray
    End Function

    ' Modbus CRC-16, polynomial A001, start FFFF.
    Private Function Crc16(ByVal data As Byte(), ByVal count As Integer) As Integer
        Dim crc As Integer = &HFFFF
        For i As Integer = 0 To count - 1
            crc = crc Xor data(i)
            For b As Integer = 1 To 8
                If (crc And 1) <> 0 Then crc = (crc >> 1) Xor &HA001 Else crc >>= 1
            Next
        Next
        Return crc
    End Function

End Module
