''' <summary>
''' A ComboBox that ignores the mouse wheel, so scrolling the window does not change the device.
''' </summary>
Public Class NoWheelCombobox
    Inherits ComboBox

    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim he As HandledMouseEventArgs = TryCast(e, HandledMouseEventArgs)
        If he IsNot Nothing Then he.Handled = True
    End Sub

End Class
