' Models an extract-only ventilation system in which every assigned zone has a
' sysExtractOnlyMember carrying its own extract fan and zone heating, and exports that layout to a
' TPD plant room. The Zones setter and AddZone keep a member for each zone. Clone relies on the
' setter: it assigns zones first so that members exist, then overwrites their components with
' clones of the source's. The property transfer store carries the fan SFP and heat gain factor,
' which are read from the first member and written to all members. Export picks one of two layouts
' depending on the launch client.
Imports System.ComponentModel
Imports System.Text

Public Class sysExtractOnly
    Inherits HVACSystem

    <OurCategory("LBL_System")> _
    <System.ComponentModel.Browsable(False)> _
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysExtractOnly
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_ExtractOnly")
        End Get
    End Property

    ''' <summary>
    ''' Every zone of this system must have its GUID as a key in zones, or Dictionary.Item throws.
    ''' dcs and grps are passed unchanged to each component Clone.
    ''' </summary>
    Public Overrides Function Clone( _
       ByVal zones As Dictionary(Of String, Zone), _
       ByVal grps As Dictionary(Of BaseGroup, BaseGroup), _
       ByVal dcs As Dictionary(Of DesignCondition, DesignCondition) _
       ) As HVACSystem


        Dim NewSystem As New sysExtractOnly

        NewSystem.Description = Me.Description
        NewSystem.Multiplicity = Me.Multiplicity
        NewSystem.Name = Me.Name
        NewSystem.GUID = Me.GUID
        NewSystem.ExcludeFromExport = Me.ExcludeFromExport
        NewSystem.RemoteExtractFan = Me.RemoteExtractFan

        Dim newZones As New Collections.ObjectModel.Collection(Of Zone)
        For Each zn As Zone In Me.Zones
            newZones.Add(zones.Item(zn.GUID))
        Next

        ' The overridden setter creates a member for each zone on the copy, and the loop below
        ' needs those members.
        NewSystem.Zones = newZones

        For Each mem As sysExtractOnlyMember In NewSystem.Members

            ' Each new member takes clones, owned by NewSystem, of the components of the member
            ' that FindMemberByGUID returns for the zone's GUID. These replace whatever the setter
            ' gave it.
            Dim sourceMem As sysExtractOnlyMember = CType(FindMemberByGUID(mem.Zone.GUID), sysExtractOnlyMember)

            mem.ZoneHeating = CType(sourceMem.ZoneHeating.Clone(NewSystem, Nothing, dcs, grps), compZoneHeating)
            mem.ExtractFan = CType(sourceMem.ExtractFan.Clone(NewSystem, Nothing, dcs, grps), compFan)

            ' The property setters do not rebuild Components, so InitComponents must follow.
            mem.InitComponents()
            mem.Zone.System = NewSystem
        Next

        If RegsObject IsNot Nothing Then
            NewSystem.RegsObject = Me.RegsObject.Clone
        End If

        Return NewSystem

    End Function

    ''' <summary>
    ''' Held once here; every member's RemoteExtractFan reads and writes this value.
    ''' </summary>
    <OurCategory("LBL_System")> _
    <DisplayName("Part L: Extract Fan is Remote")>
    Public Property RemoteExtractFan As Boolean
        Get
            Return RemoteFanField
        End Get
        Set(ByVal value As Boolean)
            RemoteFanField = value
        End Set
    End Property

    Private RemoteFanField As Boolean = False
    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Reads only the first member's fan. With no members, Members(0) throws, and like any other
    ''' exception this falls back to the base implementation.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()

        Try

            Dim member As sysExtractOnlyMember = CType(Members(0), sysExtractOnlyMember)

            Me.PropertyTransferStore.ExtractFanSet = True
            Me.PropertyTransferStore.ExtractFanSFP = member.ExtractFan.SFP
            Me.PropertyTransferStore.ExtractFanHeatGain = member.ExtractFan.HeatGainFactor

            If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                Me.PropertyTransferStore.AmendForUKBR()
            End If

        Catch ex As Exception
            MyBase.UpdatePropertyTransferStore()
        End Try

    End Sub

    ''' <summary>
    ''' Writes to every member's fan only when ExtractFanSet is True; the base implementation runs
    ''' only after an exception.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()

        Try

            Dim store As PropertyTransferStore = PropertyTransferStore

            If store.ExtractFanSet = True Then

                For Each member As sysExtractOnlyMember In Members
                    member.ExtractFan.SFP = store.ExtractFanSFP
                    member.ExtractFan.HeatGainFactor = store.ExtractFanHeatGain
                Next
            End If

        Catch ex As Exception

            MyBase.ApplyPropertyTransferStore()

        End Try

    End Sub

    <OurCategory("LBL_System")> _
  <System.ComponentModel.Browsable(False)> _
  Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            Return MyBase.ZonesField
        End Get
        Set(ByVal value As System.Collections.ObjectModel.Collection(Of Zone))

            MyBase.Zones = value

            ' Counting down keeps the indices not yet visited valid while members are removed.
            For n = Members.Count - 1 To 0 Step -1
                Dim mem As sysExtractOnlyMember = CType(Members(n), sysExtractOnlyMember)
                If Not Me.Zones.Contains(mem.Zone) Then
                    Members.Remove(mem)
                End If
            Next

            ' Zones are walked from the end, so new members are appended in reverse order and the
            ' first one created becomes the template. Example: with no members and zones A, B, C,
            ' C gets constructor defaults, then B and A copy C's fan and heating.
            For n = Zones.Count - 1 To 0 Step -1

                Dim zone As Zone = Zones(n)
                zone.System = Me
                Dim found As Boolean = False
                For i = 0 To Members.Count - 1
                    If Members(i).Zone Is zone Then
                        found = True
                        Exit For
                    End If
                Next

                ' Add a member for this zone.
                If Not found Then

                    Dim mem As New sysExtractOnlyMember(Me)
                    mem.Zone = zone

                    If Members.Count > 0 Then
                        Dim existingSystem As sysExtractOnlyMember = CType(Members.First, sysExtractOnlyMember)

                        mem.ZoneHeating = CType(existingSystem.ZoneHeating.Clone(Me, Nothing, Nothing, Nothing), compZoneHeating)
                        mem.ExtractFan = CType(existingSystem.ExtractFan.Clone(Me, Nothing, Nothing, Nothing), compFan)

                        ' Groups are reassigned by reference, so the new member joins the
                        ' template's groups.
                        If existingSystem.ZoneHeating.Group IsNot Nothing Then
                            mem.ZoneHeating.Group = existingSystem.ZoneHeating.Group
                        End If

                        If existingSystem.ExtractFan.ElecGroup IsNot Nothing Then
                            mem.ExtractFan.ElecGroup = existingSystem.ExtractFan.ElecGroup
                        End If

                        mem.InitComponents()
                        mem.Zone.System = Me
                    End If

                    Members.Add(mem)

                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Unlike the Zones setter, the new member keeps its constructor defaults rather than copying
    ''' an existing member.
    ''' </summary>
    Public Overrides Sub AddZone(ByVal _zone As Zone)

        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me

            Dim found As Boolean = False
            For i = 0 To Members.Count - 1
                If Members(i).Zone Is _zone Then
                    found = True
                    Exit For
                End If
            Next

            ' Add a member for this zone.
            If Not found Then

                Dim mem As New sysExtractOnlyMember(Me)
                mem.Zone = _zone
                Members.Add(mem)

            End If

        End If

    End Sub

    Public Overrides Sub Export(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)

        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            ExportUKBR(doc, plant)
        Else
            ExportOther(doc, plant)
        End If

    End Sub

    ''' <summary>
    ''' Builds a separate zone, fan and junction chain for each member inside one TPD system; the
    ''' TPD system's GUID replaces Me.GUID.
    ''' </summary>
    Public Sub ExportUKBR(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)

        Dim system As TPD.System = plant.AddSystem

        Me.GUID = system.GUID
        system.Name = Me.TypeStr & " - " & Me.Name
        system.Multiplicity = Me.Multiplicity

        ' The first coordinate starts at 220, 300 and 380 for zone, fan and junction. The second
        ' starts at 50, plus 10 for fan and junction, and steps by 100 per member.
        Dim YPos As Integer = 0

        Dim zx As Integer = 50

        For Each mem As sysExtractOnlyMember In Me.Members

            mem.ExtractFan.Name = String.Format(rm.GetString("FMT_NameExtractFan"), mem.Zone.Name)
            Dim j As TPD.Junction = system.AddJunction

            Dim f As TPD.Fan = CType(mem.ExtractFan.Export(system, True), TPD.Fan)
            Dim s As TPD.SystemZone = mem.Zone.Export(system, True)

            ' Clears only the bit worth 4 in the zone flags.
            s.Flags = (s.Flags And Not 4)

            s.SetPosition(YPos + 220, zx)
            f.SetPosition(YPos + 300, zx + 10)
            j.SetPosition(YPos + 380, zx + 10)

            system.AddDuct(s, 1, f, 1)
            system.AddDuct(f, 1, j, 1)

            mem.ZoneHeating.Export(s, True)

            zx += 100

            ' After member k, zx is 50 + 100k, which first exceeds 2400 at k = 24. So 24 chains
            ' fit per row, and the 25th starts again at 50 with the first coordinate 300 further
            ' on.
            If zx > 2400 Then
                zx = 50
                YPos += 300
            End If

            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                If mem.ExtractFan.FanType = tpdxEnums.FanType.Sized Then
                    f.DesignFlowType = TPD.tpdFlowRateType.tpdTypeSpecced
                End If
            End If

        Next

        Dim sched As TPD.PlantSchedule = Nothing


        ' One schedule serves all fans. Under UKBR Studio the system generates it; other clients
        ' add a named occupancy schedule to the energy centre.
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then


            sched = system.GenerateSchedule(-1)

        Else

            Dim ec As TPD.EnergyCentre = plant.GetEnergyCentre
            sched = ec.AddSchedule(TPD.tpdScheduleType.tpdSchedOccupancy)
            sched.Name = rm.GetString("LBL_ExtractOnlyOccupancy")

            sched.FunctionType = TPD.tpdScheduleFunctionType.tpdFunctionOccupancy
            sched.FunctionLoads = 1024

        End If

        For Each mem As sysExtractOnlyMember In Me.Members

            mem.ExtractFan.TPDObject.SetSchedule(sched)

        Next

    End Sub

    ''' <summary>
    ''' Builds a single junction, fan and zone chain and groups it with multiplicity equal to the
    ''' member count. Each member's fan and zone are then exported into its copy within the group.
    ''' </summary>
    Public Sub ExportOther(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)

        Dim system As TPD.System = plant.AddSystem

        Me.GUID = system.GUID
        system.Name = Me.TypeStr & " - " & Me.Name
        system.Multiplicity = Me.Multiplicity

        Dim j As TPD.Junction = system.AddJunction

        Dim f As TPD.Fan = system.AddFan

        Dim s As TPD.SystemZone = system.AddSystemZone

        s.SetPosition(220, 50)
        f.SetPosition(300, 60)
        j.SetPosition(380, 60)

        system.AddDuct(s, 1, f, 1)
        system.AddDuct(f, 1, j, 1)

        Dim ec As TPD.EnergyCentre = plant.GetEnergyCentre
        Dim sched As TPD.PlantSchedule = ec.AddSchedule(TPD.tpdScheduleType.tpdSchedOccupancy)
        sched.Name = rm.GetString("LBL_ExtractOnlyOccupancy")
        sched.FunctionType = TPD.tpdScheduleFunctionType.tpdFunctionOccupancy
        sched.FunctionLoads = 1024

        Dim group(2) As TPD.SystemComponent
        group(0) = j
        group(1) = f
        group(2) = s

        Dim grp As TPD.ComponentGroup = system.AddGroup(group, Nothing)

        grp.SetMultiplicity(Me.Members.Count)

        For Each mem As sysExtractOnlyMember In Me.Members

            mem.ExtractFan.Name = String.Format(rm.GetString("FMT_NameExtractFan"), mem.Zone.Name)
            ' Assumes each copy holds three components in array order, counted from 1. Member
            ' index i uses 3i + 2 for the fan and 3i + 3 for the zone, so index 1 gives 5 and 6.
            Dim f1 As TPD.Fan = CType(mem.ExtractFan.Export(grp.GetComponent(Me.Members.IndexOf(mem) * 3 + 2), False), TPD.Fan)
            Dim s1 As TPD.SystemZone = mem.Zone.Export(grp.GetComponent(Me.Members.IndexOf(mem) * 3 + 3), False)

            mem.ZoneHeating.Export(s1, True)

            s1.Flags = (s1.Flags And Not 4)

            f1.SetSchedule(sched)

            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                If mem.ExtractFan.FanType = tpdxEnums.FanType.Sized Then
                    f1.DesignFlowType = TPD.tpdFlowRateType.tpdTypeSpecced
                End If
            End If

        Next

    End Sub

    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        ' No need to apply schedule because this object has no schedule

    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("RemoteFan", RemoteFanField)

        ' On read the flag is loaded first, then InitComponents runs.
        If node.Type = XmlWrapper.WRType.Read Then
            Me.InitComponents()
        End If

    End Sub

End Class
