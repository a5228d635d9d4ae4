' Models lighting data: fixed per-space-type properties with nine control requirements, zones
' linked to zone groups, and a wrapper that keeps a separate space-type value for each of four
' regulation years. Every wrapper method that reads or writes a space type branches on the shared
' Project.globalRegYear, so changing that global changes what ToString, isAssigned,
' GetSpaceTypeInt, SetSpaceTypeInt and isEqual see without touching the stored fields. The wrapper
' also derives a room cavity ratio from perimeter, area and cavity height. LightingItem ties a
' wrapper and building type to a TBD internal condition and its zones.
Imports System.ComponentModel


''' <summary>
''' Read-only after construction, because every property only has a getter and fields are set
''' nowhere but the constructors. The parameterless constructor leaves every field at its default
''' value.
''' </summary>
Public Class LightingTypeProperties
    Private nameField As String
    Private lpdField As Double
    Private rcrField As Integer
    Private aField As CtrlReq
    Private bField As CtrlReq
    Private cField As CtrlReq
    Private dField As CtrlReq
    Private eField As CtrlReq
    Private fField As CtrlReq
    Private gField As CtrlReq
    Private hField As CtrlReq
    Private iField As CtrlReq


    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies each argument into the field of the same name in order, with a through i matching the
    ''' a through i properties.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal LPD As Double, ByVal RCR As Integer, ByVal a As CtrlReq, ByVal b As CtrlReq, ByVal c As CtrlReq, ByVal d As CtrlReq, ByVal e As CtrlReq, ByVal f As CtrlReq, ByVal g As CtrlReq, ByVal h As CtrlReq, ByVal i As CtrlReq)
        Me.nameField = Name
        Me.lpdField = LPD
        Me.rcrField = RCR
        Me.aField = a
        Me.bField = b
        Me.cField = c
        Me.dField = d
        Me.eField = e
        Me.fField = f
        Me.gField = g
        Me.hField = h
        Me.iField = i
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Me.nameField
        End Get
    End Property

    Public ReadOnly Property LPD As Double
        Get
            Return Me.lpdField
        End Get
    End Property

    Public ReadOnly Property RCR As Integer
        Get
            Return Me.rcrField
        End Get
    End Property

    Public ReadOnly Property a As CtrlReq
        Get
            Return Me.aField
        End Get
    End Property

    Public ReadOnly Property b As CtrlReq
        Get
            Return Me.bField
        End Get
    End Property

    Public ReadOnly Property c As CtrlReq
        Get
            Return Me.cField
        End Get
    End Property

    Public ReadOnly Property d As CtrlReq
        Get
            Return Me.dField
        End Get
    End Property

    Public ReadOnly Property e As CtrlReq
        Get
            Return Me.eField
        End Get
    End Property

    Public ReadOnly Property f As CtrlReq
        Get
            Return Me.fField
        End Get
    End Property

    Public ReadOnly Property g As CtrlReq
        Get
            Return Me.gField
        End Get
    End Property

    Public ReadOnly Property h As CtrlReq
        Get
            Return Me.hField
        End Get
    End Property

    Public ReadOnly Property i As CtrlReq
        Get
            Return Me.iField
        End Get
    End Property

End Class

''' <summary>
''' ChildZones is separate from each zone's ParentGroups list, and adding a zone here does not
''' update that zone's ParentGroups.
''' </summary>
Public Class LightingZoneGroup
    Public Name As String
    Public ChildZones As List(Of LightingZone)
    Public Sub New()
        ChildZones = New List(Of LightingZone)
    End Sub
End Class

Public Class LightingZone
    Public Name As String
    Public GUID As String
    ''' <summary>
    ''' New zones count as lighted unless a caller clears this.
    ''' </summary>
    Public LightedArea As Boolean = True
    ''' <summary>
    ''' Created in the constructor, so every zone starts with an Unassigned space type for all four
    ''' years.
    ''' </summary>
    Public SpaceType As SpaceTypeWrapper
    Public ParentGroups As List(Of LightingZoneGroup)

    Public Sub New()
        SpaceType = New SpaceTypeWrapper
        ParentGroups = New List(Of LightingZoneGroup)
    End Sub
End Class

''' <summary>
''' Only the field for the current Project.globalRegYear is used by the year-switched methods, and
''' the other three keep whatever they last held.
''' </summary>
Public Class SpaceTypeWrapper
    Public spaceType2007 As LightingSpaceType = LightingSpaceType.Unassigned
    Public spaceType2010 As LightingSpaceType2010 = LightingSpaceType2010.Unassigned
    Public spaceType2013 As LightingSpaceType2013 = LightingSpaceType2013.Unassigned
    Public spaceType2016 As LightingSpaceType2016AppendixGTable3_7 = LightingSpaceType2016AppendixGTable3_7.Unassigned
    Public Perimeter As Single
    Public Area As Single
    ''' <summary>
    ''' Feeds RCR(), so a zone with perimeter and area but no set height still gets a ratio based on
    ''' 1.5.
    ''' </summary>
    Public RoomCavityHeight As Single = 1.5F
    ''' <summary>
    ''' Matched against exact literals in GetRCRExceeded, so any other spelling counts as not
    ''' exceeded.
    ''' </summary>
    Public RCRExceeded As String = "Default"
    ''' <summary>
    ''' Compared exactly in isEqual for atrium types under 2010 and 2016.
    ''' </summary>
    Public AtriumHeight As Single = 3.0F
    Public OSFlag As Boolean = False

    ''' <summary>
    ''' Returns an empty string when the global year matches no case. For 2016 the text is the first
    ''' element of the tuple from the LPD lookup, called with 0.0 as the second argument.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim result As String = ""
        Select Case Project.globalRegYear
            Case regYear.reg2007
                result = CStr(LightingSpaceTypeToString(Me.spaceType2007))
            Case regYear.reg2010
                result = CStr(LightingSpaceType2010ToString(Me.spaceType2010))
            Case regYear.reg2013
                result = LightingSpaceType2013ToString(Me.spaceType2013)
            Case regYear.reg2016
                result = LightingSpaceType2016AppendixGTable3_7LPD(Me.spaceType2016, 0.0F).Item1
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Any year not listed falls to Case Else and reports unassigned.
    ''' </summary>
    Public Function isAssigned() As Boolean
        Dim result As Boolean = True
        Select Case Project.globalRegYear
            Case regYear.reg2007
                If Me.spaceType2007 = LightingSpaceType.Unassigned Then
                    result = False
                End If
            Case regYear.reg2010
                If Me.spaceType2010 = LightingSpaceType2010.Unassigned Then
                    result = False
                End If
            Case regYear.reg2013
                If Me.spaceType2013 = LightingSpaceType2013.Unassigned Then
                    result = False
                End If
            Case regYear.reg2016
                If Me.spaceType2016 = LightingSpaceType2016AppendixGTable3_7.Unassigned Then
                    result = False
                End If
            Case Else
                result = False
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Converts the current year's enum to its integer value, and returns 0 if the global year
    ''' matches no case.
    ''' </summary>
    Public Function GetSpaceTypeInt() As Integer
        Dim result As Integer = 0
        Select Case Project.globalRegYear
            Case regYear.reg2007
                result = spaceType2007
            Case regYear.reg2010
                result = spaceType2010
            Case regYear.reg2013
                result = spaceType2013
            Case regYear.reg2016
                result = spaceType2016
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Writes only the current year's field, leaving the other three unchanged. No range check is
    ''' made, so an integer with no matching enum member is stored as given.
    ''' </summary>
    Public Sub SetSpaceTypeInt(ByVal intVal As Integer)
        Select Case Project.globalRegYear
            Case regYear.reg2007
                Me.spaceType2007 = intVal
            Case regYear.reg2010
                Me.spaceType2010 = intVal
            Case regYear.reg2013
                Me.spaceType2013 = intVal
            Case regYear.reg2016
                Me.spaceType2016 = intVal
        End Select
    End Sub

    ''' <summary>
    ''' Compares Param1 with Param2 and never reads Me. Both must have the same space-type integer
    ''' for the current year. Under 2010, atrium types also need identical AtriumHeight, and other
    ''' types need the same GetRCRExceeded value, so "RCR Exceeded" and "RCR Exceeded (User)" match
    ''' each other (both 50) but not "Default" (0). Under 2016, OSFlag must match, plus AtriumHeight
    ''' for atria. Any other year returns False.
    ''' </summary>
    Public Function isEqual(ByVal Param1 As SpaceTypeWrapper, ByVal Param2 As SpaceTypeWrapper) As Boolean
        Dim result As Boolean = False
        Select Case Project.globalRegYear
            Case regYear.reg2007, regYear.reg2013
                If Param1.GetSpaceTypeInt() = Param2.GetSpaceTypeInt() Then
                    result = True
                End If
            Case regYear.reg2010

                If Param1.GetSpaceTypeInt() = Param2.GetSpaceTypeInt() Then
                    Dim spaceType As LightingSpaceType2010 = Param1.spaceType2010
                    'special case that requires an AH to be assigned
                    Select Case spaceType
                        Case Is = LightingSpaceType2010.Atrium_First40ft, LightingSpaceType2010.Atrium_Above40ft
                            If Param1.AtriumHeight = Param2.AtriumHeight Then
                                result = True
                            End If
                        Case Else
                            If Param1.GetRCRExceeded = Param2.GetRCRExceeded Then
                                result = True
                            End If
                    End Select
                End If

            Case regYear.reg2016

                If Param1.GetSpaceTypeInt = Param2.GetSpaceTypeInt Then
                    Dim spaceType As LightingSpaceType2016AppendixGTable3_7 = Param1.spaceType2016
                    'special case that requires an AH to be assigned
                    Select Case spaceType
                        Case Is = LightingSpaceType2016AppendixGTable3_7.Atrium_First40ft, LightingSpaceType2016AppendixGTable3_7.Atrium_Above40ft
                            If Param1.AtriumHeight = Param2.AtriumHeight And Param1.OSFlag = Param2.OSFlag Then
                                result = True
                            End If
                        Case Else
                            If Param1.OSFlag = Param2.OSFlag Then
                                result = True
                            End If
                    End Select
                End If
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Computes 2.5 × cavity height × perimeter ÷ area. For example, height 1.5, perimeter 40 and
    ''' area 100 give 2.5 × 1.5 × 0.4 = 1.5. It returns 0 when either perimeter or area is zero,
    ''' which also avoids dividing by zero.
    ''' </summary>
    Public Function RCR() As Single

        Dim result As Single = 0.0F

        If Me.Perimeter <> 0 And Me.Area <> 0 Then
            result = CSng(2.5 * Me.RoomCavityHeight * (Me.Perimeter / Me.Area))
        End If

        Return result
    End Function

    ''' <summary>
    ''' Only 2010 has a limit lookup, and every other year returns -1.
    ''' </summary>
    Public Function RCRLimit() As Integer

        Dim result As Integer = -1

        Select Case Project.globalRegYear
            Case Is = regYear.reg2010
                result = LightingSpaceType2010RCR(Me.spaceType2010)
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Maps the RCRExceeded text to a number so isEqual can compare it: "Default" gives 0, either
    ''' exceeded label gives 50, and any other value keeps 0.
    ''' </summary>
    Public Function GetRCRExceeded() As Single

        Dim result As Single = 0.0F

        Select Case Me.RCRExceeded
            Case Is = "Default"
                result = 0.0F
            Case Is = "RCR Exceeded", "RCR Exceeded (User)"
                result = 50.0F
        End Select

        Return result
    End Function

End Class

''' <summary>
''' Represents lighting properties for a Zone, represents a tbdCondition
''' </summary>
''' <remarks></remarks>
Public Class LightingItem
    ''' <summary>
    ''' Only tbdZoneCol is created with the object, and tbdIC, SpaceType and buildingType start
    ''' unset until a caller assigns them.
    ''' </summary>
    Public tbdIC As TBD.InternalCondition
    Public SpaceType As SpaceTypeWrapper
    Public buildingType As BuildingType
    Public tbdZoneCol As New Collections.ObjectModel.Collection(Of TBD.zone)
End Class

Public Class LightingBuilding
    ''' <summary>
    ''' Starts Unassigned until a building type is chosen.
    ''' </summary>
    Public BuildingType As LightingBuildingType = LightingBuildingType.Unassigned
End Class
