''' <summary>
''' Start of the program: applies the saved language before the main window is created.
''' </summary>
Module Program

    <STAThread()> _
    Public Sub Main()
        Dim culture As String = "en"

        Select Case Settings.Instance.Language
            Case Settings.LanguageEnum.Deutsch
                culture = "de"
            Case Settings.LanguageEnum.Italiano
                culture = "it"
        End Select
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(culture)

        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New FormMain)
    End Sub

End Module
