' Stand-in for the PowerPacks PrintForm component, which is not to be had here. FormMain's
' designer only creates it and sets these properties; the program prints through its own
' PrintDocument (see FormMain.ToolStripButton1_Click), so nothing here prints.
Namespace Global.Microsoft.VisualBasic.PowerPacks.Printing

    Public Class PrintForm
        Inherits System.ComponentModel.Component

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        Public Property DocumentName As String
        Public Property Form As System.Windows.Forms.Form
        Public Property PrintAction As System.Drawing.Printing.PrintAction
        Public Property PrinterSettings As System.Drawing.Printing.PrinterSettings
        Public Property PrintFileName As String

    End Class

End Namespace
