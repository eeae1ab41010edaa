''' <summary>
''' Devices of family 1 (.dv1): a list parameter keeps the item's index; numbers are whole; set
''' points and processes share one fixed format with one decimal, and set points can only clamp.
''' </summary>
Public Class DeviceFamily1
    Inherits Device

    Private Const FixedDecimals As Integer = 1

    Public Function FormatPar(ByVal par As Parameter, ByVal value As Short) As String
        If par.IsList AndAlso value >= 0 AndAlso value < par.Items.Count Then Return par.Items(value).Text
        Return value.ToString
    End Function

    ''' <summary>Also used for processes.</summary>
    Public Function FormatSetPoint(ByVal value As Short) As String
        Return FormatWord(value, FixedDecimals)
    End Function

    ''' <summary>
    ''' A list item gives its index; a number is clamped to the limits; text that is not a number
    ''' counts as 0.
    ''' </summary>
    Public Function ValidatePar(ByVal par As Parameter, ByVal text As String) As Short
        If par.IsList Then Return Math.Max(0, Array.IndexOf(par.ParListArr, text))
        Return Clamp(text, 0, par.Min, par.Max)
    End Function

    Public Function ValidateSetPoint(ByVal sp As SetPoint, ByVal text As String) As Short
        Return Clamp(text, FixedDecimals, sp.Min, sp.Max)
    End Function

    Private Shared Function Clamp(ByVal text As String, ByVal decimals As Integer, ByVal min As Integer, ByVal max As Integer) As Short
        Dim word As Double = 0

        ParseWord(text, decimals, word)
        Return CShort(Math.Min(Math.Max(word, min), max))
    End Function

End Class
