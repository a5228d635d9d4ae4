''' <summary>
''' Models an air-side plant system that draws air through an optional pre-heat coil, a heat
''' exchanger, a mixing box, a cooling coil, a heating coil and a supply fan, then through one
''' damper and radiator per zone, and returns it through an extract fan. The constructor builds
''' default components into private fields. InitComponents rebuilds the ordered Components list from
''' those fields, so it must run again whenever a field is replaced, as Clone and Serialise do. The
''' Zones setter and AddZone keep exactly one member per zone. Export turns the whole system into a
''' TPD plant-room system, and RetreieveResults later reads results back by matching GUIDs.
''' </summary>
Public Class sysCAVReheat


    Inherits HVACSystem
    ''' <summary>
    ''' Builds each default component with this system as its owner, names it from the resource
    ''' strings, and gives the fans their default specific fan powers (supply 1.0, extract 0.6).
    ''' Both fans start as sized fans.
    ''' </summary>
    Public Sub New(ByVal model As Model)
        MyBase.New(model)
        'Create default components and install to system
        m_Exchanger = New compExchanger(Me, False)
        m_FreshAirFan = New compFan(Me, False, True, False)
        m_ExtractFan = New compFan(Me, False, True, False)
        m_Optimiser = New compOptimiser(Me)
        m_HeatingCoil = New compHeatCoil(Me)
        m_CoolingCoil = New compCoolCoil(Me)
        m_PreHeatCoil = New compPreHeat(Me)

        m_Exchanger.Name = tpdxGlobals.RM.GetString("LBL_Exchanger")
        m_FreshAirFan.SFP = 1.0
        m_FreshAirFan.Name = tpdxGlobals.RM.GetString("LBL_SupplyFan")
        m_ExtractFan.SFP = 0.6
        m_ExtractFan.Name = tpdxGlobals.RM.GetString("LBL_ExtractFan")
        m_Optimiser.Name = tpdxGlobals.RM.GetString("LBL_MixingBox")
        m_HeatingCoil.Name = tpdxGlobals.RM.GetString("LBL_HeatingCoil")
        m_CoolingCoil.Name = tpdxGlobals.RM.GetString("LBL_CoolingCoil")
        m_PreHeatCoil.Name = tpdxGlobals.RM.GetString("LBL_PreHeatCoil")
        ' These property getters return the same objects as m_FreshAirFan and m_ExtractFan, which
        ' were assigned above.
        FreshAirFan.FanType = FanType.Sized
        ExtractFan.FanType = FanType.Sized
        ' Runs last because it reads every component field, so all of them must be assigned first.
        InitComponents()
    End Sub

    ''' <summary>
    ''' Clears the list first, so repeated calls after Clone or a Serialise read replace the entries
    ''' instead of duplicating them.
    ''' </summary>
    Public Overrides Sub InitComponents()

        'add components to system in order
        Components.Clear()
        ' This list order is separate from the air path that Export wires. In the ducts the
        ' cooling coil comes before the heating coil.
        Components.Add(m_PreHeatCoil)
        Components.Add(m_Exchanger)
        Components.Add(m_FreshAirFan)
        Components.Add(m_ExtractFan)
        Components.Add(m_Optimiser)
        Components.Add(m_HeatingCoil)
        Components.Add(m_CoolingCoil)

        'Set components to have setpoints
        m_HeatingCoil.HasSetpoint = True
        m_CoolingCoil.HasSetpoint = True

        'create references to these
        MyBase.InitComponents()

    End Sub


    ''' <summary>
    ''' Localised label; Export also uses it as the prefix of the TPD system name.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return tpdxGlobals.RM.GetString("LBL_CAVWithReheat")
        End Get
    End Property
    <OurCategory("LBL_System"), _
    System.ComponentModel.Browsable(False)> Public Overrides ReadOnly Property Type() As SystemType
        Get
            Return SystemType.sysCAVReheat
        End Get
    End Property

    ''' <summary>
    ''' Forwards the init type to every member only. The system's own components are not passed it
    ''' here.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As InitType)
        For Each m In Members
            m.InitSpecial(type)
        Next
    End Sub

    'Keep references to the individual components created here
    'for easy reference in designer property pages

    Private m_PreHeatCoil As compPreHeat = Nothing
    ''' <summary>
    ''' Like the other component setters, this replaces only the field. Components still holds the
    ''' old object until InitComponents is called again.
    ''' </summary>
    Public Property PreHeatCoil() As compPreHeat
        Get
            Return m_PreHeatCoil
        End Get
        Set(ByVal Value As compPreHeat)
            m_PreHeatCoil = Value
        End Set
    End Property

    Private m_ExtractFan As compFan = Nothing
    Public Property ExtractFan() As compFan
        Get
            Return m_ExtractFan
        End Get
        Set(ByVal Value As compFan)
            m_ExtractFan = Value
        End Set
    End Property

    Private m_FreshAirFan As compFan = Nothing
    Public Property FreshAirFan() As compFan
        Get
            Return m_FreshAirFan
        End Get
        Set(ByVal Value As compFan)
            m_FreshAirFan = Value
        End Set
    End Property

    Private m_Exchanger As compExchanger = Nothing
    Public Property Exchanger() As compExchanger
        Get
            Return m_Exchanger
        End Get
        Set(ByVal Value As compExchanger)
            m_Exchanger = Value
        End Set
    End Property


    Private m_Optimiser As compOptimiser = Nothing
    Public Property Optimiser() As compOptimiser
        Get
            Return m_Optimiser
        End Get
        Set(ByVal Value As compOptimiser)
            m_Optimiser = Value
        End Set
    End Property


    Private m_HeatingCoil As compHeatCoil = Nothing


    Public Property HeatingCoil() As compHeatCoil
        Get
            Return m_HeatingCoil
        End Get
        Set(ByVal Value As compHeatCoil)
            m_HeatingCoil = Value
        End Set
    End Property


    Private m_CoolingCoil As compCoolCoil = Nothing
    Public Property CoolingCoil() As compCoolCoil
        Get
            Return m_CoolingCoil
        End Get
        Set(ByVal Value As compCoolCoil)
            m_CoolingCoil = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a zone collection reconciles Members with it. Given zones {A,B} and members for
    ''' {B,C}, the member for C is removed, a new default member is created for A, and B's member is
    ''' kept.
    ''' </summary>
    <OurCategory("LBL_System"), _
    System.ComponentModel.Browsable(False)> _
    Public Overrides Property Zones() As Collections.ObjectModel.Collection(Of Zone)
        Get
            Return MyBase.Zones
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of Zone))
            MyBase.Zones = value
            'go through each member, if the zone has been removed then remove the member
            Dim i As Integer
            ' Walks backwards so removing an entry does not shift the next unvisited index.
            For i = Members.Count - 1 To 0 Step -1
                Dim sm As sysCAVReheatMember
                sm = Members(i)
                ' Membership is tested on the new collection, so a member whose zone was dropped
                ' is removed.
                If Me.Zones.Contains(sm.Zone) = False Then
                    Me.Members.Remove(sm)
                End If
            Next

            'Now go through each zone, if the zone has not got a member then add it
            Dim z As Zone
            For i = Me.Zones.Count - 1 To 0 Step -1
                z = Zones(i)
                ' Every zone in the new collection is pointed back at this system, whether or not
                ' it already had a member.
                z.System = Me

                Dim bFound As Boolean = False
                Dim ii As Integer

                For ii = 0 To Me.Members.Count - 1
                    ' Matches by reference identity, not by equal names or GUIDs.
                    If Me.Members(ii).Zone Is z Then
                        bFound = True
                        Exit For
                    End If
                Next

                If bFound = False Then
                    ' Unlike AddZone, members created here keep their default radiator and damper
                    ' and copy nothing from existing members.
                    Dim sm As New sysCAVReheatMember(Me)
                    sm.Zone = z

                    Me.Members.Add(sm)
                End If
            Next

        End Set
    End Property

    ''' <summary>
    ''' A zone already in Zones is ignored entirely. Otherwise the zone is added, pointed at this
    ''' system, and given a member if none refers to it yet.
    ''' </summary>
    Public Overrides Sub AddZone(ByVal _zone As Zone)
        If Me.Zones.Contains(_zone) = False Then
            Me.Zones.Add(_zone)
            _zone.System = Me

            Dim bFound As Boolean = False
            Dim i As Integer
            'Add the member
            For i = 0 To Me.Members.Count - 1
                If Me.Members(i).Zone Is _zone Then
                    bFound = True
                    Exit For
                End If
            Next

            If bFound = False Then
                Dim sm As New sysCAVReheatMember(Me)
                sm.Zone = _zone
                ' With no existing members, the new member keeps its default radiator and damper.
                If Me.Members.Count > 0 Then
                    'copy details from first member
                    Dim smFirst As sysCAVReheatMember
                    smFirst = Me.Members.First()
                    sm.Description = smFirst.Description
                    ' The clones take Nothing for both lookup dictionaries, so no design-condition
                    ' or group remapping is applied here.
                    sm.Radiator = smFirst.Radiator.Clone(sm, Nothing, Nothing)
                    sm.Damper = smFirst.Damper.Clone(sm, Nothing, Nothing)
                    'seem to need to do each of these to ensure in same group
                    If smFirst.Radiator.Group IsNot Nothing Then
                        sm.Radiator.Group = smFirst.Radiator.Group
                    End If
                    ' Re-run after replacing Radiator and Damper so the member's component
                    ' references point at the clones.
                    sm.InitComponents()
                    sm.Zone.System = Me

                End If
                ' New members go to the end of the list. Export derives each member's group slot
                ' from this position.
                Me.Members.Add(sm)
            End If

        End If
    End Sub


    Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)
        'Sort out Flowrates first
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        Optimiser.MaxFreshAir = FreshAirFan.FlowRate
        'Work out limits
        Dim UL As Double = 150.0
        ' UL ends as the lowest zone upper limit and LL as the highest zone lower limit. For
        ' example, zones with limits 19..26 and 21..28 give LL 21 and UL 26. With no zones they
        ' stay at 150 and -50. The heating coil's maximum off-coil temperature becomes LL plus its
        ' DeltaT, and the cooling coil's minimum becomes UL minus its DeltaT. With LL 21 and
        ' DeltaT 10, that gives 31.
        Dim LL As Double = -50.0

        For Each z In Zones
            If z.UpperLimit < UL Then UL = z.UpperLimit
            If z.LowerLimit > LL Then LL = z.LowerLimit
        Next

        Dim TPDsys As TPD.System = plant.AddSystem
        ' Copying the TPD system's GUID lets RetreieveResults check that results come from the
        ' system made by this export.
        Me.GUID = TPDsys.GUID
        TPDsys.Name = TypeStr & " - " & Name
        Dim ReturnJunc As TPD.Junction = TPDsys.AddJunction
        Dim FreshairJunc As TPD.Junction = TPDsys.AddJunction
        Dim TPDExchanger As TPD.Exchanger = Exchanger.Export(TPDsys, True)
        Dim TPDFreshAirFan As TPD.Fan = FreshAirFan.Export(TPDsys, True)
        Dim TPDExtractFan As TPD.Fan = ExtractFan.Export(TPDsys, True)
        Dim TPDDamper As TPD.Damper = TPDsys.AddDamper
        Dim TPDSystemZone As TPD.SystemZone = TPDsys.AddSystemZone
        Dim TPDOptimiser As TPD.Optimiser = Optimiser.Export(TPDsys, True)
        Dim TPDReturnAirDuct As TPD.Junction = TPDsys.AddJunction
        Dim TPDHeatingCoil As TPD.HeatingCoil = HeatingCoil.Export(TPDsys, True)
        Dim TPDCoolingCoil As TPD.CoolingCoil = CoolingCoil.Export(TPDsys, True)
        ' Stays Nothing unless the pre-heat coil is enabled below.
        Dim TPDHeating2Coil As TPD.HeatingCoil = Nothing

        'Setup Heating Coil off coil and limits
        TPDHeatingCoil.MaximumOffcoil.Value = LL + HeatingCoil.DeltaT

        'Setup Cooling Coil off coil and limits
        TPDCoolingCoil.MinimumOffcoil.Value = UL - CoolingCoil.DeltaT

        'Setup Positions
        ReturnJunc.SetPosition(100, 110)
        ' Fixed drawing coordinates for the schematic.
        FreshairJunc.SetPosition(100, 190)
        TPDExchanger.SetPosition(160, 100)
        TPDOptimiser.SetPosition(240, 100)
        TPDHeatingCoil.SetPosition(350, 100)
        TPDCoolingCoil.SetPosition(310, 100)
        TPDFreshAirFan.SetPosition(390, 100)
        TPDExtractFan.SetPosition(380, 240)
        TPDDamper.SetPosition(530, 90)
        TPDSystemZone.SetPosition(630, 80)
        TPDReturnAirDuct.SetPosition(240, 200)
        'Need to set the direction of the extract fan 
        'as the fan icon obstructs the lower side of the 
        'damper
        TPDExtractFan.SetDirection(TPD.tpdDirection.LeftRight)
        FreshairJunc.SetDirection(TPD.tpdDirection.LeftRight)

        TPDReturnAirDuct.SetDirection(TPD.tpdDirection.UpRight)

        ' When enabled, the pre-heat coil is inserted between ReturnJunc and the exchanger's first
        ' side. Otherwise ReturnJunc feeds the exchanger directly.
        If PreHeatCoil.Enabled = True Then
            TPDHeating2Coil = PreHeatCoil.Export(TPDsys, True)
            TPDHeating2Coil.SetPosition(130, 100)
            TPDsys.AddDuct(ReturnJunc, 1, TPDHeating2Coil, 1)
            TPDsys.AddDuct(TPDHeating2Coil, 1, TPDExchanger, 1)
        Else
            TPDsys.AddDuct(ReturnJunc, 1, TPDExchanger, 1)
        End If
        ' Main path: exchanger, then mixing box, cooling coil, heating coil, supply fan, damper,
        ' zone and extract fan.
        TPDsys.AddDuct(TPDExchanger, 1, TPDOptimiser, 1)
        TPDsys.AddDuct(TPDOptimiser, 1, TPDCoolingCoil, 1)
        TPDsys.AddDuct(TPDCoolingCoil, 1, TPDHeatingCoil, 1)
        ' Kept because both the exchanger controller and the mixing-box controller sense on this
        ' duct.
        Dim TPDDischargeDuct As TPD.Duct = TPDsys.AddDuct(TPDHeatingCoil, 1, TPDFreshAirFan, 1)
        TPDsys.AddDuct(TPDFreshAirFan, 1, TPDDamper, 1)
        TPDsys.AddDuct(TPDDamper, 1, TPDSystemZone, 1)
        ' Kept so that routing nodes can be added to it.
        Dim TPDZoneExtractDuct As TPD.Duct = TPDsys.AddDuct(TPDSystemZone, 1, TPDExtractFan, 1)
        TPDZoneExtractDuct.AddNode(680, 110)
        TPDZoneExtractDuct.AddNode(680, 260)
        TPDsys.AddDuct(TPDExtractFan, 1, TPDReturnAirDuct, 1).AddNode(250, 250)
        TPDsys.AddDuct(TPDReturnAirDuct, 1, TPDExchanger, 2)
        ' The extract air leaving TPDReturnAirDuct feeds both the exchanger's second side and the
        ' mixing box's second inlet. The exchanger's second side then leaves through FreshairJunc.
        TPDsys.AddDuct(TPDReturnAirDuct, 1, TPDOptimiser, 2)
        TPDsys.AddDuct(TPDExchanger, 2, FreshairJunc, 1)
        'Add Temp and Flow Controllers

        Dim HeatingGroupCombiner As TPD.Controller = TPDsys.AddController
        ' Five controllers are created here: a combiner and a zone group controller each for
        ' heating and cooling, plus one for the exchanger.
        HeatingGroupCombiner.Name = tpdxGlobals.RM.GetString("LBL_HeatGroupCombiner")

        Dim HeatingGroup As TPD.Controller = TPDsys.AddController
        HeatingGroup.Name = tpdxGlobals.RM.GetString("LBL_HeatGroup")


        Dim CoolingGroupCombiner As TPD.Controller = TPDsys.AddController
        CoolingGroupCombiner.Name = tpdxGlobals.RM.GetString("LBL_CoolGroupCombiner")


        Dim CoolGroup As TPD.Controller = TPDsys.AddController
        CoolGroup.Name = tpdxGlobals.RM.GetString("LBL_CoolGroup")

        Dim ExchangerCtrl As TPD.Controller = TPDsys.AddController
        ExchangerCtrl.Name = tpdxGlobals.RM.GetString("LBL_PassThroughEx")

        'Set Positions
        HeatingGroupCombiner.SetPosition(370, 160)
        HeatingGroup.SetPosition(570, 160)
        CoolingGroupCombiner.SetPosition(330, 180)
        CoolGroup.SetPosition(540, 180)
        ExchangerCtrl.SetPosition(320, 40)


        'Setup control Arcs
        HeatingGroupCombiner.AddControlArc(TPDHeatingCoil).AddNode(360, 170)
        ' Each combiner drives its coil through a control arc and is chained to its zone group
        ' controller.
        HeatingGroupCombiner.AddChainArc(HeatingGroup).AddNode(380, 170)
        CoolingGroupCombiner.AddControlArc(TPDCoolingCoil).AddNode(320, 190)
        CoolingGroupCombiner.AddChainArc(CoolGroup).AddNode(340, 190)
        ExchangerCtrl.AddControlArc(TPDExchanger).AddNode(180, 50)



        'Set categories

        HeatingGroupCombiner.ControlType = TPD.tpdControlType.CtrlMinSignalWithLL
        ' The heating combiner uses a minimum-signal mode with a lower limit, while the cooling
        ' combiner uses one without.
        CoolingGroupCombiner.ControlType = TPD.tpdControlType.CtrlMinSignalNoLL




        'Setup Zone Control Active and Linked Sensors
        Dim s As TPD.SensorArc
        ' Both group controllers sense the system zone on port 1.
        s = HeatingGroup.AddSensorArcToComponent(TPDSystemZone, 1)
        s.AddNode(645, 170)
        HeatingGroup.SensorArc1 = s
        ' Under LCUKBR() the third argument is -0.25 for heating and +0.25 for cooling. Otherwise
        ' it is 0 for both.
        If LCUKBR() Then
            SetupASCtrl(HeatingGroup, CtrlSetup.ThermLL, -0.25, 0.5)
        Else
            SetupASCtrl(HeatingGroup, CtrlSetup.ThermLL, 0, 0.5)
        End If

        s = CoolGroup.AddSensorArcToComponent(TPDSystemZone, 1)
        s.AddNode(645, 190)
        CoolGroup.SensorArc1 = s
        If LCUKBR() Then
            SetupASCtrl(CoolGroup, CtrlSetup.ThermUL, 0.25, 0.5)
        Else
            SetupASCtrl(CoolGroup, CtrlSetup.ThermUL, 0, 0.5)
        End If


        'Setup Exchanger Control Active
        s = ExchangerCtrl.AddSensorArc(TPDDischargeDuct)
        s.AddNode(380, 50)
        ExchangerCtrl.SensorArc1 = s
        ' The exchanger controller senses the discharge duct in temperature pass-through mode.
        SetupASCtrl(ExchangerCtrl, CtrlSetup.TempPassThrough, 0, 0)


        If LCUKBR() Then
            ' The OR keeps any flags already set by the exchanger export and adds temperature
            ' control under LCUKBR() or heat control otherwise.
            TPDExchanger.Flags = TPDExchanger.Flags Or TPD.tpdExchangerFlags.tpdExchangerTempCtrl
        Else
            TPDExchanger.Flags = TPDExchanger.Flags Or TPD.tpdExchangerFlags.tpdExchangerHeatCtrl
        End If
        'Setup Optimiser Control active
        'Set initial temp control - to pass through fresh will be sorted out later
        Dim TPDOptimiserCtrl As TPD.Controller = TPDsys.AddController
        ' The mixing box gets its own controller, which senses the same discharge duct as the
        ' exchanger controller.
        TPDOptimiserCtrl.SetPosition(320, 70)
        TPDOptimiserCtrl.AddControlArc(TPDOptimiser).AddNode(270, 80)

        s = TPDOptimiserCtrl.AddSensorArc(TPDDischargeDuct)
        s.AddNode(380, 80)
        TPDOptimiserCtrl.SensorArc1 = s

        ' In optimiser mode the controller passes temperature through and is renamed. A plain
        ' mixing box uses AlwaysReturnOne and keeps its default name.
        If Optimiser.Behaviour = MixingBoxType.Optimiser Then
            'Temp Pass Through
            SetupASCtrl(TPDOptimiserCtrl, CtrlSetup.TempPassThrough, 0, 0)
            TPDOptimiserCtrl.Name = tpdxGlobals.RM.GetString("LBL_PassThroughOp")
        Else
            SetupASCtrl(TPDOptimiserCtrl, CtrlSetup.AlwaysReturnOne, 0, 0)
            'Dont add to calendar
        End If
        'Add Appropriate Daytypes to controls
        Dim i As Int32
        Dim dt As TPD.PlantDayType
        ' Calendar day types are indexed from 1 to the count, and the calendar is fetched again on
        ' each pass.
        For i = 1 To (CType(plant.GetEnergyCentre, TPD.EnergyCentre).GetCalendar()).GetDayTypeCount
            dt = (CType(plant.GetEnergyCentre, TPD.EnergyCentre).GetCalendar()).GetDayType(i)
            HeatingGroupCombiner.AddDayType(dt)
            HeatingGroup.AddDayType(dt)
            CoolingGroupCombiner.AddDayType(dt)
            CoolGroup.AddDayType(dt)
            ExchangerCtrl.AddDayType(dt)
            ' Under LCUKBR, a plain mixing box gets no day types on its controller. Every other
            ' controller always gets all of them.
            If Not (LCUKBR() AndAlso Optimiser.Behaviour = MixingBoxType.MixingBox) Then
                TPDOptimiserCtrl.AddDayType(dt)
            End If
        Next


        'Setup Groups for proportional/zonal control if used
        Dim ABGAC(1) As TPD.SystemComponent, PGC(1) As TPD.Controller

        ' The group template pairs the damper and system zone with the two zone group controllers.
        ABGAC(0) = TPDDamper
        ABGAC(1) = TPDSystemZone

        PGC(0) = HeatingGroup
        PGC(1) = CoolGroup
        Dim TPDGroup As TPD.ComponentGroup = TPDsys.AddGroup(ABGAC, PGC)
        ' The group is repeated once per member, so each member gets its own damper and zone slot.
        TPDGroup.SetMultiplicity(Members.Count)
        For Each m As sysCAVReheatMember In Members
            m.Damper.Name = FmtStr("FMT_NameDamper", m.Zone.Name)
            m.Radiator.Name = FmtStr("FMT_NameRadiator", m.Zone.Name)
            ' Slots are counted from 3 in pairs: member index 0 uses 3 (damper) and 4 (zone),
            ' index 1 uses 5 and 6, and so on. Slots 1 and 2 are never addressed by this formula.
            Dim SZDamper As TPD.Damper = m.Damper.Export(TPDGroup.GetComponent(2 + Members.IndexOf(m) * 2 + 1), False)
            Dim SZone As TPD.SystemZone = m.Zone.Export(TPDGroup.GetComponent(2 + Members.IndexOf(m) * 2 + 2), False, Optimiser, FreshAirFan)
            ' The radiator is exported into the member's zone rather than into the group.
            Dim SZRad As TPD.Radiator = CType(m.Radiator.Export(SZone, True), TPD.Radiator)

            'Need to amend the design condition on the radiator, depends upon system
            If CoolingCoil.DesignCondition IsNot Nothing Then
                SZRad.Duty.AddDesignCondition(CoolingCoil.DesignCondition.TPDObject)
            End If

            ' The damper capacity is taken from the floor area in the zone's load.
            SZDamper.Capacity = m.Zone.GetZoneLoad(TPDsys.GetPlantRoom.GetEnergyCentre).FloorArea
            ' Under LCUKBR() the null design condition is removed from the radiator duty.
            ' Otherwise it is added, and with a sized supply fan the zone's sized flow uses the
            ' heating and cooling coil DeltaT values.
            If LCUKBR() Then
                SZRad.Duty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
            Else
                SZRad.Duty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
                If FreshAirFan.FanType = FanType.Sized Then
                    CType(SZone.FlowRate, TPD.ISizedFlowVariable).SizeValue1 = HeatingCoil.DeltaT
                    CType(SZone.FlowRate, TPD.ISizedFlowVariable).SizeValue2 = CoolingCoil.DeltaT
                End If
            End If


        Next

        'We have made it - add in common multipliers

        TPDsys.Multiplicity = Multiplicity
        TPDsys.Description = Description

        ' Outside LCUKBR(), the fans and mixing box switch to DeltaT-with-heating-control flow
        ' types and the minimum fresh air becomes size-typed.
        If Not LCUKBR() Then
            'Set additional properties so that everything determined by secondary model
            TPDOptimiser.MinFreshAirType = TPD.tpdFlowRateType.tpdOptimiserFlowRateSizeType
            TPDFreshAirFan.DesignFlowType = TPD.tpdFlowRateType.tpdFanFlowRateDeltaT_HtgCtrl
            TPDExtractFan.DesignFlowType = TPD.tpdFlowRateType.tpdFanFlowRateDeltaT_HtgCtrl
            TPDOptimiser.DesignFlowType = TPD.tpdFlowRateType.tpdFanFlowRateDeltaT_HtgCtrl


        End If
    End Sub


    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        'make a schedule for the system
        Optimiser.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOptimiserOccValue1
        ' The schedule is always set first, but a plain mixing box has it removed again, so only
        ' optimiser mode keeps it.
        If Optimiser.Behaviour = MixingBoxType.MixingBox Then
            Optimiser.TPDObject.RemoveSchedule()
        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh system, replaces every component with a clone remapped through dcs and grps,
    ''' and copies GUID and export settings. Zones must be mapped before members are copied, because
    ''' assigning Zones creates the new members.
    ''' </summary>
    Public Overrides Function Clone(ByVal model As Model, ByVal zones As Dictionary(Of String, Zone), ByVal grps As Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim asys As New sysCAVReheat(model)
        asys.Description = Description
        asys.Multiplicity = Multiplicity
        asys.Name = Name
        asys.GUID = Me.GUID
        asys.ExcludeFromExport = Me.ExcludeFromExport
        'clone the components
        asys.ExtractFan = ExtractFan.Clone(asys, dcs, grps)
        asys.FreshAirFan = FreshAirFan.Clone(asys, dcs, grps)
        asys.Exchanger = Exchanger.Clone(asys, dcs, grps)
        asys.Optimiser = Optimiser.Clone(asys, dcs, grps)
        asys.HeatingCoil = HeatingCoil.Clone(asys, dcs, grps)
        asys.CoolingCoil = CoolingCoil.Clone(asys, dcs, grps)
        asys.PreHeatCoil = PreHeatCoil.Clone(asys, dcs, grps)

        'set up references to components
        asys.InitComponents()

        Dim newZones As New Collections.ObjectModel.Collection(Of Zone)
        For Each z As Zone In Me.Zones
            ' Each source zone is looked up by GUID. A GUID missing from the dictionary makes the
            ' indexer throw KeyNotFoundException.
            newZones.Add(zones(z.GUID))
        Next
        ' This runs the Zones setter, which creates one default member per zone and points each
        ' zone at asys.
        asys.Zones = newZones

        'clone members
        For Each m As sysCAVReheatMember In asys.Members
            Dim sm As sysCAVReheatMember
            ' Pairs each new member with the source member for the same zone GUID, then overwrites
            ' the defaults with remapped clones.
            sm = Me.FindMemberByGUID(m.Zone.GUID)
            m.Description = sm.Description
            m.Radiator = sm.Radiator.Clone(m, dcs, grps)
            m.Damper = sm.Damper.Clone(m, dcs, grps)
            m.Zone.System = asys
            'copy over the extract options
            sm.CopyAdditionalExtractOptionsToArgObject(m, grps, dcs)
            m.InitComponents()
        Next

        ' The regulations object is cloned only when present. Otherwise the clone keeps whatever
        ' its constructor left.
        If RegsObject IsNot Nothing Then
            asys.RegsObject = RegsObject.Clone(model)
        End If
        Return asys
    End Function


    ''' <summary>
    ''' Creates the store on first use, then records the fan SFPs and heat-gain factors and the
    ''' exchanger efficiencies, marking all three groups as set. If any step throws, the base
    ''' implementation runs instead.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        If Me.PropertyTransferStore Is Nothing Then
            Me.PropertyTransferStore = New PropertyTransferStore
        End If

        Try
            With Me.PropertyTransferStore
                .SupplyFanSet = True
                .SupplyFanSFP = Me.FreshAirFan.SFP
                .SupplyFanHeatGain = Me.FreshAirFan.HeatGainFactor
                .ExtractFanSet = True
                .ExtractFanSFP = Me.ExtractFan.SFP
                .ExtractFanHeatGain = Me.ExtractFan.HeatGainFactor
                .ExchangerSet = True
                .ExchangerSensEff = Me.Exchanger.SensibleEfficiency
                .ExchangerLateEff = Me.Exchanger.LatentEfficiency
                If LCUKBR() Then .AmendForUKBR()
            End With

        Catch
            DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()

        End Try
    End Sub


    ''' <summary>
    ''' Only the groups whose flags are set are copied back. If the store is Nothing, the first
    ''' member access throws, and the base implementation is run instead.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            With Me.PropertyTransferStore
                If .SupplyFanSet Then
                    Me.FreshAirFan.SFP = .SupplyFanSFP
                    Me.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                End If
                If .ExtractFanSet Then
                    Me.ExtractFan.SFP = .ExtractFanSFP
                    Me.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                End If
                If .ExchangerSet Then
                    Me.Exchanger.SensibleEfficiency = .ExchangerSensEff
                    Me.Exchanger.LatentEfficiency = .ExchangerLateEff
                End If
            End With

        Catch ex As Exception
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        ' The base data is written or read first, then each component under a fixed element name
        ' that both reading and writing use.
        MyBase.Serialise(node)
        node.Serialise("Exchanger", m_Exchanger, Me)
        node.Serialise("FreshAirFan", m_FreshAirFan, Me)
        node.Serialise("ExtractFan", m_ExtractFan, Me)
        node.Serialise("Optimiser", m_Optimiser, Me)
        node.Serialise("HeatingCoil", m_HeatingCoil, Me)
        node.Serialise("CoolingCoil", m_CoolingCoil, Me)
        node.Serialise("PreHeatCoil", m_PreHeatCoil, Me)
        'Check we are reading in, reset references to subcomponents
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

    ''' <summary>
    ''' Requires the TPD system produced by this object's last Export, because Export copied that
    ''' system's GUID into Me.GUID.
    ''' </summary>
    Public Overrides Sub RetreieveResults(ByVal tpdSystem As TPD.System)
        'read in the system results from the calculated tpd model

        'first check that this is the same system
        If tpdSystem.GUID <> Me.GUID Then
            Throw New Exception("Retreiving Results for the incorrect air side system!")
        End If

        'First get zone results, ie radiators for each zone
        For Each m As sysCAVReheatMember In Members
            ' Each member's radiator is located in the TPD system by its GUID.
            m.RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(m.Radiator.GUID))
        Next

        'Need to process main heating coil monthly values for carbon calculations
        Dim TPDOA As TPD.HeatingCoil = TryCast(tpdSystem.GetComponentByGUID(HeatingCoil.GUID), TPD.HeatingCoil)
        ' If the heating coil is missing or has another type, TryCast yields Nothing and
        ' MonthlyAHUHeating keeps its previous value.
        If TPDOA IsNot Nothing Then
            HeatingCoil.TPDObject = TPDOA
            MonthlyAHUHeating = HeatingCoil.getHeatingDemandFromHeatingCoil
        End If

    End Sub

End Class
