Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The instrument stand-in (stubs/instrument.sh) on COM7, slave 1, in the tests' working folder,
''' with the ID words of Sample1 and two process words. Writes it receives are collected.
''' </summary>
Public Class Instrument
    Implements IDisposable

    Public Const Com As Integer = 7
    Private ReadOnly proc As Diagnostics.Process
    Public ReadOnly Writes As New List(Of String)

    Public Sub New()
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.Directory.Exists(IO.Path.Combine(root, "stubs"))
            root = IO.Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Dim info As New Diagnostics.ProcessStartInfo("bash", IO.Path.Combine(root, "stubs", "instrument.sh") & " " & Com & " 1 0=101 1=1 300=250 301=42")
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        proc = Diagnostics.Process.Start(info)
        AddHandler proc.OutputDataReceived, Sub(s, e)
                                                SyncLock Writes
                                                    If e.Data IsNot Nothing Then Writes.Add(e.Data)
                                                End SyncLock
                                            End Sub
        proc.BeginOutputReadLine()
        Dim t As DateTime = Now.AddSeconds(60)
        Do Until Writes.Count > 0 OrElse Now > t
            Thread.Sleep(100)
        Loop
        Writes.Clear()
    End Sub

    ''' <summary>The writes the stand-in received since the last call.</summary>
    Public Function TakeWrites() As String()
        Thread.Sleep(300)
        SyncLock Writes
            TakeWrites = Writes.ToArray
            Writes.Clear()
        End SyncLock
    End Function

    ''' <summary>Sets a word of the stand-in, as a line on its standard input.</summary>
    Public Sub SetWord(ByVal address As Integer, ByVal value As Integer)
        proc.StandardInput.WriteLine(address & "=" & value)
        Thread.Sleep(200)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        proc.StandardInput.Close()
        proc.WaitForExit(10000)
    End Sub
End Class

<CollectionDefinition("Instrument")> Public Class InstrumentCollection
    Implements ICollectionFixture(Of Instrument)
End Class

Public Module TestSupport

    ''' <summary>
    ''' Runs the action on a new STA thread, as a program's UI thread, and rethrows its failure.
    ''' Message boxes are answered with answer; their texts go to Messages.
    ''' </summary>
    Public Sub RunUi(ByVal action As Action, Optional ByVal answer As DialogResult = DialogResult.No)
        Dim failure As Exception = Nothing
        Dim th As New Thread(Sub()
                                 Dim timer As New Windows.Forms.Timer()
                                 timer.Interval = 300
                                 AddHandler timer.Tick, Sub() AnswerMessageBoxes(answer)
                                 timer.Start()
                                 Try
                                     action()
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                                 timer.Dispose()
                                 ' A plain device asks nothing when the windows close.
                                 ActDevice = New Device
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     f.Dispose()
                                 Next
                             End Sub)
        th.SetApartmentState(ApartmentState.STA)
        th.Start()
        Assert.True(th.Join(120000), "the UI thread did not end")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Public ReadOnly Messages As New List(Of String)

    Private Sub AnswerMessageBoxes(ByVal answer As DialogResult)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(Field(f, "msgbox_text")))
                f.DialogResult = answer
            End If
        Next
    End Sub

    ''' <summary>Lets the form's events and timers run for the given time.</summary>
    Public Sub Pump(ByVal milliseconds As Integer)
        Dim t As DateTime = Now.AddMilliseconds(milliseconds)
        Do While Now < t
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    Public Function Field(ByVal obj As Object, ByVal name As String) As Object
        Return obj.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(obj)
    End Function

    Public Function CallPrivate(ByVal obj As Object, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Return obj.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, args)
    End Function

    ''' <summary>
    ''' A new start of the program: settings as stored (none when fresh), the main window shown.
    ''' </summary>
    Public Function StartMain(Optional ByVal fresh As Boolean = False) As FormMain
        If fresh Then IO.File.Delete(Settings.FileName)
        GetType(Settings).GetField("_instance", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        If fresh Then
            Settings.Instance.COM = Instrument.Com
            Settings.Instance.AutoBaudRate = False
        End If
        Dim form As New FormMain
        form.Show()
        Pump(300)
        Return form
    End Function

    ''' <summary>Chooses a device in the device list, as the user does.</summary>
    Public Sub ChooseDevice(ByVal form As FormMain, ByVal name As String)
        form.ComboBoxDevice.SelectedItem = name
        Pump(200)
    End Sub

End Module
