Imports System.Xml.Serialization

''' <summary>
''' The values of one device, as the raw 16-bit words sent to it: a configuration file (.atr, XML).
''' </summary>
Public Class Configuration

    <XmlAttribute()> Public DeviceName As String = ""
    <XmlArrayItem("Word")> Public ParameterWords As New List(Of Short)
    <XmlArrayItem("Word")> Public SetPointWords As New List(Of Short)

    ''' <summary>True once a stored value really changes; False after Load and Save.</summary>
    <XmlIgnore()> Public Modified As Boolean
    ''' <summary>True when the file could not be read.</summary>
    <XmlIgnore()> Public CorruptedFile As Boolean

    Private Shared ReadOnly Serializer As New XmlSerializer(GetType(Configuration))

    ''' <summary>The word of parameter i.</summary>
    Default Public Property Item(ByVal i As Integer) As Short
        Get
            Return ParameterWords(i)
        End Get
        Set(ByVal value As Short)
            If ParameterWords(i) <> value Then Modified = True
            ParameterWords(i) = value
        End Set
    End Property

    ''' <summary>The word of set point i.</summary>
    Public Property SetPoints(ByVal i As Integer) As Short
        Get
            Return SetPointWords(i)
        End Get
        Set(ByVal value As Short)
            If SetPointWords(i) <> value Then Modified = True
            SetPointWords(i) = value
        End Set
    End Property

    ''' <summary>
    ''' A missing file gives a new configuration for Settings.Instance.Device; a file that can't be
    ''' read gives the same with CorruptedFile True.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String) As Configuration
        Dim conf As New Configuration

        conf.DeviceName = Settings.Instance.Device
        If Not System.IO.File.Exists(fileName) Then Return conf
        Try
            Using sr As New System.IO.StreamReader(fileName)
                Return DirectCast(Serializer.Deserialize(sr), Configuration)
            End Using
        Catch ex As Exception
            conf.CorruptedFile = True
            Return conf
        End Try
    End Function

    Public Sub Save(ByVal fileName As String)
        Using sw As New System.IO.StreamWriter(fileName)
            Serializer.Serialize(sw, Me)
        End Using
        Modified = False
    End Sub

End Class
