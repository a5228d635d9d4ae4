''' <summary>
''' A single-zone VAV baseline system, labelled and exported as baseline system 11, that keeps one
''' member per zone and links every member's coils to one cooling circuit and one heating circuit.
''' The circuit-creating constructor reuses the cooling circuit of another system of this exact type
''' in the model, or builds a new one, and takes heating from GetNPOSharedHotWaterCircuit. Assigning
''' Zones or calling AddZone keeps Members in step with the zones and runs SetupMember, which reads
''' both circuit fields, so the circuits must be set before any zone is assigned. Export writes each
''' member as its own TPD system with ducts and controllers, and Clone, ClearSystem and Serialise
''' copy, remove or restore the circuit links.
''' </summary>
Public Class npoSZVAV
    Inherits HVACSystem

    'setting CreateNewCircuits to false is handy for setup when we want to create a whole system without auto creating a new cooling circuit
    Sub New(model As Model, CreateNewCircuits As Boolean)
        MyBase.New(model)
        If CreateNewCircuits Then

            Dim asNew As Boolean = True
            ' The first other system of exactly this type donates its cooling circuit, so all such
            ' systems in a model share one cooling circuit. GetType Is means subclasses of
            ' npoSZVAV are not matched.
            For Each sys As HVACSystem In model.Systems
                If sys IsNot Me AndAlso sys.GetType Is GetType(npoSZVAV) Then
                    asNew = False
                    ' If the donor's own circuit was never set, this system also gets Nothing
                    ' here.
                    coolCircField = DirectCast(DirectCast(sys, npoSZVAV).CoolCircuit, npoCooling)
                    Exit For
                End If
            Next

            If asNew = True Then
                Dim cg As New CoolGroup(model.Plantroom)
                ' This only runs for the first system of this type in the model, so later systems
                ' find and reuse this circuit.
                Dim c As New npoCooling(cg, 11)
                c.Locked = True

                ' Listing the circuit in Plantroom.Circuits is what lets ClearSystem remove it
                ' later and lets Serialise store it as an index.
                model.Plantroom.Circuits.Add(c)
                c.CoolingTower.NPOTowerType = tpdxEnums.NPOVersion.v2013
                ' Design values are written in Fahrenheit: Temperature_CfromF is used for the
                ' absolute wet-bulb and DeltaT_CfromF for the range and approach differences.
                c.CoolingTower.DesignExternalWetbulb = Temperature_CfromF(35)
                c.CoolingTower.DesignDeltaT = DeltaT_CfromF(10)
                c.CoolingTower.DesignApproach = DeltaT_CfromF(10)
                coolCircField = c
            End If

            'heating
            heatCircField = GetNPOSharedHotWaterCircuit(Me, True)
        End If
    End Sub

    ''' <summary>
    ''' Leaves both circuit fields Nothing; SetCoolCirc/SetHeatCirc or Serialise must fill them
    ''' before zones are assigned, because SetupMember dereferences them.
    ''' </summary>
    Sub New(model As Model)
        MyBase.New(model)
    End Sub

    ''' <summary>
    ''' Stored as npoCooling so its CoolGroup can be reached, but exposed only as BaseCircuit.
    ''' </summary>
    Private coolCircField As npoCooling = Nothing
    Public ReadOnly Property CoolCircuit() As BaseCircuit
        Get
            Return coolCircField
        End Get
    End Property

    Private heatCircField As npoHeating = Nothing
    Public ReadOnly Property HeatCircuit() As BaseCircuit
        Get
            Return heatCircField
        End Get
    End Property

    'SZ_VAV sim - REQUIRED
    Public Overrides ReadOnly Property IsAshrae() As Boolean
        Get
            Return True
        End Get
    End Property

    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysBaseline11
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return FmtStr("FMT_BaselineSystemNo", "11")
        End Get
    End Property

    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Set(value As System.Collections.ObjectModel.Collection(Of Zone))
            ' The base setter runs first because the loops below read the new collection back
            ' through the Zones getter.
            MyBase.Zones = value

            'remove any members for zones not in the system now
            For i As Integer = Members.Count - 1 To 0 Step -1
                ' The cast assumes every member in Members is an npoSZVAVMember.
                Dim Member As npoSZVAVMember = DirectCast(Members(i), npoSZVAVMember)
                If Not Zones.Contains(Member.Zone) Then
                    Members.Remove(Member)
                End If
            Next

            'add or reuse a member for each zone now in the system
            For i As Integer = Zones.Count - 1 To 0 Step -1
                Dim z As Zone = Zones(i)
                ' Every zone in the new list is claimed by this system, including zones that
                ' already had a member.
                z.System = Me

                Dim exists As Boolean = False
                For j As Integer = 0 To Members.Count - 1
                    If Members(j).Zone Is z Then
                        exists = True
                        Exit For
                    End If
                Next
                If Not exists Then
                    ' Unlike AddZone, a member made here copies no description and gets no
                    ' InitComponents call.
                    Dim Member As New npoSZVAVMember(Me)
                    Member.Zone = z
                    Members.Add(Member)
                End If
            Next
            'set member references and make sure cooling and heating circuits are set up on each
            'group level coill/exchanger/fans are not intended to be different in each member
            For Each Member As npoSZVAVMember In Members
                SetupMember(Member)
            Next
        End Set
        Get
            Return ZonesField
        End Get
    End Property

    Public Overrides Sub AddZone(_zone As Zone)
        ' Adding a zone that is already present does nothing, so duplicates never reach Zones or
        ' Members.
        If Zones.Contains(_zone) Then Exit Sub
        ' Adds straight to the collection rather than through the Zones setter, so existing
        ' members are not re-synchronised or reset.
        Zones.Add(_zone)
        _zone.System = Me

        Dim exists As Boolean = False
        For i As Integer = 0 To Members.Count - 1
            If Members(i).Zone Is _zone Then
                exists = True
                Exit For
            End If
        Next
        If Not exists Then
            Dim Member As New npoSZVAVMember(Me)
            Member.Zone = _zone
            ' A new member takes its description from the first existing member and only then is
            ' initialised; the very first member of an empty system gets neither step.
            If Members.Count > 0 Then
                Dim ndMem As npoSZVAVMember = DirectCast(Members.First, npoSZVAVMember)
                Member.Description = ndMem.Description
                Member.InitComponents()
                Member.Zone.System = Me
            End If

            Members.Add(Member)
            ' Only the new member is set up, so customised settings on other members survive.
            SetupMember(Member)
        End If
    End Sub

    ''' <summary>
    ''' Requires both coolCircField and heatCircField to be set. The heating coil and preheat coil
    ''' share the heating circuit's group.
    ''' </summary>
    Private Sub SetupMember(_mem As npoSZVAVMember)
        _mem.CoolingCoil.CoolGroup = coolCircField.CoolGroup
        _mem.HeatingCoil.HeatingGroup = heatCircField.HeatGroup
        _mem.PreHeatCoil.HeatingGroup = heatCircField.HeatGroup
        ' Coils are sized with margins: 1.15 for cooling and 1.25 for heating, each with a 20 °F
        ' design difference.
        _mem.CoolingCoil.SizeFraction = 1.15
        _mem.HeatingCoil.SizeFraction = 1.25
        _mem.CoolingCoil.DeltaT = DeltaT_CfromF(20)
        _mem.HeatingCoil.DeltaT = DeltaT_CfromF(20)
        _mem.Exchanger.SensibleEfficiency = 0.5
        _mem.Exchanger.LatentEfficiency = 0.5
        _mem.Exchanger.EnthLatentExchange = True
        _mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox
        _mem.Optimiser.HighLimitShutoff = Temperature_CfromF(70)
        ' With SpecialOptions 1, Export takes the temperature branch for the low extract
        ' controller rather than the enthalpy branch, which needs 2.
        _mem.Optimiser.SpecialOptions = 1
    End Sub

    Public Overrides Sub Export(plant As TPD.PlantRoom)

        ' Each member becomes a separate TPD system, so a system with three zones exports three
        ' systems.
        For Each Member As npoSZVAVMember In Members

            Member.FreshAirFan.FlowRate = Member.FreshAirFan.FlowRate
            ' The optimiser's maximum fresh air is tied to the supply fan's flow, letting the
            ' economiser go up to full fan flow.
            Member.Optimiser.MaxFreshAir = Member.FreshAirFan.FlowRate

            Dim tpdSys As TPD.System = plant.AddSystem()
            ' With several members, GUID ends up holding the GUID of the last exported system.
            GUID = tpdSys.GUID
            ' The system type is recorded in the energy centre's data store under a key that
            ' includes the new system's GUID.
            tpdSys.GetPlantRoom().GetEnergyCentre().DataStore.SetInt("AshraeSystemType" & tpdSys.GUID, 11)

            Dim preheat As TPD.HeatingCoil = Nothing

            ' A single member keeps the system's own name; several members are told apart by zone
            ' name, for example "… - Office".
            If Members.Count = 1 Then
                tpdSys.Name = TypeStr & " - " & Name
            Else
                tpdSys.Name = TypeStr & " - " & Member.Zone.Name
            End If

            'junctions
            Dim j1 As TPD.Junction = tpdSys.AddJunction, j2 As TPD.Junction = tpdSys.AddJunction

            'COMPONENTS
            Dim hex As TPD.Exchanger = DirectCast(Member.Exchanger.Export(tpdSys, True), TPD.Exchanger)
            Dim cf As TPD.Fan = DirectCast(Member.FreshAirFan.Export(tpdSys, True), TPD.Fan)
            Dim ef As TPD.Fan = DirectCast(Member.ExtractFan.Export(tpdSys, True), TPD.Fan)
            Dim z As TPD.SystemZone = Member.Zone.Export(tpdSys, True, Member.Optimiser, Member.FreshAirFan)
            Dim oif As TPD.Optimiser = DirectCast(Member.Optimiser.Export(tpdSys, True), TPD.Optimiser)
            Dim mixer As TPD.Junction = tpdSys.AddJunction()
            Dim hc As TPD.HeatingCoil = DirectCast(Member.HeatingCoil.Export(tpdSys, True), TPD.HeatingCoil)
            Dim cc As TPD.CoolingCoil = DirectCast(Member.CoolingCoil.Export(tpdSys, True), TPD.CoolingCoil)

            'component positions
            j1.SetPosition(100, 110)
            j2.SetPosition(100, 190)
            hex.SetPosition(160, 100)
            oif.SetPosition(240, 100)
            hc.SetPosition(370, 100)
            cc.SetPosition(330, 100)
            cf.SetPosition(430, 100)
            ef.SetPosition(420, 240)
            z.SetPosition(570, 80)
            mixer.SetPosition(240, 200)

            'component directions
            ef.SetDirection(TPD.tpdDirection.tpd_Up)
            j2.SetDirection(TPD.tpdDirection.tpd_Up)
            mixer.SetDirection(TPD.tpdDirection.tpd_Down)

            ' The coldest the coil may supply is the zone upper limit minus the coil difference:
            ' an upper limit of 24 and a DeltaT of 11 gives 13.
            Dim offCoilTemp As Double = Member.Zone.UpperLimit - Member.CoolingCoil.DeltaT
            cc.MinimumOffcoil.Value = offCoilTemp

            Dim dhw As TPD.Duct = Nothing

            'preheat
            If Member.PreHeatCoil.Enabled = True Then
                preheat = DirectCast(Member.PreHeatCoil.Export(tpdSys, True), TPD.HeatingCoil)
                preheat.SetPosition(130, 100)
                dhw = tpdSys.AddDuct(j1, 1, preheat, 1)
                tpdSys.AddDuct(preheat, 1, hex, 1)
            Else
                dhw = tpdSys.AddDuct(j1, 1, hex, 1)
            End If

            ' Supply path: hex, optimiser, cooling coil, heating coil, supply fan, zone; the
            ' extract runs zone to extract fan to mixer, then splits to the exchanger's second
            ' side and the optimiser's recirculation port, and leaves by j2.
            tpdSys.AddDuct(hex, 1, oif, 1)
            tpdSys.AddDuct(oif, 1, cc, 1)
            tpdSys.AddDuct(cc, 1, hc, 1)
            Dim d3 As TPD.Duct = tpdSys.AddDuct(hc, 1, cf, 1)
            tpdSys.AddDuct(cf, 1, z, 1)

            Dim d4 As TPD.Duct = tpdSys.AddDuct(z, 1, ef, 1)
            ' Nodes only route the drawn duct around the other components.
            d4.AddNode(650, 110)
            d4.AddNode(650, 260)

            'extract duct
            Dim d6 As TPD.Duct = tpdSys.AddDuct(ef, 1, mixer, 1)
            d6.AddNode(250, 250)

            tpdSys.AddDuct(mixer, 1, hex, 2)
            tpdSys.AddDuct(mixer, 1, oif, 2)
            tpdSys.AddDuct(hex, 2, j2, 1)

            'CONTROLLERS
            Dim ctrlPass As TPD.Controller = tpdSys.AddController
            ' The pass-through controller drives the exchanger from d3, the duct between heating
            ' coil and supply fan.
            ctrlPass.Name = RM.GetString("LBL_PassThrough")
            ctrlPass.SetPosition(360, 30)
            ctrlPass.AddControlArc(hex).AddNode(180, 40)
            Dim sarcPT As TPD.SensorArc = ctrlPass.AddSensorArc(d3)
            sarcPT.AddNode(410, 40)
            ctrlPass.SensorArc1 = sarcPT
            SetupASCtrl(ctrlPass, tpdxEnums.CtrlSetup.TempPassThrough, 0.0, 0.0)

            hex.Flags = hex.Flags Or 2

            Dim ctrlExtract As TPD.Controller = tpdSys.AddController()
            Dim ctrlExLow As TPD.Controller = tpdSys.AddController()
            Dim ctrlExHigh As TPD.Controller = tpdSys.AddController()
            Dim ctrlFreshAir As TPD.Controller = tpdSys.AddController


            'control positions
            ctrlExtract.SetPosition(270, 60)
            ctrlExLow.SetPosition(200, 60)
            ctrlExHigh.SetPosition(320, 60)
            ctrlFreshAir.SetPosition(300, 180)

            'extract control
            ctrlExtract.AddControlArc(oif)
            ' Low, fresh-air and high controllers are chained under the extract controller, which
            ' drives the optimiser as percent open; their ports are 0, 1 and 2.
            Dim caExLow As TPD.ControlArc = ctrlExtract.AddChainArc(ctrlExLow)
            Dim caExHigh As TPD.ControlArc = ctrlExtract.AddChainArc(ctrlExHigh)
            Dim caFreshAir As TPD.ControlArc = ctrlExtract.AddChainArc(ctrlFreshAir)
            caExLow.AddNode(270, 70)   'mimic BASSim
            caExHigh.AddNode(270, 70)
            caFreshAir.AddNode(310, 80)

            Dim sarcExHigh As TPD.SensorArc = ctrlExHigh.AddSensorArc(d3)
            Dim sarcExLow As TPD.SensorArc = ctrlExLow.AddSensorArc(dhw)
            sarcExHigh.AddNode(410, 70)
            sarcExLow.AddNode(140, 70)
            ctrlExtract.ControlType = TPD.tpdControlType.tpd_CT_PercentOpen
            caExLow.ControlPort = 0
            caFreshAir.ControlPort = 1
            caExHigh.ControlPort = 2
            ctrlExLow.SensorArc1 = sarcExLow

            'bypass
            If Member.Optimiser.SpecialOptions = 2 Then 'enthalpy
                SetupASCtrl(ctrlExLow, tpdxEnums.CtrlSetup.EnthLowZero, Member.Optimiser.HighLimitShutoff, 0.01)
            Else
                SetupASCtrl(ctrlExLow, tpdxEnums.CtrlSetup.TempLowZero, Member.Optimiser.HighLimitShutoff, 0.01)
            End If
            ' The default behaviour set in SetupMember is MixingBox, so this minimum applies only
            ' when Behaviour has been changed to Optimiser.
            If Member.Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                ctrlExLow.Min = 1
            End If

            'mixing
            ctrlFreshAir.SensorArc1 = ctrlFreshAir.AddSensorArc(d6)
            SetupASCtrl(ctrlFreshAir, tpdxEnums.CtrlSetup.TempPassThrough, 0.0, 0.0)

            ctrlExHigh.SensorArc1 = sarcExHigh
            SetupASCtrl(ctrlExHigh, tpdxEnums.CtrlSetup.TempPassThrough, 0.0, 0.0)

            'cooling controller
            Dim ctrlCoolCoil As TPD.Controller = tpdSys.AddController

            ctrlCoolCoil.SetPosition(550, 200)
            ctrlCoolCoil.AddControlArc(cc).AddNode(340, 210)
            ' Cooling, heating and fan controllers all sense the zone through port 1.
            Dim sarcCool As TPD.SensorArc = ctrlCoolCoil.AddSensorArcToComponent(z, 1)
            sarcCool.AddNode(585, 210) '585 - sensor symbol is 8 wide
            ctrlCoolCoil.SensorArc1 = sarcCool
            ' The cooling coil acts on the zone upper limit with a band from -0.25 to +0.25.
            SetupASCtrl(ctrlCoolCoil, tpdxEnums.CtrlSetup.ThermUL, -0.25, 0.25)

            'define max warm air for extra options set 2
            If Member.CoolingCoil.UsesExtraOption(tpdxEnums.ExtraCoolCoilOption.SupplyTempReset) Then
                cc.MinimumOffcoil.ClearModifiers()
                Dim mmt As TPD.ProfileDataModifierTable = cc.MinimumOffcoil.AddModifierTable()
                mmt.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpd_PDM_Addition
                mmt.Clear()
                mmt.SetVariable(1, TPD.tpdProfileDataVariableType.tpd_PDVT_DewPoint)
                mmt.AddPoint(0.5, Member.Zone.UpperLimit - Member.CoolingCoil.DeltaT + Member.CoolingCoil.DehumDewpoint)
                mmt.AddPoint(0.6, Member.Zone.UpperLimit - Member.CoolingCoil.DeltaT)
            End If


            'heating controller so that zone temp doesn't fall below threshold - to stop pipes cracking etc
            Dim ctrlHeatCoil As TPD.Controller = tpdSys.AddController()
            ctrlHeatCoil.SetPosition(520, 180)
            ctrlHeatCoil.AddControlArc(hc).AddNode(380, 190)
            Dim sarcHeat As TPD.SensorArc = ctrlHeatCoil.AddSensorArcToComponent(z, 1)
            sarcHeat.AddNode(585, 190) '585 - sensor symbol is 8 wide
            ctrlHeatCoil.SensorArc1 = sarcHeat
            ' The heating coil acts on the zone lower limit with a band of 0 to 0.5.
            SetupASCtrl(ctrlHeatCoil, tpdxEnums.CtrlSetup.ThermLL, 0.0, 0.5)

            'controller to open/close fans depending on lower temp limits
            Dim ctrlFans As TPD.Controller = tpdSys.AddController

            ctrlFans.SetPosition(480, 160)
            ctrlFans.AddControlArc(cf).AddNode(450, 170)
            ctrlFans.AddControlArc(ef).AddNode(460, 170)
            Dim sarcFans As TPD.SensorArc = ctrlFans.AddSensorArcToComponent(z, 1)
            sarcFans.AddNode(585, 170) '585 - sensor symbol is 8 wide
            ctrlFans.SensorArc1 = sarcFans
            ' Supply and extract fans share one controller, so both follow the same
            ' zone-temperature signal.
            SetupASCtrl(ctrlFans, tpdxEnums.CtrlSetup.ThermUL, 0.0, 0.25)

            ' Day types are indexed from 1; every controller gets every day type, and a controller
            ' added above must also be added here or it will have no day types.
            For i As Integer = 1 To plant.GetEnergyCentre().GetCalendar().GetDayTypeCount()
                Dim dt As TPD.PlantDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(i)
                ctrlHeatCoil.AddDayType(dt)
                ctrlCoolCoil.AddDayType(dt)
                ctrlPass.AddDayType(dt)
                ctrlFans.AddDayType(dt)
                ctrlExLow.AddDayType(dt)
                ctrlExtract.AddDayType(dt)
                ctrlFreshAir.AddDayType(dt)
                ctrlExHigh.AddDayType(dt)
            Next

            tpdSys.Multiplicity = Member.Multiplicity

            ' Only sized fans pass the coil differences to the zone's flow sizing.
            If Member.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                z.FlowRate.SizeValue1 = Member.HeatingCoil.DeltaT
                z.FlowRate.SizeValue2 = Member.CoolingCoil.DeltaT
            End If

            'minimum flow type
            cf.MinimumFlowType = TPD.tpdFlowRateType.tpd_RT_Fraction
            ef.MinimumFlowType = TPD.tpdFlowRateType.tpd_RT_Fraction
            oif.MinFreshAirType = TPD.tpdFlowRateType.tpd_RT_Fraction

            'minimum flow as percentage
            cf.MinimumFlowFraction = 0.5
            ef.MinimumFlowFraction = 0.5

            'design flow type
            cf.DesignFlowType = TPD.tpdFlowRateType.tpd_RT_Flowrate
            ef.DesignFlowType = TPD.tpdFlowRateType.tpd_RT_Flowrate
            oif.DesignFlowType = TPD.tpdFlowRateType.tpd_RT_Flowrate

        Next
    End Sub

    Public Overrides Function Clone(model As Model, zoneMap As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        ' Building the clone with circuit creation on means it shares the cooling circuit of an
        ' existing system of this type, such as this one, and takes the shared hot-water circuit.
        Dim cln As New npoSZVAV(model, True) With {.Description = Description, .Multiplicity = Multiplicity, .Name = Name, .GUID = GUID, .ExcludeFromExport = ExcludeFromExport}
        cln.InitComponents()
        Dim zs As New System.Collections.ObjectModel.Collection(Of Zone)
        For Each z As Zone In Zones
            ' Every source zone's GUID must be a key in zoneMap, or the lookup throws.
            zs.Add(zoneMap(z.GUID))
        Next
        ' Assigning through the setter creates one member per mapped zone and applies SetupMember
        ' before the components are replaced below.
        cln.Zones = zs

        'copy components
        For Each Member As npoSZVAVMember In cln.Members
            ' The source member is looked up by the new zone's GUID, so this only finds it when
            ' the mapped zone keeps the source zone's GUID.
            Dim s As npoSZVAVMember = DirectCast(FindMemberByGUID(Member.Zone.GUID), npoSZVAVMember)
            Member.Description = s.Description
            ' Cloned components overwrite what SetupMember applied, so the clone keeps the
            ' source's settings rather than the defaults.
            Member.ExtractFan = DirectCast(s.ExtractFan.Clone(Member, dcs, grps), compFan)
            Member.FreshAirFan = DirectCast(s.FreshAirFan.Clone(Member, dcs, grps), compFan)
            Member.Exchanger = DirectCast(s.Exchanger.Clone(Member, dcs, grps), compExchanger)
            Member.Optimiser = DirectCast(s.Optimiser.Clone(Member, dcs, grps), compOptimiser)
            Member.HeatingCoil = DirectCast(s.HeatingCoil.Clone(Member, dcs, grps), compHeatCoil)
            Member.CoolingCoil = DirectCast(s.CoolingCoil.Clone(Member, dcs, grps), compCoolCoil)
            Member.PreHeatCoil = DirectCast(s.PreHeatCoil.Clone(Member, dcs, grps), compPreHeat)
            Member.InitComponents()
            Member.Zone.System = cln
        Next

        If RegsObject IsNot Nothing Then
            ' The regulations object is cloned against the target model only if the source has
            ' one.
            cln.RegsObject = RegsObject.Clone(model)
        End If

        Return cln
    End Function

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        'nothing to do
    End Sub

    Public Overrides Sub UpdatePropertyTransferStore()
        ' A fresh empty store is created, so no properties are carried across a type change.
        Me.PropertyTransferStore = New PropertyTransferStore()
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        Me.PropertyTransferStore = Nothing
    End Sub

    Public Overrides Sub ClearSystem(newType As tpdxEnums.SystemType)

        'remove any previous cooling plant group and circuits
        If MustClearSeparate(Me) Then
            Project.Plantroom.CoolGroups.Remove(coolCircField.CoolGroup)
            Project.Plantroom.Circuits.Remove(coolCircField)
        End If

        ' The heating circuit is shared, so its removal depends on the new type and on the shared
        ' heating plant.
        If MustClearShared(Me, newType, GetNPOSharedPlant(tpdxEnums.GroupType.Heating)) Then
            Project.Plantroom.HeatGroups.Remove(heatCircField.HeatGroup)
            Project.Plantroom.Circuits.Remove(heatCircField)
        End If
    End Sub

    ''' <summary>
    ''' Used by the Serialise read callback and by setup code that builds systems with
    ''' CreateNewCircuits false.
    ''' </summary>
    Public Sub SetCoolCirc(y As npoCooling)
        coolCircField = y
    End Sub

    Public Sub SetHeatCirc(y As npoHeating)
        heatCircField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        'shared cooling circuit
        node.SerialiseIndex(Of BaseCircuit)("coolCirc", Project.Plantroom.Circuits, coolCircField,
            Sub(c)
                SetCoolCirc(c)
            End Sub)
        node.SerialiseIndex(Of BaseCircuit)("heatCirc", Project.Plantroom.Circuits, heatCircField,
            Sub(c)
                SetHeatCirc(c)
            End Sub)

        ' On read, components are initialised only after both circuit links have been restored.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub
End Class
