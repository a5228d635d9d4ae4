' Models a natural-ventilation system as a list of members, each pairing one zone with its own
' zone heating component. Setting Zones or calling AddZone keeps Members in step with the zones
' and points each zone back at this system. Export writes the members into a TPD plant room in one
' of two layouts chosen by LCUKBR(). It also records the TPD system's GUID, which RetreieveResults
' later checks before reading each member's radiator results.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports TPD

Public Class sysNatVent
    Inherits HVACSystem
    Public Sub New(ByVal ownerModel As Model)
        MyBase.New(ownerModel)
    End Sub
#Region "Overrides"

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysNatVent
        End Get
    End Property
    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return RM.GetString("LBL_NaturalVentilation")
        End Get
    End Property
    ''' <summary>
    ''' The collection of zones
    ''' </summary>
    ''' <returns></returns>
    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides Property Zones As Collection(Of Zone)
        Set(value As Collection(Of Zone))
            ' This reconciles rather than rebuilds. A member whose zone stays keeps its heating,
            ' while each added zone gets a member with the default heating from the
            ' sysNatVentMember constructor.
            MyBase.Zones = value

            'Remove all members that don't belong and add them to a list
            For i = Members.Count - 1 To 0 Step -1
                ' Walking backwards means removing member i never shifts a member that has not
                ' been checked yet.
                Dim mem As sysNatVentMember = Members(i)
                If Not Zones.Contains(mem.Zone) Then
                    Members.Remove(mem)
                End If
            Next

            'Create any members that don't already exist
            For i = Zones.Count - 1 To 0 Step -1
                Dim zoneItem As Zone = Zones(i)
                zoneItem.System = Me
                Dim zoneInMember As Boolean = False
                ' Zones are matched by reference, so a member counts only if it holds this same
                ' Zone object.
                For j = 0 To Members.Count - 1
                    If Members(j).Zone Is zoneItem Then
                        zoneInMember = True
                        Exit For
                    End If
                Next
                If Not zoneInMember Then
                    Dim mem = New sysNatVentMember(Me)
                    mem.Zone = zoneItem
                    Members.Add(mem)
                End If
            Next
        End Set
        Get

            Return ZonesField
        End Get
    End Property
    ''' <summary>
    ''' Does nothing for a zone that is already listed. Otherwise the new member copies the first
    ''' member's heating and its group, so zones added one at a time share those settings. When
    ''' there are no members yet, it keeps the default heating its constructor built.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Zones.Contains(_zone) = False Then
            Zones.Add(_zone)
            _zone.System = Me
            Dim zoneInMember As Boolean = False
            For j = 0 To Members.Count - 1
                If Members(j).Zone Is _zone Then
                    zoneInMember = True
                    Exit For
                End If
            Next
            If Not zoneInMember Then
                Dim newMember As New sysNatVentMember(Me)
                newMember.Zone = _zone
                If Members.Count > 0 Then
                    'Copy the heating from the first member
                    Dim first As sysNatVentMember = Members.First

                    ' Replacing ZoneHeating leaves Components holding the constructor's heating
                    ' object, which is why InitComponents is run again afterwards.
                    newMember.ZoneHeating = first.ZoneHeating.Clone(newMember, Nothing, Nothing)
                    newMember.Zone.System = Me
                    'Copy the correct demand design cond to the new zone
                    If (first.ZoneHeating.Group IsNot Nothing) Then
                        newMember.ZoneHeating.Group = first.ZoneHeating.Group
                    End If

                    'Just need to init the components
                    newMember.InitComponents()
                End If
                Members.Add(newMember)
            End If
        End If
    End Sub
    Public Overrides Sub Export(plant As TPD.PlantRoom)
        If LCUKBR() Then
            ExportUKBR(plant)
        Else
            ExportOther(plant)
        End If
    End Sub
    ''' <summary>
    ''' Exports each member's zone as its own system zone, stacked at x 220 with y 50, 150, 250 and
    ''' so on. The energy centre's null design condition is removed from each radiator's duty. The
    ''' flag bit with value 4 is cleared while the other bits are kept.
    ''' </summary>
    Public Sub ExportUKBR(plant As TPD.PlantRoom)
        Dim sys As TPD.System = plant.AddSystem
        sys.Name = TypeStr & " - " & Name
        GUID = sys.GUID
        sys.Multiplicity = Multiplicity
        Dim tpdZone As TPD.SystemZone

        Dim bottom As Integer = 50


        For Each mem As sysNatVentMember In Members
            tpdZone = mem.Zone.Export(sys, True)
            mem.ZoneHeating.Export(tpdZone, True)

            CType(mem.ZoneHeating.TPDObject, TPD.Radiator).Duty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)

            tpdZone.Flags = tpdZone.Flags And (Not 4)

            CObj(tpdZone).SetPosition(220, bottom)
            bottom += 100

        Next


    End Sub


    ''' <summary>
    ''' Exports one system zone wrapped in a group whose multiplicity is the member count. Each
    ''' member fills the group component at its list position plus one, so three members give
    ''' multiplicity 3 and use components 1, 2 and 3.
    ''' </summary>
    Public Sub ExportOther(plant As TPD.PlantRoom)
        Dim sys As TPD.System = plant.AddSystem
        sys.Name = TypeStr & " - " & Name
        GUID = sys.GUID
        sys.Multiplicity = Multiplicity

        Dim tpdZone As TPD.SystemZone = sys.AddSystemZone
        CObj(tpdZone).SetPosition(220, 50)

        Dim grp As ComponentGroup = sys.AddGroup(New TPD.SystemComponent() {tpdZone}, Nothing)
        grp.SetMultiplicity(Members.Count)

        For Each mem As sysNatVentMember In Members
            Dim sysZone = mem.Zone.Export(grp.GetComponent(Members.IndexOf(mem) * 1 + 1), False)
            Dim tpdHeater As TPD.Radiator = mem.ZoneHeating.Export(sysZone, True)
            tpdHeater.Duty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
            tpdZone.Flags = tpdZone.Flags And (Not 4)
        Next
    End Sub

    Public Overrides Sub ApplyOccupancySchedule(sched As PlantSchedule)
        'No Occupancy Schedule
    End Sub


    ''' <summary>
    ''' Keeps the same GUID. Zones are looked up in zoneMap by GUID, so an unmapped zone throws
    ''' KeyNotFoundException. Assigning ret.Zones creates default members. Each then gets a clone of
    ''' the heating from the original member found by its zone's GUID, made with dcs and grps, plus
    ''' that member's additional extract options.
    ''' </summary>
    Public Overrides Function Clone(targetModel As Model, zoneMap As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim ret As New sysNatVent(targetModel)
        ret.Description = Description
        ret.Multiplicity = Multiplicity
        ret.Name = Name
        ret.GUID = GUID
        ret.ExcludeFromExport = ExcludeFromExport
        Dim newZones As New Collection(Of Zone)
        For Each zoneItem In Zones
            newZones.Add(zoneMap(zoneItem.GUID))
        Next
        ret.Zones = newZones

        For Each mem As sysNatVentMember In ret.Members
            Dim oldMem As sysNatVentMember = FindMemberByGUID(mem.Zone.GUID)

            mem.ZoneHeating = CType(oldMem.ZoneHeating.Clone(mem, dcs, grps), compZoneHeating)
            mem.Zone.System = ret 'Make sure we set the zones parent to the new system

            'Cloning the zone copies the the extract off the DEFAULT fan system
            'Copy the actual values
            oldMem.CopyAdditionalExtractOptionsToArgObject(mem, grps, dcs)
            mem.InitComponents()
        Next
        If RegsObject IsNot Nothing Then ret.RegsObject = RegsObject.Clone(targetModel)

        Return ret

    End Function

    Public Overrides Sub UpdatePropertyTransferStore()
        If PropertyTransferStore Is Nothing Then PropertyTransferStore = New PropertyTransferStore
    End Sub
    Public Overrides Sub ApplyPropertyTransferStore()
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        'This call will initialise the components based on the isLoading property of node. So it needs to be last.
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub
    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        ' GUID was taken from the TPD system at export, so results from any other TPD system are
        ' rejected.
        If tpdSystem.GUID <> GUID Then Throw New Exception("Retreiving Results for the incorrect air side system!")
        For Each mem As sysNatVentMember In Members
            mem.RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(mem.ZoneHeating.GUID))
        Next
    End Sub


#End Region

End Class
