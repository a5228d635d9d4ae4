' Stores a lights load from an IDF input, and Copy makes an independent duplicate. The lighting
' level can be given as an absolute value, per floor area or per person. Each of these starts at
' -1, so an unset value is not confused with zero. DesLvlCalcMethod is kept as text beside them,
' and nothing in the class ties it to which of the three is filled in.
Option Strict Off
Option Explicit On
Public Class clsIDFLights
    Private myName As String
    Private myDesLvlCalcMethod As String
    ''' <summary>
    ''' The radiant fraction starts at 0.3, higher than the 0.1 default used for equipment.
    ''' </summary>
    Private myFractionRadiant As Single = 0.3
    ''' <summary>
    ''' A value of -1 marks a lighting level that was never assigned; the per-area and per-person
    ''' fields use the same marker.
    ''' </summary>
    Private myLightingLevel As Single = -1
    ''' <summary>
    ''' The schedule index and schedule name are independent fields; setting one leaves the other as
    ''' it was.
    ''' </summary>
    Private mySchedIndex As Long
    Private mySchedName As String
    Private myWattsPerFloorArea As Single = -1
    Private myWattsPerPerson As Single = -1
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
    Public Property DesLvlCalcMethod As String
        Get
            DesLvlCalcMethod = myDesLvlCalcMethod
        End Get
        Set(value As String)
            myDesLvlCalcMethod = value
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
    Public Property LightingLevel As Single
        Get
            LightingLevel = myLightingLevel
        End Get
        Set(value As Single)
            myLightingLevel = value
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
    ''' Copies all ten fields through the public setters, including any -1 markers, so later edits
    ''' to the copy leave the original unchanged.
    ''' </summary>
    Public Function Copy() As clsIDFLights
        Copy = New clsIDFLights With {
            .DesLvlCalcMethod = myDesLvlCalcMethod,
            .FractionRadiant = myFractionRadiant,
            .LightingLevel = myLightingLevel,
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
