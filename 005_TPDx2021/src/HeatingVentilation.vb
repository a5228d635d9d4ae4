' Models a heating and ventilation air system as a shared set of plant components plus one member
' per attached zone, and exports it to the TPD plant room. npoHeatingVentilation owns the preheat
' coil, exchanger, supply fan, mixing box and heating coil. Each npoHeatingVentilationMember owns
' only its zone, damper and zone heating, and forwards every other component property to the
' parent. The Zones setter and AddZone keep members paired one-to-one with zones, and SetupMember
' pushes the fixed settings and the shared fuel or electric group onto them. npoSystem9 and
' npoSystem10 fix the Type, and Type decides which group is used during construction, setup,
' export, cloning and clearing.
Imports System.Collections.ObjectModel
Imports TPD

Public Class npoHeatingVentilation
    Inherits HVACSystem

    ''' <summary>
    ''' Shared fuel group, used only when Type is sysBaseline9; it is set by the two-argument
    ''' constructor, SetHeatFuel, Clone or deserialisation.
    ''' </summary>
    Private heatFuelField As FuelGroup = Nothing
    Public ReadOnly Property HeatFuel() As FuelGroup
        Get
            Return heatFuelField
        End Get
    End Property

    ''' <summary>
    ''' Shared electric group; the two-argument constructor assigns it for every Type other than
    ''' sysBaseline9.
    ''' </summary>
    Private heatElecField As ElecGroup = Nothing
    Public ReadOnly Property HeatElec() As ElecGroup
        Get
            Return heatElecField
        End Get
    End Property

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones() As Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As Collection(Of Zone))
            ' The base setter stores the new list, which the reads of Zones below then return
            ' through ZonesField.
            MyBase.Zones = value

            'Remove any members not associated with a current zone
            For i As Integer = Members.Count - 1 To 0 Step -1
                ' The loop runs backwards so that removing an item does not shift the index of
                ' members still to be visited.
                Dim mem As npoHeatingVentilationMember = Members(i)
                If Not Zones.Contains(mem.Zone) Then Members.Remove(mem)
            Next

            'Make sure there is a member with a matching zone for each attached zone
            For i As Integer = Zones.Count - 1 To 0 Step -1
                ' A zone already paired with a member keeps that member and its settings; only
                ' unpaired zones get a new one. New members are appended, so a freshly built list
                ' holds them in reverse zone order.
                Dim z As Zone = Zones(i)
                z.System = Me
                Dim bFound As Boolean = False
                For j As Integer = 0 To Members.Count - 1
                    If (Members(j).Zone Is z) Then
                        bFound = True
                        Exit For
                    End If
                Next
                If Not bFound Then
                    Dim mem As New npoHeatingVentilationMember(Me)
                    mem.Zone = z
                    Members.Add(mem)
                End If
            Next

            ' Every member is set up again, not just new ones, so the fixed values and shared
            ' groups are reset on every assignment of Zones.
            For Each mem As npoHeatingVentilationMember In Members
                SetupMember(mem)
            Next
        End Set
    End Property

    'Add a new zone to this system
    Public Overrides Sub AddZone(ByVal _zone As Zone)
        ' Adding a zone that is already attached does nothing at all, not even a member check.
        If Not (Zones.Contains(_zone)) Then
            Zones.Add(_zone)
            _zone.System = Me

            'Add a member for this zone if necessary
            Dim bFound As Boolean = False
            For j As Integer = 0 To Members.Count - 1
                If (Members(j).Zone Is _zone) Then
                    bFound = True
                    Exit For
                End If
            Next

            If Not bFound Then
                Dim mem As New npoHeatingVentilationMember(Me)
                mem.Zone = _zone

                'Copy settings from existing member exc. Zone Heating load
                If Members.Count > 0 Then
                    ' A new member copies the description and damper of the first existing member
                    ' but keeps the zone heating default from its own Init. The very first member
                    ' gets only the defaults.
                    Dim first As npoHeatingVentilationMember = Members.First
                    mem.Description = first.Description
                    mem.Damper = first.Damper.Clone(mem, Nothing, Nothing)
                    mem.InitComponents()
                    mem.Zone.System = Me
                End If

                Members.Add(mem)
                SetupMember(mem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The components are created before InitComponents so that the Components list is filled with
    ''' real objects. This overload leaves both shared groups as Nothing.
    ''' </summary>
    Public Sub New(ByVal model As Model)
        MyBase.New(model)
        PreHeatCoilField = New compPreHeat(Me)
        ExchangerField = New compExchanger(Me, True)
        SupplyFanField = New compFan(Me, False, True, False)
        OptimiserField = New compOptimiser(Me)
        HeatingCoilField = New compHeatCoil(Me)
        OptimiserField.HighLimitShutoff = -1000.0R
        InitComponents()
    End Sub

    Public Sub New(ByVal model As Model, ByVal CreateNewCircuits As Boolean)
        MyBase.New(model)
        PreHeatCoilField = New compPreHeat(Me)
        ExchangerField = New compExchanger(Me, True)
        SupplyFanField = New compFan(Me, False, True, False)
        OptimiserField = New compOptimiser(Me)
        HeatingCoilField = New compHeatCoil(Me)
        OptimiserField.HighLimitShutoff = -1000.0R
        InitComponents()

        ' Type is overridden in npoSystem9 and npoSystem10 to return a constant, so it can be read
        ' inside this base constructor.
        If (Me.Type = tpdxEnums.SystemType.sysBaseline9) Then
            heatFuelField = tpdxMisc.GetNPOSharedFuelGroup(Me, CreateNewCircuits)
        Else
            heatElecField = tpdxMisc.GetNPOSharedElectricGroup(Me, CreateNewCircuits)
        End If
    End Sub

    'Populate the component list with our one and only components
    Public Overrides Sub InitComponents()
        ' Components is cleared first so that repeated calls, after Clone or deserialisation
        ' replace the fields, list only the current objects with no duplicates.
        Components.Clear()
        Components.Add(PreHeatCoilField)
        Components.Add(ExchangerField)
        Components.Add(SupplyFanField)
        Components.Add(OptimiserField)
        Components.Add(HeatingCoilField)

        PreHeatCoilField.Name = RM.GetString("LBL_PreHeatCoil")
        ExchangerField.Name = RM.GetString("LBL_Exchanger")
        SupplyFanField.Name = RM.GetString("LBL_SupplyFan")
        OptimiserField.Name = RM.GetString("LBL_MixingBox")
        HeatingCoilField.Name = RM.GetString("LBL_HeatingCoil")

        SupplyFanField.FanType = tpdxEnums.FanType.Sized

        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' The preheat coil is not given InitSpecial here; only the other four components are.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        Exchanger.InitSpecial(type)
        SupplyFan.InitSpecial(type)
        Optimiser.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        MyBase.InitSpecial(type)
    End Sub

    Private ExchangerField As compExchanger = Nothing
    Public Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal value As compExchanger)
            ExchangerField = value
        End Set
    End Property

    Private SupplyFanField As compFan = Nothing
    Public Property SupplyFan() As compFan
        Get
            Return SupplyFanField
        End Get
        Set(ByVal value As compFan)
            SupplyFanField = value
        End Set
    End Property

    Private HeatingCoilField As compHeatCoil = Nothing
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(ByVal value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property

    Private PreHeatCoilField As compPreHeat = Nothing
    Public Property PreHeatCoil() As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set(ByVal value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    ''' <summary>
    ''' The getter asserts the high limit shutoff set in both constructors, so a replaced or cloned
    ''' optimiser must keep that value.
    ''' </summary>
    Private OptimiserField As compOptimiser = Nothing
    Public Property Optimiser() As compOptimiser
        Get
            TasAssert(OptimiserField.HighLimitShutoff = -1000.0R)
            Return OptimiserField
        End Get
        Set(ByVal value As compOptimiser)
            OptimiserField = value
        End Set
    End Property

    Public Overrides ReadOnly Property IsAshrae As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Applied to each member by the Zones setter and AddZone. Because HeatingCoil, PreHeatCoil,
    ''' Exchanger, SupplyFan and Optimiser forward to the system, those assignments hit the same
    ''' shared objects every time; only ZoneHeating is per member.
    ''' </summary>
    Private Sub SetupMember(ByVal _mem As npoHeatingVentilationMember)
        ' A Type that is neither baseline 9 nor baseline 10 leaves the groups untouched and still
        ' receives the fixed values below.
        If (Me.Type = tpdxEnums.SystemType.sysBaseline9) Then
            _mem.HeatingCoil.FuelGroup = heatFuelField
            _mem.ZoneHeating.Group = heatFuelField
            _mem.PreHeatCoil.FuelGroup = heatFuelField
        ElseIf (Me.Type = tpdxEnums.SystemType.sysBaseline10) Then
            _mem.HeatingCoil.ElecGroup = heatElecField
            _mem.ZoneHeating.Group = heatElecField
            _mem.PreHeatCoil.ElecGroup = heatElecField
        End If
        ' Heating coil and zone heating are both sized at 1.25 times their load.
        _mem.HeatingCoil.SizeFraction = 1.25R
        _mem.ZoneHeating.SizeFraction = 1.25R
        _mem.Exchanger.SensibleEfficiency = 0.5R
        _mem.Exchanger.LatentEfficiency = 0.5R
        _mem.Exchanger.EnthLatentExchange = True
        ' The same converted 105 value is used as the off-coil maximum and as the top of the fan
        ' sizing temperature difference in Export.
        _mem.Exchanger.Setpoint = Temperature_CfromF(105.0R)

        'Switch off the exchanger when cooling
        _mem.Exchanger.HeatingOnly = True

        ' Both writes reach the system-level fan and mixing box through the member's forwarding
        ' properties.
        _mem.SupplyFan.SFP = 0.635664R
        _mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox
    End Sub

    Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)
        ' One TPD system is built per member, each feeding a single zone, so a system with three
        ' zones exports three TPD systems.
        For Each mem As npoHeatingVentilationMember In Members

            Optimiser.MaxFreshAir = SupplyFan.FlowRate

            ' Starts at -50 so that any zone lower limit above it wins; with no zones the sizing
            ' difference is taken from -50.
            Dim maxLL As Double = -50.0
            For Each z As Zone In Zones
                If (z.LowerLimit > maxLL) Then
                    maxLL = z.LowerLimit
                End If
            Next
            ' Worked example: zones with lower limits 18 and 21 give maxLL = 21, so SizingDeltaT =
            ' Temperature_CfromF(105) - 21.
            SupplyFan.SizingDeltaT = Temperature_CfromF(105.0R) - maxLL

            Dim tpdSys As TPD.System = plant.AddSystem
            ' GUID is overwritten on each pass, so after a multi-member export it holds the GUID
            ' of the last TPD system created.
            GUID = tpdSys.GUID
            tpdSys.Multiplicity = Multiplicity
            tpdSys.Description = Description
            If Me.Type = tpdxEnums.SystemType.sysBaseline9 Then
                ' The ASHRAE system number is stored in the energy centre data store under a key
                ' built from the TPD system GUID.
                tpdSys.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeSystemType" & tpdSys.GUID, 9)
            ElseIf Me.Type = tpdxEnums.SystemType.sysBaseline10 Then
                tpdSys.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeSystemType" & tpdSys.GUID, 10)
            End If
            ' A single-member system takes the system name; otherwise each exported system is told
            ' apart by its zone name.
            If Members.Count = 1 Then
                tpdSys.Name = TypeStr & " - " & Name
            Else
                tpdSys.Name = TypeStr & " - " & mem.Zone.Name
            End If

            Dim RoomInlet As TPD.Junction = tpdSys.AddJunction
            Dim RoomExhaust As TPD.Junction = tpdSys.AddJunction

            ' The Export calls create the components inside tpdSys; the returned objects are then
            ' positioned, ducted and controlled below.
            Dim Opt As TPD.Optimiser = Optimiser.Export(tpdSys, True)
            Dim j5 As TPD.Junction = tpdSys.AddJunction
            Dim HC As TPD.HeatingCoil = HeatingCoil.Export(tpdSys, True)
            Dim Exchanger As TPD.Exchanger = mem.Exchanger.Export(tpdSys, True)
            Dim SFan As TPD.Fan = mem.SupplyFan.Export(tpdSys, True)
            ' The zone export is given the member's optimiser and supply fan, which are the shared
            ' system components.
            Dim Zn As TPD.SystemZone = mem.Zone.Export(tpdSys, True, mem.Optimiser, mem.SupplyFan)
            Dim Preheat As TPD.HeatingCoil = Nothing

            HC.MaximumOffcoil.Value = Temperature_CfromF(105.0R)

            'Create Controller
            Dim Ctrlr As TPD.Controller = tpdSys.AddController()

            'Match layout
            RoomInlet.SetPosition(100, 110)
            ' Fixed drawing coordinates; the fresh air duct nodes and arc nodes below are placed
            ' to fit these positions.
            RoomExhaust.SetPosition(100, 190)
            Opt.SetPosition(260, 100)
            j5.SetPosition(260, 200)
            HC.SetPosition(380, 100)
            Exchanger.SetPosition(160, 100)
            SFan.SetPosition(450, 100)
            Zn.SetPosition(630, 80)

            Ctrlr.SetPosition(590, 170)


            ' The exhaust junction and the return junction j5 are turned so their ports face the
            ' ducts drawn to them.
            RoomExhaust.SetDirection(tpdDirection.ValueCounterClockWise)
            j5.SetDirection(tpdDirection.ValueClockWise)
            ' When the preheat coil is enabled it sits between the room inlet and the exchanger's
            ' first side; otherwise the inlet feeds the exchanger directly.
            If PreHeatCoil.Enabled Then
                Preheat = PreHeatCoil.Export(tpdSys, True)
                Preheat.SetPosition(130, 100)
                tpdSys.AddDuct(RoomInlet, 1, Preheat, 1)
                tpdSys.AddDuct(Preheat, 1, Exchanger, 1)
            Else
                tpdSys.AddDuct(RoomInlet, 1, Exchanger, 1)
            End If
            ' Supply path: exchanger side 1, mixing box, heating coil, fan, then zone.
            tpdSys.AddDuct(Exchanger, 1, Opt, 1)
            tpdSys.AddDuct(Opt, 1, HC, 1)
            ' This heating-coil-to-fan duct is kept so the second controller can sense the
            ' off-coil air on it.
            Dim k4 As TPD.Duct = tpdSys.AddDuct(HC, 1, SFan, 1)
            tpdSys.AddDuct(SFan, 1, Zn, 1)
            ' Despite its name, this is the return duct from the zone back to junction j5.
            Dim FreshAirDuct As TPD.Duct = tpdSys.AddDuct(Zn, 1, j5, 1)

            ' j5 splits the return between the exchanger's second side, which exhausts to the room
            ' exhaust junction, and the mixing box's second port for recirculation.
            tpdSys.AddDuct(j5, 1, Exchanger, 2)
            tpdSys.AddDuct(j5, 1, Opt, 2)
            tpdSys.AddDuct(Exchanger, 2, RoomExhaust, 1)


            FreshAirDuct.AddNode(710, 110)
            FreshAirDuct.AddNode(710, 240)
            FreshAirDuct.AddNode(270, 240)


            ' The first controller senses the zone and drives the heating coil, so the coil
            ' follows the zone thermostat.
            Dim SensorArc1 As TPD.SensorArc = Ctrlr.AddSensorArcToComponent(Zn, 1)
            SensorArc1.AddNode(645, 180)
            Ctrlr.SensorArc1 = SensorArc1
            ' Thermostat lower-limit setup with parameters 0 and 0.5.
            SetupASCtrl(Ctrlr, tpdxEnums.CtrlSetup.ThermLL, 0.0R, 0.5R)
            Dim ControlArc1 As TPD.ControlArc = Ctrlr.AddControlArc(HC)
            ControlArc1.AddNode(390, 180)


            ' The second controller senses the off-coil duct and drives the mixing box.
            Dim Ctrlr2 As TPD.Controller = tpdSys.AddController()
            Ctrlr2.SetPosition(390, 70)


            Dim ControlArc2 As TPD.ControlArc = Ctrlr2.AddControlArc(Opt)
            ControlArc2.AddNode(290, 80)
            Dim NewSensorArc As TPD.SensorArc = Ctrlr2.AddSensorArc(k4)
            NewSensorArc.AddNode(425, 80)
            Ctrlr2.SensorArc1 = NewSensorArc

            ' If we are passing through the optimiser, make sure that its controls will still work
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                ' In optimiser mode the controller passes the temperature through; in plain mixing
                ' box mode it returns a constant one.
                SetupASCtrl(Ctrlr2, tpdxEnums.CtrlSetup.TempPassThrough, 0.0R, 0.0R)
                Ctrlr2.Name = RM.GetString("LBL_PassThroughOp")
            Else
                SetupASCtrl(Ctrlr2, tpdxEnums.CtrlSetup.AlwaysReturnOne, 0.0R, 0.0R)
            End If

            Dim dt As TPD.PlantDayType
            ' Calendar day types are numbered from 1, and both controllers get every one of them.
            For d0 As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
                dt = plant.GetEnergyCentre.GetCalendar.GetDayType(d0)
                Ctrlr.AddDayType(dt)
                Ctrlr2.AddDayType(dt)
            Next

            'They all sized their fan in delta t mode
            Opt.MinFreshAirType = tpdFlowRateType.tpdFlowRateAllAttachedZonesFreshAir
            ' Fresh air minimum and both design flows are taken from all attached zones, which for
            ' this per-member system is just its own zone.
            Opt.DesignFlowType = tpdFlowRateType.tpdFlowRateAllAttachedZonesFlowRate
            SFan.DesignFlowType = tpdFlowRateType.tpdFlowRateAllAttachedZonesFlowRate
            ' For a sized fan the zone flow is sized on the temperature difference computed
            ' earlier in this method.
            If mem.SupplyFan.FanType = tpdxEnums.FanType.Sized Then
                Zn.FlowRate.SizeValue1 = mem.SupplyFan.SizingDeltaT
                Zn.FlowRate.SizeValue2 = mem.SupplyFan.SizingDeltaT
            End If

        Next
    End Sub

    ''' <summary>
    ''' Builds a copy of the matching concrete class, so a baseline 9 or 10 system clones as
    ''' npoSystem9 or npoSystem10 and keeps its Type.
    ''' </summary>
    Public Overrides Function Clone(ByVal model As Model, ByVal zones As Dictionary(Of String, Zone), ByVal grps As Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim ret As npoHeatingVentilation
        If Me.Type = tpdxEnums.SystemType.sysBaseline9 Then
            ret = New npoSystem9(model)
        ElseIf Me.Type = tpdxEnums.SystemType.sysBaseline10 Then
            ret = New npoSystem10(model)
        Else
            ret = New npoHeatingVentilation(model)
        End If
        ' Group references are shared with the copy, not cloned.
        ret.SetHeatFuel(heatFuelField)
        ret.SetHeatElec(heatElecField)
        ret.Description = Description
        ret.Multiplicity = Multiplicity
        ret.Name = Name
        ret.GUID = GUID
        ret.ExcludeFromExport = ExcludeFromExport
        ' Each component is cloned with the new system as owner.
        ret.Exchanger = CType(Exchanger.Clone(ret, dcs, Nothing), compExchanger)
        ret.HeatingCoil = CType(HeatingCoil.Clone(ret, dcs, Nothing), compHeatCoil)
        ret.Optimiser = CType(Optimiser.Clone(ret, dcs, Nothing), compOptimiser)
        ret.PreHeatCoil = CType(PreHeatCoil.Clone(ret, dcs, Nothing), compPreHeat)
        ret.SupplyFan = CType(SupplyFan.Clone(ret, dcs, Nothing), compFan)
        ' Needed because the constructor of ret filled Components with its own new components;
        ' this relists the clones just assigned.
        ret.InitComponents()

        ' Zones are mapped through the dictionary by GUID; a zone missing from it makes Item
        ' throw.
        Dim zns As New Collection(Of Zone)
        For Each zn As Zone In Me.Zones
            zns.Add(zones.Item(zn.GUID))
        Next

        'This order is important - ret.Zones looks for members based on zones, but the 
        'members handle zone loads, so the zones must be there before attaching the zone 
        ret.Zones = zns

        For Each mem As npoHeatingVentilationMember In ret.Members
            ' Members of the copy are paired with originals through the zone GUID, since the
            ' copy's members were newly created by the Zones setter.
            Dim mine As npoHeatingVentilationMember = Me.FindMemberByGUID(mem.Zone.GUID)

            mem.Description = mine.Description
            mem.Damper = CType(mine.Damper.Clone(mem, dcs, grps), compDamper)
            ' The zone heating clone gets no group map, so its group is copied across by reference
            ' on the next line, overriding the one SetupMember set.
            mem.ZoneHeating = CType(mine.ZoneHeating.Clone(mem, dcs, Nothing), compZoneHeating)
            mem.ZoneHeating.Group = mine.ZoneHeating.Group
            mem.InitComponents()
            mem.Zone.System = ret
        Next

        ' The regulations object is cloned only when present; otherwise ret keeps its own.
        If Me.RegsObject IsNot Nothing Then
            ret.RegsObject = Me.RegsObject.Clone(model)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Transfer only resets the store: an empty one is created here and Apply discards it, so
    ''' nothing is carried across.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        PropertyTransferStore = New PropertyTransferStore()
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        PropertyTransferStore = Nothing
    End Sub

    ''' <summary>
    ''' Plain setters, also handed to SerialiseIndex so the wrapper can assign the group fields.
    ''' </summary>
    Public Sub SetHeatFuel(y As FuelGroup)
        heatFuelField = y
    End Sub

    Public Sub SetHeatElec(y As ElecGroup)
        heatElecField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        ' The groups are written as positions within the plant room's fuel and electric group
        ' lists.
        node.SerialiseIndex(Of FuelGroup)("heatFuel", Project.Plantroom.FuelGroups, Me.heatFuelField, AddressOf SetHeatFuel)
        node.SerialiseIndex(Of ElecGroup)("heatElec", Project.Plantroom.ElectricGroups, Me.heatElecField, AddressOf SetHeatElec)

        ' Each component is serialised with this system passed in the argument array.
        node.Serialise(Of compExchanger)("Exchanger", Me.ExchangerField, New Object() {Me})
        node.Serialise(Of compFan)("SupplyFan", Me.SupplyFanField, New Object() {Me})
        node.Serialise(Of compHeatCoil)("HeatingCoil", Me.HeatingCoilField, New Object() {Me})
        node.Serialise(Of compPreHeat)("PreHeatCoil", Me.PreHeatCoilField, New Object() {Me})
        node.Serialise(Of compOptimiser)("Optimiser", Me.OptimiserField, New Object() {Me})

        ' After a read the component fields may hold new objects, so the Components list is
        ' rebuilt from them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

    ''' <summary>
    ''' Any Type other than baseline 9 is handled as baseline 10 and clears the electric group.
    ''' </summary>
    Public Overrides Sub ClearSystem(newType As tpdxEnums.SystemType)
        If Me.Type = tpdxEnums.SystemType.sysBaseline9 Then
            ' The shared group is removed from the plant room only when MustClearShared returns
            ' True for the new type.
            If tpdxMisc.MustClearShared(Me, newType, tpdxMisc.GetNPOSharedPlant(tpdxEnums.GroupType.Fuel)) Then
                Me.Project.Plantroom.FuelGroups.Remove(heatFuelField)
            End If
        Else ' this is baseline 10
            If tpdxMisc.MustClearShared(Me, newType, tpdxMisc.GetNPOSharedPlant(tpdxEnums.GroupType.Electrical)) Then
                Me.Project.Plantroom.ElectricGroups.Remove(heatElecField)
            End If
        End If
    End Sub

End Class

Public Class npoSystem9
    Inherits npoHeatingVentilation

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            ' This constant Type is what sends the base class to the fuel group and to furnace
            ' zone heating.
            Return tpdxEnums.SystemType.sysBaseline9
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            ' The display string is built from the resource format with the number 9.
            Return FmtStr("FMT_BaselineSystemNo", "9")
        End Get
    End Property

    Public Sub New(ByVal model As Model)
        MyBase.New(model)
    End Sub

    Public Sub New(ByVal model As Model, ByVal CreateNewCircuits As Boolean)
        MyBase.New(model, CreateNewCircuits)
    End Sub

End Class

Public Class npoSystem10
    Inherits npoHeatingVentilation

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            ' This constant Type is what sends the base class to the electric group and direct
            ' electric zone heating.
            Return tpdxEnums.SystemType.sysBaseline10
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return FmtStr("FMT_BaselineSystemNo", "10")
        End Get
    End Property

    Public Sub New(ByVal model As Model)
        MyBase.New(model)
    End Sub

    Public Sub New(ByVal model As Model, ByVal CreateNewCircuits As Boolean)
        MyBase.New(model, CreateNewCircuits)
    End Sub

End Class

''' <summary>
''' One zone's slice of the system: it owns only its zone, damper and zone heating, and forwards
''' every other component to the parent.
''' </summary>
Public Class npoHeatingVentilationMember
    Inherits HVACSystemMember

    Private DamperField As compDamper = Nothing
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private ZoneField As Zone = Nothing


    ''' <summary>
    ''' Init runs after the base constructor so that Parent is available for choosing the zone
    ''' heating type.
    ''' </summary>
    Public Sub New(ByVal parent As npoHeatingVentilation)
        MyBase.New(parent)
        Init()
    End Sub


    Private Sub Init()
        DamperField = New compDamper(Me)
        ZoneHeatingField = New compZoneHeating(Me)

        'Set the names of the components. This is not done inside the classes so that they are more portable
        DamperField.Name = RM.GetString("LBL_Damper")
        ZoneHeatingField.Name = RM.GetString("LBL_ZoneHeating")

        'By default, set the zone heating type to be appropriate to the heating fuel
        If Parent.Type = tpdxEnums.SystemType.sysBaseline9 Then
            ' The default follows the parent's Type: furnace for baseline 9, direct electric for
            ' anything else.
            ZoneHeatingField.TypeVal = tpdxEnums.ZoneHeatingType.Furnace
        Else
            ZoneHeatingField.TypeVal = tpdxEnums.ZoneHeatingType.DirectElectric
        End If

        InitComponents()
    End Sub

    ''' <summary>
    ''' Intentionally empty; the member's components are created in Init, and the shared ones are
    ''' initialised by the system.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        'local-only components are created by us
    End Sub

    Public Overrides Sub InitComponents()
        Components.Clear()

        Components.Add(DamperField)
        Components.Add(ZoneHeatingField)
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Typed view of the parent used by all the forwarding properties; setting any of them replaces
    ''' the component for every member.
    ''' </summary>
    Private ReadOnly Property MySystem As npoHeatingVentilation
        Get
            Return ParentField
        End Get
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal Value As Zone)
            ZoneField = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
            ' Reads and writes go straight to the system's preheat coil, so members never hold
            ' their own copy.
            Return MySystem.PreHeatCoil
        End Get
        Set(ByVal value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Damper")>
    Public Property Damper() As compDamper
        Get
            Return DamperField
        End Get
        Set(ByVal Value As compDamper)
            DamperField = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SupplyFan")>
    Public Property SupplyFan() As compFan
        Get
            ' Reads and writes go to the system's supply fan, shared by all members.
            Return MySystem.SupplyFan
        End Get
        Set(ByVal Value As compFan)
            MySystem.SupplyFan = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger() As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(ByVal Value As compExchanger)
            MySystem.Exchanger = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser() As compOptimiser
        Get
            Return MySystem.Optimiser
        End Get
        Set(ByVal Value As compOptimiser)
            MySystem.Optimiser = Value
        End Set
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ZoneHeating")>
    Public Property ZoneHeating() As compZoneHeating
        Get
            ' The getter asserts that the zone heating type matches the parent: furnace for
            ' baseline 9, direct or resistance electric for baseline 10.
            TasAssert(
                (Me.Parent.Type = tpdxEnums.SystemType.sysBaseline9 AndAlso ZoneHeatingField.Type = RM.GetString("LBL_Furnace")) OrElse
                (Me.Parent.Type = tpdxEnums.SystemType.sysBaseline10 AndAlso ZoneHeatingField.Type = RM.GetString("LBL_DirectElectric")) OrElse
                (Me.Parent.Type = tpdxEnums.SystemType.sysBaseline10 AndAlso ZoneHeatingField.Type = RM.GetString("LBL_ElectricResistance")))
            Return ZoneHeatingField
        End Get
        Set(ByVal Value As compZoneHeating)
            ZoneHeatingField = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return MySystem.HeatingCoil
        End Get
        Set(ByVal Value As compHeatCoil)
            MySystem.HeatingCoil = Value
        End Set
    End Property

    'Only called if a schedule is required
    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        ' A schedule is attached only in optimiser mode and removed otherwise; the schedule mode
        ' is set in both cases. TPDObject belongs to the shared optimiser, so every member writes
        ' to the same object.
        If (Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser) Then
            Optimiser.TPDObject.SetSchedule(sched)
        Else
            Optimiser.TPDObject.RemoveSchedule()
        End If
        Optimiser.TPDObject.ScheduleMode = tpdOptimiserScheduleMode.ValueHighLimitWhenOn
    End Sub

    ''' <summary>
    ''' Setter handed to SerialiseIndex so the wrapper can assign the zone field.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise(Of compDamper)("Damper", Me.DamperField, New Object() {Me})
        node.Serialise(Of compZoneHeating)("ZoneHeating", Me.ZoneHeatingField, New Object() {Me})
        ' The zone is written as a position within the project zone list.
        node.SerialiseIndex(Of Zone)("Zone", Me.Project.Zones, Me.ZoneField, AddressOf SetZone)

        ' After a read the damper and zone heating fields may hold new objects, so the Components
        ' list is rebuilt from them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

End Class
