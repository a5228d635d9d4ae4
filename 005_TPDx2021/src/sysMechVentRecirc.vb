Imports EDSL.Controls
''' <summary>
''' Air-side system: fresh air passes an optional pre-heat coil, a heat recovery exchanger, a
''' mixing box, a heating coil and the supply fan, then reaches the zones. Extract air is split
''' between the exchanger and the mixing box. Each served zone has one sysMechVentRecircMember
''' holding its damper and zone heating.
''' </summary>
Public Class sysMechVentRecirc
    Inherits HVACSystem


    ''' <summary>
    ''' Creates all six components before InitComponents, so the Components list refers to these
    ''' instances. Default SFPs are 0.9 for supply and 0.6 for extract.
    ''' </summary>
    Public Sub New(model As Model)
        MyBase.New(model)

        mExchanger = New compExchanger(Me, False)
        mFreshAirFan = New compFan(Me, False, True, False)
        mExtractFan = New compFan(Me, False, True, False)
        mOptimiser = New compOptimiser(Me)
        mHeatingCoil = New compHeatCoil(Me)
        mPreHeatCoil = New compPreHeat(Me)

        mExchanger.Name = tpdxGlobals.RM.GetString("LBL_Exchanger")
        mFreshAirFan.SFP = 0.9
        mFreshAirFan.Name = tpdxGlobals.RM.GetString("LBL_SupplyFan")
        mExtractFan.SFP = 0.6
        mExtractFan.Name = tpdxGlobals.RM.GetString("LBL_ExtractFan")
        mOptimiser.Name = tpdxGlobals.RM.GetString("LBL_MixingBox")
        mHeatingCoil.Name = tpdxGlobals.RM.GetString("LBL_HeatingCoil")
        mPreHeatCoil.Name = tpdxGlobals.RM.GetString("LBL_PreHeatCoil")

        mFreshAirFan.FanType = tpdxEnums.FanType.Sized
        mExtractFan.FanType = tpdxEnums.FanType.Sized

        InitComponents()

    End Sub

    <OurCategoryAttribute("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysMechVentRecirc
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return tpdxGlobals.RM.GetString("LBL_MechanicalVentilationWithRecirc")
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds Components from the current fields, so it must run again whenever a component
    ''' field is replaced (Clone, Serialise on read). Clear comes first so repeated calls never
    ''' duplicate entries.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(mPreHeatCoil)
        Components.Add(mExchanger)
        Components.Add(mFreshAirFan)
        Components.Add(mExtractFan)
        Components.Add(mOptimiser)
        Components.Add(mHeatingCoil)
        ' These two flags are set on every call, so they are reapplied after cloning or
        ' loading.
        mHeatingCoil.HasSetpoint = True
        mExchanger.HeatingOnly = True
        MyBase.InitComponents()
    End Sub

    Private mExtractFan As compFan
    Public Property ExtractFan As compFan
        Get
            Return mExtractFan
        End Get
        Set(value As compFan)
            mExtractFan = value
        End Set
    End Property

    Private mFreshAirFan As compFan
    Public Property FreshAirFan As compFan
        Get
            Return mFreshAirFan
        End Get
        Set(value As compFan)
            mFreshAirFan = value
        End Set
    End Property

    Private mPreHeatCoil As compPreHeat
    Public Property PreHeatCoil As compPreHeat
        Get
            Return mPreHeatCoil
        End Get
        Set(value As compPreHeat)
            mPreHeatCoil = value
        End Set
    End Property

    Private mExchanger As compExchanger
    Public Property Exchanger As compExchanger
        Get
            Return mExchanger
        End Get
        Set(value As compExchanger)
            mExchanger = value
        End Set
    End Property

    Private mOptimiser As compOptimiser
    Public Property Optimiser As compOptimiser
        Get
            Return mOptimiser
        End Get
        Set(value As compOptimiser)
            mOptimiser = value
        End Set
    End Property

    Private mHeatingCoil As compHeatCoil
    Public Property HeatingCoil As compHeatCoil
        Get
            Return mHeatingCoil
        End Get
        Set(value As compHeatCoil)
            mHeatingCoil = value
        End Set
    End Property

    <OurCategoryAttribute("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides Property Zones As ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As ObjectModel.Collection(Of Zone))
            MyBase.Zones = value
            'remove any system members that don't reference a zone in this system
            For idx As Integer = Me.Members.Count - 1 To 0 Step -1
                ' DirectCast throws if a member of any other type is in Members.
                Dim member As sysMechVentRecircMember = DirectCast(Me.Members(idx), sysMechVentRecircMember)
                If Not Me.Zones.Contains(member.Zone) Then
                    Me.Members.Remove(member)
                End If
            Next
            'now go through the zones in the collection and ensure we have a matching System Member for them
            For idx As Integer = Me.Zones.Count - 1 To 0 Step -1
                Dim zne As Zone = Me.Zones(idx)
                ' Every zone in the new collection is pointed back at this system, even zones
                ' that already had a member.
                zne.System = Me
                Dim found As Boolean = False
                For idy As Integer = 0 To Me.Members.Count - 1
                    If Me.Members(idy).Zone Is zne Then
                        found = True
                        Exit For
                    End If
                Next
                ' A zone added here gets a member with default components; only AddZone copies
                ' settings from an existing member.
                If Not found Then
                    Dim mem As New sysMechVentRecircMember(Me)
                    mem.Zone = zne
                    Me.Members.Add(mem)
                End If
            Next
        End Set
    End Property

    'need to do bit of extra work here to ensure each time we add a zone it has the required number of system members associated with it. 
    'Each time we create a system member we need to copy the existing heating/damper details to it. 
    Public Overrides Sub AddZone(_zone As Zone)
        ' A zone already in Zones is ignored entirely, so no duplicate member is created.
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            Dim found As Boolean = False
            For idx As Integer = 0 To Members.Count - 1
                If Members(idx).Zone Is _zone Then
                    found = True
                    Exit For
                End If
            Next

            If Not found Then
                Dim mem As sysMechVentRecircMember = New sysMechVentRecircMember(Me) With {.Zone = _zone}
                ' A new member takes its description, zone heating and damper from the first
                ' existing member. With no members yet, it keeps its own defaults.
                If Members.Count > 0 Then
                    Dim ref As sysMechVentRecircMember = DirectCast(Members.First(), sysMechVentRecircMember)
                    mem.Description = ref.Description
                    mem.ZoneHeating = DirectCast(ref.ZoneHeating.Clone(mem, Nothing, Nothing), compZoneHeating)
                    mem.Damper = DirectCast(ref.Damper.Clone(mem, Nothing, Nothing), compDamper)
                    mem.Zone.System = Me
                    ' The heating group is shared by reference, not cloned, so all members
                    ' stay in the same group.
                    If ref.ZoneHeating.Group IsNot Nothing Then
                        mem.ZoneHeating.Group = ref.ZoneHeating.Group
                    End If
                    ' Called after replacing ZoneHeating and Damper so the member's component
                    ' list refers to the clones.
                    mem.InitComponents()
                End If
                Members.Add(mem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes ExtractFan.FlowRate and Optimiser.MaxFreshAir on this object as well as building
    ''' the plant system, so those values change on every export.
    ''' </summary>
    Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)
        'Set extract flow equal to supply flow
        Me.ExtractFan.FlowRate = Me.FreshAirFan.FlowRate
        'Set the optimiser max fresh air rate to equal the fresh air rate so that fresh air is increased by recirculation of extract air
        Me.Optimiser.MaxFreshAir = Me.FreshAirFan.FlowRate
        'Get the lowest upper limit and the highest lower limit of all the zones
        Dim zoneMaxUpper As Double = 150.0
        ' The loop keeps the lowest upper limit and the highest lower limit. Zones with lower
        ' limits of 18 and 21 give 21; with no zones the starting values of 150 and -50
        ' remain.
        Dim ZoneMinLower As Double = -50.0
        For Each zoneItem As Zone In Me.Zones
            If zoneItem.UpperLimit < zoneMaxUpper Then zoneMaxUpper = zoneItem.UpperLimit
            If zoneItem.LowerLimit > ZoneMinLower Then ZoneMinLower = zoneItem.LowerLimit
        Next
        'Add a new system object for the default perimeter/core system
        Dim tpdSystem As TPD.System = plant.AddSystem
        ' The plant GUID is stored here; RetreieveResults refuses a system whose GUID does not
        ' match it.
        MyBase.GUID = tpdSystem.GUID 'set base GUID for persistent linkup
        tpdSystem.Name = Me.TypeStr & " - " & Me.Name
        'Add a junction for the fresh air inlet
        Dim inletJunction As TPD.Junction = tpdSystem.AddJunction
        'Add a junction for the damper outlet
        Dim outletJunction As TPD.Junction = tpdSystem.AddJunction
        'Add the heat recovery unit
        Dim tpdExchanger As TPD.Exchanger = DirectCast(Me.Exchanger.Export(tpdSystem, True), TPD.Exchanger)
        'Add the fresh air fan
        Dim tpdFreshAirFan As TPD.Fan = DirectCast(Me.FreshAirFan.Export(tpdSystem, True), TPD.Fan)
        'now add the extract fan
        Dim exhaustfan As TPD.Fan = DirectCast(Me.ExtractFan.Export(tpdSystem, True), TPD.Fan)
        'damper
        Dim damper As TPD.Damper = tpdSystem.AddDamper
        'zone
        Dim zne As TPD.SystemZone = tpdSystem.AddSystemZone
        'set the pre-mixing box optimiser
        Dim OptimiserPreHP As TPD.Optimiser = DirectCast(Me.Optimiser.Export(tpdSystem, True), TPD.Optimiser)
        'Set the junction where the re-circ duct connects to the recombination box (placing it in the fresh air stream)
        Dim recircJunction As TPD.Junction = tpdSystem.AddJunction

        Dim HeatingCoilPostHP As TPD.HeatingCoil = DirectCast(Me.HeatingCoil.Export(tpdSystem, True), TPD.HeatingCoil)
        Dim tpdPreHeatCoil As TPD.HeatingCoil = Nothing

        ' The off-coil cap is the highest zone lower limit plus the coil DeltaT, e.g. 21 + 10
        ' = 31. With no zones it is -50 + DeltaT.
        HeatingCoilPostHP.MaximumOffcoil.Value = ZoneMinLower + Me.HeatingCoil.DeltaT

        ' Positions only set the drawing layout of the plant schematic.
        inletJunction.SetPosition(100, 110)
        outletJunction.SetPosition(100, 190)
        tpdExchanger.SetPosition(160, 100)
        'now need to set the pre-mixing box optimiser for the re-circ system
        OptimiserPreHP.SetPosition(240, 100)
        'Set the position for the heating coil (post mixing box heat pump)
        HeatingCoilPostHP.SetPosition(320, 100)
        tpdFreshAirFan.SetPosition(360, 100)
        exhaustfan.SetPosition(340, 210)
        damper.SetPosition(480, 90)
        zne.SetPosition(540, 80)
        recircJunction.SetPosition(240, 200)
        exhaustfan.SetDirection(TPD.tpdDirection.tpdDirReversed)
        outletJunction.SetDirection(TPD.tpdDirection.tpdDirReversed)
        recircJunction.SetDirection(TPD.tpdDirection.tpdDirOnRight)

        'set the pre-heat coil
        If Me.PreHeatCoil.Enabled Then
            ' The pre-heat coil is exported and ducted only when enabled. Otherwise the inlet
            ' feeds the exchanger directly and tpdPreHeatCoil stays Nothing.
            tpdPreHeatCoil = DirectCast(Me.PreHeatCoil.Export(tpdSystem, True), TPD.HeatingCoil)
            tpdPreHeatCoil.SetPosition(130, 100)
            tpdSystem.AddDuct(inletJunction, 1, tpdPreHeatCoil, 1)
            tpdSystem.AddDuct(tpdPreHeatCoil, 1, tpdExchanger, 1)
        Else
            tpdSystem.AddDuct(inletJunction, 1, tpdExchanger, 1)
        End If

        tpdSystem.AddDuct(tpdExchanger, 1, OptimiserPreHP, 1)
        tpdSystem.AddDuct(OptimiserPreHP, 1, HeatingCoilPostHP, 1)
        Dim ductSupply As TPD.Duct = tpdSystem.AddDuct(HeatingCoilPostHP, 1, tpdFreshAirFan, 1)
        tpdSystem.AddDuct(tpdFreshAirFan, 1, damper, 1)
        tpdSystem.AddDuct(damper, 1, zne, 1)
        Dim ductExhaust As TPD.Duct = tpdSystem.AddDuct(zne, 1, exhaustfan, 1)
        tpdSystem.AddDuct(exhaustfan, 1, recircJunction, 1)
        ' Extract air leaves recircJunction twice: into exchanger port 2 and into mixing box
        ' port 2, which forms the recirculation path. Port 1 carries the supply stream on
        ' both.
        tpdSystem.AddDuct(recircJunction, 1, tpdExchanger, 2)
        tpdSystem.AddDuct(recircJunction, 1, OptimiserPreHP, 2)

        ' Exchanger port 2 discharges to the outlet junction.
        tpdSystem.AddDuct(tpdExchanger, 2, outletJunction, 1)
        ductExhaust.AddNode(580, 110)
        ductExhaust.AddNode(580, 230)

        'setup the heat recovery unit
        tpdExchanger.LatentEfficiency.Value = Me.Exchanger.LatentEfficiency
        tpdExchanger.SensibleEfficiency.Value = Me.Exchanger.SensibleEfficiency
        tpdExchanger.Setpoint.Value = Me.Exchanger.Setpoint

        tpdFreshAirFan.DesignFlowRate.Value = FreshAirFan.FlowRate
        tpdFreshAirFan.HeatGainFactor = FreshAirFan.HeatGainFactor
        tpdFreshAirFan.OverallEfficiency.Value = FreshAirFan.Efficiency
        tpdFreshAirFan.Pressure = FreshAirFan.Pressure

        'the extract fan in sysmechvent is set to the same flowrate as the fresh air fan.
        exhaustfan.DesignFlowRate.Value = FreshAirFan.FlowRate
        exhaustfan.HeatGainFactor = ExtractFan.HeatGainFactor
        exhaustfan.OverallEfficiency.Value = ExtractFan.Efficiency
        exhaustfan.Pressure = ExtractFan.Pressure


        'Setup a controller for the heating coil post heat pump
        Dim HeatCoilController As TPD.Controller = tpdSystem.AddController
        HeatCoilController.SetPosition(400, 180)

        'Setup a controller for the And bit
        Dim AndController As TPD.Controller = tpdSystem.AddController
        AndController.SetPosition(520, 180)

        'Setup a controller that controls the heat recovery unit
        Dim OPController As TPD.Controller = tpdSystem.AddController
        OPController.SetPosition(300, 40)

        'now set up control for the  heating coil post the heat pump
        Dim ctrlArc As TPD.ControlArc = HeatCoilController.AddControlArc(HeatingCoilPostHP)
        ctrlArc.AddNode(330, 190)

        ctrlArc = HeatCoilController.AddChainArc(AndController)
        ctrlArc.AddNode(410, 190)

        ctrlArc = OPController.AddControlArc(tpdExchanger)
        ctrlArc.AddNode(180, 50)

        'create the sensor to measure the temp of the air going into the zone
        Dim sensorArc As TPD.SensorArc = AndController.AddSensorArcToComponent(zne, 1)
        sensorArc.AddNode(555, 190)

        'preoptimiser controller
        Dim sensorArc1 As TPD.SensorArc = OPController.AddSensorArc(ductSupply)
        sensorArc1.AddNode(350, 50)


        HeatCoilController.ControlType = TPD.tpdControlType.tpdControlSensor
        AndController.SensorArc1 = sensorArc

        ' Under LCUKBR the zone controller gets a -0.25 offset instead of 0. The band of 0.5
        ' is the same in both cases.
        If LCUKBR() Then
            SetupASCtrl(AndController, tpdxEnums.CtrlSetup.ThermLL, -0.25, 0.5)
        Else
            SetupASCtrl(AndController, tpdxEnums.CtrlSetup.ThermLL, 0, 0.5)
        End If

        OPController.SensorArc1 = sensorArc1
        SetupASCtrl(OPController, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)

        ' Frost control uses a different exchanger flag depending on LCUKBR.
        If LCUKBR() Then
            tpdExchanger.Flags = (tpdExchanger.Flags Or TPD.tpdExchangerFlags.tpdExchFrostControl)
        Else
            tpdExchanger.Flags = (tpdExchanger.Flags Or TPD.tpdExchangerFlags.tpdExchFrost)
        End If

        'Add controller layout drawing for the sensor arc of the post optimiser (ducting back to the zone)
        Dim PostOptimiserController As TPD.Controller
        PostOptimiserController = tpdSystem.AddController()
        PostOptimiserController.SetPosition(300, 70)
        sensorArc = PostOptimiserController.AddSensorArc(ductSupply)
        sensorArc.AddNode(350, 80)
        ctrlArc = PostOptimiserController.AddControlArc(OptimiserPreHP)

        'Adjust arc to reposition the end event of the arc (source of the arc remains static)
        ctrlArc.AddNode(270, 80)
        'Link the sensor arc to the post optimiser controller
        PostOptimiserController.SensorArc1 = sensorArc

        ' Only the Optimiser behaviour gets a pass-through temperature controller. Any other
        ' mixing box behaviour is driven by a controller that always returns one.
        If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
            SetupASCtrl(PostOptimiserController, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)
            PostOptimiserController.Name = tpdxGlobals.RM.GetString("LBL_PassThroughOp")
        Else
            'set it up as a minimum heatpump fresh air controller
            SetupASCtrl(PostOptimiserController, tpdxEnums.CtrlSetup.AlwaysReturnOne, 0, 0)
        End If

        'Add the controllers to the daytypes
        For dtIdx As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
            Dim daytype As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(dtIdx)
            HeatCoilController.AddDayType(daytype)
            OPController.AddDayType(daytype)
            AndController.AddDayType(daytype)
            ' Under LCUKBR with Optimiser behaviour, PostOptimiserController gets no day
            ' types; in every other case it runs on all of them.
            If Not LCUKBR() OrElse Optimiser.Behaviour <> tpdxEnums.MixingBoxType.Optimiser Then
                PostOptimiserController.AddDayType(daytype)
            End If
        Next

        ' Create a component group.
        Dim groupComponents(1) As TPD.SystemComponent
        groupComponents(0) = damper
        groupComponents(1) = zne

        Dim controllers(0) As TPD.Controller
        controllers(0) = AndController

        Dim grp As TPD.ComponentGroup = tpdSystem.AddGroup(groupComponents, controllers)
        grp.SetMultiplicity(Members.Count)

        If Not FreshAirFan.ElecGroup Is Nothing Then
            tpdFreshAirFan.SetElectricalGroup1(FreshAirFan.ElecGroup.TPDObject)
        End If
        If Not ExtractFan.ElecGroup Is Nothing Then
            exhaustfan.SetElectricalGroup1(ExtractFan.ElecGroup.TPDObject)
        End If
        If Not Me.HeatingCoil.HeatingGroup Is Nothing Then
            HeatingCoilPostHP.SetHeatingGroup(Me.HeatingCoil.HeatingGroup.TPDObject)
        End If

        ' Total floor area of all members, used below to share the supply flow.
        Dim zoneArea As Double = 0.0
        For Each mem As sysMechVentRecircMember In Me.Members
            zoneArea += mem.Zone.GetZoneLoad(tpdSystem.GetPlantRoom.GetEnergyCentre).FloorArea
        Next
        'setup the associated compoents and zones for each member
        For Each mem As sysMechVentRecircMember In Members
            ' Group component indices: member i uses 2 + i*2 + 1 for its damper and 2 + i*2 +
            ' 2 for its zone, so member 0 uses 3 and 4, and member 1 uses 5 and 6. The order
            ' of Members therefore decides which copy each member exports to.
            Dim damp As TPD.Damper = DirectCast(mem.Damper.Export(grp.GetComponent(2 + Members.IndexOf(mem) * 2 + 1), False), TPD.Damper)
            Dim zn As TPD.SystemZone = mem.Zone.Export(grp.GetComponent(2 + Members.IndexOf(mem) * 2 + 2), False, Me.Optimiser, Me.FreshAirFan)
            mem.ZoneHeating.Export(zn, True)

            If LCUKBR() Then

                'kbr specific controls
                damp.DesignFlowType = TPD.tpdFlowRateType.tpdFixedFlow
                ' Each damper gets a fixed share of supply flow in proportion to floor area,
                ' e.g. a flow of 1.0 with a 50 m² zone out of 200 m² gives 0.25.
                damp.DesignFlowRate.Value = FreshAirFan.FlowRate * mem.Zone.GetZoneLoad(tpdSystem.GetPlantRoom.GetEnergyCentre).FloorArea / zoneArea
            Else
                ' Outside LCUKBR the damper is sized, using the zone floor area as its
                ' capacity.
                damp.Capacity = mem.Zone.GetZoneLoad(tpdSystem.GetPlantRoom.GetEnergyCentre).FloorArea
                damp.DesignFlowType = TPD.tpdFlowRateType.tpdSizedFlow
            End If

            ' DirectCast assumes the exported zone heating object is a TPD.Radiator; any other
            ' type throws.
            Dim rad As TPD.Radiator = DirectCast(mem.ZoneHeating.TPDObject, TPD.Radiator)
            If (LCUKBR()) Then

                ' The null design condition is removed under LCUKBR and added otherwise.
                rad.Duty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition())

            Else
                rad.Duty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition())
                If FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                    zn.FlowRate.SizeValue1 = HeatingCoil.DeltaT
                    zn.FlowRate.SizeValue2 = FreshAirFan.SizingDeltaT
                End If
            End If

        Next

        'duplicate the system as required
        tpdSystem.Multiplicity = Me.Multiplicity
        tpdSystem.Description = Me.Description

        ' Outside LCUKBR, the fans and mixing box are switched to fixed flow and minimum fresh
        ' air to a fixed proportion after everything else is set.
        If Not LCUKBR() Then

            OptimiserPreHP.MinFreshAirType = TPD.tpdFlowRateType.tpdFixedProportion

            tpdFreshAirFan.DesignFlowType = TPD.tpdFlowRateType.tpdFixedFlow
            exhaustfan.DesignFlowType = TPD.tpdFlowRateType.tpdFixedFlow
            OptimiserPreHP.DesignFlowType = TPD.tpdFlowRateType.tpdFixedFlow

        End If

    End Sub

    ''' <summary>
    ''' Every zone GUID of this system must be a key in zones, or the dictionary lookup throws.
    ''' dcs and grps map design conditions and groups to their copies.
    ''' </summary>
    Public Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim sys As New sysMechVentRecirc(model)
        sys.Description = Description
        sys.Multiplicity = Multiplicity
        sys.Name = Name
        ' The copy keeps the same GUID, so results retrieval matches it just as it matches
        ' this system.
        sys.GUID = GUID
        sys.ExcludeFromExport = ExcludeFromExport
        'clone the system level objects
        sys.ExtractFan = DirectCast(Me.ExtractFan.Clone(sys, dcs, grps), compFan)
        sys.FreshAirFan = DirectCast(Me.FreshAirFan.Clone(sys, dcs, grps), compFan)
        sys.Exchanger = DirectCast(Me.Exchanger.Clone(sys, dcs, grps), compExchanger)
        sys.Optimiser = DirectCast(Me.Optimiser.Clone(sys, dcs, grps), compOptimiser)
        sys.HeatingCoil = DirectCast(Me.HeatingCoil.Clone(sys, dcs, grps), compHeatCoil)
        sys.PreHeatCoil = DirectCast(Me.PreHeatCoil.Clone(sys, dcs, grps), compPreHeat)
        ' Components are replaced above, so the list is rebuilt to point at the clones.
        sys.InitComponents()
        'add zones and then members to the system. First, add the associated zones
        Dim z As New ObjectModel.Collection(Of Zone)
        For Each zn As Zone In Me.Zones
            z.Add(zones(zn.GUID))
        Next
        ' Setting Zones creates a fresh default member for each zone. The loop below then
        ' copies each member's settings from the original member for the same zone GUID.
        sys.Zones = z
        'then iterate the members and clone information from this system
        For Each mem As sysMechVentRecircMember In sys.Members
            Dim orig As sysMechVentRecircMember = DirectCast(Me.FindMemberByGUID(mem.Zone.GUID), sysMechVentRecircMember)
            mem.Description = orig.Description
            mem.ZoneHeating = DirectCast(orig.ZoneHeating.Clone(mem, dcs, grps), compZoneHeating)
            mem.Damper = DirectCast(orig.Damper.Clone(mem, dcs, grps), compDamper)
            mem.Zone.System = sys
            ' Copies any further extract options from the original member onto the new one.
            orig.CopyAdditionalExtractOptionsToArgObject(mem, grps, dcs)
            mem.InitComponents()
        Next
        If Me.RegsObject IsNot Nothing Then
            sys.RegsObject = Me.RegsObject.Clone(model)
        End If
        Return sys
    End Function
    ''' <summary>
    ''' The same schedule is applied to both fans and the mixing box.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        'The schedule concept in this system currently refers to the users ernrating of the system i.e on the filters AND fans.
        'In these systems we have all the zones on all the time. Hence the fan profile is set to an always on datatype by deault

        FreshAirFan.TPDObject.SetSchedule(sched)

        ExtractFan.TPDObject.SetSchedule(sched)

        Optimiser.TPDObject.SetSchedule(sched)

        'IF we apply the schedule to the optimizer it runs off schedule

        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdUseSpecifiedSchedule

        ' With Optimiser behaviour, the schedule just set on the mixing box is removed again.
        ' So that box ends up without a schedule even though the mode has been set to use one.
        If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
            Optimiser.TPDObject.RemoveSchedule()
        End If
    End Sub

    Public Overrides Sub UpdatePropertyTransferStore()
        ' The store is created on first use and reused afterwards.
        If PropertyTransferStore Is Nothing Then
            PropertyTransferStore = New PropertyTransferStore
        End If
        Dim store As PropertyTransferStore = Me.PropertyTransferStore
        Try

            store.SupplyFanSet = True
            store.SupplyFanSFP = Me.FreshAirFan.SFP
            store.SupplyFanHeatGain = Me.FreshAirFan.HeatGainFactor

            store.ExtractFanSet = True
            store.ExtractFanSFP = Me.ExtractFan.SFP
            store.ExtractFanHeatGain = Me.ExtractFan.HeatGainFactor

            store.ExchangerSet = True
            store.ExchangerSensEff = Me.Exchanger.SensibleEfficiency
            store.ExchangerLateEff = Me.Exchanger.LatentEfficiency

            ' AmendForUKBR runs only after all three component sections are filled.
            If LCUKBR() Then
                store.AmendForUKBR()
            End If
        Catch
            DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            Dim store As PropertyTransferStore = Me.PropertyTransferStore

            ' Each section is applied only when its Set flag is true, so sections never filled
            ' leave the components unchanged.
            If store.SupplyFanSet Then
                Me.FreshAirFan.SFP = store.SupplyFanSFP
                Me.FreshAirFan.HeatGainFactor = store.SupplyFanHeatGain
            End If

            If store.ExtractFanSet Then
                Me.ExtractFan.SFP = store.ExtractFanSFP
                Me.ExtractFan.HeatGainFactor = store.ExtractFanHeatGain
            End If

            If store.ExchangerSet Then
                Me.Exchanger.SensibleEfficiency = store.ExchangerSensEff
                Me.Exchanger.LatentEfficiency = store.ExchangerLateEff
            End If
        Catch
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' The element names are the keys in saved files, so renaming one stops existing files
        ' from loading that component.
        node.Serialise(Of compExchanger)("Exchanger", mExchanger, Me)
        node.Serialise(Of compFan)("FreshAirFan", mFreshAirFan, Me)
        node.Serialise(Of compFan)("ExtractFan", mExtractFan, Me)
        node.Serialise(Of compOptimiser)("Optimiser", mOptimiser, Me)
        node.Serialise(Of compHeatCoil)("HeatingCoil", mHeatingCoil, Me)
        node.Serialise(Of compPreHeat)("PreHeatCoil", mPreHeatCoil, Me)
        ' After a read, the fields hold the loaded components, so Components must be rebuilt
        ' from them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub

    'Retereive results from the TPD system object and apply them to this object
    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        ' The GUID is the one stored at Export, so results are only accepted from the plant
        ' system this object exported.
        If tpdSystem.GUID <> Me.GUID Then
            Throw New Exception("Retreiving Results for the incorrect air side system!")
        End If

        'get the component data from each system member
        For Each mem As sysMechVentRecircMember In Me.Members
            mem.RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(mem.ZoneHeating.GUID))
        Next

        ' now get the heating coil results
        Dim coil As TPD.HeatingCoil = TryCast(tpdSystem.GetComponentByGUID(Me.HeatingCoil.GUID), TPD.HeatingCoil)
        ' If the plant system has no matching heating coil, MonthlyAHUHeating keeps its
        ' previous value.
        If coil IsNot Nothing Then
            Me.HeatingCoil.TPDObject = coil
            Me.MonthlyAHUHeating = Me.HeatingCoil.getHeatingDemandFromHeatingCoil
        End If
    End Sub

End Class
