' Holds one dwelling's geometry and results: surfaces, extra surfaces, bridges, zone GUIDs, heat
' loss elements and storeys, each in its own array grown by ReDim Preserve and paired with a count
' field that the Num functions report. Surfaces, extra surfaces and bridges are stamped with
' MasterID as their ParentDwellingIndex when stored, so MasterID should be set before they are
' added; changing it afterwards does not restamp them. A bridge finds its surfaces by looking up
' this dwelling through that index and then Surface(SurfaceIndex), so surface positions here must
' stay put once bridges refer to them.
Option Strict On

Public Class clsSGDwelling
    'Used for issuing commands and storing information

    Private SurfacesField() As clsSGSurface
    Default Public Property Surface(ByVal Index As Integer) As clsSGSurface
        Get
            Return SurfacesField(Index)
        End Get
        Set(ByVal value As clsSGSurface)
            ' Writing below the current count discards every surface above Index and the count
            ' drops to Index+1; writing past it leaves Nothing gaps that are still counted.
            ReDim Preserve SurfacesField(Index)
            SurfacesField(Index) = value
            SurfacesField(Index).ParentDwellingIndex = MasterID
            ' SubIndex records the surface's slot, so a surface stored at 2 gets SubIndex 2 and
            ' NumSurfaces becomes 3.
            SurfacesField(Index).SubIndex = Index
            NumSurfacesField = Index + 1
        End Set
    End Property

    Private BridgesField() As clsSGBridge
    ''' <summary>
    ''' Unlike Surface this is not the default property; the same resize and count rules apply, and
    ''' only ParentDwellingIndex is stamped on the bridge.
    ''' </summary>
    Public Property Bridges(Index As Integer) As clsSGBridge
        Get
            Return BridgesField(Index)
        End Get
        Set(value As clsSGBridge)
            ReDim Preserve BridgesField(Index)
            BridgesField(Index) = value
            BridgesField(Index).ParentDwellingIndex = MasterID
            NumBridgesField = Index + 1
        End Set
    End Property

    Private ZoneGUIDsField() As String
    ''' <summary>
    ''' Zone GUIDs and heat loss elements are stored as given, with no parent or slot stamping.
    ''' </summary>
    Public Property ZoneGUIDs(Index As Integer) As String
        Get
            Return ZoneGUIDsField(Index)
        End Get
        Set(value As String)
            ReDim Preserve ZoneGUIDsField(Index)
            ZoneGUIDsField(Index) = value
            NumZoneGUIDsField = Index + 1
        End Set
    End Property

    'Heat loss elements
    Private HLElementsField() As clsSGHeatLossElement
    Public Property HLElements(Index As Integer) As clsSGHeatLossElement
        Get
            Return HLElementsField(Index)
        End Get
        Set(value As clsSGHeatLossElement)
            ReDim Preserve HLElementsField(Index)
            HLElementsField(Index) = value
            NumHLElementsField = Index + 1
        End Set
    End Property

    Private StoreysField() As clsSGStorey
    Public Property Storeys(Index As Integer) As clsSGStorey
        Get
            Return StoreysField(Index)
        End Get
        Set(value As clsSGStorey)
            ReDim Preserve StoreysField(Index)
            StoreysField(Index) = value
            ' Storeys get a SubIndex for their slot but no ParentDwellingIndex.
            StoreysField(Index).SubIndex = Index
            NumStoreysField = Index + 1
        End Set
    End Property

    'Not all surfaces in the SG are included in the building so this contains extras
    Private ExtraSurfacesField() As clsSGSurface
    ''' <summary>
    ''' Kept apart from SurfacesField, so surfaces here are not reached by Surface, NumSurfaces or
    ''' FindSGSurfByCode, and their SubIndex counts from 0 within this array alone.
    ''' </summary>
    Public Property ExtraSurfaces(Index As Integer) As clsSGSurface
        Get
            Return ExtraSurfacesField(Index)
        End Get
        Set(value As clsSGSurface)
            ReDim Preserve ExtraSurfacesField(Index)
            ExtraSurfacesField(Index) = value
            ExtraSurfacesField(Index).ParentDwellingIndex = MasterID
            ExtraSurfacesField(Index).SubIndex = Index
            NumExtraSurfacesField = Index + 1
        End Set
    End Property

    'Contains window details
    Private WindowDetailsField As New Collection
    ''' <summary>
    ''' Returns the same Collection object each time, so callers add and remove window entries on it
    ''' directly; as a Visual Basic Collection its items are numbered from 1.
    ''' </summary>
    Public ReadOnly Property WindowDetails As Collection
        Get
            Return WindowDetailsField
        End Get
    End Property

    Private LivingDetailsField As New System.Collections.ObjectModel.Collection(Of LivingAreaDetails)
    Public ReadOnly Property LivingDetails As System.Collections.ObjectModel.Collection(Of LivingAreaDetails)
        Get
            Return LivingDetailsField
        End Get
    End Property

    'Element counts
    Private NumSurfacesField As Integer = 0
    Private NumBridgesField As Integer = 0
    Private NumZoneGUIDsField As Integer = 0
    Private NumHLElementsField As Integer = 0
    Private NumStoreysField As Integer = 0
    Private NumExtraSurfacesField As Integer = 0

    ''' <summary>
    ''' Each count is the number of slots in use and is what loops should be bounded by, since a
    ''' backing array stays Nothing until its first item is stored and reading an index then throws.
    ''' </summary>
    Public Function NumSurfaces() As Integer
        Return NumSurfacesField
    End Function
    Public Function NumBridges() As Integer
        Return NumBridgesField
    End Function
    Public Function NumZoneGUIDs() As Integer
        Return NumZoneGUIDsField
    End Function
    Public Function NumHLElements() As Integer
        Return NumHLElementsField
    End Function
    Public Function NumStoreys() As Integer
        Return NumStoreysField
    End Function
    Public Function NumExtraSurfaces() As Integer
        Return NumExtraSurfacesField
    End Function

    'Area of the living area
    Private LivingAreaAreaField As Single = 0
    Public Property LivingAreaArea As Single
        Get
            Return LivingAreaAreaField
        End Get
        Set(value As Single)
            LivingAreaAreaField = value
        End Set
    End Property

    'Tracks inconsistencies in failed bridges
    Private FailedBridgeLengthField As Single = 0
    Public Property FailedBridgeLength As Single
        Get
            Return FailedBridgeLengthField
        End Get
        Set(value As Single)
            FailedBridgeLengthField = value
        End Set
    End Property

    Private MasterIDField As Integer = -1
    Public Property MasterID As Integer
        Get
            Return MasterIDField
        End Get
        Set(value As Integer)
            MasterIDField = value
        End Set
    End Property

    'Naming
    Private NameField As String = ""
    Private DescriptionField As String = ""
    Public Property Name As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property
    Public Property Description As String
        Get
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property

    Private ColdAreaField As Boolean
    Public Property ColdArea As Boolean
        Get
            Return ColdAreaField
        End Get
        Set(value As Boolean)
            ColdAreaField = value
        End Set
    End Property

    Public Sub AddSurfaceLast(value As clsSGSurface)
        ' Grows the array by one slot at the current count, so appending works from an empty
        ' dwelling and keeps SubIndex equal to the position.
        ReDim Preserve SurfacesField(NumSurfacesField)
        SurfacesField(NumSurfacesField) = value
        SurfacesField(NumSurfacesField).ParentDwellingIndex = MasterID
        SurfacesField(NumSurfacesField).SubIndex = NumSurfacesField
        NumSurfacesField += 1
    End Sub

    Public Sub AddBridgeLast(value As clsSGBridge)
        ReDim Preserve BridgesField(NumBridgesField)
        BridgesField(NumBridgesField) = value
        BridgesField(NumBridgesField).ParentDwellingIndex = MasterID
        NumBridgesField += 1
    End Sub

    Public Sub AddZoneGUIDLast(value As String)
        ReDim Preserve ZoneGUIDsField(NumZoneGUIDsField)
        ZoneGUIDsField(NumZoneGUIDsField) = value
        NumZoneGUIDsField += 1
    End Sub

    Public Sub AddHLElementLast(value As clsSGHeatLossElement)
        ReDim Preserve HLElementsField(NumHLElementsField)
        HLElementsField(NumHLElementsField) = value
        NumHLElementsField += 1
    End Sub

    Public Sub AddStoreyLast(value As clsSGStorey)
        ReDim Preserve StoreysField(NumStoreysField)
        StoreysField(NumStoreysField) = value
        StoreysField(NumStoreysField).SubIndex = NumStoreysField
        NumStoreysField += 1
    End Sub

    ''' <summary>
    ''' Linear search for the first element matching both HLType and Name; returns Nothing when none
    ''' match, so callers must check the result.
    ''' </summary>
    Public Function FindHLElement(type As Integer, bename As String) As clsSGHeatLossElement
        For i = 0 To NumHLElementsField - 1
            If HLElementsField(i).HLType = type Then
                If HLElementsField(i).Name = bename Then Return HLElementsField(i)
            End If
        Next

        Return Nothing
    End Function

    Public Function FindSGSurfByCode(code As String) As clsSGSurface

        For i = 0 To NumSurfacesField - 1
            If SurfacesField(i).TBDCode = code Then Return SurfacesField(i)
        Next

        ' Reached only when no surface has a matching TBDCode; the Return after it is hit only if
        ' ErrorAndExit returns.
        ErrorAndExit("Data handling error: Didn't find surface.")
        Return Nothing

    End Function

    Public Sub AddExtraSurfaceLast(value As clsSGSurface)
        ReDim Preserve ExtraSurfacesField(NumExtraSurfacesField)
        ExtraSurfacesField(NumExtraSurfacesField) = value
        ExtraSurfacesField(NumExtraSurfacesField).ParentDwellingIndex = MasterID
        ExtraSurfacesField(NumExtraSurfacesField).SubIndex = NumExtraSurfacesField
        NumExtraSurfacesField += 1
    End Sub

    Public Sub ReOrderBridges()
        'Sorts bridges on type and then length
        'Standardises the order in which bridges are presented in the SGData.
        If BridgesField Is Nothing Then Return
        ' LINQ Order By is stable, so bridges with equal type and length keep their existing
        ' relative order and the result repeats for the same input; BridgeType compares as its
        ' number, so 201 sorts before 205, with length breaking ties.
        Dim SortedBridges = From bridge In BridgesField Order By bridge.BridgeType, bridge.Length
        BridgesField = SortedBridges.ToArray()
    End Sub

End Class
