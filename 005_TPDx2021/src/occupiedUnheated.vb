' Models a system for occupied but unheated zones that keeps one member object per assigned zone
' and exports to the TPD plant room with no plant components. The Zones setter and AddZone keep
' the member list in step with the zone list and point each zone back at this system. Export,
' cloning and serialisation then walk the members rather than the zones. Export picks one of two
' layouts from the global tpdxMisc.LCUKBR flag: one system zone per member, or a single zone
' copied through a component group. Members register no components of their own.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Collections.Generic
Imports Microsoft.VisualBasic

Public Class sysOccupiedUnheated
    Inherits HVACSystem


    Public Sub New(ByVal model As Model)
        MyBase.New(model)

    End Sub

    <OurCategory("LBL_System")> _
    <Browsable(False)> _
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysOccupiedAndUnheated
        End Get
    End Property

    <Browsable(False)> _
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return RM.GetString("LBL_OccupiedAndUnheated")
        End Get
    End Property

    <OurCategory("LBL_System")> _
    <Browsable(False)> _
    Public Overrides Property Zones() As Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of Zone))
            ' The base setter stores the collection, and the two loops below then match Members to
            ' it: first they drop members whose zone is no longer listed, then they create members
            ' for zones that have none.
            MyBase.Zones = value

            ' Runs backwards so that removing an item does not shift the indices still to be
            ' visited.
            For i As Integer = Members.Count - 1 To 0 Step -1
                Dim m As sysOccupiedUnheatedMember = CType(Members(i), sysOccupiedUnheatedMember)
                If Not Zones.Contains(m.Zone) Then
                    Members.Remove(m)
                End If
            Next

            ' Each zone is pointed at this system even when it already has a member. A member is
            ' created only when no existing member refers to this exact zone object (by reference,
            ' not GUID), so assigning the same list twice adds no duplicates.
            For i As Integer = Zones.Count - 1 To 0 Step -1
                Dim z As Zone = Zones.Item(i)
                z.System = Me
                Dim Exists As Boolean = False
                For si As Integer = 0 To Members.Count - 1
                    If Members(si).Zone Is z Then
                        Exists = True
                        Exit For
                    End If
                Next
                If Not Exists Then
                    Dim m As New sysOccupiedUnheatedMember(Me)
                    m.Zone = z
                    Members.Add(m)
                End If
            Next
        End Set
    End Property

    Public Overrides Sub AddZone(ByVal _zone As Zone)
        ' A zone already in the list is ignored entirely, so its System link and its member stay
        ' as they are.
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me


            Dim Exists As Boolean = False
            For si As Integer = 0 To Members.Count - 1
                If Members(si).Zone Is _zone Then
                    Exists = True
                    Exit For
                End If
            Next
            If Not Exists Then
                Dim m As New sysOccupiedUnheatedMember(Me)
                m.Zone = _zone
                Members.Add(m)

            End If
        End If
    End Sub


    ''' <summary>
    ''' The flag is read at export time, so the same model can produce either layout depending on
    ''' the global setting.
    ''' </summary>
    Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)
        If tpdxMisc.LCUKBR Then
            ExportUKBR(plant)
        Else
            ExportOther(plant)
        End If
    End Sub

    Public Sub ExportUKBR(ByVal plant As TPD.PlantRoom)
        Dim tpdSystem As TPD.System = plant.AddSystem
        tpdSystem.Name = TypeStr
        GUID = tpdSystem.GUID
        tpdSystem.Multiplicity = (Multiplicity)

        ' Zones are laid out in columns: each is placed 220 right of x, and y steps by 100 from
        ' 50; once y passes 2400 a new column starts at y 50 with x moved by 150. For example, the
        ' 24th member sits at (220, 2350) and y becomes 2450, so the 25th sits at (370, 50).
        Dim x As Integer = 0 'position of the  systems
        Dim y As Integer = 50


        For Each m As sysOccupiedUnheatedMember In Members
            Dim z As TPD.SystemZone = m.Zone.Export(tpdSystem, True, Nothing, Nothing)
            z.SetPosition(x + 220, y)
            y += 100
            If (y > 2400) Then
                y = 50
                x += 150
            End If
        Next

    End Sub


    Public Sub ExportOther(ByVal plant As TPD.PlantRoom)
        Dim tpdSystem As TPD.System = plant.AddSystem
        tpdSystem.Name = TypeStr
        GUID = tpdSystem.GUID
        tpdSystem.Multiplicity = Multiplicity

        'Create zone
        Dim z As TPD.SystemZone
        ' A single system zone is created and then copied through a component group, instead of
        ' one TPD zone per member.
        z = tpdSystem.AddSystemZone()
        z.SetPosition(220, 50)

        Dim comps(0) As TPD.SystemComponent
        comps(0) = z
        Dim zoneGroup As TPD.ComponentGroup = tpdSystem.AddGroup(comps, Nothing)
        ' The group multiplicity equals the member count, so with three members the loop exports
        ' into components 1, 2 and 3; with no members the multiplicity is zero and the loop does
        ' nothing.
        zoneGroup.SetMultiplicity(Members.Count)

        For Each m As sysOccupiedUnheatedMember In Members
            ' The +1 turns the zero-based IndexOf position into the 1-based component index used
            ' by GetComponent here.
            m.Zone.Export(zoneGroup.GetComponent((Members.IndexOf(m) * 1) + 1), False, Nothing, Nothing)
        Next

    End Sub

    Public Overrides Function Clone(ByVal model As Model, ByVal zones As Generic.Dictionary(Of String, Zone), ByVal grps As Generic.Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Generic.Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim s As New sysOccupiedUnheated(model)
        s.Description = Description
        s.Multiplicity = Multiplicity
        s.Name = Name
        s.GUID = GUID
        s.ExcludeFromExport = ExcludeFromExport
        'copy zones
        Dim zones2 As New Collection(Of Zone)
        ' Zones are looked up by GUID in the caller's map of already cloned zones; a zone missing
        ' from that map makes the Dictionary indexer throw KeyNotFoundException.
        For Each z As Zone In Me.Zones
            zones2.Add(zones(z.GUID))
        Next
        ' Assigning through the property runs the Zones setter, which creates fresh members for
        ' the cloned zones; the loop below depends on those members existing.
        s.Zones = zones2

        'copy additional options member zones
        For Each m As sysOccupiedUnheatedMember In s.Members 'new member
            ' The original member is looked up on this system by the new member's zone GUID. Its
            ' extract options are then copied into the new member through the group and
            ' design-condition maps, before the new member's component list is rebuilt.
            Dim om As sysOccupiedUnheatedMember = FindMemberByGUID(m.Zone.GUID) 'original member
            m.Zone.System = s
            om.CopyAdditionalExtractOptionsToArgObject(m, grps, dcs)
            m.InitComponents()
        Next
        If Me.RegsObject IsNot Nothing Then
            s.RegsObject = RegsObject.Clone(model)
        End If

        Return s

    End Function

    ''' <summary>
    ''' This system type carries no properties across, so Update just installs an empty store and
    ''' Apply discards it.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        PropertyTransferStore = New PropertyTransferStore
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        PropertyTransferStore = Nothing
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub
End Class

''' <summary>
''' Per-zone member of the occupied-unheated system; it holds only a zone reference and registers no
''' components.
''' </summary>
Public Class sysOccupiedUnheatedMember
    Inherits HVACSystemMember

    Private ZoneField As Zone = Nothing

    Public Sub New(ByVal parent As sysOccupiedUnheated)
        MyBase.New(parent)
        Init()
    End Sub

    ''' <summary>
    ''' Runs from the constructor, so Parent.Zones is read before the Zones setter or AddZone
    ''' assigns this member's zone; the UK categories are applied only when the parent has exactly
    ''' one zone at that moment.
    ''' </summary>
    Private Sub Init()

        InitComponents()
        If (tpdxMisc.LCUKBR AndAlso Parent.Zones.Count = 1) Then
            InitBRUKL()
        End If

    End Sub

    ''' <summary>
    ''' Sets every HVAC classification to its no heating, no cooling, no ventilation value.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx2021.HvacType.NoHeatingOrCooling
        HeatingConfigType.Type = hvacTypeHeating.NoHeatingAssociated
        CoolingConfigType.Type = hvacTypeCooling.NoCoolingAssociated
        HeatRecType.Type = hvacTypeHeatRec.NoHeatRecAssociated
        FanType.Type = hvacTypeFan.NoCentralMechVentAssociated
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
    End Sub

    Public Overrides Sub InitComponents()
        Components.Clear()
    End Sub


    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
    End Sub

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_Zone")> _
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal value As Zone)
            ZoneField = value
        End Set
    End Property

    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y
    End Sub


    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' The zone is stored as a reference into Project.Zones rather than inline, and on read it
        ' is resolved back through the SetZone callback.
        node.SerialiseIndex(Of Zone)("Zone", Project.Zones, ZoneField, AddressOf SetZone)

        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub


End Class
