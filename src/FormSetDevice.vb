Imports Protocollo

''' <summary>
''' Service screen: writes the ID words of the chosen device file to the instrument on the port,
''' slave id and baud rate in Settings, so that it identifies as that device.
''' </summary>
Public Class FormSetDevice

    Private Sub FormSetDevice_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim fInfo As System.IO.FileInfo() = New System.IO.DirectoryInfo(DevicePath).GetFiles

        ' Device files (.dv1, .dv2 in any letter case) are listed without the extension, as in FormMain.
        For Each f As System.IO.FileInfo In fInfo
            If f.Extension.Equals(".dv1", StringComparison.CurrentCultureIgnoreCase) OrElse f.Extension.Equals(".dv2", StringComparison.CurrentCultureIgnoreCase) Then ComboDevice.Items.Add(Replace(f.Name, f.Extension, ""))
        Next
        If ComboDevice.Items.Count > 0 Then ComboDevice.SelectedIndex = 0
        BttnWrite.Enabled = ComboDevice.Items.Count > 0
    End Sub

    Private Sub BttnWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BttnWrite.Click
        Dim dev As Device = Device.LoadDevice(ComboDevice.Text)
        Dim mb As New Modbus(dev)
        Dim done As Boolean = True

        mb.COM = Settings.Instance.COM
        mb.SlaveID = Settings.Instance.ID
        mb.BaudRate = Settings.Instance.BaudRate

        LblStatus.Text = My.Resources.Messages.WritingSlave & " " & Settings.Instance.ID
        LblStatus.Refresh()

        ' Stops at the first ID word that is not written.
        For i As Integer = 0 To dev.IdWords.Count - 1
            If Not mb.DevTypeWrite(i, dev.IdWords(i).Value) Then
                done = False
                Exit For
            End If
        Next

        If done Then
            LblStatus.Text = My.Resources.Messages.DeviceIdWritten
            MsgBox(LblStatus.Text, MsgBoxStyle.Information, Application.ProductName)
        Else
            LblStatus.Text = My.Resources.Messages.DeviceIdNotWritten
            MsgBox(LblStatus.Text, MsgBoxStyle.Critical, Application.ProductName)
        End If
    End Sub

End Class
