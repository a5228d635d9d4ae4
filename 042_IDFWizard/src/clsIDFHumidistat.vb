' Stores a humidistat read from an IDF input: a zone and two schedules giving the lower and upper
' limits, each reference kept as a name and an index. The class only stores values. Nothing here
' checks that the lower schedule lies below the upper one, or that each index matches its name.
Option Strict Off
Option Explicit On
Public Class clsIDFHumidistat
    Private myName As String
    ''' <summary>
    ''' The lower and upper limits are separate schedule references, so both may point to the same
    ''' schedule.
    ''' </summary>
    Private myLowerLimSchedIndex As Long
    Private myLowerLimSchedName As String
    Private myUpperLimSchedIndex As Long
    Private myUpperLimSchedName As String
    ''' <summary>
    ''' The zone index and zone name are set independently; changing one does not update the other.
    ''' </summary>
    Private myZoneIndex As Long
    Private myZoneName As String

    Public Property Name As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
        End Set
    End Property
    Public Property LowerLimSchedIndex As Long
        Get
            LowerLimSchedIndex = myLowerLimSchedIndex
        End Get
        Set(value As Long)
            myLowerLimSchedIndex = value
        End Set
    End Property
    Public Property LowerLimSchedName As String
        Get
            LowerLimSchedName = myLowerLimSchedName
        End Get
        Set(value As String)
            myLowerLimSchedName = value
        End Set
    End Property
    Public Property UpperLimSchedIndex As Long
        Get
            UpperLimSchedIndex = myUpperLimSchedIndex
        End Get
        Set(value As Long)
            myUpperLimSchedIndex = value
        End Set
    End Property
    Public Property UpperLimSchedName As String
        Get
            UpperLimSchedName = myUpperLimSchedName
        End Get
        Set(value As String)
            myUpperLimSchedName = value
        End Set
    End Property
    Public Property ZoneIndex As Long
        Get
            ZoneIndex = myZoneIndex
        End Get
        Set(value As Long)
            myZoneIndex = value
        End Set
    End Property
    Public Property ZoneName As String
        Get
            ZoneName = myZoneName
        End Get
        Set(value As String)
            myZoneName = value
        End Set
    End Property
End Class
