Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit
Imports ASCOM.Interface
Imports ASCOM.UsbGuider

''' <summary>
''' Each test builds its driver through NewDriver, which resets the driver's registry key and the
''' FTD2XX_DEVICES list. Harness turns off parallel runs because the tests share the registry, that
''' variable and Console.Out.
''' </summary>
Public Class DriverTests

    <Fact>
    Public Sub RegistrationPutsTheDriverInTheProfileAndTakesItOut()
        ' The Profile stub writes a driver registered for device type Telescope to this key, with
        ' the description as its default value.
        Const Entry As String = "HKEY_CURRENT_USER\Software\ASCOM\Telescope Drivers\ASCOM.UsbGuider.Telescope"
        Telescope.RegisterASCOM(GetType(Telescope))
        Assert.Equal("Fensatia Astro' UsbGuider 1.0 Interface", Registry.GetValue(Entry, "", Nothing))
        Telescope.UnregisterASCOM(GetType(Telescope))
        ' Unregistering deletes the whole key, so Registry.GetValue gives Nothing rather than an
        ' empty string.
        Assert.Null(Registry.GetValue(Entry, "", Nothing))
    End Sub

    <Fact>
    Public Sub CreationReadsTheStoredSettingsAndWritesDefaultsBack()
        ' With nothing stored, latitude must default to 45, and that default must also be written
        ' back to the key.
        Assert.Equal(45.0, NewDriver().SiteLatitude)
        Assert.Equal(45.0, CDbl(Stored("Latitude")))
        ' A stored longitude of 200 lies outside -180 to 180, and the driver must fall back to 0.
        Assert.Equal(0.0, NewDriver("Longitude", "200").SiteLongitude)
        Dim Driver = NewDriver("Latitude", "-33.75", "Longitude", "-2.5")
        Assert.Equal(-33.75, Driver.SiteLatitude)
        Assert.Equal(-2.5, Driver.SiteLongitude)
    End Sub

    <Fact>
    Public Sub ConnectFindsTheRelayBoxAndTestsEachRelay()
        Dim Driver = NewDriver()
        Using Box As New Relays
            ' The Box is created first so that it captures everything written during the connect.
            ' Answering closes each message box that opens and returns its text.
            Dim Messages = Connect(Driver)
            Dim Writes = Box.Writes()
            ' The order is east 0x10, south 0x40, west 0x20, north 0x80, then 0. Each byte
            ' replaces all eight lines, so only one relay is ever closed at a time.
            Assert.Equal({&H10, &H40, &H20, &H80, 0}, Box.Bytes())
            Assert.All(Writes, Sub(W) Assert.Equal("USB-Guider 1.0", W.Device))
            ' Each relay must stay closed for about 300 ms. For example, writes at 12 ms and 310
            ' ms are 298 ms apart, which passes.
            For I As Integer = 1 To 4
                Assert.InRange(Writes(I).Ms - Writes(I - 1).Ms, 295, Long.MaxValue)
            Next
            ' The outcome of the connect is reported in exactly one message box, which Answering
            ' reads through its msgbox_text field.
            Assert.Contains("fonctionnelle", Assert.Single(Messages))
        End Using
        Assert.True(Driver.Connected)
        Assert.True(Driver.CanPulseGuide)
        Driver.Connected = False
    End Sub

    <Fact>
    Public Sub ConnectWithoutTheRelayBoxStaysDisconnected()
        Dim Driver = NewDriver()
        ' Only the other device is listed, so no device has the description "USB-Guider 1.0" that
        ' the previous test saw written to.
        Environment.SetEnvironmentVariable("FTD2XX_DEVICES", "FT232R USB UART")
        Using Box As New Relays
            Assert.Contains("(4)", Assert.Single(Connect(Driver)))
            Assert.Empty(Box.Writes())
        End Using
        Assert.False(Driver.Connected)
        Assert.False(Driver.CanPulseGuide)
    End Sub

    <Fact>
    Public Sub DisconnectClosesTheDeviceAndRefusesPulses()
        Dim Driver = NewDriver()
        Connect(Driver)
        Driver.Connected = False
        Assert.False(Driver.Connected)
        Assert.NotEqual(FT_OK, FT_Write_Bytes(FT_Handle, 0, 1, 0))
        Assert.Throws(Of ASCOM.NotConnectedException)(Sub() Driver.PulseGuide(GuideDirections.guideEast, 100))
        Assert.Throws(Of ASCOM.NotConnectedException)(Function() Driver.IsPulseGuiding)
    End Sub

    <Fact>
    Public Sub PulseGuideClosesARelayForTheDuration()
        Dim Driver = NewDriver()
        Connect(Driver)
        Using Box As New Relays
            ' PulseGuide returns before the pulse ends: IsPulseGuiding is already True, and the
            ' relay writes arrive while WaitFor pumps messages.
            Driver.PulseGuide(GuideDirections.guideEast, 300)
            Assert.True(Driver.IsPulseGuiding)
            Assert.Equal({&H10, 0}, Box.WaitFor(2))
            Assert.InRange(Box.Writes()(1).Ms - Box.Writes()(0).Ms, 295, Long.MaxValue)
            Assert.True(Until(Function() Not Driver.IsPulseGuiding))
        End Using
        ' A negative duration is refused even while the driver is connected.
        Assert.Throws(Of ASCOM.InvalidValueException)(Sub() Driver.PulseGuide(GuideDirections.guideNorth, -1))
        Driver.Connected = False
    End Sub

    <Fact>
    Public Sub PulsesOnBothAxesKeepEachOthersRelays()
        Dim Driver = NewDriver()
        Connect(Driver)
        ' North 600 ms is 0x80. West on the other axis is ORed in to give 0xA0, and when west ends
        ' after 200 ms the lines go back to 0x80 while north still runs.
        Assert.Equal({&H80, &HA0, &H80, 0}, TwoPulses(Driver, GuideDirections.guideNorth, 600, GuideDirections.guideWest, 200).Select(Function(W) W.Lines))
        ' In the same way, east 0x10 plus south 0x40 gives 0x50.
        Assert.Equal({&H10, &H50, &H10, 0}, TwoPulses(Driver, GuideDirections.guideEast, 600, GuideDirections.guideSouth, 200).Select(Function(W) W.Lines))
        Driver.Connected = False
    End Sub

    <Fact>
    Public Sub ARequestOnABusyAxisPlaysAfterTheRunningPulse()
        Dim Driver = NewDriver()
        Connect(Driver)
        Dim Writes = TwoPulses(Driver, GuideDirections.guideEast, 400, GuideDirections.guideWest, 100)
        ' East and west share one axis, so the west pulse waits instead of being ORed in. The east
        ' pulse must still last its full 400 ms.
        Assert.Equal({&H10, 0, &H20, 0}, Writes.Select(Function(W) W.Lines))
        Assert.InRange(Writes(1).Ms - Writes(0).Ms, 395, Long.MaxValue)
        Driver.Connected = False
    End Sub

    ''' <summary>
    ''' Sends a pulse, then a second one once the first relay has closed, and returns the four
    ''' relay writes that follow.
    ''' </summary>
    Private Function TwoPulses(ByVal Driver As ITelescope, ByVal First As GuideDirections, ByVal FirstMs As Integer, ByVal Second As GuideDirections, ByVal SecondMs As Integer) As List(Of (Device As String, Ms As Long, Lines As Integer))
        Using Box As New Relays
            Driver.PulseGuide(First, FirstMs)
            ' Waiting for the first write makes sure the first relay is closed before the second
            ' request, so the order of the writes is fixed.
            Box.WaitFor(1)
            Driver.PulseGuide(Second, SecondMs)
            ' If fewer than four writes appear within five seconds, whatever did appear is
            ' returned, and the caller's assertions then fail.
            Box.WaitFor(4)
            Return Box.Writes()
        End Using
    End Function

    <Fact>
    Public Sub ALostLinkIsReopenedBeforeThePulse()
        Dim Driver = NewDriver()
        Connect(Driver)
        Using Box As New Relays
            Environment.SetEnvironmentVariable("FTD2XX_DEVICES", "FT232R USB UART")
            Driver.PulseGuide(GuideDirections.guideWest, 100)
            Threading.Thread.Sleep(300)
            ' While the box is gone, the pulse is held back rather than dropped or written
            ' elsewhere.
            Assert.Empty(Box.Writes())
            Environment.SetEnvironmentVariable("FTD2XX_DEVICES", Devices)
            ' Once the box is listed again, the pending west pulse must play as 0x20 and then 0.
            Assert.Equal({&H20, 0}, Box.WaitFor(2))
        End Using
        Assert.True(Driver.Connected)
        Driver.Connected = False
    End Sub

    <Fact>
    Public Sub ALinkLostForTwentySecondsDisconnects()
        Dim Driver = NewDriver()
        Connect(Driver)
        ' An empty list makes AttachedDevices return an empty array, so no device can be found or
        ' written to.
        Environment.SetEnvironmentVariable("FTD2XX_DEVICES", "")
        Driver.PulseGuide(GuideDirections.guideSouth, 100)
        ' Until is given 30 s instead of its 5 s default, so that a give-up after twenty seconds
        ' falls within the wait.
        Assert.True(Until(Function() Not Driver.Connected, 30))
        Assert.Throws(Of ASCOM.NotConnectedException)(Sub() Driver.PulseGuide(GuideDirections.guideSouth, 100))
    End Sub

    <Fact>
    Public Sub SiteIsStoredAndOutOfRangeValuesAreRefused()
        Dim Driver = NewDriver()
        Driver.SiteLatitude = -12.5
        Driver.SiteLongitude = 170.25
        ' An out-of-range value must be refused and must leave the previous value in place, as the
        ' next assertion checks.
        Assert.Throws(Of ASCOM.InvalidValueException)(Sub() Driver.SiteLatitude = 91)
        Assert.Throws(Of ASCOM.InvalidValueException)(Sub() Driver.SiteLongitude = -181)
        Assert.Equal(-12.5, Driver.SiteLatitude)
        ' This instance is created without NewDriver, so the registry is kept and the values
        ' written by the first instance are read back.
        Dim Again = CType(CreateObject("ASCOM.UsbGuider.Telescope"), ITelescope)
        Assert.Equal(-12.5, Again.SiteLatitude)
        Assert.Equal(170.25, Again.SiteLongitude)
    End Sub

    <Fact>
    Public Sub WhatTheDriverDoesNotDoIsRefused()
        Dim Driver = NewDriver()
        Assert.Throws(Of ASCOM.MethodNotImplementedException)(Sub() Driver.SlewToCoordinates(1, 2))
        Assert.Throws(Of ASCOM.PropertyNotImplementedException)(Function() Driver.TargetDeclination)
        Assert.Throws(Of ASCOM.InvalidValueException)(Sub() Driver.SlewSettleTime = -1)
        Assert.False(Driver.CanMoveAxis(TelescopeAxes.axisSecondary))
        ' AxisRates returns an empty collection rather than throwing.
        Assert.Equal(0, Driver.AxisRates(TelescopeAxes.axisSecondary).Count)
        Assert.Equal(1, Driver.TrackingRates.Count)
        ' TrackingRates counts from 1: Item(1) is its only rate.
        Assert.Equal(DriveRates.driveSidereal, Driver.TrackingRates(1))
    End Sub

    <Fact>
    Public Sub SiderealTimeIsTheLocalSiderealTimeOfTheClock()
        Dim Driver = NewDriver("Longitude", "-165")
        ' An OLE Automation day number plus 2415018.5 is the Julian date. Subtracting 2451545.0
        ' gives the number of days since the J2000 epoch.
        Dim Days As Double = Date.UtcNow.ToOADate() + 2415018.5 - 2451545.0
        Dim West As Double = Driver.SiderealTime
        ' The expression is Greenwich mean sidereal time in hours. Longitude -165 is -165/15 = -11
        ' hours, and Folded drops whole days. The tolerance of 0.003 h is about 11 s.
        Assert.InRange(Folded(West - (18.697374558 + 24.06570982441908 * Days - 11)), -0.003, 0.003)
        Driver.SiteLongitude = -150
        ' Moving 15 degrees east, from -165 to -150, must add exactly one hour.
        Assert.InRange(Folded(Driver.SiderealTime - West - 1), -0.003, 0.003)
        Driver.SiteLongitude = 180
        ' At longitude 180 the result must still fall within 0 to 24 hours.
        Assert.InRange(Driver.SiderealTime, 0, 24)
    End Sub

    ''' <summary>
    ''' A difference of hours folded into -12 to 12.
    ''' </summary>
    Private Function Folded(ByVal Hours As Double) As Double
        ' For example, 23.9 becomes 23.9 - 24 * Round(0.996) = -0.1.
        Return Hours - 24 * Math.Round(Hours / 24)
    End Function

    <Fact>
    Public Sub SetupWindowShowsAndStoresTheSite()
        Dim Driver = NewDriver("Latitude", "-33.75", "Longitude", "-2.5")
        Dim Shown As String = ""
        Setup(Driver, Sub(Window)
                          ' The expected text shows degree, minute, second and hemisphere fields:
                          ' -2.5 appears as 2 30 0 W, and -33.75 as 33 45 0 S.
                          Shown = String.Join(" ", {"Lo1", "Lo2", "Lo3", "Lo4", "La1", "La2", "La3", "La4"}.Select(Function(N) Find(Of Control)(Window, N).Text))
                          Find(Of Button)(Window, "OK_Button").PerformClick()
                      End Sub)
        Assert.Equal("2 30 0 W 33 45 0 S", Shown)
        Assert.Equal(-2.5, Driver.SiteLongitude)
        Assert.Equal(-33.75, Driver.SiteLatitude)
        Setup(Driver, Sub(Window)
                          Find(Of Control)(Window, "Lo1").Text = "5"
                          ' Cancel must discard the edited field.
                          Find(Of Button)(Window, "Cancel_Button").PerformClick()
                      End Sub)
        Assert.Equal(-2.5, Driver.SiteLongitude)
        Setup(Driver, Sub(Window)
                          Find(Of Control)(Window, "Lo1").Text = "5"
                          Find(Of Control)(Window, "La2").Text = "x"
                          Find(Of Control)(Window, "La4").Text = "N"
                          ' Degrees 5 with 30 minutes west gives -5.5. The latitude must come out
                          ' as 33.75, so "x" in its minutes field must leave 45 minutes, while N
                          ' makes the sign positive.
                          Find(Of Button)(Window, "OK_Button").PerformClick()
                      End Sub)
        Assert.Equal(-5.5, Driver.SiteLongitude)
        Assert.Equal(33.75, Driver.SiteLatitude)
        Assert.Equal(-5.5, CDbl(Stored("Longitude")))
        Dim Clock As New List(Of Integer)
        Setup(Driver, Sub(Window)
                          ' Each text change of LabHSL records the id of its thread. The label
                          ' must tick on the test's own thread while the window is open.
                          AddHandler Find(Of Control)(Window, "LabHSL").TextChanged, Sub() Clock.Add(Threading.Thread.CurrentThread.ManagedThreadId)
                          Until(Function() Clock.Count > 0)
                          Window.Close()
                      End Sub)
        Dim Ticks As Integer = Clock.Count
        ' After the window closes, no further tick may arrive within 2 s.
        Until(Function() Clock.Count > Ticks, 2)
        Assert.Equal(Ticks, Clock.Count)
        Assert.All(Clock, Sub(Id) Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, Id))
    End Sub

    <Fact>
    Public Sub SetupWindowTestButtonsDriveTheRelays()
        Dim Driver = NewDriver()
        Connect(Driver)
        Using Box As New Relays
            Setup(Driver, Sub(Window)
                              ' Press calls the button's protected OnMouseDown and OnMouseUp.
                              ' Holding NordEst gives 0x90 (north 0x80 plus east 0x10), and
                              ' releasing it gives 0.
                              Press(Window, "NordEst", True)
                              Press(Window, "NordEst", False)
                              Press(Window, "Ouest", True)
                              Press(Window, "Ouest", False)
                              Find(Of Button)(Window, "OK_Button").PerformClick()
                          End Sub)
            Assert.Equal({&H90, 0, &H20, 0}, Box.Bytes())
        End Using
        Driver.Connected = False
    End Sub

    <Fact>
    Public Sub TraceLogsCallsWhileOnAndIsClearedFromTheSetupWindow()
        Dim Driver = NewDriver()
        Dim Log As String = Nothing
        Dim ReadLog As Action(Of Form) = Sub(Window)
                                             Log = Find(Of Control)(Window, "TextTrace").Text
                                             Find(Of Button)(Window, "OK_Button").PerformClick()
                                         End Sub
        ' This call comes while tracing is still off, so it must not appear in the log.
        Driver.SiteLatitude = 12.5
        Setup(Driver, Sub(Window)
                          ' Checking CheckTrace turns tracing on and is stored as the Trace
                          ' setting once OK is clicked.
                          Find(Of CheckBox)(Window, "CheckTrace").Checked = True
                          ReadLog(Window)
                      End Sub)
        Assert.Equal("", Log)
        Assert.True(CBool(Stored("Trace")))
        Driver.SiteLatitude = 12.5
        Dim Unused = Driver.Name
        Setup(Driver, ReadLog)
        ' Entries take the form "member : value", with the number formatted in the current
        ' culture, hence 12.5.ToString().
        Assert.Contains("SiteLatitude : " & 12.5.ToString(), Log)
        Assert.Contains("Name : Fensatia Astro' UsbGuider 1.0 Interface", Log)
        Setup(Driver, Sub(Window)
                          ' ButtEfface empties the log. The later window checks that the clearing
                          ' lasts and that opening the setup window adds nothing.
                          Find(Of Button)(Window, "ButtEfface").PerformClick()
                          ReadLog(Window)
                      End Sub)
        Assert.Equal("", Log)
        Setup(Driver, ReadLog)
        Assert.Equal("", Log)
    End Sub

End Class
