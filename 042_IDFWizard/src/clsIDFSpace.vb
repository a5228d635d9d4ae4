' Stores a space from an IDF input with its type and owning zone, keeping the zone as both a name
' and an index that are set separately. The zone index is an Integer, whereas the load classes
' alongside it hold their zone indexes in Long fields.
Option Strict Off
Option Explicit On
Public Class clsIDFSpace
    Private myName As String
    Private myZoneName As String
    Private mySpaceType As String
    Private myZoneIndex As Integer

    Public Property Name As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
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
    Public Property SpaceType As String
        Get
            SpaceType = mySpaceType
        End Get
        Set(value As String)
            mySpaceType = value
        End Set
    End Property
    Public Property ZoneIndex As Integer
        Get
            ZoneIndex = myZoneIndex
        End Get
        Set(value As Integer)
            myZoneIndex = value
        End Set
    End Property
End Class
