''' <summary>
''' Gathers the whole building model in memory: one list per kind of object plus a few building-wide
''' values such as north angle, ground temperature and version. Each read-only property hands out
''' the same list created with the object, so callers add, remove and reorder entries directly, and
''' every holder of a reference sees the change. Positions in these lists carry meaning elsewhere.
''' clsIDFConstruction.ThicknessM reads Materials, Panes and WindowGases by the indices stored in a
''' construction, so removing or reordering entries there shifts what those indices point to.
''' </summary>
Public Class clsIDFData
    Private myAnnualSchedules As New List(Of clsIDFAnnualSchedule)
    Private myBlindNames As New List(Of String)
    Private myConstructions As New List(Of clsIDFConstruction)
    ''' <summary>
    ''' Typed as compact day schedules although the property is named for interval schedules;
    ''' clsIDFDayScheduleCompact turns its until-time entries into hourly values.
    ''' </summary>
    Private myDaySchedInterval As New List(Of clsIDFDayScheduleCompact)
    Private myDaySchedOther As New List(Of clsIDFDayScheduleOther)
    Private myEquipments As New List(Of clsIDFEquipment)
    ''' <summary>
    ''' Holds clsEXPCompactSchedule objects, which pair Through strings with hour-value blocks.
    ''' </summary>
    Private myEXPCompactSchedules As New List(Of clsEXPCompactSchedule)
    Private myFenestrationSurfaces As New List(Of clsIDFFenestrationSurface)
    Private myFrames As New List(Of clsIDFFrame)
    Private myHumidistats As New List(Of clsIDFHumidistat)
    Private myInfiltrations As New List(Of clsIDFInfiltration)
    Private myInternalMasses As New List(Of clsIDFInternalMass)
    Private myLights As New List(Of clsIDFLights)
    ''' <summary>
    ''' Read by position through clsIDFConstruction.MaterialIndex for opaque layers, so an entry's
    ''' place in this list is part of its identity.
    ''' </summary>
    Private myMaterials As New List(Of clsIDFMaterial)
    ''' <summary>
    ''' Panes and WindowGases are read by position for glazing layers, with panes at even layer
    ''' positions and gases at odd ones.
    ''' </summary>
    Private myPanes As New List(Of clsIDFPane)
    Private myPeople As New List(Of clsIDFPeople)
    Private mySpecialDays As New List(Of clsIDFSpecialDay)
    Private mySurfaces As New List(Of clsIDFSurface)
    ''' <summary>
    ''' Named without the my prefix, these two lists are exposed as TBDBEs and TBDICs.
    ''' </summary>
    Private TBDFileBEs As New List(Of clsIDFTBDBuildingElement)
    Private TBDFileICs As New List(Of clsIDFTBDInternalCondition)
    Private myThermostatZCs As New List(Of clsIDFThermostatZC)
    Private myThermSetpoints As New List(Of clsIDFThermSetpoint)
    Private myWeekSchedOther As New List(Of clsIDFWeekScheduleOther)
    Private myWindowGases As New List(Of clsIDFWindowGas)
    Private myZoneGroups As New List(Of clsIDFZoneGroup)
    Private myZoneLists As New List(Of clsIDFZoneList)
    Private myZones As New List(Of clsIDFZone)
    ''' <summary>
    ''' These four lists are public fields rather than read-only properties. A caller can replace a
    ''' list or set it to Nothing, and code still holding the old list would then see different
    ''' entries from everyone else.
    ''' </summary>
    Public SimpleGlazingSystems As New List(Of clsIDFSimpleGlazingSystem)
    Public SurfaceShading As New List(Of clsIDFSurfaceShading)
    Public Spaces As New List(Of clsIDFSpace)
    Public SpaceLists As New List(Of clsIDFSpaceList)
    ''' <summary>
    ''' Scalars start at their type defaults: 0 for the Single and Decimal values, False for the
    ''' flags, and Nothing for LogFileString.
    ''' </summary>
    Private myBuildingHeight As Single
    Private myCoordsRelative As Boolean
    Private myLogFileString As String
    Private myNorthAngle As Single
    Private mySplitWeekdays As Boolean = False
    Private myVersion As Decimal
    Private myVertexEntryCW As Boolean
    Private myGroundTemp As Single
    ''' <summary>
    ''' A public field read and written directly; no member of this class consults it.
    ''' </summary>
    Public SuppressDebugMessages As Boolean = False

    ''' <summary>
    ''' Every list property returns the list itself, not a copy, and has no setter, so the reference
    ''' stays the same for the object's life.
    ''' </summary>
    Public ReadOnly Property AnnualSchedules As List(Of clsIDFAnnualSchedule)
        Get
            Return Me.myAnnualSchedules
        End Get
    End Property
    Public ReadOnly Property BlindNames As List(Of String)
        Get
            Return Me.myBlindNames
        End Get
    End Property
    Public ReadOnly Property Constructions As List(Of clsIDFConstruction)
        Get
            Return Me.myConstructions
        End Get
    End Property
    Public ReadOnly Property DaySchedInterval As List(Of clsIDFDayScheduleCompact)
        Get
            Return Me.myDaySchedInterval
        End Get
    End Property
    Public ReadOnly Property DaySchedOther As List(Of clsIDFDayScheduleOther)
        Get
            Return Me.myDaySchedOther
        End Get
    End Property
    Public ReadOnly Property Equipments As List(Of clsIDFEquipment)
        Get
            Return Me.myEquipments
        End Get
    End Property
    Public ReadOnly Property EXPCompactSchedules As List(Of clsEXPCompactSchedule)
        Get
            Return Me.myEXPCompactSchedules
        End Get
    End Property
    Public ReadOnly Property FenestrationSurfaces As List(Of clsIDFFenestrationSurface)
        Get
            Return Me.myFenestrationSurfaces
        End Get
    End Property

    Public ReadOnly Property Frames As List(Of clsIDFFrame)
        Get
            Return Me.myFrames
        End Get
    End Property
    ''' <summary>
    ''' Backed by myGroundTemp, which holds a single value rather than a list.
    ''' </summary>
    Public Property GroundTemperature As Single
        Get
            Return Me.myGroundTemp
        End Get
        Set(value As Single)
            Me.myGroundTemp = value
        End Set
    End Property
    Public ReadOnly Property Humidistats As List(Of clsIDFHumidistat)
        Get
            Return Me.myHumidistats
        End Get
    End Property
    Public ReadOnly Property Infiltrations As List(Of clsIDFInfiltration)
        Get
            Return Me.myInfiltrations
        End Get
    End Property
    Public ReadOnly Property InternalMasses As List(Of clsIDFInternalMass)
        Get
            Return Me.myInternalMasses
        End Get
    End Property
    Public ReadOnly Property Lights As List(Of clsIDFLights)
        Get
            Return Me.myLights
        End Get
    End Property
    Public ReadOnly Property Materials As List(Of clsIDFMaterial)
        Get
            Return Me.myMaterials
        End Get
    End Property
    Public ReadOnly Property Panes As List(Of clsIDFPane)
        Get
            Return Me.myPanes
        End Get
    End Property

    Public ReadOnly Property People As List(Of clsIDFPeople)
        Get
            Return Me.myPeople
        End Get
    End Property
    Public ReadOnly Property SpecialDays As List(Of clsIDFSpecialDay)
        Get
            Return Me.mySpecialDays
        End Get
    End Property
    Public ReadOnly Property Surfaces As List(Of clsIDFSurface)
        Get
            Return Me.mySurfaces
        End Get
    End Property
    Public ReadOnly Property TBDBEs As List(Of clsIDFTBDBuildingElement)
        Get
            Return Me.TBDFileBEs
        End Get
    End Property
    Public ReadOnly Property TBDICs As List(Of clsIDFTBDInternalCondition)
        Get
            Return Me.TBDFileICs
        End Get
    End Property
    Public ReadOnly Property ThermostatZCs As List(Of clsIDFThermostatZC)
        Get
            Return Me.myThermostatZCs
        End Get
    End Property

    Public ReadOnly Property ThermSetpoints As List(Of clsIDFThermSetpoint)
        Get
            Return Me.myThermSetpoints
        End Get
    End Property

    Public ReadOnly Property WeekSchedOther As List(Of clsIDFWeekScheduleOther)
        Get
            Return Me.myWeekSchedOther
        End Get
    End Property
    Public ReadOnly Property WindowGases As List(Of clsIDFWindowGas)
        Get
            Return Me.myWindowGases
        End Get
    End Property
    Public ReadOnly Property ZoneGroups As List(Of clsIDFZoneGroup)
        Get
            Return Me.myZoneGroups
        End Get
    End Property
    Public ReadOnly Property ZoneLists As List(Of clsIDFZoneList)
        Get
            Return Me.myZoneLists
        End Get
    End Property
    Public ReadOnly Property Zones As List(Of clsIDFZone)
        Get
            Return Me.myZones
        End Get
    End Property
    Public Property BuildingHeight As Single
        Get
            Return Me.myBuildingHeight
        End Get
        Set(value As Single)
            Me.myBuildingHeight = value
        End Set
    End Property
    Public Property CoordsRelative As Boolean
        Get
            Return Me.myCoordsRelative
        End Get
        Set(value As Boolean)
            Me.myCoordsRelative = value
        End Set
    End Property
    Public Property LogFileString As String
        Get
            Return Me.myLogFileString
        End Get
        Set(value As String)
            Me.myLogFileString = value
        End Set
    End Property

    Public Property NorthAngle As Single
        Get
            Return Me.myNorthAngle
        End Get
        Set(value As Single)
            Me.myNorthAngle = value
        End Set
    End Property
    Public Property SplitWeekdays As Boolean
        Get
            Return mySplitWeekdays
        End Get
        Set(value As Boolean)
            mySplitWeekdays = value
        End Set
    End Property
    Public Property Version As Decimal
        Get
            Return Me.myVersion
        End Get
        Set(value As Decimal)
            Me.myVersion = value
        End Set
    End Property
    Public Property VertexEntryCW As Boolean
        Get
            Return Me.myVertexEntryCW
        End Get
        Set(value As Boolean)
            Me.myVertexEntryCW = value
        End Set
    End Property

End Class
