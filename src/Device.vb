Imports System.Xml.Serialization

''' <summary>
''' A device as described by its device file (DevicePath\name.dv1 or name.dv2, XML). A name with no
''' file gives a plain Device with empty lists.
''' </summary>
Public Class Device

    Public Parameters As New List(Of Parameter)
    Public SetPoints As New List(Of SetPoint)
    Public Processes As New List(Of Process)
    ''' <summary>Matched to Parameters by position.</summary>
    Public ToolTips As New List(Of Tooltip)
    Public IdWords As New List(Of IdWord)
    ''' <summary>The words being edited, one per parameter and per set point.</summary>
    <XmlIgnore()> Public Configuration As Configuration

    Public ReadOnly Property VisibleParameters() As Integer
        Get
            Return Parameters.Count
        End Get
    End Property

    Public ReadOnly Property VisibleSetPoints() As Integer
        Get
            Return SetPoints.FindAll(Function(sp As SetPoint) sp.Visible).Count
        End Get
    End Property

    ''' <summary>
    ''' Loads the named device with a new configuration of its default values.
    ''' </summary>
    Public Shared Function LoadDevice(ByVal name As String) As Device
        Dim file As String = System.IO.Path.Combine(DevicePath, name & ".dv1")
        Dim dev As Device = New Device
        Dim conf As New Configuration

        If System.IO.File.Exists(file) Then
            dev = ReadFile(file, GetType(DeviceFamily1))
        ElseIf System.IO.File.Exists(System.IO.Path.ChangeExtension(file, ".dv2")) Then
            dev = ReadFile(System.IO.Path.ChangeExtension(file, ".dv2"), GetType(DeviceFamily2))
        End If

        dev.Configuration = conf
        conf.DeviceName = name
        For Each par As Parameter In dev.Parameters
            conf.ParameterWords.Add(par.DefaultValue)
        Next
        For Each sp As SetPoint In dev.SetPoints
            conf.SetPointWords.Add(sp.DefaultValue)
        Next
        Return dev
    End Function

    ''' <summary>
    ''' Loads the device named by conf with the values of conf; values it lacks keep the defaults.
    ''' </summary>
    Public Shared Function LoadDevice(ByVal conf As Configuration) As Device
        Dim dev As Device = LoadDevice(conf.DeviceName)
        Dim target As Configuration = dev.Configuration
        Dim i As Integer

        For i = 0 To Math.Min(conf.ParameterWords.Count, target.ParameterWords.Count) - 1
            target.ParameterWords(i) = conf.ParameterWords(i)
        Next
        For i = 0 To Math.Min(conf.SetPointWords.Count, target.SetPointWords.Count) - 1
            target.SetPointWords(i) = conf.SetPointWords(i)
        Next
        Return dev
    End Function

    Private Shared Function ReadFile(ByVal file As String, ByVal family As Type) As Device
        Using sr As New System.IO.StreamReader(file)
            Return DirectCast(New XmlSerializer(family, New XmlRootAttribute("Device")).Deserialize(sr), Device)
        End Using
    End Function

    ''' <summary>
    ''' Shows a raw word with the given decimals in the current culture, e.g. 125 with 1 gives "12.5".
    ''' </summary>
    Protected Shared Function FormatWord(ByVal value As Short, ByVal decimals As Integer) As String
        Return (value / 10 ^ decimals).ToString("F" & decimals)
    End Function

    ''' <summary>
    ''' Parses text in the current culture into a raw word with the given decimals, not yet limited
    ''' to 16 bits. False when the text is not a number.
    ''' </summary>
    Protected Shared Function ParseWord(ByVal text As String, ByVal decimals As Integer, ByRef word As Double) As Boolean
        If Not Double.TryParse(text, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, word) Then Return False
        word = Math.Round(word * 10 ^ decimals)
        Return True
    End Function

End Class

Public Class Parameter

    Public Enum ParType
        Undefined
        ''' <summary>A list of items, shown as a drop-down list.</summary>
        Text
        Number
        ''' <summary>A list when Ref_Parameter is 0, else a number.</summary>
        MultiType
    End Enum

    <XmlAttribute()> Public Name As String
    <XmlAttribute()> Public Type As ParType
    <XmlAttribute()> Public ModbusAddress As Integer
    <XmlAttribute()> Public IsReadOnly As Boolean
    <XmlAttribute()> Public DefaultValue As Short
    <XmlAttribute()> Public Ref_Parameter As Integer
    <XmlAttribute()> Public Min As Integer = Short.MinValue
    <XmlAttribute()> Public Max As Integer = Short.MaxValue
    <XmlAttribute()> Public Decimals As Integer
    ''' <summary>File name of a picture in DevicePath, shown instead of the drawn name.</summary>
    <XmlAttribute()> Public Picture As String
    <XmlElement("Item")> Public Items As New List(Of ListItem)

    Public ReadOnly Property ParListArr() As Object()
        Get
            Return Items.ConvertAll(Function(it As ListItem) CObj(it.Text)).ToArray
        End Get
    End Property

    Public ReadOnly Property Bitmap() As Image
        Get
            If String.IsNullOrEmpty(Picture) Then Return Nothing
            Return Image.FromFile(System.IO.Path.Combine(DevicePath, Picture))
        End Get
    End Property

    ''' <summary>True when the parameter is edited as a drop-down list.</summary>
    Public ReadOnly Property IsList() As Boolean
        Get
            Return Type = ParType.Text OrElse (Type = ParType.MultiType AndAlso Ref_Parameter = 0)
        End Get
    End Property

End Class

Public Class ListItem
    <XmlAttribute()> Public Text As String
    ''' <summary>The word family 2 stores for this item.</summary>
    <XmlAttribute()> Public Code As Short
End Class

Public Class SetPoint
    <XmlAttribute()> Public Name As String
    <XmlAttribute()> Public ModbusAddress As Integer
    <XmlAttribute()> Public Visible As Boolean = True
    <XmlAttribute()> Public Min As Integer = Short.MinValue
    <XmlAttribute()> Public Max As Integer = Short.MaxValue
    <XmlAttribute()> Public Decimals As Integer
    <XmlAttribute()> Public DefaultValue As Short
End Class

Public Class Process
    <XmlAttribute()> Public Name As String
    <XmlAttribute()> Public ModbusAddress As Integer
    <XmlAttribute()> Public Decimals As Integer
    ''' <summary>A colour name or #RRGGBB.</summary>
    <XmlAttribute("Color")> Public ColorName As String = "Black"

    Public ReadOnly Property LineColor() As Color
        Get
            Return ColorTranslator.FromHtml(ColorName)
        End Get
    End Property
End Class

Public Class Tooltip
    <XmlAttribute()> Public Text As String
End Class

Public Class IdWord
    <XmlAttribute()> Public ModbusAddress As Integer
    <XmlAttribute()> Public Value As Short
End Class
