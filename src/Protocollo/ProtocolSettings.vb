Namespace Global.Protocollo

    ''' <summary>
    ''' Serial line settings of the Modbus link.
    ''' </summary>
    Public Class ProtocolSettings

        ' The toolbar combo shows the part after "_" and uses the value as its index.
        Public Enum ProtocolBaudrate
            Baud_1200 = 0
            Baud_2400
            Baud_4800
            Baud_9600
            Baud_19200
            Baud_38400
            Baud_57600
            Baud_115200
        End Enum

        ''' <summary>The rate in bit/s, e.g. Baud_9600 -> 9600.</summary>
        Public Shared Function BaudValue(ByVal rate As ProtocolBaudrate) As Integer
            Return CInt(rate.ToString.Split("_"c)(1))
        End Function

    End Class

End Namespace
