' Implements an ASCOM telescope driver whose only motion is pulse guiding through a USB device
' driven in bit mode by the D2XX functions; most other ITelescope members return fixed values or
' throw not-implemented exceptions. Setting Connected to true walks the device list, opens the
' first device whose description matches one of two accepted strings, and leaves its handle and
' description in the D2XX module's shared fields. PulseGuide only stores a direction bit and a
' duration for one axis; two background threads started by the constructor poll those fields every
' 5 ms, write the combined direction byte, sleep for the duration, then clear the axis. Latitude,
' longitude and the trace flag persist in the current user's registry, and TraceProc builds an
' in-memory log that SetupDialog shows and can replace.
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.Registry
Imports System.Math
Imports ASCOM.UsbGuider.D2XX_Unit_NET
Imports ASCOM.Interface

'
' This is a telescope driver for ASCOM with "Fensatia Astro.' Interface"
'

<Guid("44e5c72f-48a3-4526-b313-5042c95fd7ee")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class Telescope
    Implements ITelescope


''' <summary>
''' COM ProgID under which RegUnregASCOM registers and unregisters the driver with the ASCOM
''' profile; it must match the class's COM registration.
''' </summary>
Private Shared s_csDriverID As String = "ASCOM.UsbGuider.Telescope"

''' <summary>
''' Registration description handed to the ASCOM profile, also returned by Name.
''' </summary>
Private Shared s_csDriverDescription As String = "Fensatia Astro' UsbGuider 1.0 Interface"

''' <summary>
''' Full key path including the hive, as Registry.GetValue and SetValue expect; SetValue creates the
''' key when it is missing.
''' </summary>
Dim m_RegKey As String = "HKEY_CURRENT_USER\Software\FensatiaAstro\USBGuider"
Dim m_RegVal_Longitude As String = "Longitude"
Dim m_RegVal_Latitude As String = "Latitude"
Dim m_RegVal_Trace As String = "Trace"
Dim m_driverVersion As String = "1.0.6"
''' <summary>
''' Shared between PulseGuide, which writes them, and the two guiding threads, which read and clear
''' them. A direction of 0 means the axis is idle, and IsPulseGuiding and Slewing are derived from
''' these four values.
''' </summary>
Dim G_DurationRA, G_DirectionRA, G_DurationDEC, G_DirectionDEC As Integer
''' <summary>
''' In-memory trace text appended by TraceProc while m_Trace is set; it is never written to disk
''' here, only passed to and taken back from the setup form.
''' </summary>
Dim m_tracelog As String = ""
Dim m_SlewSettleTime As Integer = 0
Dim m_Side As PierSide = 0
Private m_latitude As Double = 0
Private m_longitude As Double = 0
Private m_guiderate As Double = 0
''' <summary>
''' Scratch values for SiderealTime, held as fields and overwritten on every read of that property.
''' </summary>
Dim HR, DD, DY, YY, MM, GR, JD, JD2, T, SS, ST, GSTH, GSTM, GSTS, SA, HSL, Polaris As Double
Dim d As System.DateTime
Dim TSH, TSM, TSS As Integer
Dim FTrace As Trace
''' <summary>
''' Indexed 0, 1, 2 for the primary, secondary and tertiary axes, matching the Select in AxisRates.
''' </summary>
Private m_AxisRates(2) As AxisRates
Private m_TrackingRates As TrackingRates
Private m_Connected As Boolean
Private m_Trace As Boolean
''' <summary>
''' Polling threads for the RA and DEC pulses; created and started once per driver instance in the
''' constructor, and marked as background so they do not keep the process alive.
''' </summary>
Private trdRA As Thread
Private trdDEC As Thread

Sub New()
    ' Registry.GetValue returns the default 0 when the value is absent, so a first run leaves
    ' latitude at 0 and the check below replaces it with 45.
    m_latitude = GetValue(m_RegKey, m_RegVal_Latitude, 0)
    ' Writing the value straight back creates the registry entry on the first run, so later reads
    ' find it.
    SetValue(m_RegKey, m_RegVal_Latitude, m_latitude)
    If m_latitude = 0 Then
        m_latitude = 45
        SetValue(m_RegKey, m_RegVal_Latitude, m_latitude)
    End If
    m_tracelog = ""
    m_longitude = GetValue(m_RegKey, m_RegVal_Longitude, 0)
    ' A stored longitude above 180 is reset to 0 before being written back. Values below -180 are
    ' not checked here; only the SiteLongitude setter enforces the full range.
    If m_longitude > 180 Then m_longitude = 0
    SetValue(m_RegKey, m_RegVal_Longitude, m_longitude)
    ' The Boolean is written back as text, so it round-trips through VB's implicit conversion from
    ' the registry string.
    m_Trace = GetValue(m_RegKey, m_RegVal_Trace, False)
    SetValue(m_RegKey, m_RegVal_Trace, m_Trace)
    m_AxisRates(0) = New AxisRates(TelescopeAxes.axisPrimary)
    m_AxisRates(1) = New AxisRates(TelescopeAxes.axisSecondary)
    m_AxisRates(2) = New AxisRates(TelescopeAxes.axisTertiary)
    m_TrackingRates = New TrackingRates()
    m_Connected = False
    ' The threads start before any device is open; they do nothing until PulseGuide sets a
    ' direction above zero.
    trdRA = New Thread(AddressOf ThreadTaskMoveRA)
    trdRA.IsBackground = True
    trdRA.Start()
    trdDEC = New Thread(AddressOf ThreadTaskMoveDec)
    trdDEC.IsBackground = True
    trdDEC.Start()
    G_DurationRA = 0
    G_DirectionRA = 0
    G_DurationDEC = 0
    G_DirectionDEC = 0
    TraceProc("New", "")
End Sub

''' <summary>
''' ASCOM Registration
''' </summary>
''' <param name="bRegister"></param>
''' <remarks></remarks>
Private Shared Sub RegUnregASCOM(ByVal bRegister As Boolean)

    Dim P As ASCOM.Helper.Profile

    ' The profile writes entries for the device type set on the next line, so DeviceTypeV must be
    ' set before Register or Unregister.
    P = New ASCOM.Helper.Profile()
    P.DeviceTypeV = "Telescope"

    If (bRegister) Then
        P.Register(s_csDriverID, s_csDriverDescription)
    Else
        P.Unregister(s_csDriverID)
    End If

    ' Any failure to release the COM reference is swallowed, so registration still succeeds.
    Try
        System.Runtime.InteropServices.Marshal.ReleaseComObject(P)
    Catch ex As Exception
    End Try

    P = Nothing

End Sub
' Runs when driver is registred
<ComRegisterFunction()> _
Public Shared Sub RegisterASCOM(ByVal T As Type)
    ' Called by COM registration of the assembly; the Type argument is not used.
    RegUnregASCOM(True)
End Sub
' Runs when driver is unregistered
<ComUnregisterFunction()> _
Public Shared Sub UnregisterASCOM(ByVal T As Type)
    RegUnregASCOM(False)
End Sub

''' <summary>
''' Tous les membres interface ITelescope doivent être définis ici.
''' Le code fournit habituellement une implémentation arrière pour le membre ou la propriété de
''' l'interface.
''' </summary>
Public Sub AbortSlew() Implements ITelescope.AbortSlew
    TraceProc("AbortSlew", "ERROR")
    Throw New MethodNotImplementedException("AbortSlew")
End Sub

Public ReadOnly Property AlignmentMode() As AlignmentModes Implements ITelescope.AlignmentMode
    Get
        ' The trace text "2" records the numeric value of algGermanPolar in the ASCOM enumeration.
        TraceProc("AlignmentMode", "2")
        Return AlignmentModes.algGermanPolar
    End Get
End Property

Public ReadOnly Property Altitude() As Double Implements ITelescope.Altitude
    Get
        TraceProc("Altitude", "0")
        Return 0
    End Get
End Property

Public ReadOnly Property ApertureArea() As Double Implements ITelescope.ApertureArea
    Get
        TraceProc("ApertureArea", "")
        Return 0
    End Get
End Property

Public ReadOnly Property ApertureDiameter() As Double Implements ITelescope.ApertureDiameter
    Get
        TraceProc("ApertureDiameter", "")
        Return 0
    End Get
End Property

Public ReadOnly Property AtHome() As Boolean Implements ITelescope.AtHome
    Get
        TraceProc("AtHome", "")
        Return False
    End Get
End Property

Public ReadOnly Property AtPark() As Boolean Implements ITelescope.AtPark
    Get
        TraceProc("AtPark", "")
        Return False
    End Get
End Property

''' <summary>
''' Returns the preallocated rate collection for the requested axis; an axis value outside the three
''' cases returns Nothing.
''' </summary>
Public Function AxisRates(ByVal Axis As TelescopeAxes) As IAxisRates Implements ITelescope.AxisRates
    TraceProc("AxisRates", "")
    Select Case Axis
        Case TelescopeAxes.axisPrimary
            Return m_AxisRates(0)
        Case TelescopeAxes.axisSecondary
            Return m_AxisRates(1)
        Case TelescopeAxes.axisTertiary
            Return m_AxisRates(2)
    End Select
    Return Nothing
End Function

Public ReadOnly Property Azimuth() As Double Implements ITelescope.Azimuth
    Get
        TraceProc("Azimuth", "0")
        Return 0
    End Get
End Property

''' <summary>
''' Apart from CanPulseGuide, each capability flag in this block returns False, so ASCOM clients are
''' told not to call the slew, park, sync and rate members, which throw.
''' </summary>
Public ReadOnly Property CanFindHome() As Boolean Implements ITelescope.CanFindHome
    Get
        TraceProc("CanFindHome", "FALSE")
        Return False
    End Get
End Property

Public Function CanMoveAxis(ByVal Axis As TelescopeAxes) As Boolean Implements ITelescope.CanMoveAxis
    TraceProc("CanMoveAxis", "FALSE")
    Return False
End Function

Public ReadOnly Property CanPark() As Boolean Implements ITelescope.CanPark
    Get
        TraceProc("CanPark", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanPulseGuide() As Boolean Implements ITelescope.CanPulseGuide
    Get
        ' Pulse guiding is reported as available only while a device is open, so a client polling
        ' this before connecting sees False.
        TraceProc("CanPulseGuide", m_Connected.ToString)
        Return m_Connected
    End Get
End Property

Public ReadOnly Property CanSetDeclinationRate() As Boolean Implements ITelescope.CanSetDeclinationRate
    Get
        TraceProc("CanSetDeclinationRate", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanSetGuideRates() As Boolean Implements ITelescope.CanSetGuideRates
    Get
        TraceProc("CanSetGuideRates", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanSetPark() As Boolean Implements ITelescope.CanSetPark
    Get
        TraceProc("CanSetPark", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanSetPierSide() As Boolean Implements ITelescope.CanSetPierSide
    Get
        TraceProc("CanSetPierSide", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanSetRightAscensionRate() As Boolean Implements ITelescope.CanSetRightAscensionRate
    Get
        TraceProc("CanSetRightAscensionRate", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanSetTracking() As Boolean Implements ITelescope.CanSetTracking
    Get
        TraceProc("CanSetTracking", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanSlew() As Boolean Implements ITelescope.CanSlew
    Get
        TraceProc("CanSlew", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanSlewAltAz() As Boolean Implements ITelescope.CanSlewAltAz
    Get
        TraceProc("CanSlewAltAz", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanSlewAltAzAsync() As Boolean Implements ITelescope.CanSlewAltAzAsync
    Get
        TraceProc("CanSlewAltAzAsync", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanSlewAsync() As Boolean Implements ITelescope.CanSlewAsync
    Get
        TraceProc("CanSlewAsync", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanSync() As Boolean Implements ITelescope.CanSync
    Get
        TraceProc("CanSync", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanSyncAltAz() As Boolean Implements ITelescope.CanSyncAltAz
    Get
        TraceProc("CanSyncAltAz", "FALSE")
        Return False
    End Get
End Property

Public ReadOnly Property CanUnpark() As Boolean Implements ITelescope.CanUnpark
    Get
        TraceProc("CanUnpark", "FALSE")
        Return False
    End Get
End Property

Public Sub CommandBlind(ByVal Command As String, Optional ByVal Raw As Boolean = False) Implements ITelescope.CommandBlind
    TraceProc("CommandBlind", "ERROR")
    Throw New MethodNotImplementedException("CommandBlind")
End Sub

Public Function CommandBool(ByVal Command As String, Optional ByVal Raw As Boolean = False) As Boolean Implements ITelescope.CommandBool
    TraceProc("CommandBool", "ERROR")
    Throw New MethodNotImplementedException("CommandBool")
End Function

Public Function CommandString(ByVal Command As String, Optional ByVal Raw As Boolean = False) As String Implements ITelescope.CommandString
    TraceProc("CommandString", "ERROR")
    Throw New MethodNotImplementedException("CommandString")
End Function

''' <summary>
''' Reading returns the flag cached by the setter; it does not query the device.
''' </summary>
Public Property Connected() As Boolean Implements ITelescope.Connected
    Get
        TraceProc("Connected", "(" + m_Connected.ToString + ")")
        Return m_Connected
    End Get
    Set(ByVal Value As Boolean)
        TraceProc("Connected", Value.ToString)

        Dim FT_DeviceCount As Integer
        Dim FI As Integer

        Dim FT_Device_String_Buffer As String
        Dim nbytes As Integer
        If Value Then
            'Trouver le device d'abord
            FT_Status = FT_GetNumberOfDevices(FT_DeviceCount, Chr(0), FT_LIST_NUMBER_ONLY)
            If FT_Status <> FT_OK Then
                MsgBox("Impossible de trouver l'interface USB-Guider (1)")
                Exit Property
            End If

            FI = 0
            m_Connected = False
            ' Tries each index until one device opens; FI advances only on a failed query or a
            ' description that does not match, and a successful open ends the loop through
            ' m_Connected.
            Do While FI < FT_DeviceCount And m_Connected = False
                ' The previous handle is reset and closed before each probe, so a reconnect does
                ' not keep two handles.
                Reset_USB_Device()
                Close_USB_Device()
                FT_Device_String_Buffer = Space(64)
                ' The serial-number query only gates the probe: its text is discarded and the
                ' buffer is cleared again before the description query.
                FT_Status = FT_GetDeviceString(FI, FT_Device_String_Buffer, FT_LIST_BY_INDEX Or FT_OPEN_BY_SERIAL_NUMBER)
                If FT_Status <> FT_OK Then
                    FI = FI + 1
                Else
                    FT_Device_String_Buffer = Space(64)
                    FT_Status = FT_GetDeviceString(FI, FT_Device_String_Buffer, FT_LIST_BY_INDEX Or FT_OPEN_BY_DESCRIPTION)
                    If FT_Status <> FT_OK Then
                        FI = FI + 1
                    Else
                        ' The description is cut at the first NUL, so a 64-space buffer holding
                        ' "USB-Guider 1.0" plus a NUL yields exactly that string for the Select
                        ' below.
                        FT_Description = Left(FT_Device_String_Buffer, InStr(1, FT_Device_String_Buffer, Chr(0)) - 1)
                        Select Case FT_Description
                            Case "DLP-USB245M", "USB-Guider 1.0"
                                ' FT_Description stays in the D2XX module after connecting;
                                ' LoopReconnect reopens the device by this same description.
                                FT_Status = FT_OpenByDescription(FT_Description, FT_OPEN_BY_DESCRIPTION, FT_Handle)
                                If FT_Status <> FT_OK Then
                                    MsgBox("Failed to open device.")
                                    ' A failed open leaves the property with m_Connected still
                                    ' False, and the final "(4)" message is skipped.
                                    Exit Property
                                End If

                                ' The mask &HFF makes all eight pins outputs, and mode 1 is
                                ' asynchronous bit-bang in the D2XX API, so each byte written sets
                                ' the pin levels directly.
                                FT_Status = FT_SetBitMode(FT_Handle, &HFF, &H1)
                                ' Writes each of the four direction values used by PulseGuide
                                ' (&H10, &H40, &H20, &H80) in turn, 300 ms apart, then 0, so every
                                ' output is driven once and then released.
                                FT_Write_Bytes(FT_Handle, 16, 1, nbytes)
                                Sleep(300)
                                FT_Write_Bytes(FT_Handle, 64, 1, nbytes)
                                Sleep(300)
                                FT_Write_Bytes(FT_Handle, 32, 1, nbytes)
                                Sleep(300)
                                FT_Write_Bytes(FT_Handle, 128, 1, nbytes)
                                Sleep(300)
                                FT_Write_Bytes(FT_Handle, 0, 1, nbytes)
                                MsgBox("Interface USB-Guider branchée et fonctionnelle (" & FI & ")")
                                m_Connected = True
                            Case Else
                                FI = FI + 1
                        End Select
                    End If
                End If
            Loop
            Value = m_Connected
            If m_Connected = False Then
                MsgBox("Impossible de trouver l'interface USB-Guider (4)")
            End If
        Else
            ' Disconnecting closes the handle but does not stop the guiding threads; they stay
            ' idle while no direction is set.
            Close_USB_Device()
            m_Connected = False
        End If

    End Set
End Property

Public ReadOnly Property Declination() As Double Implements ITelescope.Declination
    Get
        TraceProc("Declination", "Nothing")
        Return 0
    End Get
End Property

Public Property DeclinationRate() As Double Implements ITelescope.DeclinationRate
    Get
        TraceProc("DeclinationRate", "0")
        Return 0
    End Get
    Set(ByVal Value As Double)
        TraceProc("DeclinationRate", "ERROR")
        Throw New ASCOM.PropertyNotImplementedException("DeclinationRate", True)
    End Set
End Property

Public ReadOnly Property Description() As String Implements ITelescope.Description
    Get
        TraceProc("Description", "Interface d'autoguidage Fensatia-Astro' USB-Guider 1.0")
        Return "Interface d'autoguidage Fensatia-Astro' USB-Guider 1.0"
    End Get
End Property

Public Function DestinationSideOfPier(ByVal RightAscension As Double, ByVal Declination As Double) As PierSide Implements ITelescope.DestinationSideOfPier
    TraceProc("DestinationSideOfPier", "ERROR")
    Throw New MethodNotImplementedException("DestinationSideOfPier")
End Function

Public Property DoesRefraction() As Boolean Implements ITelescope.DoesRefraction
    Get
        TraceProc("DoesRefraction", "ERROR")
        Throw New ASCOM.PropertyNotImplementedException("DoesRefraction", False)
    End Get
    Set(ByVal Value As Boolean)
        TraceProc("DoesRefraction", "ERROR")
        Throw New ASCOM.PropertyNotImplementedException("DoesRefraction", True)
    End Set
End Property

Public ReadOnly Property DriverInfo() As String Implements ITelescope.DriverInfo
    Get
        TraceProc("DriverInfo", "USB-Guider Interface 1.0.5")
        Return "USB-Guider Interface 1.0.5"
    End Get
End Property

Public ReadOnly Property DriverVersion() As String Implements ITelescope.DriverVersion
    Get
        TraceProc("DriverVersion", m_driverVersion)
        Return m_driverVersion
    End Get
End Property

Public ReadOnly Property EquatorialSystem() As EquatorialCoordinateType Implements ITelescope.EquatorialSystem
    Get
        TraceProc("EquatorialSystem", "1")
        Return EquatorialCoordinateType.equLocalTopocentric
    End Get
End Property

Public Sub FindHome() Implements ITelescope.FindHome
    TraceProc("FindHome", "ERROR")
    Throw New MethodNotImplementedException("FindHome")
End Sub

Public ReadOnly Property FocalLength() As Double Implements ITelescope.FocalLength
    Get
        TraceProc("FocalLength", "NOTHING")
        Return 0
    End Get
End Property

Public Property GuideRateDeclination() As Double Implements ITelescope.GuideRateDeclination
    Get
        TraceProc("GuideRateDeclination", "ERROR")
        Throw New ASCOM.PropertyNotImplementedException("GuideRateDeclination", False)
    End Get
    Set(ByVal Value As Double)
        TraceProc("GuideRateDeclination", "ERROR")
        Throw New ASCOM.PropertyNotImplementedException("GuideRateDeclination", True)
    End Set
End Property

Public Property GuideRateRightAscension() As Double Implements ITelescope.GuideRateRightAscension
    Get
        TraceProc("GuideRateRightAscension", "ERROR")
        Throw New ASCOM.PropertyNotImplementedException("GuideRateRightAscension", False)
    End Get
    Set(ByVal Value As Double)
        TraceProc("GuideRateRightAscension", "ERROR")
        Throw New ASCOM.PropertyNotImplementedException("GuideRateRightAscension", True)
    End Set
End Property

Public ReadOnly Property InterfaceVersion() As Short Implements ITelescope.InterfaceVersion
    Get
        TraceProc("InterfaceVersion", "2")
        Return 2
    End Get
End Property

''' <summary>
''' Throws when not connected; otherwise it is true while either thread still has a direction
''' pending, because each thread clears its direction only after its pulse ends.
''' </summary>
Public ReadOnly Property IsPulseGuiding() As Boolean Implements ITelescope.IsPulseGuiding
    Get
        If Not m_Connected Then
            TraceProc("IsPulseGuiding", "ERROR")
            Throw New NotConnectedException
        End If
        TraceProc("IsPulseGuiding", (G_DirectionRA <> 0) Or (G_DirectionDEC <> 0))
        Return (G_DirectionRA <> 0) Or (G_DirectionDEC <> 0)
    End Get
End Property

Public Sub MoveAxis(ByVal Axis As TelescopeAxes, ByVal Rate As Double) Implements ITelescope.MoveAxis
    TraceProc("MoveAxis", "ERROR")
    Throw New MethodNotImplementedException("MoveAxis")
End Sub

Public ReadOnly Property Name() As String Implements ITelescope.Name
    Get
        TraceProc("Name", s_csDriverDescription)
        Return s_csDriverDescription
    End Get
End Property

Public Sub Park() Implements ITelescope.Park
    TraceProc("Park", "ERROR")
    Throw New MethodNotImplementedException("Park")
End Sub

Public Sub PulseGuide(ByVal Direction As GuideDirections, ByVal Duration As Integer) Implements ITelescope.PulseGuide
    ' The trace text is built by string concatenation, so the enum value appears as its number,
    ' for example "2 / 500".
    TraceProc("PulseGuide", Direction & " / " & Duration)
    ' A duration of 0 is accepted: the thread still writes the direction byte, sleeps 0 ms and
    ' then releases it.
    If (Duration < 0) Then
        Throw New InvalidValueException("PulseGuide", Duration, ">=0")
    End If
    ' Only stores a direction bit and a duration and returns at once; the RA or DEC thread
    ' performs the pulse within about 5 ms. A Direction other than the four cases changes nothing.
    If m_Connected Then
        If Direction = GuideDirections.guideEast Then
            ' The RA bits &H10 and &H20 and the DEC bits &H40 and &H80 do not overlap, so each
            ' thread can add the other axis's current bit into one byte, for example east plus
            ' north gives &H90.
            G_DirectionRA = &H10
            ' A second call for the same axis while a pulse runs overwrites both fields. For
            ' example, east for 500 ms followed by west for 200 ms: when the first pulse ends, the
            ' thread sees (&H20, 200) instead of its saved (&H10, 500), does not clear, and runs
            ' the west pulse next.
            G_DurationRA = Duration
        ElseIf Direction = GuideDirections.guideNorth Then
            G_DirectionDEC = &H80
            G_DurationDEC = Duration
        ElseIf Direction = GuideDirections.guideSouth Then
            G_DirectionDEC = &H40
            G_DurationDEC = Duration
        ElseIf Direction = GuideDirections.guideWest Then
            G_DirectionRA = &H20
            G_DurationRA = Duration
        End If
    Else
        Throw New NotConnectedException
    End If
End Sub

Public ReadOnly Property RightAscension() As Double Implements ITelescope.RightAscension
    Get
        TraceProc("RightAscension", "Nothing")
        Return 0
    End Get
End Property

Public Property RightAscensionRate() As Double Implements ITelescope.RightAscensionRate
    Get
        TraceProc("RightAscensionRate", "(0)")
        Return 0
    End Get
    Set(ByVal Value As Double)
        TraceProc("RightAscensionRate", "ERROR")
        Throw New ASCOM.PropertyNotImplementedException("RightAscensionRate", True)
    End Set
End Property

Public Sub SetPark() Implements ITelescope.SetPark
    TraceProc("SetPark", "ERROR")
    Throw New MethodNotImplementedException("SetPark")
End Sub

Public Sub SetupDialog() Implements ITelescope.SetupDialog
    ' The form gets copies of the current settings, and only values it changed are written back to
    ' the registry after the modal dialog closes.
    Dim F As New SetupDialogForm
    F.m_longitude = m_longitude
    F.m_latitude = m_latitude
    F.m_Connected = m_Connected
    F.m_Trace = m_Trace
    F.m_tracelog = m_tracelog
    F.ShowDialog()
    If F.m_longitude <> m_longitude Then
        m_longitude = F.m_longitude
        SetValue(m_RegKey, m_RegVal_Longitude, m_longitude)
    End If
    If F.m_latitude <> m_latitude Then
        m_latitude = F.m_latitude
        SetValue(m_RegKey, m_RegVal_Latitude, m_latitude)
    End If
    If F.m_Trace <> m_Trace Then
        m_Trace = F.m_Trace
        SetValue(m_RegKey, m_RegVal_Trace, m_Trace)
    End If
    ' The trace log is always taken back, so the form can clear or edit it.
    m_tracelog = F.m_tracelog
    F.Dispose()
End Sub

Public Property SideOfPier() As PierSide Implements ITelescope.SideOfPier
    Get
        TraceProc("SideOfPier", "ERROR")
        Throw New ASCOM.PropertyNotImplementedException("SideOfPier", False)
    End Get
    Set(ByVal Value As PierSide)
        TraceProc("SideOfPier", "ERROR")
        Throw New ASCOM.PropertyNotImplementedException("SideOfPier", True)
    End Set
End Property

Public ReadOnly Property SiderealTime() As Double Implements ITelescope.SiderealTime
    Get
        'Astronomical Algorithms; page 84
        d = Date.UtcNow
        HR = d.Hour + d.Minute / 60 + d.Second / 3600
        DD = d.Day + HR / 24
        DY = Math.Floor(DD)
        YY = d.Year
        MM = d.Month
        ' January and February count as months 13 and 14 of the previous year. For example,
        ' January 2024 becomes YY 2023 and MM 13.
        If MM < 3 Then YY -= 1 : MM += 12
        ' Compares against 15 October 1582, encoded as year plus month/100 plus day/10000. From
        ' that date the Gregorian correction applies; for YY 2023, GR = 2 - 20 + 5 = -13.
        If YY + MM / 100 + DY / 10000 >= 1582.1015 Then
            GR = 2 - Math.Floor(YY / 100) + Math.Floor(Math.Floor(YY / 100) / 4)
        Else
            GR = 0
        End If
        ' Julian Day at 0h UT of the current date. DY is the floored day, so the time of day is
        ' added separately further down rather than here.
        JD = Math.Floor(365.25 * YY) + Math.Floor(30.6001 * (MM + 1)) + DY + 1720994.5 + GR
        JD2 = JD + HR / 24
        ' Julian centuries elapsed since JD 2415020, measured from midnight of the current date.
        T = (JD - 2415020) / 36525
        ' Sidereal time at 0h UT in hours. ST below reduces it into the range 0 to 24 by removing
        ' whole days.
        SS = 6.6460656 + 2400.051 * T + 0.00002581 * T * T
        ST = (SS / 24 - Math.Floor(SS / 24)) * 24
        GSTH = Math.Floor(ST)
        GSTM = Math.Floor((ST - Math.Floor(ST)) * 60)
        GSTS = ((ST - Math.Floor(ST)) * 60 - GSTM) * 60

        ' Adds the UT hours elapsed since midnight, scaled by the ratio of sidereal to solar time,
        ' 1.002737908.
        SA = ST + ((DD - Math.Floor(DD)) * 24) * 1.002737908
        ' Converts longitude from degrees to hours at 15 degrees per hour; for example, 30 degrees
        ' adds 2 h.
        SA += m_longitude / 15
        ' Folds a negative sum back by one day, and a sum above 24 h back by as many days as it
        ' takes, as the setup window's Heure_Siderale does.
        If SA < 0 Then
            ' With longitude inside the setter's -180 to 180 range, the sum is never below -12 h,
            ' so a single addition of 24 brings it back into range.
            SA += 24
        End If

        ' Removes whole days; for example, 30.5 h becomes 6.5 h. A sum of exactly 24 is left as it
        ' is.
        While SA > 24
            SA -= 24
        End While
        HSL = SA
        TraceProc("SiderealTime", HSL.ToString)
        Return HSL
    End Get
End Property

Public Property SiteElevation() As Double Implements ITelescope.SiteElevation
    Get
        TraceProc("SiteElevation", "ERROR")
        Throw New ASCOM.PropertyNotImplementedException("SiteElevation", False)
    End Get
    Set(ByVal Value As Double)
        TraceProc("SiteElevation", "ERROR")
        Throw New ASCOM.PropertyNotImplementedException("SiteElevation", True)
    End Set
End Property

Public Property SiteLatitude() As Double Implements ITelescope.SiteLatitude
    Get
        TraceProc("SiteLatitude", "")
        Return m_latitude
    End Get
    Set(ByVal Value As Double)
        TraceProc("SiteLatitude", Value.ToString)
        ' A valid latitude is stored in memory and persisted to the registry at once; an
        ' out-of-range value throws and leaves the stored latitude unchanged.
        If Value >= -90 And Value <= 90 Then
            m_latitude = Value
            SetValue(m_RegKey, m_RegVal_Latitude, m_latitude)
        Else
            Throw New ASCOM.InvalidValueException("SiteLatitude", Value.ToString, "-90 - 90")
        End If
    End Set
End Property

Public Property SiteLongitude() As Double Implements ITelescope.SiteLongitude
    Get
        TraceProc("SiteLongitude", "")
        Return m_longitude
    End Get
    Set(ByVal Value As Double)
        TraceProc("SiteLongitude", Value.ToString)
        ' Same rule as latitude: a value within -180 to 180 is kept and saved to the registry, and
        ' any other value throws.
        If Value >= -180 And Value <= 180 Then
            m_longitude = Value
            SetValue(m_RegKey, m_RegVal_Longitude, m_longitude)
        Else
            Throw New ASCOM.InvalidValueException("SiteLongitude", Value.ToString, "-180 - 180")
        End If
    End Set
End Property

Public Property SlewSettleTime() As Short Implements ITelescope.SlewSettleTime
    Get
        TraceProc("SlewSettleTime", "")
        Return m_SlewSettleTime
    End Get
    Set(ByVal Value As Short)
        TraceProc("SlewSettleTime", Value.ToString)
        ' Stored in memory only; it is not persisted and nothing else here reads it.
        If Value >= 0 Then
            m_SlewSettleTime = Value
        Else
            Throw New ASCOM.InvalidValueException("SlewSettleTime", Value.ToString, ">= 0")
        End If
    End Set
End Property

Public Sub SlewToAltAz(ByVal Azimuth As Double, ByVal Altitude As Double) Implements ITelescope.SlewToAltAz
    TraceProc("SlewToAltAz", "")
    Throw New MethodNotImplementedException("SlewToAltAz")
End Sub

Public Sub SlewToAltAzAsync(ByVal Azimuth As Double, ByVal Altitude As Double) Implements ITelescope.SlewToAltAzAsync
    TraceProc("SlewToAltAzAsync", "")
    Throw New MethodNotImplementedException("SlewToAltAzAsync")
End Sub

Public Sub SlewToCoordinates(ByVal RightAscension As Double, ByVal Declination As Double) Implements ITelescope.SlewToCoordinates
    TraceProc("SlewToCoordinates", "")
    Throw New MethodNotImplementedException("SlewToCoordinates")
End Sub

Public Sub SlewToCoordinatesAsync(ByVal RightAscension As Double, ByVal Declination As Double) Implements ITelescope.SlewToCoordinatesAsync
    TraceProc("SlewToCoordinatesAsync", "")
    Throw New MethodNotImplementedException("SlewToCoordinatesAsync")
End Sub

Public Sub SlewToTarget() Implements ITelescope.SlewToTarget
    TraceProc("SlewToTarget", "")
    Throw New MethodNotImplementedException("SlewToTarget")
End Sub

Public Sub SlewToTargetAsync() Implements ITelescope.SlewToTargetAsync
    TraceProc("SlewToTargetAsync", "")
    Throw New MethodNotImplementedException("SlewToTargetAsync")
End Sub

Public ReadOnly Property Slewing() As Boolean Implements ITelescope.Slewing
    Get
        TraceProc("Slewing", "")
        ' Derived from the pulse durations rather than the directions, so it is true while either
        ' guiding thread has a pulse pending.
        Return (G_DurationRA <> 0) Or (G_DurationDEC <> 0)
    End Get
End Property

Public Sub SyncToAltAz(ByVal Azimuth As Double, ByVal Altitude As Double) Implements ITelescope.SyncToAltAz
    TraceProc("SyncToAltAz", "")
    Throw New MethodNotImplementedException("SyncToAltAz")
End Sub

Public Sub SyncToCoordinates(ByVal RightAscension As Double, ByVal Declination As Double) Implements ITelescope.SyncToCoordinates
    TraceProc("SyncToCoordinates", "")
    Throw New MethodNotImplementedException("SyncToCoordinates")
End Sub

Public Sub SyncToTarget() Implements ITelescope.SyncToTarget
    TraceProc("SyncToTarget", "")
    Throw New MethodNotImplementedException("SyncToTarget")

End Sub

Public Property TargetDeclination() As Double Implements ITelescope.TargetDeclination
    Get
        TraceProc("TargetDeclination", "")
        Throw New ASCOM.PropertyNotImplementedException("TargetDeclination", False)
    End Get
    Set(ByVal Value As Double)
        TraceProc("TargetDeclination", Value.ToString)
        Throw New ASCOM.PropertyNotImplementedException("TargetDeclination", True)
    End Set
End Property

Public Property TargetRightAscension() As Double Implements ITelescope.TargetRightAscension
    Get
        TraceProc("TargetRightAscension", "")
        Throw New ASCOM.PropertyNotImplementedException("TargetRightAscension", False)
    End Get
    Set(ByVal Value As Double)
        TraceProc("TargetRightAscension", Value.ToString)
        Throw New ASCOM.PropertyNotImplementedException("TargetRightAscension", True)
    End Set
End Property


''' <summary>
''' Does nothing unless tracing is enabled. Each entry starts a new CRLF line, and the timestamp is
''' the minute and second run together without padding, so minute 5, second 7 gives "57".
''' </summary>
Private Sub TraceProc(ByVal Procedure As String, ByVal ProcValue As String)
    If m_Trace = True Then
        m_tracelog = m_tracelog & ChrW(13) & ChrW(10) & DateTime.Now.Minute.ToString & DateTime.Now.Second.ToString & " " & Procedure & " : " & ProcValue
    End If
End Sub

Public Property Tracking() As Boolean Implements ITelescope.Tracking
    Get
        TraceProc("Tracking", "")
        Return False
    End Get
    Set(ByVal Value As Boolean)
        TraceProc("Tracking", Value.ToString)
        Throw New ASCOM.PropertyNotImplementedException("Tracking", True)
    End Set
End Property

Public Property TrackingRate() As DriveRates Implements ITelescope.TrackingRate
    Get
        TraceProc("TrackingRate", "")
        Throw New ASCOM.PropertyNotImplementedException("TrackingRate", False)
    End Get
    Set(ByVal Value As DriveRates)
        TraceProc("TrackingRate", Value.ToString)
        Throw New ASCOM.PropertyNotImplementedException("TrackingRate", True)
    End Set
End Property

Public ReadOnly Property TrackingRates() As ITrackingRates Implements ITelescope.TrackingRates
    Get
        TraceProc("TrackingRates", "")
        Return m_TrackingRates
    End Get
End Property

Public Property UTCDate() As Date Implements ITelescope.UTCDate
    Get
        TraceProc("UTCDate", "")
        Return DateTime.UtcNow
    End Get
    Set(ByVal Value As Date)
        ' The value is only traced; UTCDate always reads back the current system UTC time.
        TraceProc("UTCDate", Value.ToString)
    End Set
End Property

Public Sub Unpark() Implements ITelescope.Unpark
    TraceProc("Unpark", "")
    Throw New MethodNotImplementedException("Unpark")
End Sub


''' <summary>
''' Reopens the device by the description saved at connect time and restores bit mode. Exceptions
''' from the D2XX calls count as failures.
''' </summary>
Private Sub LoopReconnect()
    Dim Reco As Integer = 0
    Close_USB_Device()
    ' Any non-OK status forces at least one attempt; FT_OK is the value the loop waits for.
    FT_Status = 1
    Do While FT_Status <> FT_OK
        Try
            FT_Status = FT_OpenByDescription(FT_Description, FT_OPEN_BY_DESCRIPTION, FT_Handle)
        Catch ex As Exception
            FT_Status = 1
        End Try
        If FT_Status = FT_OK Then
            Try
                FT_Status = FT_SetBitMode(FT_Handle, &HFF, &H1)
            Catch ex As Exception
                FT_Status = 1
            End Try
        End If
        If FT_Status <> FT_OK Then
            Reco += 1
            Sleep(50)
            ' After 400 failures at 50 ms each, about 20 seconds, it gives up and goes through the
            ' Connected setter, which closes the device and clears m_Connected.
            If Reco = 400 Then
                Me.Connected = False
                Exit Do
            End If
        End If
    Loop
End Sub

''' <summary>
''' Runs for the life of the process; it acts only when an RA direction is pending.
''' </summary>
Private Sub ThreadTaskMoveRA()
    Dim G_DirectionRA_Saved, G_DurationRA_Saved As Integer
    Dim ByteReceived As Byte
    Dim nbytes As Integer
    Do While True
        If G_DirectionRA > 0 Then
            ' The one-byte read acts as a link check; a failing status triggers LoopReconnect,
            ' which blocks this thread until the device reopens or the driver disconnects.
            FT_Status = FT_Read_Bytes(FT_Handle, ByteReceived, 1, nbytes)
            If FT_Status <> FT_OK Then
                LoopReconnect()
            End If
            ' The pulse works from copies of the direction and duration, so changes PulseGuide
            ' makes during the sleep are detected afterwards.
            G_DirectionRA_Saved = G_DirectionRA
            G_DurationRA_Saved = G_DurationRA
            Try
                ' The byte adds the DEC thread's current direction, so a DEC pulse already running
                ' stays on. For example, east &H10 during north &H80 writes &H90.
                FT_Status = FT_Write_Bytes(FT_Handle, G_DirectionRA_Saved + G_DirectionDEC, 1, nbytes)
                If FT_Status = FT_OK Then
                    Sleep(G_DurationRA_Saved)
                    ' Releasing the RA bit rewrites only the current DEC bit, so the other axis is
                    ' not interrupted.
                    FT_Status = FT_Write_Bytes(FT_Handle, G_DirectionDEC, 1, nbytes)
                End If
            Catch ex As Exception
            End Try
            ' Clears the axis only when PulseGuide has not replaced the pulse meanwhile. An
            ' identical direction and duration issued during the pulse is absorbed into the one
            ' just run.
            If (G_DirectionRA_Saved = G_DirectionRA) And (G_DurationRA_Saved = G_DurationRA) Then
                G_DirectionRA = 0
                G_DurationRA = 0
            End If
        End If
        ' This 5 ms pause sets the polling interval, which is the delay between a PulseGuide call
        ' and the start of its pulse.
        Sleep(5)
    Loop
End Sub

''' <summary>
''' Mirror of the RA thread for the DEC bits &amp;H40 and &amp;H80: it adds the RA thread's current
''' bit when writing and keeps it when releasing.
''' </summary>
Private Sub ThreadTaskMoveDec()
    Dim G_DirectionDEC_Saved, G_DurationDEC_Saved As Integer
    Dim ByteReceived As Byte
    Dim nbytes As Integer
    Do While True
        If G_DirectionDEC > 0 Then
            FT_Status = FT_Read_Bytes(FT_Handle, ByteReceived, 1, nbytes)
            If FT_Status <> FT_OK Then
                LoopReconnect()
            End If
            G_DirectionDEC_Saved = G_DirectionDEC
            G_DurationDEC_Saved = G_DurationDEC
            Try
                FT_Status = FT_Write_Bytes(FT_Handle, G_DirectionDEC_Saved + G_DirectionRA, 1, nbytes)
                If FT_Status = FT_OK Then
                    Sleep(G_DurationDEC_Saved)
                    FT_Status = FT_Write_Bytes(FT_Handle, G_DirectionRA, 1, nbytes)
                End If
            Catch ex As Exception
            End Try
            ' Same rule as RA: the DEC fields are cleared only if no new DEC pulse arrived while
            ' this one ran.
            If (G_DirectionDEC_Saved = G_DirectionDEC) And (G_DurationDEC_Saved = G_DurationDEC) Then
                G_DirectionDEC = 0
                G_DurationDEC = 0
            End If
        End If
        Sleep(5)
    Loop
End Sub
End Class
