''' <summary>
''' Values shared by the forms.
''' </summary>
Public Module Globals

    ''' <summary>The device being edited.</summary>
    Public ActDevice As Device

    ''' <summary>The folder of the device files (*.dv1, *.dv2), beside the executable.</summary>
    Public DevicePath As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Devices")

End Module
