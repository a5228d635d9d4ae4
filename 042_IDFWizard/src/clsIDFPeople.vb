' Carries a people load from an IDF input plus two values resolved later on the TBD side, and Copy
' duplicates every field. Occupancy can be given as a count, as people per floor area or as floor
' area per person. Each of these starts at -1 so an unset value differs from zero, and
' NOPCalculationMethod is kept as text beside them. The occupancy and activity-level schedules are
' each stored as a name and an index, which the class does not keep in step.
Option Strict Off
Option Explicit On
Public Class clsIDFPeople
    Private myName As String
    Private myActLevelSchedIndex As Long
    Private myActLevelSchedName As String
    Private myFloorAreaPerPerson As Single = -1
    ''' <summary>
    ''' The radiant fraction starts at 0.2 and the sensible heat fraction at 1, so a freshly built
    ''' object carries a sensible fraction of one.
    ''' </summary>
    Private myFractionRadiant As Single = 0.2
    Private myNOPCalculationMethod As String
    Private myNOPSchedIndex As Long
    Private myNOPSchedName As String
    ''' <summary>
    ''' A value of -1 marks a count that was never assigned; the two per-area fields use the same
    ''' marker.
    ''' </summary>
    Private myNumberOfPeople As Single = -1
    Private myPeoplePerFloorArea As Single = -1
    Private mySensHeatFraction As Single = 1
    Private myZoneIndex As Long
    Private myZoneName As String

    'the below cannot be placed into the IDF file
    Private myGainPerPerson As Single '         heat gain per person as resolved by TBD
    Private myOverallPeopleScheduleIndex As Long  'schedule which defines normalized HTG generated from People object

    Public Property Name As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
        End Set
    End Property
    Public Property ActLevelSchedIndex As Long
        Get
            ActLevelSchedIndex = myActLevelSchedIndex
        End Get
        Set(value As Long)
            myActLevelSchedIndex = value
        End Set
    End Property
    Public Property ActLevelSchedName As String
        Get
            ActLevelSchedName = myActLevelSchedName
        End Get
        Set(value As String)
            myActLevelSchedName = value
        End Set
    End Property
    Public Property FloorAreaPerPerson As Single
        Get
            FloorAreaPerPerson = myFloorAreaPerPerson
        End Get
        Set(value As Single)
            myFloorAreaPerPerson = value
        End Set
    End Property
    Public Property FractionRadiant As Single
        Get
            FractionRadiant = myFractionRadiant
        End Get
        Set(value As Single)
            myFractionRadiant = value
        End Set
    End Property
    Public Property GainPerPerson As Single
        Get
            GainPerPerson = myGainPerPerson
        End Get
        Set(value As Single)
            myGainPerPerson = value
        End Set
    End Property
    Public Property NOPCalculationMethod As String
        Get
            NOPCalculationMethod = myNOPCalculationMethod
        End Get
        Set(value As String)
            myNOPCalculationMethod = value
        End Set
    End Property
    Public Property NOPSchedIndex As Long
        Get
            NOPSchedIndex = myNOPSchedIndex
        End Get
        Set(value As Long)
            myNOPSchedIndex = value
        End Set
    End Property
    Public Property NOPSchedName As String
        Get
            NOPSchedName = myNOPSchedName
        End Get
        Set(value As String)
            myNOPSchedName = value
        End Set
    End Property
    Public Property NumberOfPeople As Single
        Get
            NumberOfPeople = myNumberOfPeople
        End Get
        Set(value As Single)
            myNumberOfPeople = value
        End Set
    End Property
    Public Property OverallPeopleScheduleIndex As Long
        Get
            OverallPeopleScheduleIndex = myOverallPeopleScheduleIndex
        End Get
        Set(value As Long)
            myOverallPeopleScheduleIndex = value
        End Set
    End Property

    Public Property PeoplePerFloorArea As Single
        Get
            PeoplePerFloorArea = myPeoplePerFloorArea
        End Get
        Set(value As Single)
            myPeoplePerFloorArea = value
        End Set
    End Property
    Public Property SensHeatFraction As Single
        Get
            SensHeatFraction = mySensHeatFraction
        End Get
        Set(value As Single)
            mySensHeatFraction = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the Long field through a String property. With Option Strict Off, the number is
    ''' converted to text on Get and parsed back on Set, so a non-numeric string fails at Set.
    ''' </summary>
    Public Property ZoneIndex As String
        Get
            ZoneIndex = myZoneIndex
        End Get
        Set(value As String)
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
    ''' <summary>
    ''' Copies all fifteen fields, including the two TBD-side values. ZoneIndex passes through the
    ''' String property and is converted back into the Long field.
    ''' </summary>
    Public Function Copy() As clsIDFPeople
        Copy = New clsIDFPeople With {
            .ActLevelSchedIndex = myActLevelSchedIndex,
            .ActLevelSchedName = myActLevelSchedName,
            .FloorAreaPerPerson = myFloorAreaPerPerson,
            .FractionRadiant = myFractionRadiant,
            .GainPerPerson = myGainPerPerson,
            .Name = myName,
            .NOPCalculationMethod = myNOPCalculationMethod,
            .NOPSchedIndex = myNOPSchedIndex,
            .NOPSchedName = myNOPSchedName,
            .NumberOfPeople = myNumberOfPeople,
            .OverallPeopleScheduleIndex = myOverallPeopleScheduleIndex,
            .PeoplePerFloorArea = myPeoplePerFloorArea,
            .SensHeatFraction = mySensHeatFraction,
            .ZoneIndex = myZoneIndex,
            .ZoneName = myZoneName
        }
    End Function
End Class
