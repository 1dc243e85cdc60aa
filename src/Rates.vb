Imports ASCOM.Interface

''' <summary>
''' The rates at which an axis can be moved. CanMoveAxis is False for every axis, so each axis has
''' none.
''' </summary>
Public Class AxisRates
    Implements IAxisRates

    Private m_Rates(-1) As IRate

    Public Sub New(ByVal Axis As TelescopeAxes)
    End Sub

    Public ReadOnly Property Count() As Integer Implements IAxisRates.Count
        Get
            Return m_Rates.Length
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As IRate Implements IAxisRates.Item
        Get
            Return m_Rates(Index - 1)
        End Get
    End Property

End Class

''' <summary>
''' The tracking rates of the mount: sidereal alone.
''' </summary>
Public Class TrackingRates
    Implements ITrackingRates

    Private m_TrackingRates() As DriveRates = {DriveRates.driveSidereal}

    Public ReadOnly Property Count() As Integer Implements ITrackingRates.Count
        Get
            Return m_TrackingRates.Length
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As DriveRates Implements ITrackingRates.Item
        Get
            Return m_TrackingRates(Index - 1)
        End Get
    End Property

End Class
