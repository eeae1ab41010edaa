Imports System.Globalization
Imports System.Threading

''' <summary>
''' The device files, the configuration files and the two families' formatting and validation.
''' </summary>
Public Class DeviceTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test runs with the invariant culture and
    ''' decimal texts such as "25.0" and "12.3" use a period.
    ''' </summary>
    Public Sub New()
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
    End Sub

    ''' <summary>
    ''' Sample1 loads as family 1 and Sample2 as family 2, while an unknown name gives a plain
    ''' Device with no parameters instead of failing.
    ''' </summary>
    <Fact()> Public Sub LoadDeviceReadsEachFamilyAndUnknownNameGivesEmptyDevice()
        Dim dev1 As DeviceFamily1 = Device.LoadDevice("Sample1")
        Dim dev2 As DeviceFamily2 = Device.LoadDevice("Sample2")
        Dim none As Device = Device.LoadDevice("NoSuchDevice")

        Assert.Equal(8, dev1.VisibleParameters)
        Assert.Equal(3, dev1.VisibleSetPoints)
        Assert.Equal(Color.Red, dev1.Processes(0).LineColor)
        Assert.Equal(New Object() {"Pt100", "TC-K", "TC-J"}, dev1.Parameters(1).ParListArr)
        ' A freshly loaded device holds each parameter's default value in its configuration.
        Assert.Equal(dev1.Parameters(1).DefaultValue, dev1.Configuration(1))
        Assert.Equal("Sample2", dev2.Configuration.DeviceName)
        Assert.False(dev2.Configuration.Modified)
        Assert.Equal(GetType(Device), none.GetType())
        Assert.Empty(none.Parameters)
    End Sub

    <Fact()> Public Sub ConfigurationRoundTripKeepsWordsAndTracksModified()
        Dim file As String = IO.Path.GetTempFileName()
        Dim dev As DeviceFamily2 = Device.LoadDevice("Sample2")

        ' Assigning the value already held must leave Modified false: only a real change sets it,
        ' and Save clears it again.
        dev.Configuration(1) = dev.Configuration(1)
        Assert.False(dev.Configuration.Modified)
        dev.Configuration(1) = -123
        dev.Configuration.SetPoints(0) = 777
        Assert.True(dev.Configuration.Modified)
        dev.Configuration.Save(file)
        Assert.False(dev.Configuration.Modified)

        ' A device can be built from a loaded configuration, and the words are kept as signed
        ' shorts, so -123 comes back as -123S.
        Dim back As DeviceFamily2 = Device.LoadDevice(Configuration.Load(file))
        Assert.Equal(-123S, back.Configuration(1))
        Assert.Equal(777S, back.Configuration.SetPoints(0))
        Assert.Equal(dev.Configuration(2), back.Configuration(2))

        IO.File.WriteAllText(file, "garbage")
        ' Unreadable content marks the configuration as corrupted, while a missing file does not.
        Assert.True(Configuration.Load(file).CorruptedFile)
        Assert.False(Configuration.Load(file & ".missing").CorruptedFile)
        IO.File.Delete(file)
    End Sub

    <Fact()> Public Sub Family1KeepsListIndexAndOnlyClamps()
        Dim dev As DeviceFamily1 = Device.LoadDevice("Sample1")
        Dim sp As SetPoint = dev.SetPoints(0)

        ' Family 1 stores a list parameter as the item's index, so index 2 is "TC-J", the third
        ' item. A number out of range is clamped, so 250 becomes 100. A set point has one decimal:
        ' "12.3" is stored as 123, "5000" would be 50000 and is clamped to 9999, and unparsable
        ' text gives 0.
        Assert.Equal("TC-J", dev.FormatPar(dev.Parameters(1), 2))
        Assert.Equal(2S, dev.ValidatePar(dev.Parameters(1), "TC-J"))
        Assert.Equal(100S, dev.ValidatePar(dev.Parameters(2), "250"))
        Assert.Equal("25.0", dev.FormatSetPoint(250))
        Assert.Equal(123S, dev.ValidateSetPoint(sp, "12.3"))
        Assert.Equal(9999S, dev.ValidateSetPoint(sp, "5000"))
        Assert.Equal(0S, dev.ValidateSetPoint(sp, "abc"))
    End Sub

    <Fact()> Public Sub Family2KeepsCodeAndDecimalsAndRejectsToCurrent()
        Dim dev As DeviceFamily2 = Device.LoadDevice("Sample2")
        Dim sp As SetPoint = dev.SetPoints(2)

        ' Family 2 stores a list item's code rather than its index, so "Analog" is 4, and it
        ' scales by the parameter's decimals, so "1.5" with two decimals is 150. The last argument
        ' is the current value, which is returned when the text is out of range ("3"), unparsable,
        ' or negative for a set point.
        Assert.Equal("Analog", dev.FormatPar(dev.Parameters(5), 4))
        Assert.Equal(4S, dev.ValidatePar(dev.Parameters(5), "Analog", 1))
        Assert.Equal("1.00", dev.FormatPar(dev.Parameters(2), 100))
        Assert.Equal(150S, dev.ValidatePar(dev.Parameters(2), "1.5", 100))
        Assert.Equal(100S, dev.ValidatePar(dev.Parameters(2), "3", 100))
        Assert.Equal("12.5", dev.FormatProcess(dev.Processes(0), 125))
        Assert.Equal(1234S, dev.ValidateSetPoint(sp, "12.34", 7))
        Assert.Equal(7S, dev.ValidateSetPoint(sp, "abc", 7))
        Assert.Equal(7S, dev.ValidateSetPoint(sp, "-1", 7))
    End Sub

End Class
