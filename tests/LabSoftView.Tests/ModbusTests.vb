Imports Protocollo

''' <summary>
''' Modbus frames and CRC, and the exchanges with the instrument stand-in.
''' </summary>
<Collection("Instrument")> Public Class ModbusTests

    Private ReadOnly inst As Instrument

    Public Sub New(ByVal inst As Instrument)
        Me.inst = inst
    End Sub

    ''' <summary>
    ''' A frame holds the slave, the function, then the address and the count or value as big-endian
    ''' words, then the CRC with the low byte first; -2 goes out as FF FE.
    ''' </summary>
    <Fact()> Public Sub FramesCarryTheCrcAndBadRepliesAreRefused()
        Dim request As Byte() = Modbus.BuildReadFrame(1, 0, 10)
        Assert.Equal(New Byte() {1, 3, 0, 0, 0, 10, &HC5, &HCD}, request)
        Assert.Equal(New Byte() {1, 6, 0, 100, &HFF, &HFE, &H8, &H65}, Modbus.BuildWriteFrame(1, 100, -2))

        Dim reply As Byte() = {1, 3, 2, 4, &HD2, &H3A, &HD9}
        Dim readOne As Byte() = Modbus.BuildReadFrame(1, 0, 1)
        ' A reply is accepted only with a correct CRC, a normal function code and the request's
        ' slave id. So a changed data byte, an exception reply (83), or a reply from slave 1 to a
        ' request for slave 2 is refused.
        Assert.True(Modbus.CheckReply(readOne, reply))
        reply(4) = &HD3
        Assert.False(Modbus.CheckReply(readOne, reply))
        Assert.False(Modbus.CheckReply(readOne, New Byte() {1, &H83, 2, &HC0, &HF1}))
        Assert.False(Modbus.CheckReply(Modbus.BuildReadFrame(2, 0, 1), New Byte() {1, 3, 2, 4, &HD2, &H3A, &HD9}))
    End Sub

    <Fact()> Public Sub ReadsAndWritesTheStandInAndFailsWithoutAnswer()
        Dim dev As Device = Device.LoadDevice("Sample1")
        Dim mb As New Modbus(dev)
        mb.COM = Instrument.Com

        Assert.Equal(Modbus.TestResult.OK, mb.AutoBaudRate(Instrument.Com, ProtocolSettings.ProtocolBaudrate.Baud_9600))
        Assert.Equal(New Short() {101}, mb.DevTypeRead(0))
        inst.SetWord(201, -5)
        Assert.True(mb.ReadSetPoints())
        Assert.Equal(-5S, mb.GetWordModbus(201))
        inst.TakeWrites()
        Assert.True(mb.WriteParameter(2, -40))
        Assert.Equal(New String() {"102=65496"}, inst.TakeWrites())

        ' Continuous reading polls in the background, and the 1200 ms sleep lets it pick up word
        ' 301; single reads still succeed meanwhile.
        mb.StartContinuousReading()
        inst.SetWord(301, 77)
        Threading.Thread.Sleep(1200)
        Assert.Equal(77S, mb.GetWordModbus(301))
        Assert.True(mb.ReadParameters())
        mb.StopContinuousReading()

        mb.SlaveID = 9
        Assert.Equal(Modbus.TestResult.NoAnswer, mb.AutoBaudRate(Instrument.Com, ProtocolSettings.ProtocolBaudrate.Baud_9600))
        Assert.False(mb.ReadParameters())
        mb.SlaveID = 1
        mb.COM = 31
        Assert.False(mb.ReadParameters())
        Assert.Equal(Modbus.TestResult.PortError, mb.AutoBaudRate(31, ProtocolSettings.ProtocolBaudrate.Baud_9600))
    End Sub

End Class
