''' <summary>
''' Base class for the two heating and ventilation systems 9 and 10 (multiple zone)
''' </summary>
''' <remarks></remarks>
Public Class npoHeatingVentilationMulti
    Inherits HVACSystem

    ''' <summary>
    ''' Shared fuel group for System 9. It stays Nothing unless the two-argument constructor,
    ''' SetHeatFuel (from Clone or serialisation) or loading sets it. SetupMember hands it to every
    ''' member's coils and zone heating, and ClearSystem may remove it from the plant room.
    ''' </summary>
    Private heatFuelField As FuelGroup = Nothing
    ''' <summary>
    ''' Electric counterpart of heatFuelField, filled when the system is not System 9. SetupMember
    ''' hands it to members only for System 10.
    ''' </summary>
    Private heatElecField As ElecGroup = Nothing
    Private ExchangerField As compExchanger = Nothing
    Private SupplyFanField As compFan = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing
    Private OptimiserField As compOptimiser = Nothing

    ''' <summary>
    ''' Builds the five components but leaves both heat groups Nothing. Clone creates copies through
    ''' this constructor by reflection and then assigns the groups itself, so cloning never creates
    ''' new circuits.
    ''' </summary>
    Sub New(model As Model)
        MyBase.New(model)
        Me.PreHeatCoilField = New compPreHeat(Me)
        Me.ExchangerField = New compExchanger(Me, True)
        Me.SupplyFanField = New compFan(Me, False, True, False)
        Me.OptimiserField = New compOptimiser(Me)
        Me.HeatingCoilField = New compHeatCoil(Me)
        ' needs to be set after instantiation of OptimiserField
        OptimiserField.HighLimitShutoff = -1000
        ' Must run after all five fields exist, because it adds them to Components and names them.
        Me.InitComponents()
    End Sub

    ''' <summary>
    ''' Same component setup as the single-argument constructor, plus a shared heating group fetched
    ''' or created according to CreateNewCircuits.
    ''' </summary>
    Sub New(model As Model, CreateNewCircuits As Boolean)
        MyBase.New(model)
        Me.PreHeatCoilField = New compPreHeat(Me)
        Me.ExchangerField = New compExchanger(Me, True)
        Me.SupplyFanField = New compFan(Me, False, True, False)
        Me.OptimiserField = New compOptimiser(Me)
        Me.HeatingCoilField = New compHeatCoil(Me)
        ' needs to be set after instantiation of OptimiserField
        OptimiserField.HighLimitShutoff = -1000
        Me.InitComponents()

        ' Type is overridden by the System 9 and System 10 subclasses to return a constant, so it
        ' already gives the right answer while the base constructor runs. Any type other than
        ' System 9 takes the electric branch.
        If Me.Type = tpdxEnums.SystemType.sysBaseline9Multi Then
            heatFuelField = tpdxMisc.GetNPOSharedFuelGroup(Me, CreateNewCircuits)
        Else
            heatElecField = tpdxMisc.GetNPOSharedElectricGroup(Me, CreateNewCircuits)
        End If
    End Sub

    ''' <summary>
    ''' Empties Components and refills it from the current fields in a fixed order. It is rerun by
    ''' the constructors, by Clone after components are replaced, and by Serialise on read, so the
    ''' list always points at the live field objects.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Me.Components.Clear()

        Me.Components.Add(Me.PreHeatCoilField)
        Me.Components.Add(Me.ExchangerField)
        Me.Components.Add(Me.SupplyFanField)
        Me.Components.Add(Me.OptimiserField)
        Me.Components.Add(Me.HeatingCoilField)

        PreHeatCoilField.Name = tpdxGlobals.RM.GetString("LBL_PreHeatCoil")
        ExchangerField.Name = tpdxGlobals.RM.GetString("LBL_Exchanger")
        SupplyFanField.Name = tpdxGlobals.RM.GetString("LBL_SupplyFan")
        OptimiserField.Name = tpdxGlobals.RM.GetString("LBL_MixingBox")
        HeatingCoilField.Name = tpdxGlobals.RM.GetString("LBL_HeatingCoil")

        ' Applied on every call, so each rerun resets the supply fan to Sized.
        SupplyFanField.FanType = tpdxEnums.FanType.Sized

        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Passes the initialisation type to the exchanger, fan, optimiser and heating coil, then to
    ''' the base class.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        Exchanger.InitSpecial(type)
        SupplyFan.InitSpecial(type)
        Optimiser.InitSpecial(type)
        HeatingCoil.InitSpecial(type)

        MyBase.InitSpecial(type)
    End Sub

    ''' <summary>
    ''' Nothing unless this is System 9 and the group was set by the two-argument constructor, Clone
    ''' or loading.
    ''' </summary>
    Public ReadOnly Property HeatFuel As FuelGroup
        Get
            Return heatFuelField
        End Get
    End Property

    Public ReadOnly Property HeatElec As ElecGroup
        Get
            Return heatElecField
        End Get
    End Property

    Public Property Exchanger As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(value As compExchanger)
            ExchangerField = value
        End Set
    End Property

    Public Property SupplyFan As compFan
        Get
            Return SupplyFanField
        End Get
        Set(value As compFan)
            SupplyFanField = value
        End Set
    End Property

    Public Property HeatingCoil As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property
    Public Property PreHeatCoil As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property
    Public Property Optimiser As compOptimiser
        Get
            ' Every read through this property checks that HighLimitShutoff still holds the
            ' constructor's -1000. That includes the read of the source in Clone; the setter does
            ' not check.
            tpdxGlobals.TasAssert(Me.OptimiserField.HighLimitShutoff = -1000)
            Return OptimiserField
        End Get
        Set(value As compOptimiser)
            OptimiserField = value
        End Set
    End Property
    Public Overrides ReadOnly Property IsAshrae As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Collection of Zones
    ''' </summary>
    ''' <value>Collection of zones</value>
    ''' <returns>Zones collection</returns>
    ''' <remarks>This one add/deletes members that are child objects when added/deleted to the system</remarks>
    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            Return Me.ZonesField
        End Get
        Set(ByVal value As System.Collections.ObjectModel.Collection(Of Zone))
            ' After storing the new collection, the setter reconciles Members with it: members
            ' whose zone is gone are dropped, zones without a member get one, then every member is
            ' set up again.
            MyBase.Zones = value
            Dim m As npoHeatingVentilationMultiMember

            ' Walks backwards so that removing a member does not shift the indexes still to be
            ' visited.
            For gg = Me.Members.Count - 1 To 0 Step -1
                m = CType(Me.Members(gg), npoHeatingVentilationMultiMember)
                ' Remove any orphan members
                If Not Me.Zones.Contains(m.Zone) Then
                    Me.Members.Remove(m)
                End If
            Next

            ' Also walks backwards, so missing members are appended in reverse zone order. With
            ' zones A, B and C and no members, Members becomes C, B, A, which is the order Export
            ' uses to place dampers and zones in the group.
            For gg = Me.Zones.Count - 1 To 0 Step -1
                Dim z As Zone = Me.Zones(gg)
                ' Every zone in the collection is pointed back at this system, whether or not it
                ' already had a member.
                z.System = Me
                Dim bFound As Boolean = False
                For n = 0 To Me.Members.Count - 1
                    If Me.Members(n).Zone Is z Then
                        ' found, don't do anything.
                        bFound = True
                        Exit For
                    End If
                Next

                If Not bFound Then
                    Dim nm As New npoHeatingVentilationMultiMember(Me)
                    nm.Zone = z
                    Me.Members.Add(nm)
                End If
            Next

            ' Existing members are set up again too, so their group links and fixed settings are
            ' reapplied each time Zones is assigned.
            For Each mem As npoHeatingVentilationMultiMember In Me.Members ' should do the setup for everything
                SetupMember(mem)
            Next

        End Set
    End Property

    Public Overrides Sub AddZone(_zone As Zone)

        ' Adding a zone that is already present does nothing, so duplicates never enter Zones or
        ' Members.
        If Me.Zones.Contains(_zone) Then
            Return
        End If

        Me.Zones.Add(_zone)
        _zone.System = Me

        Dim bFound As Boolean = False
        For n = 0 To Me.Members.Count - 1
            If Me.Members(n).Zone Is _zone Then
                ' found, don't do anything.
                bFound = True
                Exit For
            End If
        Next

        ' The first member acts as a template: the new member copies its description and a clone
        ' of its damper owned by the new member. When there are no members yet, the new member
        ' keeps its own defaults.
        If Not bFound Then
            Dim nm As New npoHeatingVentilationMultiMember(Me)
            'template is first zone
            nm.Zone = _zone
            If Me.Members.Count > 0 Then
                With CType(Me.Members.First, npoHeatingVentilationMultiMember)
                    nm.Description = .Description

                    nm.Damper = CType(.Damper.Clone(nm, Nothing, Nothing), compDamper)
                    nm.InitComponents()

                    ' add zone in
                    nm.Zone.System = Me
                End With
            End If

            Me.Members.Add(nm)
            ' Links the new member to the shared heating group and applies the fixed exchanger,
            ' fan and mixing box settings.
            SetupMember(nm)
        End If
    End Sub


    ''' <summary>
    ''' Points a member's heating coil, zone heating and pre-heat coil at this system's shared
    ''' group, choosing fuel for System 9 and electric for System 10. Any other type gets no group
    ''' but still receives the remaining settings.
    ''' </summary>
    Private Sub SetupMember(ByVal _mem As npoHeatingVentilationMultiMember)
        If Me.Type = tpdxEnums.SystemType.sysBaseline9Multi Then
            _mem.HeatingCoil.FuelGroup = Me.heatFuelField
            _mem.ZoneHeating.Group = Me.heatFuelField
            _mem.PreHeatCoil.FuelGroup = Me.heatFuelField
        ElseIf Me.Type = tpdxEnums.SystemType.sysBaseline10Multi Then
            _mem.HeatingCoil.ElecGroup = Me.heatElecField
            _mem.ZoneHeating.Group = Me.heatElecField
            _mem.PreHeatCoil.ElecGroup = Me.heatElecField
        End If
        _mem.HeatingCoil.SizeFraction = 1.25
        _mem.ZoneHeating.SizeFraction = 1.25

        _mem.Exchanger.SensibleEfficiency = 0.5
        _mem.Exchanger.LatentEfficiency = 0.5
        _mem.Exchanger.EnthLatentExchange = True
        ' The same 105 figure is reused in Export for the supply fan's SizingDeltaT and the
        ' heating coil's maximum off-coil temperature.
        _mem.Exchanger.Setpoint = tpdxMisc.Temperature_CfromF(105)
        _mem.Exchanger.HeatingOnly = True

        _mem.SupplyFan.SFP = 0.635664
        _mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox
    End Sub

    Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)
        ' These fan and optimiser values are set before the components are exported further down.
        Me.Optimiser.MaxFreshAir = Me.SupplyFan.FlowRate

        ' Despite its name, minST keeps the largest zone LowerLimit, starting from -50. With
        ' limits 18 and 21 it ends at 21, so the delta is Temperature_CfromF(105) minus 21. With
        ' no zones it stays at -50.
        Dim minST As Double = -50.0#
        For Each z As Zone In Me.Zones
            If z.LowerLimit > minST Then
                minST = z.LowerLimit
            End If
        Next
        Me.SupplyFan.SizingDeltaT = tpdxMisc.Temperature_CfromF(105) - minST

        Dim sys As TPD.System
        Dim junc0, junc1 As TPD.Junction
        Dim nposys As TPD.Optimiser
        Dim junc2 As TPD.Junction
        Dim hc1 As TPD.HeatingCoil
        Dim hx As TPD.Exchanger
        Dim fan As TPD.Fan
        Dim damper As TPD.Damper
        Dim systemzone As TPD.SystemZone
        Dim PreHC As TPD.HeatingCoil
        Dim cont, cont2, cont3 As TPD.Controller
        Dim duct1 As TPD.Duct
        Dim sens1, sens2 As TPD.SensorArc

        sys = plant.AddSystem
        ' Each export replaces this system's GUID with that of the newly added plant system.
        Me.GUID = sys.GUID
        sys.Multiplicity = Me.Multiplicity
        sys.Description = Me.Description
        If Me.Type = tpdxEnums.SystemType.sysBaseline9Multi Then
            ' Records the ASHRAE system number (9 or 10) in the energy centre's data store under a
            ' key built from the new system's GUID. Other types record nothing.
            CType(CType(CType(sys.GetPlantRoom, TPD.IPlantRoom).GetEnergyCentre, TPD.IEnergyCentre).DataStore, TPD.IAdditionalDataStore).SetInt("AshraeSystemType" & sys.GUID, 9)
        ElseIf Me.Type = tpdxEnums.SystemType.sysBaseline10Multi Then
            CType(CType(CType(sys.GetPlantRoom, TPD.IPlantRoom).GetEnergyCentre, TPD.IEnergyCentre).DataStore, TPD.IAdditionalDataStore).SetInt("AshraeSystemType" & sys.GUID, 10)
        End If

        sys.Name = Me.TypeStr & " - " & Me.Name

        ' Supply path, built by the ducts below: junc0, optional pre-heat coil, exchanger side 1,
        ' optimiser, heating coil, fan, damper, system zone.
        junc0 = sys.AddJunction
        junc1 = sys.AddJunction
        nposys = CType(Me.Optimiser.Export(sys, True), TPD.Optimiser)
        junc2 = sys.AddJunction
        hc1 = CType(Me.HeatingCoil.Export(sys, True), TPD.HeatingCoil)
        hx = CType(Me.Exchanger.Export(sys, True), TPD.Exchanger)
        fan = CType(Me.SupplyFan.Export(sys, True), TPD.Fan)
        damper = sys.AddDamper
        systemzone = sys.AddSystemZone
        ' Stays Nothing when the pre-heat coil is disabled.
        PreHC = Nothing

        hc1.MaximumOffcoil.Value = tpdxMisc.Temperature_CfromF(105)

        cont = sys.AddController
        cont2 = sys.AddController


        ' Positions only lay out the diagram; they do not affect the air path.
        junc0.SetPosition(100, 110)
        junc1.SetPosition(100, 190)
        nposys.SetPosition(260, 100)
        junc2.SetPosition(260, 200)
        hc1.SetPosition(380, 100)
        hx.SetPosition(160, 100)
        fan.SetPosition(450, 100)
        damper.setposition(550, 90)
        systemzone.SetPosition(630, 80)

        cont.SetPosition(590, 170)
        cont2.SetPosition(380, 150)


        junc1.SetDirection(TPD.tpdDirection.dirLeft)
        junc2.SetDirection(TPD.tpdDirection.dirRight)

        ' The pre-heat coil is placed between the inlet junction and the exchanger only when
        ' enabled; otherwise the inlet ducts straight into the exchanger.
        If Me.PreHeatCoil.Enabled Then
            PreHC = CType(Me.PreHeatCoil.Export(sys, True), TPD.HeatingCoil)
            PreHC.SetPosition(130, 100)
            sys.AddDuct(junc0, 1, PreHC, 1)
            sys.AddDuct(PreHC, 1, hx, 1)
        Else
            sys.AddDuct(junc0, 1, hx, 1)
        End If
        sys.AddDuct(hx, 1, nposys, 1)
        sys.AddDuct(nposys, 1, hc1, 1)
        duct1 = sys.AddDuct(hc1, 1, fan, 1)
        sys.AddDuct(fan, 1, damper, 1)
        sys.AddDuct(damper, 1, systemzone, 1)

        ' Return duct from the zone to junc2. The three nodes added at the end of the block bend
        ' this duct only; the other ducts created inside the block are separate.
        With sys.AddDuct(systemzone, 1, junc2, 1)
            ' junc2 splits the return air between exchanger side 2 and the optimiser's second
            ' inlet. Exchanger side 2 then leaves through junc1, which faces left.
            sys.AddDuct(junc2, 1, hx, 2)
            sys.AddDuct(junc2, 1, nposys, 2)
            sys.AddDuct(hx, 2, junc1, 1)

            .AddNode(710, 110)
            .AddNode(710, 240)
            .AddNode(270, 240)
        End With

        ' cont2 is a low alarm acting on the heating coil and chained to the zone controller cont.
        cont2.AddControlArc(hc1).AddNode(390, 160)
        cont2.AddChainArc(cont).AddNode(390, 180)
        cont2.ControlType = TPD.tpdControlType.ctLowAlarm

        ' The zone controller senses the system zone and drives the damper group it is placed in
        ' below.
        sens1 = cont.AddSensorArcToComponent(systemzone, 1)
        sens1.AddNode(645, 180)
        cont.SensorArc1 = sens1
        tpdxMisc.SetupASCtrl(cont, tpdxEnums.CtrlSetup.ThermLL, 0.0, 0.5)

        ' cont3 senses the duct leaving the heating coil and acts on the optimiser. It passes the
        ' temperature through only when the system optimiser's Behaviour is Optimiser; otherwise
        ' it always returns one.
        cont3 = sys.AddController
        cont3.SetPosition(390, 70)
        cont3.AddControlArc(nposys).AddNode(290, 80)
        sens2 = cont3.AddSensorArc(duct1)
        sens2.AddNode(425, 80)
        cont3.SensorArc1 = sens2
        If Me.Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
            tpdxMisc.SetupASCtrl(cont3, tpdxEnums.CtrlSetup.TempPassThrough, 0.0, 0.0)
            cont3.Name = tpdxGlobals.RM.GetString("LBL_PassThroughOp")
        Else
            tpdxMisc.SetupASCtrl(cont3, tpdxEnums.CtrlSetup.AlwaysReturnOne, 0.0, 0.0)
        End If



        ' Day types are numbered from 1. All three controllers get every day type in the plant
        ' calendar.
        For n = 1 To CType(CType(plant.GetEnergyCentre, TPD.IEnergyCentre).GetCalendar, TPD.IPlantCalendar).GetDayTypeCount
            Dim ptr As TPD.PlantDayType = CType(CType(plant.GetEnergyCentre, TPD.IEnergyCentre).GetCalendar, TPD.IPlantCalendar).GetDayType(n)
            cont.AddDayType(ptr)
            cont2.AddDayType(ptr)
            cont3.AddDayType(ptr)
        Next

        ' The damper and system zone pair, controlled by cont, is replicated once per member. Each
        ' member's damper and zone are exported into the group's components at indexes 2 + 2i + 1
        ' and 2 + 2i + 2; for example, member 0 uses 3 and 4, and member 1 uses 5 and 6.
        With sys.AddGroup(New TPD.SystemComponent() {damper, systemzone}, New TPD.Controller() {cont})
            .SetMultiplicity(Me.Members.Count)
            For Each mem As npoHeatingVentilationMultiMember In Me.Members
                mem.Damper.Name = tpdxMisc.FmtStr("FMT_NameDamper", mem.Zone.Name)
                Dim nDamper As TPD.Damper = CType(mem.Damper.Export(.GetComponent(2 + (Me.Members.IndexOf(mem) * 2) + 1), False), TPD.Damper)
                Dim nZone As TPD.SystemZone = mem.Zone.Export(.GetComponent(2 + (Me.Members.IndexOf(mem) * 2) + 2), False, mem.Optimiser, mem.SupplyFan)
                mem.ZoneHeating.Export(nZone, True)
                ' Damper capacity is taken from the zone load's floor area.
                nDamper.Capacity = mem.Zone.GetZoneLoad(CType(sys.GetPlantRoom, TPD.IPlantRoom).GetEnergyCentre).FloorArea
                ' Reassigned on every pass, so the exported system ends with the last member's
                ' Multiplicity, replacing the value set when the system was added.
                sys.Multiplicity = mem.Multiplicity
                ' For sized fans, both zone flow sizing values use the member fan's SizingDeltaT.
                If mem.SupplyFan.FanType = tpdxEnums.FanType.Sized Then
                    nZone.FlowRate.SizeValue1 = mem.SupplyFan.SizingDeltaT
                    nZone.FlowRate.SizeValue2 = mem.SupplyFan.SizingDeltaT
                End If
            Next
        End With
        nposys.MinFreshAirType = TPD.tpdFlowRateType.ftUserDefined
        nposys.DesignFlowType = TPD.tpdFlowRateType.ftMin
        fan.DesignFlowType = TPD.tpdFlowRateType.ftMin
    End Sub

    Public Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        ' The single-argument constructor is used, so no groups are fetched or created.
        ' SetHeatFuel and SetHeatElec must run before Zones is assigned, because the Zones setter
        ' calls SetupMember, which reads these groups.
        Dim hs As npoHeatingVentilationMulti = CType(System.Activator.CreateInstance(Me.GetType(), model), npoHeatingVentilationMulti)

        hs.Description = Me.Description
        hs.Multiplicity = Me.Multiplicity
        hs.Name = Me.Name
        hs.GUID = Me.GUID
        hs.ExcludeFromExport = Me.ExcludeFromExport
        hs.SetHeatFuel(Me.heatFuelField)
        hs.SetHeatElec(Me.heatElecField)
        ' Components are cloned with the new system as parent, then InitComponents rebuilds
        ' Components to hold the clones.
        hs.Exchanger = CType(Me.Exchanger.Clone(hs, Nothing, Nothing), compExchanger)
        hs.HeatingCoil = CType(Me.HeatingCoil.Clone(hs, Nothing, Nothing), compHeatCoil)
        hs.Optimiser = CType(Me.Optimiser.Clone(hs, Nothing, Nothing), compOptimiser)
        hs.PreHeatCoil = CType(Me.PreHeatCoil.Clone(hs, Nothing, Nothing), compPreHeat)
        hs.SupplyFan = CType(Me.SupplyFan.Clone(hs, Nothing, Nothing), compFan)
        hs.InitComponents()

        Dim zcol As New System.Collections.ObjectModel.Collection(Of Zone)
        For Each z As Zone In Me.Zones
            ' Zones are mapped to the target model by GUID. A GUID missing from the dictionary
            ' makes Item throw KeyNotFoundException.
            zcol.Add(zones.Item(z.GUID))
        Next
        ' The setter creates fresh members for the mapped zones and sets them up against the
        ' groups assigned above.
        hs.Zones() = zcol

        For Each mem As npoHeatingVentilationMultiMember In hs.Members
            ' Each new member takes the description of this system's member for the same zone
            ' GUID.
            Dim ourmem = CType(FindMemberByGUID(mem.Zone.GUID), npoHeatingVentilationMultiMember)
            mem.Description = ourmem.Description
            mem.InitComponents()
            mem.Zone.System = hs
        Next

        If Me.RegsObject IsNot Nothing Then
            hs.RegsObject = Me.RegsObject.Clone(model)
        End If

        Return hs
    End Function

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' The occupancy schedule is attached only in optimiser mode and removed otherwise. The
        ' schedule-setpoint mode is set in both cases.
        If Me.Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
            Me.Optimiser.TPDObject.SetSchedule(sched)
        Else
            Me.Optimiser.TPDObject.RemoveSchedule()
        End If

        Me.Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.smScheduleSetpoint
    End Sub

    Public Overrides Sub UpdatePropertyTransferStore()
        ' Only an empty store is created; ApplyPropertyTransferStore below simply discards it.
        Me.PropertyTransferStore = New PropertyTransferStore

    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        Me.PropertyTransferStore = Nothing
    End Sub

    ''' <summary>
    ''' Also used as the callback through which SerialiseIndex restores the fuel group on read.
    ''' </summary>
    Public Sub SetHeatFuel(y As FuelGroup)
        heatFuelField = y
    End Sub
    Public Sub SetHeatElec(y As ElecGroup)
        heatElecField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        ' Groups are stored as indexes into the plant room's fuel and electric group lists, not as
        ' copies. Each component is serialised with this system as its construction argument.
        node.SerialiseIndex("heatFuel", Project.Plantroom.FuelGroups, heatFuelField, AddressOf SetHeatFuel)
        node.SerialiseIndex("heatElec", Project.Plantroom.ElectricGroups, heatElecField, AddressOf SetHeatElec)
        node.Serialise("Exchanger", ExchangerField, New Object() {Me})
        node.Serialise("SupplyFan", SupplyFanField, New Object() {Me})
        node.Serialise("HeatingCoil", HeatingCoilField, New Object() {Me})
        node.Serialise("PreHeatCoil", PreHeatCoilField, New Object() {Me})
        node.Serialise("Optimiser", OptimiserField, New Object() {Me})

        ' On read, InitComponents rebuilds Components so that it holds the
        ' serialised field objects and not the ones made in the constructor.
        If node.Type = XmlWrapper.WRType.Read Then
            Me.InitComponents()
        End If
    End Sub

    ''' <summary>
    ''' Removes the shared group from the plant room when MustClearShared reports that it has to be
    ''' cleared for the new type. Types other than System 9 use the electric branch.
    ''' </summary>
    Public Overrides Sub ClearSystem(ByVal newType As tpdxEnums.SystemType)
        If Me.Type = tpdxEnums.SystemType.sysBaseline9Multi Then
            If tpdxMisc.MustClearShared(Me, newType, tpdxMisc.GetNPOSharedPlant(tpdxEnums.GroupType.Fuel)) Then
                Project.Plantroom.FuelGroups.Remove(Me.heatFuelField)
            End If
        Else
            If tpdxMisc.MustClearShared(Me, newType, tpdxMisc.GetNPOSharedPlant(tpdxEnums.GroupType.Electrical)) Then
                Project.Plantroom.ElectricGroups.Remove(Me.heatElecField)
            End If
        End If
    End Sub
End Class

''' <summary>
''' System 9: heating and ventilation ASHRAE System 9
''' </summary>
''' <remarks></remarks>
Public Class npoSystem9Multi
    Inherits npoHeatingVentilationMulti

    ''' <summary>
    ''' Both constructors only pass through to the base class; everything specific to System 9 comes
    ''' from Type and TypeStr.
    ''' </summary>
    Sub New(model As Model)
        MyBase.New(model)
    End Sub

    Sub New(model As Model, CreateNewCircuits As Boolean)
        MyBase.New(model, CreateNewCircuits)
    End Sub


    ''' <summary>
    ''' returns type of system as enumeration
    ''' </summary>
    ''' <value>system type</value>
    ''' <returns>system type</returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            ' The base class checks this value to choose the fuel group in its constructor,
            ' SetupMember, Export and ClearSystem.
            Return tpdxEnums.SystemType.sysBaseline9Multi
        End Get
    End Property

    ''' <summary>
    ''' returns type of system as string
    ''' </summary>
    ''' <value>system type as string</value>
    ''' <returns>system type as string</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            ' Used as the prefix of the exported plant system's name, joined to Name by " - ".
            Return tpdxMisc.FmtStr("FMT_BaselineSystemNo", "9")
        End Get
    End Property
End Class

''' <summary>
''' System 10: ashrae heating and ventilation
''' </summary>
''' <remarks></remarks>
Public Class npoSystem10Multi
    Inherits npoHeatingVentilationMulti
    ''' <summary>
    ''' Pass-through constructors, as for System 9.
    ''' </summary>
    Sub New(model As Model)
        MyBase.New(model)
    End Sub

    Sub New(model As Model, CreateNewCircuits As Boolean)
        MyBase.New(model, CreateNewCircuits)
    End Sub

    ''' <summary>
    ''' returns type of system as enumeration
    ''' </summary>
    ''' <value>system type</value>
    ''' <returns>system type</returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            ' Makes the base class use the electric group in the constructor, SetupMember and
            ' ClearSystem, and record 10 in the data store on export.
            Return tpdxEnums.SystemType.sysBaseline10Multi
        End Get
    End Property

    ''' <summary>
    ''' returns type of system as string
    ''' </summary>
    ''' <value>system type as string</value>
    ''' <returns>system type as string</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            ' Formatted with the same resource string as System 9, using "10".
            Return tpdxMisc.FmtStr("FMT_BaselineSystemNo", "10")
        End Get
    End Property
End Class
