' Holds one equipment load read from an IDF input as plain properties, and Copy produces a new
' instance carrying the same values. The load can be given as an absolute design level, per floor
' area or per person. Each of those starts at -1, so a field that was never set can be told apart
' from an explicit zero. The schedule and the zone are each kept as both a name and an index, and
' nothing in the class keeps the two in step.
Option Strict Off
Option Explicit On

Public Class clsIDFEquipment
    Private myName As String
    ''' <summary>
    ''' A value of -1 marks a level that was never assigned; the per-area and per-person fields
    ''' below use the same marker.
    ''' </summary>
    Private myDesignLevel As Single = -1
    Private myDesLvlCalcMethod As String
    Private myFractionLatent As Single = 0
    Private myFractionLost As Single = 0
    ''' <summary>
    ''' The latent and lost fractions start at 0, but the radiant fraction starts at 0.1, so an
    ''' object built without setting it still carries a nonzero radiant split.
    ''' </summary>
    Private myFractionRadiant As Single = 0.1
    ''' <summary>
    ''' The schedule index and name are set independently, and changing one does not update the
    ''' other; the zone pair below behaves the same way.
    ''' </summary>
    Private mySchedIndex As Long
    Private mySchedName As String
    Private myZoneIndex As Long
    Private myZoneName As String
    Private myWattsPerFloorArea As Single = -1
    Private myWattsPerPerson As Single = -1

    Public Property Name As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
        End Set
    End Property
    Public Property DesignLevel As Single
        Get
            DesignLevel = myDesignLevel
        End Get
        Set(value As Single)
            myDesignLevel = value
        End Set
    End Property
    Public Property DesLvlCalcMethod As String
        Get
            DesLvlCalcMethod = myDesLvlCalcMethod
        End Get
        Set(value As String)
            myDesLvlCalcMethod = value
        End Set
    End Property
    Public Property FractionLatent As Single
        Get
            FractionLatent = myFractionLatent
        End Get
        Set(value As Single)
            myFractionLatent = value
        End Set
    End Property
    Public Property FractionLost As Single
        Get
            FractionLost = myFractionLost
        End Get
        Set(value As Single)
            myFractionLost = value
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
    Public Property SchedIndex As Long
        Get
            SchedIndex = mySchedIndex
        End Get
        Set(value As Long)
            mySchedIndex = value
        End Set
    End Property
    Public Property SchedName As String
        Get
            SchedName = mySchedName
        End Get
        Set(value As String)
            mySchedName = value
        End Set
    End Property
    Public Property WattsPerFloorArea As Single
        Get
            WattsPerFloorArea = myWattsPerFloorArea
        End Get
        Set(value As Single)
            myWattsPerFloorArea = value
        End Set
    End Property
    Public Property WattsPerPerson As Single
        Get
            WattsPerPerson = myWattsPerPerson
        End Get
        Set(value As Single)
            myWattsPerPerson = value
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

    ''' <summary>
    ''' Builds a new instance through the public setters and assigns all twelve fields, including
    ''' any -1 markers. Later edits to the copy leave the source unchanged; the strings are shared
    ''' but cannot be modified in place.
    ''' </summary>
    Public Function Copy() As clsIDFEquipment
        Copy = New clsIDFEquipment With {
            .DesignLevel = myDesignLevel,
            .DesLvlCalcMethod = myDesLvlCalcMethod,
            .FractionLatent = myFractionLatent,
            .FractionLost = myFractionLost,
            .FractionRadiant = myFractionRadiant,
            .Name = myName,
            .SchedIndex = mySchedIndex,
            .SchedName = mySchedName,
            .WattsPerFloorArea = myWattsPerFloorArea,
            .WattsPerPerson = myWattsPerPerson,
            .ZoneIndex = myZoneIndex,
            .ZoneName = myZoneName
        }
    End Function
End Class
