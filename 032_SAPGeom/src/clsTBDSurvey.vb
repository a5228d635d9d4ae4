''' <summary>
''' Records describing dwellings, storeys, zones, surfaces and windows, plus a zone-group record.
''' Dwellings and storeys track their zones by GUID in a 1-based Visual Basic Collection. AddZone
''' stores the zone's GUID and sets the zone's back-reference; RemoveZone deletes the first matching
''' GUID and then clears that reference. A storey derives its Level from the global myZoneData by
''' averaging the LowestZ of the zones whose GUIDs it holds, so CalculateLevel has to run after
''' zones are added and myZoneData is filled. Surfaces refer to windows by integer index, and zones
''' expose Surfaces and Windows collections.
''' </summary>
Public Class clsSurveyDwelling
    ' For writing Search Survey XML files only
    Private NameField As String
    Private DescriptionField As String
    ''' <summary>
    ''' AddZone does not fill this collection, because it records only the GUID; RemoveZone still
    ''' removes a zone from here by reference if it is present.
    ''' </summary>
    Private ZonesField As New Collection
    Public Property Name() As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property
    ''' <summary>
    ''' Zone GUIDs in insertion order; Add is called without a key, so the same GUID can appear
    ''' twice.
    ''' </summary>
    Private GUIDsField As New Collection
    Public Property Description() As String
        Get
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property
    ''' <summary>
    ''' Only the reference is read-only: callers can add to and remove from the returned collection.
    ''' </summary>
    Public ReadOnly Property Zones As Collection
        Get
            Return ZonesField
        End Get
    End Property
    Public ReadOnly Property GUIDs() As Collection
        Get
            Return GUIDsField
        End Get
    End Property
    ''' <summary>
    ''' Removes the first GUID equal to zone.GUID, then the first entry that is the same zone
    ''' object, and then clears zone.Dwelling.
    ''' </summary>
    Public Sub RemoveZone(ByVal zone As clsTBDZone)
        ' Collection.Item raises an error once Counter passes Count, and that error ends each
        ' scan. If the GUID is absent, the first loop runs off the end and control jumps to oops,
        ' so Zones is not searched and zone.Dwelling stays set.
        On Error GoTo oops
        Dim Counter = 1
        While GUIDsField.Item(Counter) IsNot Nothing
            If GUIDsField.Item(Counter) = zone.GUID Then
                GUIDsField.Remove(Counter)
                Exit While
            End If
            Counter += 1
        End While
        ' Item(1) on an empty collection would raise an error and skip clearing zone.Dwelling, so
        ' the scan runs only when there are entries. If Zones has entries but not this zone, the
        ' scan still runs off the end into oops.
        If ZonesField.Count > 0 Then
            Counter = 1
            While ZonesField.Item(Counter) IsNot Nothing
                If ZonesField.Item(Counter) Is zone Then
                    ZonesField.Remove(Counter)
                    Exit While
                End If
                Counter += 1
            End While
        End If
        zone.Dwelling = Nothing
        Return
oops:
        DBGVITAL("Houston, we have a problem")
    End Sub
    ''' <summary>
    ''' Only the GUID is stored; the zone object itself is not added to Zones.
    ''' </summary>
    Public Sub AddZone(ByVal zone As clsTBDZone)
        ' *Sigh* Now some things are not referenced by zone name, but by zone GUID
        GUIDsField.Add(zone.GUID)
        zone.Dwelling = Me
    End Sub
    Private ColdAreaField As Boolean
    ''' <summary>
    ''' Stored and returned only; no logic in this class reads it.
    ''' </summary>
    Public Property ColdArea() As Boolean
        Get
            Return ColdAreaField
        End Get
        Set(value As Boolean)
            ColdAreaField = value
        End Set
    End Property
End Class
''' <summary>
''' A storey with a name, a level and the GUIDs of its zones, plus a temporary vertical index.
''' </summary>
Public Class clsSurveyStorey
    Private NameField As String
    Private LevelField As Single
    Private GUIDsField As New Collection
    ''' <summary>
    ''' -1 means no vertical index has been recorded.
    ''' </summary>
    Private VerticalIndexField As Integer = -1
    ' Vertical index: For safekeeping temporarily when renumbering storey names
    Public Property VerticalIndex As Integer
        Get
            Return VerticalIndexField
        End Get
        Set(value As Integer)
            VerticalIndexField = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property
    Public Property Level() As Single
        Get
            Return LevelField
        End Get
        Set(value As Single)
            LevelField = value
        End Set
    End Property
    Public ReadOnly Property GUIDs() As Collection
        Get
            Return GUIDsField
        End Get
    End Property
    ''' <summary>
    ''' Same scan as the dwelling's RemoveZone but over GUIDs only; if the GUID is missing, the loop
    ''' runs past Count into oops and zone.Storey is left unchanged.
    ''' </summary>
    Public Sub RemoveZone(ByVal zone As clsTBDZone)
        On Error GoTo oops
        Dim Counter = 1
        While GUIDsField.Item(Counter) IsNot Nothing
            If GUIDsField.Item(Counter) = zone.GUID Then
                GUIDsField.Remove(Counter)
                Exit While
            End If
            Counter += 1
        End While
        zone.Storey = Nothing
        Return
oops:
        DBGVITAL("Houston, we have a problem")
    End Sub
    ''' <summary>
    ''' Adding the same zone twice stores its GUID twice, which counts that zone twice in
    ''' CalculateLevel.
    ''' </summary>
    Public Sub AddZone(ByVal zone As clsTBDZone)
        GUIDsField.Add(zone.GUID)
        zone.Storey = Me
    End Sub
    ''' <summary>
    ''' Average of LowestZ over the listed zones, each found by GUID in the global myZoneData.
    ''' Example: GUIDs for zones with LowestZ 0.0 and 0.3 give a Level of 0.15.
    ''' </summary>
    Public Sub CalculateLevel()
        Dim LevelTotal As Single = 0
        Dim LevelCount = 0
        For Each zoneGUID As String In GUIDs
            Dim myZone As clsTBDZone = Nothing
            ' Linear search that takes the first zone with a matching GUID; a GUID with no match
            ' leaves myZone as Nothing, and reading LowestZ then throws.
            For Each testzone As clsTBDZone In myZoneData
                If testzone.GUID = zoneGUID Then
                    myZone = testzone
                    Exit For
                End If
            Next
            LevelTotal += myZone.LowestZ
            LevelCount += 1
        Next
        ' With no GUIDs this is 0 divided by 0 in Single arithmetic, which gives NaN.
        LevelField = LevelTotal / LevelCount
    End Sub
End Class
''' <summary>
''' A surface record holding names, a boundary-element reference, geometry, the parent zone name,
''' zone surface GUIDs, angles, the OBoundaryCondition fields, secondary construction data and
''' window indices.
''' </summary>
Public Class clsSurveySurface
    ' For writing Search Survey XML files only
    Private NameField As String
    Private DescriptionField As String
    Private BENameField As String
    ' If surface is a Boundary Element
    Private BEGuidField As String
    Private VertexHolderField As New clsSGVertexHolder
    Private ParentZoneNameField As String
    Private ZoneSurfaceGUID1Field As String = ""
    Private ZoneSurfaceGUID2Field As String = ""
    ''' <summary>
    ''' Sized only by the WindowIndex setter; myNumWindows is kept in step there but can also be set
    ''' directly through NumWindows.
    ''' </summary>
    Private myWindowIndex() As Integer
    Private myNumWindows As Integer
    Private InclinationField As Single
    Private OrientationField As Single
    Private OBoundCondObjNameField As String
    Private OBoundaryConditionField As String
    Private LinkZoneGUIDField As String = ""
    Private SecondaryConsNameField As String = ""
    Private SecondaryBENameField As String = ""
    Private SecondaryBEFractionField As Single = 0

    Public Property SecondaryConsName As String
        Get
            Return SecondaryConsNameField
        End Get
        Set(value As String)
            SecondaryConsNameField = value
        End Set
    End Property
    Public Property SecondaryBEName As String
        Get
            Return SecondaryBENameField
        End Get
        Set(value As String)
            SecondaryBENameField = value
        End Set
    End Property
    Public Property SecondaryBEFraction As Single
        Get
            Return SecondaryBEFractionField
        End Get
        Set(value As Single)
            SecondaryBEFractionField = value
        End Set
    End Property


    Public Property LinkZoneGUID As String
        Get
            Return LinkZoneGUIDField
        End Get
        Set(value As String)
            LinkZoneGUIDField = value
        End Set
    End Property
    Public Property Inclination() As Single
        Get
            Return InclinationField
        End Get
        Set(value As Single)
            InclinationField = value
        End Set
    End Property
    Public Property OBoundaryCondition() As String
        Get
            Return OBoundaryConditionField
        End Get
        Set(value As String)
            OBoundaryConditionField = value
        End Set
    End Property
    Public Property OBoundCondObjName() As String
        Get
            Return OBoundCondObjNameField
        End Get
        Set(value As String)
            OBoundCondObjNameField = value
        End Set
    End Property
    Public Property Orientation() As Single
        Get
            Return OrientationField
        End Get
        Set(value As Single)
            OrientationField = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property
    Public Property BEName() As String
        Get
            Return BENameField
        End Get
        Set(value As String)
            BENameField = value
        End Set
    End Property
    Public Property BEGuid() As String
        Get
            Return BEGuidField
        End Get
        Set(value As String)
            BEGuidField = value
        End Set
    End Property
    Public Property VH() As clsSGVertexHolder
        Get
            Return VertexHolderField
        End Get
        Set(value As clsSGVertexHolder)
            VertexHolderField = value
        End Set
    End Property
    Public Property ParentZoneName() As String
        Get
            Return ParentZoneNameField
        End Get
        Set(value As String)
            ParentZoneNameField = value
        End Set
    End Property
    Public Property ZoneSurfaceGUID1 As String
        Get
            Return ZoneSurfaceGUID1Field
        End Get
        Set(value As String)
            ZoneSurfaceGUID1Field = value
        End Set
    End Property
    Public Property ZoneSurfaceGUID2 As String
        Get
            Return ZoneSurfaceGUID2Field
        End Get
        Set(value As String)
            ZoneSurfaceGUID2Field = value
        End Set
    End Property
    Default Public Property WindowIndex(Index As Integer) As Integer
        Get
            ' Throws when nothing has been set or Index is past the upper bound.
            Return myWindowIndex(Index)
        End Get
        Set(value As Integer)
            ' Resizes the array to end at Index, dropping later entries, and sets the count to
            ' Index + 1, so indices have to be assigned in ascending order. Setting 0, 1 and 2
            ' gives 3; setting 0 again then leaves 1.
            ReDim Preserve myWindowIndex(Index)
            myWindowIndex(Index) = value
            myNumWindows = Index + 1
        End Set
    End Property
    Public Property NumWindows As Integer
        Get
            Return myNumWindows
        End Get
        Set(value As Integer)
            myNumWindows = value
        End Set
    End Property
End Class
''' <summary>
''' A window record with separate pane and frame geometry and areas; each starts with its own empty
''' vertex holder, and the construction names start as "N/A".
''' </summary>
Public Class clsSurveyWindow
    ' For writing Search Survey XML files only
    Private NameField As String
    Private HostSurfaceNameField As String
    Private PaneVHField As New clsSGVertexHolder
    Private FrameVHField As New clsSGVertexHolder
    Private PaneAreaField As Single
    Private FrameAreaField As Single
    Private BENameField As String
    ' If window is a Boundary Element
    Private BEGuidField As String
    Private PaneConstructionNameField As String = "N/A"
    Private FrameConstructionNameField As String = "N/A"
    Public Property Name() As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property
    Public Property HostSurfaceName() As String
        Get
            Return HostSurfaceNameField
        End Get
        Set(value As String)
            HostSurfaceNameField = value
        End Set
    End Property
    Public Property PaneVH() As clsSGVertexHolder
        Get
            Return PaneVHField
        End Get
        Set(value As clsSGVertexHolder)
            PaneVHField = value
        End Set
    End Property
    Public Property FrameVH() As clsSGVertexHolder
        Get
            Return FrameVHField
        End Get
        Set(value As clsSGVertexHolder)
            FrameVHField = value
        End Set
    End Property
    Public Property PaneArea() As Single
        Get
            Return PaneAreaField
        End Get
        Set(value As Single)
            PaneAreaField = value
        End Set
    End Property
    Public Property FrameArea() As Single
        Get
            Return FrameAreaField
        End Get
        Set(value As Single)
            FrameAreaField = value
        End Set
    End Property
    Public Property BEName() As String
        Get
            Return BENameField
        End Get
        Set(value As String)
            BENameField = value
        End Set
    End Property
    Public Property BEGUID() As String
        Get
            Return BEGuidField
        End Get
        Set(value As String)
            BEGuidField = value
        End Set
    End Property
    Public Property PaneConstructionName As String
        Get
            Return PaneConstructionNameField
        End Get
        Set(value As String)
            PaneConstructionNameField = value
        End Set
    End Property
    Public Property FrameConstructionName As String
        Get
            Return FrameConstructionNameField
        End Get
        Set(value As String)
            FrameConstructionNameField = value
        End Set
    End Property
End Class
''' <summary>
''' A zone record with a name, GUID, parent dwelling name, volume, floor area and living-area flag,
''' and with Surfaces and Windows collections created along with each instance.
''' </summary>
Public Class clsSurveyZone
    ' For writing Search Survey XML files only
    Private NameField As String
    Private DescriptionField As String
    Private ParentDwellingNameField As String
    ''' <summary>
    ''' The Surfaces property returns this same collection, so callers fill it directly.
    ''' </summary>
    Private SurfacesField As New Collection
    Private GUIDField As String
    Private WindowsField As New Collection
    Private VolumeField As Single
    Private FloorAreaField As Single
    Private LivingAreaField As Boolean
    Public Property LivingArea As Boolean
        Get
            Return LivingAreaField
        End Get
        Set(value As Boolean)
            LivingAreaField = value
        End Set
    End Property
    Public Property Volume() As Single
        Get
            Return VolumeField
        End Get
        Set(value As Single)
            VolumeField = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property
    Public Property ParentDwellingName() As String
        Get
            Return ParentDwellingNameField
        End Get
        Set(value As String)
            ParentDwellingNameField = value
        End Set
    End Property
    Public ReadOnly Property Surfaces As Collection
        Get
            Return SurfacesField
        End Get
    End Property
    Public Property GUID() As String
        Get
            Return GUIDField
        End Get
        Set(value As String)
            GUIDField = value
        End Set
    End Property
    Public ReadOnly Property Windows As Collection
        Get
            Return WindowsField
        End Get
    End Property
    Public Property FloorArea() As Single
        Get
            Return FloorAreaField
        End Get
        Set(value As Single)
            FloorAreaField = value
        End Set
    End Property
End Class
''' <summary>
''' Stores a name, a ZGType integer and an isDwelling flag that starts False; it has no behaviour
''' beyond holding them.
''' </summary>
Public Class clsTBDZG
    Private NameField As String
    Private ZGTypeField As Integer
    Private isDwellingField As Boolean = False
    Public Property Name As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property
    Public Property ZGType As Integer
        Get
            Return ZGTypeField
        End Get
        Set(value As Integer)
            ZGTypeField = value
        End Set
    End Property
    Public Property isDwelling As Boolean
        Get
            Return isDwellingField
        End Get
        Set(value As Boolean)
            isDwellingField = value
        End Set
    End Property
End Class
