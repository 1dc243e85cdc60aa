' Stand-in for the ASCOM Platform's interfaces (the host that loads the driver; no registry serves
' it). It holds the telescope interface that Telescope.vb implements, the rate collections it hands
' out, and the enums with the values that the driver relies on.

Namespace ASCOM.Interface

    ''' <summary>
    ''' This stub's AlignmentModes holds only algGermanPolar; the platform's enum also has algAltAz
    ''' (0) and algPolar (1).
    ''' </summary>
    Public Enum AlignmentModes
        algGermanPolar = 2
    End Enum

    Public Enum TelescopeAxes
        axisPrimary = 0
        axisSecondary = 1
        axisTertiary = 2
    End Enum

    ''' <summary>
    ''' The platform's PierSide also has pierUnknown (-1), which this stub lacks.
    ''' </summary>
    Public Enum PierSide
        pierEast = 0
        pierWest = 1
    End Enum

    ''' <summary>
    ''' Only sidereal is here; the platform's DriveRates also has driveLunar, driveSolar and
    ''' driveKing.
    ''' </summary>
    Public Enum DriveRates
        driveSidereal = 0
    End Enum

    Public Enum GuideDirections
        guideNorth = 0
        guideSouth = 1
        guideEast = 2
        guideWest = 3
    End Enum

    ''' <summary>
    ''' The platform's enum also has equOther, equJ2000, equJ2050 and equB1950; this stub keeps only
    ''' equLocalTopocentric.
    ''' </summary>
    Public Enum EquatorialCoordinateType
        equLocalTopocentric = 1
    End Enum

    ''' <summary>
    ''' One rate range at which an axis can move. This driver's axes have none.
    ''' </summary>
    Public Interface IRate
    End Interface

    ''' <summary>
    ''' The rate ranges of one axis; Item counts from 1.
    ''' </summary>
    Public Interface IAxisRates
        ReadOnly Property Count() As Integer
        Default ReadOnly Property Item(ByVal Index As Integer) As IRate
    End Interface

    ''' <summary>
    ''' The tracking rates a mount supports; Item counts from 1.
    ''' </summary>
    Public Interface ITrackingRates
        ReadOnly Property Count() As Integer
        Default ReadOnly Property Item(ByVal Index As Integer) As DriveRates
    End Interface

    Public Interface ITelescope
        Sub AbortSlew()
        ReadOnly Property AlignmentMode() As AlignmentModes
        ReadOnly Property Altitude() As Double
        ReadOnly Property ApertureArea() As Double
        ReadOnly Property ApertureDiameter() As Double
        ReadOnly Property AtHome() As Boolean
        ReadOnly Property AtPark() As Boolean
        Function AxisRates(ByVal Axis As TelescopeAxes) As IAxisRates
        ReadOnly Property Azimuth() As Double
        ReadOnly Property CanFindHome() As Boolean
        Function CanMoveAxis(ByVal Axis As TelescopeAxes) As Boolean
        ReadOnly Property CanPark() As Boolean
        ReadOnly Property CanPulseGuide() As Boolean
        ReadOnly Property CanSetDeclinationRate() As Boolean
        ReadOnly Property CanSetGuideRates() As Boolean
        ReadOnly Property CanSetPark() As Boolean
        ReadOnly Property CanSetPierSide() As Boolean
        ReadOnly Property CanSetRightAscensionRate() As Boolean
        ReadOnly Property CanSetTracking() As Boolean
        ReadOnly Property CanSlew() As Boolean
        ReadOnly Property CanSlewAltAz() As Boolean
        ReadOnly Property CanSlewAltAzAsync() As Boolean
        ReadOnly Property CanSlewAsync() As Boolean
        ReadOnly Property CanSync() As Boolean
        ReadOnly Property CanSyncAltAz() As Boolean
        ReadOnly Property CanUnpark() As Boolean
        Sub CommandBlind(ByVal Command As String, Optional ByVal Raw As Boolean = False)
        Function CommandBool(ByVal Command As String, Optional ByVal Raw As Boolean = False) As Boolean
        Function CommandString(ByVal Command As String, Optional ByVal Raw As Boolean = False) As String
        Property Connected() As Boolean
        ReadOnly Property Declination() As Double
        Property DeclinationRate() As Double
        ReadOnly Property Description() As String
        Function DestinationSideOfPier(ByVal RightAscension As Double, ByVal Declination As Double) As PierSide
        Property DoesRefraction() As Boolean
        ReadOnly Property DriverInfo() As String
        ReadOnly Property DriverVersion() As String
        ReadOnly Property EquatorialSystem() As EquatorialCoordinateType
        Sub FindHome()
        ReadOnly Property FocalLength() As Double
        Property GuideRateDeclination() As Double
        Property GuideRateRightAscension() As Double
        ReadOnly Property InterfaceVersion() As Short
        ReadOnly Property IsPulseGuiding() As Boolean
        Sub MoveAxis(ByVal Axis As TelescopeAxes, ByVal Rate As Double)
        ReadOnly Property Name() As String
        Sub Park()
        Sub PulseGuide(ByVal Direction As GuideDirections, ByVal Duration As Integer)
        ReadOnly Property RightAscension() As Double
        Property RightAscensionRate() As Double
        Sub SetPark()
        Sub SetupDialog()
        Property SideOfPier() As PierSide
        ReadOnly Property SiderealTime() As Double
        Property SiteElevation() As Double
        Property SiteLatitude() As Double
        Property SiteLongitude() As Double
        Property SlewSettleTime() As Short
        Sub SlewToAltAz(ByVal Azimuth As Double, ByVal Altitude As Double)
        Sub SlewToAltAzAsync(ByVal Azimuth As Double, ByVal Altitude As Double)
        Sub SlewToCoordinates(ByVal RightAscension As Double, ByVal Declination As Double)
        Sub SlewToCoordinatesAsync(ByVal RightAscension As Double, ByVal Declination As Double)
        Sub SlewToTarget()
        Sub SlewToTargetAsync()
        ReadOnly Property Slewing() As Boolean
        Sub SyncToAltAz(ByVal Azimuth As Double, ByVal Altitude As Double)
        Sub SyncToCoordinates(ByVal RightAscension As Double, ByVal Declination As Double)
        Sub SyncToTarget()
        Property TargetDeclination() As Double
        Property TargetRightAscension() As Double
        Property Tracking() As Boolean
        Property TrackingRate() As DriveRates
        ReadOnly Property TrackingRates() As ITrackingRates
        Property UTCDate() As Date
        Sub Unpark()
    End Interface

End Namespace
