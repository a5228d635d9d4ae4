' Holds one building variant's source files, zones, zone groups, building elements, lighting
' details and computed results, and writes them to XML through IXmlSerialise. Several getters move
' values that older file formats left on the owning Building into this set the first time they are
' read, then mark the project dirty so the moved values get saved. SourceSet.Serialise publishes
' itself through a shared field while it runs, so ZoneGroup.Serialise can write its zones as
' indexes into that set's Zones. IZones forwards list operations to a Zone collection supplied
' through SetParent.
Option Explicit On
Option Infer Off

Imports System.Collections.ObjectModel
Imports TPDx2021
Imports System.Runtime.InteropServices

<Microsoft.VisualBasic.ComClass()> Public Class SourceSet
    Implements IXmlSerialise

    ''' <summary>
    ''' Shared by every instance; it holds a set only while that set's Serialise call is running,
    ''' and is Nothing at other times.
    ''' </summary>
    Shared CurrentSavingSourceSetField As SourceSet = Nothing

    Public Property GUID As String = ""

    ''' <summary>
    ''' Default used when neither a saved value nor a legacy building value replaces it.
    ''' </summary>
    Private AirPermeabilityField As Double = 5
    Public Property AirPermeability() As Double
        Get
            ' -9999 marks "no legacy value". The first read moves an old file's value into every
            ' set of the building and resets the marker. MarkDirty makes sure the moved value gets saved.
            If Me.Building.DEPRECATED_AirPerm <> -9999 Then 'Workaround fix to allow backwards project compatibility with initial release file format
                ' The legacy value is copied into every source set of the building, not just this
                ' one, because the marker is cleared afterwards and later sets would otherwise
                ' never see it.
                For Each s As SourceSet In Me.Building.SourceSets
                    s.AirPermeabilityField = Me.Building.DEPRECATED_AirPerm
                Next
                AirPermeabilityField = Me.Building.DEPRECATED_AirPerm
                Me.Building.DEPRECATED_AirPerm = -9999 : Me.Building.Project.MarkDirty()
            End If
            Return AirPermeabilityField
        End Get
        Set(value As Double)
            AirPermeabilityField = value
        End Set
    End Property
    ''' <summary>
    ''' Returns a volume-weighted mean of zone air permeabilities for the design and notional cases,
    ''' and a fixed value for the reference case.
    ''' </summary>
    Public Function GetAirPermeability(buildingtype As BuildFileType) As Double
        Dim AveVal As Double = 0.0
        Select Case buildingtype
            Case BuildFileType.Design
                Dim ATotal As Double = 0.0, V As Double = 0.0
                For Each zone As Zone In Me.Zones
                    ' Weighting by volume: a zone of 5 with 100 m3 and one of 10 with 300 m3 give
                    ' (500 + 3000) / 400 = 8.75.
                    ATotal += zone.AirPermeability * zone.Volume : V += zone.Volume
                Next
                ' With no zones both sums stay zero, and Double division of 0 by 0 gives NaN
                ' rather than throwing.
                AveVal = ATotal / V

            Case BuildFileType.Notional
                Dim ATotal As Double = 0.0, V As Double = 0.0
                ' A notional building object is created on every call from the project's country,
                ' so the lookup tables follow that setting.
                Dim NotionalBuil As INotionalBuilding = NotionalFactory.CreateNotionalBuilding(Project.Country)

                For Each zone As Zone In Me.Zones
                    'Get the activity data from the Notional segmentation tables
                    Dim ZoneActivityData As HelperClasses.ActivityData = Project.ActivityLookupv2021(zone.ActivityID)
                    Dim ZonePerm As Double = 0.0
                    ' Zones whose activity has no entry in the lookup are left out of both the
                    ' numerator and the volume total.
                    If ZoneActivityData IsNot Nothing Then
                        ' The lookup takes the building's gross internal area, not the
                        ' GrossInternalArea of this source set.
                        ZonePerm = NotionalBuil.AirPerm.NotionalZoneAirPermLookup(ZoneActivityData.TopLitSideLit, ZoneActivityData.isMetalClad, Me.Building.Project.IsZoneHeatedOnly(zone), Me.Building.GrossInternalArea)
                        ATotal += ZonePerm * zone.Volume : V += zone.Volume
                    End If
                Next
                AveVal = ATotal / V

            Case BuildFileType.Reference
                ' Any BuildFileType value not matched above falls through with AveVal still 0.0.
                AveVal = 10.0 ' per EL125
        End Select
        Return AveVal
    End Function

    Public Property CIBSEBuildingSize() As CIBSEBuildingSizeType
        Get
            ' Unlike air permeability, the legacy marker here is 9999 and the value moves only
            ' into the set being read, after which other sets keep their own defaults.
            If Me.Building.DEPRECATED_CIBSEBuildSize <> 9999 Then 'Workaround fix to allow backwards project compatibility with initial release file format
                CIBSEBuildingSizeField = Me.Building.DEPRECATED_CIBSEBuildSize
                Me.Building.DEPRECATED_CIBSEBuildSize = 9999 : Me.Building.Project.MarkDirty()
            End If
            Return CIBSEBuildingSizeField
        End Get
        Set(value As CIBSEBuildingSizeType)
            CIBSEBuildingSizeField = value
        End Set
    End Property
    Public Property CIBSEBuildingType() As CIBSEBuildingUseType
        Get
            ' Same one-shot migration as CIBSEBuildingSize: the first set read takes the legacy
            ' value and clears the marker.
            If Me.Building.DEPRECATED_CIBSEBuildType <> 9999 Then 'Workaround fix to allow backwards project compatibility with initial release file format
                CIBSEBuildingTypeField = Me.Building.DEPRECATED_CIBSEBuildType
                Me.Building.DEPRECATED_CIBSEBuildType = 9999 : Me.Building.Project.MarkDirty()
            End If
            Return CIBSEBuildingTypeField
        End Get
        Set(value As CIBSEBuildingUseType)
            CIBSEBuildingTypeField = value
        End Set
    End Property

    Public Function GetCIBSEBuildingTypeStr() As String
        Return Functions.CIBSEBuildingUseTypeToString(Me.CIBSEBuildingType)
    End Function
    Public Function GetBuildingSizeStr() As String
        Return Functions.CIBSEBuildingSizeTypeToString(Me.CIBSEBuildingSize)
    End Function

    Public Sub Delete()
        ' Removes this set from its building's list and drops the SourceTBD reference; zones and
        ' other collections are left as they are.
        Building.SourceSets.Remove(Me)
        SourceTBD = Nothing
    End Sub

    ''' <summary>
    ''' Stores Building Type details used when selecting from lists in the UKBR 
    ''' </summary>
    Private CIBSEBuildingTypeField As CIBSEBuildingUseType = CIBSEBuildingUseType.OfficeType1
                                'Set to OfficeType1 as default as that is first in enumeration list

        ''' <summary>
        ''' Stores Building Size details used when selecting from lists in the UKBR 
        ''' </summary>
    Private CIBSEBuildingSizeField As CIBSEBuildingSizeType = CIBSEBuildingSizeType.OfficeType1_1Storey_250m2
                                'Set to OfficeType1_1Storey_250m2 as default as that is first in enumeration list

    ''' <summary>
    ''' Stores the number of output files to be generated 
    ''' </summary>
    Public Property NumberOutputGroups() As Integer

    Public Property Building() As Building
    Public Property TotalVolume() As Double
    Public Property RoofArea() As Double

    Public Property bRemove() As Boolean

    Public Property SourceTBD() As New FileDetails
    Public Property SourceT3D() As New FileDetails
    Public Property NotionalTBD As New FileDetails
    Public Property NotionalT3D As New FileDetails
    Public Property PCMSourceTBD() As New FileDetails

    Public Property BuildingElements() As New Collection(Of BuildingElement)
    Public Property Zones() As New Collection(Of Zone)
    Public Property ZoneGroups() As New Collection(Of ZoneGroup)

    Public Property LightingDetails() As New Collection(Of ZoneLightingDetails)

    Public Property ReExport() As Boolean

    Public Property HasExternalZones() As Boolean

    Public Property ShadowStepSize() As Integer
    Public ReadOnly Property ZoneByGUID(guid As String) As Zone
        Get
            Dim zone As Zone = Nothing
            Try
                ' The dictionary is rebuilt on every call, so each lookup costs a pass over all
                ' zones.
                Dim DictionaryFromCollection As Dictionary(Of String, Zone) = Me._Zones.ToDictionary(Function(z As Zone) z.GUID)
                DictionaryFromCollection.TryGetValue(guid, zone)
            Catch ex As Exception
            End Try
            Return zone
        End Get
    End Property
    Public ReadOnly Property BEByGUID(guid As String) As BuildingElement
        Get
            Dim BE As BuildingElement = Nothing
            Try
                ' Same behaviour as ZoneByGUID: duplicates or a missing GUID both yield Nothing.
                Dim DictionaryFromCollection As Dictionary(Of String, BuildingElement) = Me._BuildingElements.ToDictionary(Function(z As BuildingElement) z.GUID)
                DictionaryFromCollection.TryGetValue(guid, BE)
            Catch ex As Exception
            End Try
            Return BE
        End Get
    End Property
    ''' <summary>
    ''' Look up a zone group by name
    ''' </summary>
    Public ReadOnly Property ZoneGroupByName(name As String) As ZoneGroup
        Get
            Dim zonegp As ZoneGroup = Nothing
            Dim i As Long = 0
            ' Linear scan that returns the first group whose name matches, or Nothing when none
            ' does.
            For i = 0 To ZoneGroups.Count - 1
                Dim zg As ZoneGroup = ZoneGroups(CInt(i))
                If zg.Name = name Then
                    zonegp = zg
                    Exit For
                End If
            Next

            Return zonegp
        End Get
    End Property
    'Results data
    Public Property ActualAreaExt() As Double
    Public Property ActualWPerK() As Double
    Public Property ActualWPerM2K() As Double
    Public Property ActualAlpha() As Double

    Public Property NotionalAreaExt() As Double
    Public Property NotionalWPerK() As Double
    Public Property NotionalWPerM2K() As Double
    Public Property NotionalAlpha() As Double
    Public Property ReferenceAreaExt() As Double
    Public Property ReferenceWPerK() As Double
    Public Property ReferenceWPerM2K() As Double
    Public Property ReferenceAlpha() As Double
    Public ReadOnly Property GrossInternalArea As Single
        Get
            'Uses actual model Zone area by default
            Dim GIA As Single = 0.0
            For Each z As Zone In Zones
                'Only include internal occupied spaces
                If Not z.IsExternal AndAlso z.ActivityID >= 1000 AndAlso z.ActivityID <= 1320 Then GIA += z.Area
            Next
            Return GIA
        End Get
    End Property

    Public Shared ReadOnly Property CurrentSavingSourceSet() As SourceSet
        Get
            Return CurrentSavingSourceSetField
        End Get
    End Property

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        ' Published before any child is written, so ZoneGroup.Serialise can resolve its zones
        ' against this set.
        CurrentSavingSourceSetField = Me
        node.Serialise("GUID", _GUID)
        ' Backing fields are passed directly, so serialising does not run the legacy migration in
        ' the property getters.
        node.Serialise("AirPermeability", AirPermeabilityField)
        node.SerialiseEnum(Of CIBSEBuildingUseType)("CIBSEBuildingType", CIBSEBuildingTypeField)
        node.SerialiseEnum(Of CIBSEBuildingSizeType)("CIBSEBuildingSize", CIBSEBuildingSizeField)
        node.Serialise(Of FileDetails)("SourceTBD", _SourceTBD) 'Initial version 
        node.Serialise(Of FileDetails)("SourceT3D", _SourceT3D)
        node.Serialise(Of FileDetails)("NotionalTBD", _NotionalTBD)
        node.Serialise(Of FileDetails)("NotionalT3D", _NotionalT3D)
        node.Serialise(Of FileDetails)("PCMSourceTBD", _PCMSourceTBD)
        node.Serialise(Of BuildingElement)("BuildingElement", _BuildingElements)
        ' Zones are handled before zone groups, which refer to them by index into this collection.
        node.Serialise(Of Zone)("Zone", _Zones)
        node.Serialise(Of ZoneGroup)("ZoneGroup", _ZoneGroups)
        node.Serialise("ReExport", _ReExport)
        node.Serialise("HasExternalZones", _HasExternalZones) 'Initial version '
        node.Serialise("ShadowStepSize", _ShadowStepSize) 'version 120
        node.Serialise("bRemove", _bRemove) 'Removed control variable
        node.Serialise("TotalVolume", _TotalVolume)  'Removed control variable
        node.Serialise("RoofArea", _RoofArea)  'Removed control variable
        node.Serialise("NumberOutputGroups", _NumberOutputGroups)  'Removed control variable
        node.Serialise("ActualAreaExt", _ActualAreaExt)
        node.Serialise("ActualWPerK", _ActualWPerK)
        node.Serialise("ActualWPerM2K", _ActualWPerM2K)
        node.Serialise("ActualAlpha", _ActualAlpha)

        node.Serialise("NotionalAreaExt", _NotionalAreaExt)
        node.Serialise("NotionalWPerK", _NotionalWPerK)
        node.Serialise("NotionalWPerM2K", _NotionalWPerM2K)
        node.Serialise("NotionalAlpha", _NotionalAlpha)
        node.Serialise("ReferenceAreaExt", _ReferenceAreaExt)
        node.Serialise("ReferenceWPerK", _ReferenceWPerK)
        node.Serialise("ReferenceWPerM2K", _ReferenceWPerM2K)
        node.Serialise("ReferenceAlpha", _ReferenceAlpha)

        node.Serialise(Of ZoneLightingDetails)("LightingDetail", _LightingDetails)
        ' Cleared once serialising finishes, so CurrentSavingSourceSet is Nothing outside a save.
        CurrentSavingSourceSetField = Nothing
    End Sub

    
End Class

''' <summary>
''' Every member forwards to the collection given to SetParent, so SetParent must be called first or
''' each member meets a Nothing parent.
''' </summary>
Public Class IZones
    Inherits CollectionBase

    Private parentField As Collection(Of Zone)
    ''' <summary>
    ''' Hidden from COM clients, so only .NET code can attach the backing collection.
    ''' </summary>
    <ComVisible(False)>
    Public Sub SetParent(parent As Collection(Of Zone))
        Me.parentField = parent
    End Sub
    Public Sub Add(item As Zone)
        parentField.Add(item)
    End Sub

    Public Sub Clear()
        parentField.Clear()
    End Sub
    Public Function Contains(item As Zone) As Boolean
        Return parentField.Contains(item)
    End Function
    Public ReadOnly Property Count As Integer
        Get
            Return parentField.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the backing collection's enumerator typed as Object.
    ''' </summary>
    Public Function GetEnumerator() As Object
        Return parentField.GetEnumerator()
    End Function
    Public Function IndexOf(item As Zone) As Integer
        Return parentField.IndexOf(item)
    End Function
    Public Sub Insert(index As Integer, item As Zone)
        parentField.Insert(index, item)
    End Sub
    Public Sub Remove(item As Zone)
        parentField.Remove(item)
    End Sub
    Public Sub RemoveAt(index As Integer)
        parentField.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Looks up by position in the backing collection, as the comment below says, and throws when
    ''' the index is out of range.
    ''' </summary>
    Public ReadOnly Property Item(index As Integer) As Zone

        'Get the zone entry with the input POSITION (not ID) value 
        Get
            Return parentField(index)
        End Get
    End Property

    Default Public ReadOnly Property ItemByGUID(ByVal guid As String) As Zone

        'Get the zone entry with the input GUID value 
        Get
            ' Unlike SourceSet.ZoneByGUID, this throws when the GUID is missing or when two zones
            ' share a GUID, instead of returning Nothing.
            Return parentField.ToDictionary(Function(z As Zone) z.GUID)(guid)
        End Get

    End Property
End Class

<Microsoft.VisualBasic.ComClass()> Public Class ZoneGroup
    Implements IXmlSerialise
    Public Property Name() As String
    Public Property bRemove() As Boolean

    ''' <summary>
    ''' Stored and saved as a plain Integer with no check on its range.
    ''' </summary>
    Public Property ZoneGroupType() As Integer

    Public Property Zones() As New Collection(Of Zone)

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", _Name)
        node.Serialise("ZoneGroupType", _ZoneGroupType)
        node.Serialise("bRemove", _bRemove) 'Removed control variable
        ' Zones are written as indexes into the set being saved, so this only works while
        ' SourceSet.Serialise is running and every zone here belongs to that set's Zones.
        node.SerialiseIndex(Of Zone)("Zone", SourceSet.CurrentSavingSourceSet.Zones, _Zones)

    End Sub
End Class
