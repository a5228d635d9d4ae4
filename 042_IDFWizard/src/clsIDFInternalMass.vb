' Stores an internal mass object from an IDF input: a construction and a zone, each as a name and
' an index, plus a surface area. BEIndex is filled in later on the TBD side rather than read from
' the file. None of the fields has an explicit default, so they start at zero or Nothing.
Option Strict Off
Option Explicit On
Public Class clsIDFInternalMass
    Private myName As String
    Private myConstructionIndex As Long
    Private myConstructionName As String
    ''' <summary>
    ''' The surface area is stored as given, with no check for zero or negative values.
    ''' </summary>
    Private mySurfaceArea As Single
    ''' <summary>
    ''' The zone index and zone name are set separately, as are the construction index and
    ''' construction name above; nothing here keeps either pair in step.
    ''' </summary>
    Private myZoneIndex As Long
    Private myZoneName As String
    'the above is from the IDF file and the below will have been adjusted by TBD
    Private myBEIndex As Long 'building equipment index from IDF obj at which user-defined construction is layed out

    Public Property Name As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
        End Set
    End Property
    Public Property BEIndex As Long
        Get
            BEIndex = myBEIndex
        End Get
        Set(value As Long)
            myBEIndex = value
        End Set
    End Property
    Public Property ConstructionIndex As Long
        Get
            ConstructionIndex = myConstructionIndex
        End Get
        Set(value As Long)
            myConstructionIndex = value
        End Set
    End Property
    Public Property ConstructionName As String
        Get
            ConstructionName = myConstructionName
        End Get
        Set(value As String)
            myConstructionName = value
        End Set
    End Property
    Public Property SurfaceArea As Single
        Get
            SurfaceArea = mySurfaceArea
        End Get
        Set(value As Single)
            mySurfaceArea = value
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
