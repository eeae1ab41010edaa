''' <summary>
''' Product name and version, taken from the assembly.
''' </summary>
Public Class About

    Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LblProduct.Text = My.Application.Info.ProductName
        LblVersion.Text = My.Resources.Messages.Version & " " & My.Application.Info.Version.ToString
    End Sub

    Private Sub BttnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BttnOK.Click
        Me.Close()
    End Sub

End Class
