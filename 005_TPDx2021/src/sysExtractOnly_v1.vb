' Models an extract-only air system in which a sysExtractOnly_v1 keeps one sysExtractOnlyMember_v1
' per zone, and each member holds an extract fan and a zone heating component. The Zones setter
' and AddZone keep the members in step with the zones, and new members copy the first existing
' member's components. Export builds the TPD plant-room system in one of two layouts, chosen by
' LCUKBR(): one zone–fan–junction chain per member, or a single chain grouped once per member.
' Export records the TPD system GUID, which RetreieveResults later checks before pulling radiator
' results into each member by component GUID.
Imports TPD

Public Class sysExtractOnly_v1
    Inherits HVACSystem

    Public Sub New(model As Model)
        MyBase.New(model)
    End Sub

    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysExtractOnly
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return RM.GetString("LBL_ExtractOnly")
        End Get
    End Property

    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides Property Zones As ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As ObjectModel.Collection(Of Zone))
            ' The base setter stores the collection first, so the loops below read the new zones
            ' through the getter.
            MyBase.Zones = value

            'remove all members no longer in zone list
            For i = Members.Count - 1 To 0 Step -1
                Dim mbr = CType(Members(i), sysExtractOnlyMember)
                If Zones.Contains(mbr.Zone) = False Then
                    Me.Members.Remove(mbr)
                End If
            Next

            'create missing members
            For i = Zones.Count - 1 To 0 Step -1
                Dim z = Zones(i)
                z.System = Me

                Dim found As Boolean = False
                For j = 0 To Members.Count - 1
                    If Members.Item(j).Zone Is z Then
                        found = True
                        Exit For
                    End If
                Next

                If found = False Then
                    Dim mbr As New sysExtractOnlyMember_v1(Me)
                    mbr.Zone = z
                    ' When members already exist, the new member takes clones of the first
                    ' member's components, so a new zone inherits its settings. With no members,
                    ' it keeps the defaults set in Init.
                    If Members.Count > 0 Then
                        Dim m = CType(Members.First, sysExtractOnlyMember_v1)
                        mbr.ZoneHeating = CType(m.ZoneHeating.Clone(mbr, Nothing, Nothing), compZoneHeating)
                        mbr.ExtractFan = CType(m.ExtractFan.Clone(mbr, Nothing, Nothing), compFan)
                        ' Clone was called with Nothing for its maps, so the group is then set to
                        ' the source's own group object, and the members share it.
                        If m.ZoneHeating.Group IsNot Nothing Then mbr.ZoneHeating.Group = m.ZoneHeating.Group
                        If m.ExtractFan.ElecGroup IsNot Nothing Then mbr.ExtractFan.ElecGroup = m.ExtractFan.ElecGroup
                        ' Rebuilds Components to hold the cloned fan and heating objects; without
                        ' this it would still hold the objects created in Init.
                        mbr.InitComponents()

                        mbr.Zone.System = Me
                    End If
                    Members.Add(mbr)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Does nothing if the zone is already in the list. Otherwise it repeats the member-creation
    ''' logic of the Zones setter for one zone.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Zones.Contains(_zone) = False Then
            Zones.Add(_zone)
            _zone.System = Me

            Dim found As Boolean = False
            For i = 0 To Members.Count - 1
                If Members.Item(i).Zone Is _zone Then
                    found = True
                    Exit For
                End If
            Next

            If found = False Then
                Dim mbr As New sysExtractOnlyMember_v1(Me)
                mbr.Zone = _zone
                If Members.Count > 0 Then
                    Dim m = CType(Members.First, sysExtractOnlyMember_v1)
                    mbr.Description = mbr.Description
                    mbr.ExtractFan = CType(m.ExtractFan.Clone(mbr, Nothing, Nothing), compFan)
                    mbr.ZoneHeating = CType(m.ZoneHeating.Clone(mbr, Nothing, Nothing), compZoneHeating)
                    If m.ExtractFan.ElecGroup IsNot Nothing Then mbr.ExtractFan.ElecGroup = m.ExtractFan.ElecGroup
                    If m.ZoneHeating.Group IsNot Nothing Then mbr.ZoneHeating.Group = m.ZoneHeating.Group
                    mbr.InitComponents()
                End If
                Members.Add(mbr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' LCUKBR() decides which of the two export layouts below is used.
    ''' </summary>
    Public Overrides Sub Export(plant As TPD.PlantRoom)
        If LCUKBR() = True Then
            ExportUKBR(plant)
        Else
            ExportOther(plant)
        End If
    End Sub

    ''' <summary>
    ''' Gives each member its own zone–fan–junction chain. The chains are stacked 100 units apart in
    ''' columns 300 wide: members 1 to 24 get y from 50 to 2350. After the 24th, y becomes 2450,
    ''' which is over 2400, so the 25th member starts a new column at x=300, y=50.
    ''' </summary>
    Sub ExportUKBR(plant As TPD.PlantRoom)
        Dim sys = plant.AddSystem()
        ' Stores the TPD system GUID so that RetreieveResults can check it is reading the system
        ' this object created.
        GUID = sys.GUID

        sys.Name = Me.TypeStr & " - " & Name
        sys.Multiplicity = Multiplicity

        Dim x = 0, y = 50
        For Each mbr In Members
            Dim m = CType(mbr, sysExtractOnlyMember)
            m.ExtractFan.Name = FmtStr("FMT_NameExtractFan", m.Zone.Name)

            Dim j1 = sys.AddJunction()
            Dim f = CType(m.ExtractFan.Export(sys, True), TPD.Fan)
            Dim ez = m.Zone.Export(sys, True, Nothing, Nothing)

            ' Clears the bit with value 4 in the exported zone's Flags and leaves every other bit
            ' unchanged.
            ez.Flags = ez.Flags And Not(2 ^ 2)

            ez.SetPosition(x + 220, y)
            f.SetPosition(x + 300, y + 10)
            j1.SetPosition(x + 380, y + 10)

            sys.AddDuct(ez, 1, f, 1)
            sys.AddDuct(f, 1, j1, 1)

            m.ZoneHeating.Export(ez, True)
            ' Takes the energy centre's null design condition off the radiator duty exported for
            ' this zone.
            CType(m.ZoneHeating.TPDObject, TPD.Radiator).Duty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)

            y += 100
            If y > 2400 Then
                y = 50
                x = x + 300
            End If
        Next

        ' A single schedule is generated only after every chain exists, and then it is set on
        ' every member's fan.
        Dim sched = sys.GenerateSchedule(-1)
        For Each mbr In Members
            CType(mbr, sysExtractOnlyMember).ExtractFan.TPDObject.SetSchedule(sched)
        Next
    End Sub

    ''' <summary>
    ''' Exports one template chain and wraps it in a group whose multiplicity equals the member
    ''' count. Each member's fan and zone are then exported into that group's components by index:
    ''' member 0 uses components 2 and 3, and member 1 uses 5 and 6.
    ''' </summary>
    Sub ExportOther(plant As TPD.PlantRoom)
        Dim sys = plant.AddSystem()
        GUID = sys.GUID

        sys.Name = Me.TypeStr & " - " & Name
        sys.Multiplicity = Multiplicity
        sys.Description = Description

        Dim j = sys.AddJunction()
        Dim fan = sys.AddFan()
        Dim ez = sys.AddSystemZone()
        ez.SetPosition(220, 50)
        fan.SetPosition(300, 60)
        j.SetPosition(380, 60)
        sys.AddDuct(ez, 1, fan, 1)
        sys.AddDuct(fan, 1, j, 1)

        ' One yearly schedule, absolute and for heat loads, is created per export and shared by
        ' every member's fan.
        Dim sched = plant.GetEnergyCentre.AddSchedule(TPD.tpdScheduleType.stYearly)
        sched.Name = RM.GetString("LBL_ExtractOnlyOccupancy")
        sched.FunctionType = tpdScheduleFunctionType.ssAbsolute
        sched.FunctionLoads = TPD.tpdScheduleLoadFlags.slHeat

        Dim grp = sys.AddGroup(New TPD.SystemComponent() {j, fan, ez}, Nothing)
        grp.SetMultiplicity(Members.Count)

        For Each mbr In Members
            Dim memb = CType(mbr, sysExtractOnlyMember)
            memb.ExtractFan.Name = FmtStr("FMT_NameExtractFan", memb.Zone.Name)
            ' Members.IndexOf is a linear search, so the position of each member is recomputed for
            ' every member in the loop.
            Dim f = CType(memb.ExtractFan.Export(grp.GetComponent(Members.IndexOf(mbr) * 3 + 2), False), TPD.Fan)
            Dim z = memb.Zone.Export(grp.GetComponent(Members.IndexOf(mbr) * 3 + 3), False, memb.ExtractFan, Nothing)
            CType(memb.ZoneHeating.Export(z, True), TPD.Radiator).Duty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)

            z.Flags = z.Flags And Not(2 ^ 2)

            f.SetSchedule(sched)
            f.DesignFlowType = TPD.tpdFlowRateType.frSFP
        Next
    End Sub

    ''' <summary>
    ''' Does nothing for this system; the fans get their schedules during Export instead.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As PlantSchedule)

    End Sub

    ''' <summary>
    ''' Copies the scalar settings, then maps each zone to its counterpart through the zones
    ''' dictionary by GUID; a GUID missing from the dictionary throws KeyNotFoundException. Setting
    ''' s.Zones creates the members. Each member's components are then replaced by clones of the
    ''' source member's, found through the zone GUID, using the dcs and grps maps.
    ''' </summary>
    Public Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim s = New sysExtractOnly_v1(model)

        s.Description = Description
        s.Multiplicity = Multiplicity
        s.Name = Name
        s.GUID = Me.GUID
        s.ExcludeFromExport = ExcludeFromExport
        s.RemoteExtractFan = RemoteExtractFan

        Dim z As New ObjectModel.Collection(Of Zone)
        For Each item In Me.Zones
            z.Add(zones(item.GUID))
        Next
        s.Zones = z

        For Each m In s.Members
            Dim extractonlyMember = CType(m, sysExtractOnlyMember)

            Dim member = CType(Me.FindMemberByGUID(extractonlyMember.Zone.GUID), sysExtractOnlyMember)

            extractonlyMember.ZoneHeating = CType(member.ZoneHeating.Clone(extractonlyMember, dcs, grps), compZoneHeating)
            extractonlyMember.ExtractFan = CType(member.ExtractFan.Clone(extractonlyMember, dcs, grps), compFan)
            extractonlyMember.InitComponents()

            'Clone Additional Extract Options
            member.CopyAdditionalExtractOptionsToArgObject(extractonlyMember, grps, dcs)

            ' Repoints the cloned zone at the new system after its components have been copied.
            extractonlyMember.Zone.System = s
        Next

        ' RegsObject is cloned only if one exists; otherwise the clone keeps its own value.
        If RegsObject IsNot Nothing Then
            s.RegsObject = RegsObject.Clone(model)
        End If

        Return s
    End Function

    ''' <summary>
    ''' The flag is stored once on the system, and every member reads and writes it through its own
    ''' RemoteExtractFan.
    ''' </summary>
    <OurCategory("LBL_System")>
    <ComponentModel.DisplayName("Part L: Extract Fan is Remote")>
    Public Property RemoteExtractFan As Boolean
        Get
            Return RemoteFanField
        End Get
        Set(value As Boolean)
            RemoteFanField = value
        End Set
    End Property

    Public Overrides Sub UpdatePropertyTransferStore()
        'Ensures that the properties transfer store is existing
        If PropertyTransferStore Is Nothing Then
            PropertyTransferStore = New PropertyTransferStore()
        End If

        ' Reads only Members(0). An empty member list throws here and lands in the Catch, which
        ' falls back to the base behaviour.
        Try
            'Capture Properties of sysExtractOnly
            'ExtractFan - assumes only one member
            With CType(Me.Members(0), sysExtractOnlyMember)
                PropertyTransferStore.ExtractFanSet = True
                PropertyTransferStore.ExtractFanSFP = .ExtractFan.SFP
                PropertyTransferStore.ExtractFanHeatGain = .ExtractFan.HeatGainFactor
            End With

            If LCUKBR() Then
                PropertyTransferStore.AmendForUKBR()

            End If
        Catch
            DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' When ExtractFanSet is true, writes the same SFP and heat-gain factor to every member's fan.
    ''' Any exception falls back to the base implementation.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            With PropertyTransferStore
                'Extract Fan properties
                If .ExtractFanSet = True Then
                    For Each mbr In Members
                        Dim memb = CType(mbr, sysExtractOnlyMember)
                        memb.ExtractFan.SFP = .ExtractFanSFP
                        memb.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                    Next
                End If
            End With

        Catch ex As Exception
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Reads or writes RemoteFan after the base data. On read, InitComponents runs once all the
    ''' data is loaded.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("RemoteFan", RemoteFanField)

        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)

        ' The GUID check relies on the GUID that Export stored. Results from any other TPD system
        ' are rejected with an exception.
        If tpdSystem.GUID <> GUID Then Throw New Exception("Retreiving Results for the incorrect air side system!")

        For Each mbr In Me.Members
            With CType(mbr, sysExtractOnlyMember)
                ' Each member finds its radiator in the TPD system by the GUID of its own
                ' ZoneHeating component.
                .RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(.ZoneHeating.GUID))
            End With
        Next
    End Sub

    Private RemoteFanField As Boolean = False

End Class

''' <summary>
''' Holds the per-zone part of the system: one extract fan and one zone-heating component tied to a
''' single zone.
''' </summary>
Public Class sysExtractOnlyMember_v1
    Inherits HVACSystemMember

    Public Sub New(parent As sysExtractOnly_v1)
        MyBase.New(parent)
        Init()
    End Sub

    ''' <summary>
    ''' The defaults are an air-changes-per-hour fan with SFP 0.3. Under LCUKBR(), extra option 4 is
    ''' switched on. InitBRUKL runs only when the parent has exactly one zone at this moment.
    ''' AddZone adds the zone before creating the member, so this is true for the first zone it
    ''' adds. The Zones setter stores the whole collection first, so there it is true only for a
    ''' one-zone collection.
    ''' </summary>
    Private Sub Init()
        FanField = New compFan(Me, True, True, True)
        ZoneHeatingField = New compZoneHeating(Me)

        FanField.Name = RM.GetString("LBL_ExtractFan")
        ZoneHeatingField.Name = RM.GetString("LBL_ZoneHeating")
        FanField.FanType = tpdxEnums.FanType.AirChangesPerHour
        FanField.SFP = 0.3
        InitComponents()

        If LCUKBR() Then
            FanField.SetExtraOption(4, True)

            If Parent.Zones.Count = 1 Then
                Me.InitBRUKL()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets a fixed set of type selections for this member: radiator central heating, no central
    ''' mechanical ventilation and no heat recovery.
    ''' </summary>
    Public Overrides Sub InitBRUKL()

        Me.HVACType.Type = TPDx2021.HvacType.CentralHeatingUsingWaterRadiators
        Me.PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem
        Me.DemandControlType.Type = TPDx2021.DemandControlType.None
        Me.CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        Me.DHWConfigType.Type = hvacTypeDHW.DFng
        Me.HeatingConfigType.Type = hvacTypeHeating.BNBNG
        Me.HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        Me.FanType.Type = hvacTypeFan.NoCentralMechVentAssociated
        Me.ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NBlsevssa
        Me.ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        Me.HeatRecType.Type = hvacTypeHeatRec.NoHeatRecAssociated
    End Sub

    ''' <summary>
    ''' Components always ends up holding exactly the fan, then the heating, before the base logic
    ''' runs. Call it again whenever either field is replaced.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()

        Components.Add(FanField)
        Components.Add(ZoneHeatingField)

        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Does nothing for this member type.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)

    End Sub

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ZoneHeating")>
    Public Property ZoneHeating As compZoneHeating
        Get
            Return ZoneHeatingField
        End Get
        Set(value As compZoneHeating)
            ZoneHeatingField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan As compFan
        Get
            Return FanField
        End Get
        Set(value As compFan)
            FanField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the parent. The cast throws InvalidCastException if the parent is
    ''' not a sysExtractOnly_v1.
    ''' </summary>
    <OurCategory("LBL_System")>
    <ComponentModel.DisplayName("Part L: Extract Fan is Remote")>
    Public Property RemoteExtractFan As Boolean
        Get
            Return CType(Parent, sysExtractOnly_v1).RemoteExtractFan
        End Get
        Set(value As Boolean)
            CType(Parent, sysExtractOnly_v1).RemoteExtractFan = value
        End Set
    End Property

    ''' <summary>
    ''' Used as the callback through which SerialiseIndex restores the zone on read.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    ''' <summary>
    ''' The fan and heating are serialised with Me as a constructor argument. The zone is stored as
    ''' an index into Project.Zones. On read, InitComponents makes Components refer to the newly
    ''' read objects.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Fan", FanField, New Object() {Me})
        node.Serialise("ZoneHeating", ZoneHeatingField, New Object() {Me})
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)

        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

    ''' <summary>
    ''' Components other than a Radiator are ignored. The component's TPDObject is replaced with the
    ''' radiator that carries results before MonthlyHeating is computed from it.
    ''' </summary>
    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
        If TypeOf tpdComp Is TPD.Radiator Then
            'Assign the radiator to our component, now it has results
            With CType(tpdComp, TPD.Radiator)
                ZoneHeating.TPDObject = tpdComp
                MonthlyHeating = ZoneHeating.getHeatingDemandFromRad()
            End With
        End If
    End Sub

    Private FanField As compFan = Nothing
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private ZoneField As Zone = Nothing

End Class
