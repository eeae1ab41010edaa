Imports System.Xml.Serialization

''' <summary>
''' User settings, kept as XML beside the executable. One shared instance, loaded on first use.
''' </summary>
Public Class Settings

    Public Enum LanguageEnum
        English
        Deutsch
        Italiano
    End Enum

    Public Shared FileName As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.xml")

    Private Shared _instance As Settings

    Public LastConfiguration As String = ""
    Public Device As String = ""
    Public Language As LanguageEnum = LanguageEnum.English
    Public Size As Integer()
    ''' <summary>1-based serial port number.</summary>
    Public COM As Integer = 1
    ''' <summary>Slave id, 1..255.</summary>
    Public ID As Integer = 1
    Public BaudRate As Protocollo.ProtocolSettings.ProtocolBaudrate = Protocollo.ProtocolSettings.ProtocolBaudrate.Baud_9600
    Public AutoBaudRate As Boolean = True

    Public Shared ReadOnly Property Instance() As Settings
        Get
            If _instance Is Nothing Then _instance = Load()
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' A missing or unreadable file gives the defaults.
    ''' </summary>
    Private Shared Function Load() As Settings
        If System.IO.File.Exists(FileName) Then
            Try
                Using sr As New System.IO.StreamReader(FileName)
                    Return DirectCast(New XmlSerializer(GetType(Settings)).Deserialize(sr), Settings)
                End Using
            Catch ex As Exception
            End Try
        End If
        Return New Settings
    End Function

    Public Shared Sub SaveSettings()
        Using sw As New System.IO.StreamWriter(FileName)
            Dim ser As New XmlSerializer(GetType(Settings))
            ser.Serialize(sw, Instance)
        End Using
    End Sub

End Class
