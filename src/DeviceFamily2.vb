''' <summary>
''' Devices of family 2 (.dv2): a list parameter keeps the item's code; every parameter, set point
''' and process has its own decimals; text that is not a number in range keeps the current value.
''' </summary>
Public Class DeviceFamily2
    Inherits Device

    Public Function FormatPar(ByVal par As Parameter, ByVal value As Short) As String
        If par.IsList Then
            Dim item As ListItem = par.Items.Find(Function(it As ListItem) it.Code = value)
            If item IsNot Nothing Then Return item.Text
            Return value.ToString
        End If
        Return FormatWord(value, par.Decimals)
    End Function

    Public Function FormatSetPoint(ByVal sp As SetPoint, ByVal value As Short) As String
        Return FormatWord(value, sp.Decimals)
    End Function

    Public Function FormatProcess(ByVal pro As Process, ByVal value As Short) As String
        Return FormatWord(value, pro.Decimals)
    End Function

    Public Function ValidatePar(ByVal par As Parameter, ByVal text As String, ByVal current As Short) As Short
        If par.IsList Then
            Dim item As ListItem = par.Items.Find(Function(it As ListItem) it.Text = text)
            If item IsNot Nothing Then Return item.Code
            Return current
        End If
        Return InRange(text, par.Decimals, par.Min, par.Max, current)
    End Function

    Public Function ValidateSetPoint(ByVal sp As SetPoint, ByVal text As String, ByVal current As Short) As Short
        Return InRange(text, sp.Decimals, sp.Min, sp.Max, current)
    End Function

    Private Shared Function InRange(ByVal text As String, ByVal decimals As Integer, ByVal min As Integer, ByVal max As Integer, ByVal current As Short) As Short
        Dim word As Double

        If ParseWord(text, decimals, word) AndAlso word >= min AndAlso word <= max Then Return CShort(word)
        Return current
    End Function

End Class
