''' <summary>
''' Models an air system in which one central air handling chain (optional pre-heat, exchanger,
''' mixing box/optimiser, cooling and heating coils, supply and extract fans) serves a set of zones,
''' each with its own terminal member holding a radiator, damper and terminal fan. The Zones setter
''' and AddZone keep Members matched one-to-one with Zones by reference. Export turns the model into
''' a TPD plant system: central components, ducts, controllers and day types first, then a component
''' group repeated once per member, then each member's terminal export. Clone and Serialise replace
''' the component fields and must then call InitComponents so Components refers to the new objects.
''' RetreieveResults relies on the GUID that Export stored.
''' </summary>
Public Class sysCAVTerminal
    Inherits HVACSystem

    'AHU Components
    Private ExchangerField As compExchanger = Nothing
    ''' <summary>
    ''' The component fields back the public properties below. Components holds references to these
    ''' objects, so a replaced field is not reflected in Components until InitComponents runs again.
    ''' </summary>
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private OptimiserField As compOptimiser = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing

    ''' <summary>
    ''' Creates each central component with this system as its owner and names it from resource
    ''' strings. It gives the supply fan an SFP of 1 and the extract fan 0.6, and makes both fans
    ''' Sized.
    ''' </summary>
    Public Sub New(model As Model)
        MyBase.New(model)

        ExchangerField = New compExchanger(Me, False)
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)
        OptimiserField = New compOptimiser(Me)
        HeatingCoilField = New compHeatCoil(Me)
        CoolingCoilField = New compCoolCoil(Me)
        PreHeatCoilField = New compPreHeat(Me)

        ExchangerField.Name = RM.GetString("LBL_Exchanger")
        FreshAirFanField.SFP = 1
        FreshAirFanField.Name = RM.GetString("LBL_SupplyFan")
        ExtractFanField.SFP = 0.6
        ExtractFanField.Name = RM.GetString("LBL_ExtractFan")
        OptimiserField.Name = RM.GetString("LBL_MixingBox")
        HeatingCoilField.Name = RM.GetString("LBL_HeatingCoil")
        CoolingCoilField.Name = RM.GetString("LBL_CoolingCoil")
        PreHeatCoilField.Name = RM.GetString("LBL_PreHeatCoil")

        FreshAirFanField.FanType = FanType.Sized
        ExtractFanField.FanType = FanType.Sized

        ' Runs last, so that Components is built from the fully configured fields.
        Call InitComponents()
    End Sub

    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As SystemType
        Get
            Return SystemType.sysCAVTerminal
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return RM.GetString("LBL_CAVTerminal")
        End Get
    End Property

    ''' <summary>
    ''' Clears and refills Components in a fixed order: pre-heat, exchanger, supply fan, extract
    ''' fan, optimiser, heating coil, cooling coil. Clearing first keeps repeated calls from the
    ''' constructor, Clone and a Serialise read free of duplicates.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()

        Components.Add(PreHeatCoilField)
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(OptimiserField)
        Components.Add(HeatingCoilField)

        Components.Add(CoolingCoilField)

        ' Both central coils are flagged as having a setpoint before the base initialisation runs
        ' over the list.
        HeatingCoilField.HasSetpoint = True
        CoolingCoilField.HasSetpoint = True

        ' Called only after the list is complete, so the base step sees all seven components.
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Forwards the init type to each terminal member only; the central components are not visited
    ''' here.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As InitType)
        For Each _member As HVACSystemMember In Members
            _member.InitSpecial(type)
        Next
    End Sub

    ''' <summary>
    ''' The setters swap the field alone. Callers that replace a component must call InitComponents
    ''' afterwards, as Clone does.
    ''' </summary>
    Public Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set(ByVal Value As compFan)
            ExtractFanField = Value
        End Set
    End Property

    Public Property PreHeatCoil() As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set(ByVal Value As compPreHeat)
            PreHeatCoilField = Value
        End Set
    End Property

    Public Property FreshAirFan() As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(ByVal Value As compFan)
            FreshAirFanField = Value
        End Set
    End Property

    Public Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal Value As compExchanger)
            ExchangerField = Value
        End Set
    End Property

    Public Property Optimiser() As compOptimiser
        Get
            Return OptimiserField
        End Get
        Set(ByVal Value As compOptimiser)
            OptimiserField = Value
        End Set
    End Property

    Public Property HeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(ByVal Value As compHeatCoil)
            HeatingCoilField = Value
        End Set
    End Property

    Public Property CoolingCoil() As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(ByVal Value As compCoolCoil)
            CoolingCoilField = Value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides Property Zones() As ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal Value As ObjectModel.Collection(Of Zone))
            Dim _member As sysCAVTerminalMember
            Dim _zone As Zone

            ' The loops below read Zones through this property, so they work on whatever the base
            ' setter stored.
            MyBase.Zones = Value
            ' Walks backwards so that removing an item does not shift the members still to be
            ' visited. For example, with members for zones A, B and C and a new collection {A, C}:
            ' i=2 keeps C, i=1 removes B and i=0 keeps A.
            For i As Integer = Members.Count - 1 To 0 Step -1
                _member = Members.Item(i)
                If Not Zones.Contains(_member.Zone) Then
                    Members.Remove(_member)
                End If
            Next

            ' Each zone is pointed at this system. A linear search by reference then checks
            ' whether any member already serves the zone. A zone without one gets a fresh member
            ' whose terminal fan is set to 8 air changes per hour; unlike AddZone, nothing is
            ' copied from existing members.
            For i As Integer = Zones.Count - 1 To 0 Step -1
                _zone = Zones.Item(i)
                _zone.System = Me
                Dim _found As Boolean = False
                For j As Integer = 0 To Members.Count - 1 Step +1
                    If Members(j).Zone Is _zone Then
                        _found = True
                        Exit For
                    End If
                Next
                If Not _found Then
                    Dim _newMember As New sysCAVTerminalMember(Me)
                    _newMember.Zone = _zone
                    _newMember.TerminalFan.FlowRateACH = 8
                    Members.Add(_newMember)
                End If
            Next
        End Set
    End Property


    ''' <summary>
    ''' A zone that is already present is ignored entirely. A new zone is appended and linked to
    ''' this system, and a member is created only if none already refers to it.
    ''' </summary>
    Public Overrides Sub AddZone(ByVal _zone As Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me

            'Check if a member for this zon already exists
            Dim _found As Boolean = False
            For i As Integer = 0 To Members.Count - 1 Step +1
                If Members(i).Zone Is _zone Then
                    _found = True
                    Exit For
                End If
            Next
            If Not _found Then
                Dim _newMember As New sysCAVTerminalMember(Me)
                _newMember.Zone = _zone

                ' When at least one member exists, the new one copies the first member's
                ' description and gets clones of its radiator, damper and terminal fan, owned by
                ' the new member and made with no mapping dictionaries. Heating and electrical
                ' groups are shared by reference when set. With no members, only the 8 ACH default
                ' is applied.
                If Members.Count > 0 Then
                    'Clone the heating and terminal fan from out dear members 1 as they wont add automatically
                    'Could do better by finding the highest usign member and duplicating this but that would break down the users order.
                    Dim member1 As sysCAVTerminalMember = Members.First()
                    _newMember.Description = member1.Description
                    _newMember.Radiator = DirectCast(member1.Radiator.Clone(_newMember, Nothing, Nothing), compHeatCoil)
                    _newMember.Damper = DirectCast(member1.Damper.Clone(_newMember, Nothing, Nothing), compDamper)
                    _newMember.TerminalFan = DirectCast(member1.TerminalFan.Clone(_newMember, Nothing, Nothing), compFan)
                    _newMember.Zone.System = Me
                    If Not member1.Radiator.HeatingGroup Is Nothing Then _newMember.Radiator.HeatingGroup = member1.Radiator.HeatingGroup
                    If Not member1.TerminalFan.ElecGroup Is Nothing Then _newMember.TerminalFan.ElecGroup = member1.TerminalFan.ElecGroup

                    ' Runs after the cloned parts are assigned, so the member's initialisation
                    ' works on them and not on the defaults it was built with.
                    _newMember.InitComponents()
                Else
                    _newMember.TerminalFan.FlowRateACH = 8
                End If
                Members.Add(_newMember)
            End If
        End If
    End Sub

    Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)
        'Our CAVTerminal logic dosent transition until after Heating, the summer to winter criteria
        'relies on a full day of zone load above/below the ULS/LLS.
        'Furthermore the summer criteria (zones above their ULS) works on a day by day basis and not on a monthly bases
        'So we can do the summer winter transitions as day types
        'We must therefore create a dummy LLS/ULS to eradicate the coincidence detection.

        'Mimic the fan logic in compFanCoilUnit
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        ' The extract fan flow and the optimiser's maximum fresh air are both taken from the
        ' supply fan before anything is exported, so the exported values agree.
        Optimiser.MaxFreshAir = FreshAirFan.FlowRate

        'Create Dummy HTLs
        Dim highLimit As Double = 150
        Dim lowLimit As Double = -50

        ' The dummy limits start wide at 150 and -50 and are narrowed to the lowest upper limit
        ' and the highest lower limit across all zones. For example, zones with UL 25 and 27 and
        ' LL 19 and 21 give highLimit 25 and lowLimit 21. With no zones the start values stay.
        For Each _zone As Zone In Me.Zones
            If _zone.UpperLimit < highLimit Then highLimit = _zone.UpperLimit
            If _zone.LowerLimit > lowLimit Then lowLimit = _zone.LowerLimit
        Next

        'Create the system and components
        Dim _system As TPD.System = plant.AddSystem
        ' The TPD system's GUID is stored so that RetreieveResults can later check that it is
        ' reading the matching system.
        Me.GUID = _system.GUID
        _system.Name = TypeStr & " - " & Name

        Dim _supplyJunc As TPD.Junction = _system.AddJunction
        Dim _extractJunc As TPD.Junction = _system.AddJunction
        Dim _exchanger As TPD.Exchanger = Exchanger.Export(_system, True)

        Dim supplyfan As TPD.Fan = FreshAirFan.Export(_system, True)
        Dim tpdExtractFan As TPD.Fan = ExtractFan.Export(_system, True)
        Dim damper As TPD.Damper = _system.AddDamper
        Dim tpdzone As TPD.SystemZone = _system.AddSystemZone
        Dim tpdOptimiser As TPD.Optimiser = Optimiser.Export(_system, True)
        Dim bypassjunc As TPD.Junction = _system.AddJunction
        Dim tpdheating As TPD.HeatingCoil = HeatingCoil.Export(_system, True)

        Dim mincoolcoil As TPD.CoolingCoil = CoolingCoil.Export(_system, True)

        ' The heating coil's maximum off-coil is lowLimit plus its DeltaT, and the cooling coil's
        ' minimum off-coil is highLimit minus its DeltaT. With the limits above, a heating DeltaT
        ' of 10 gives 31, and a cooling DeltaT of 8 gives 17.
        DirectCast(tpdheating.MaximumOffcoil, TPD.ProfileData).Value = lowLimit + HeatingCoil.DeltaT
        'Set min coolcoil
        DirectCast(mincoolcoil.MinimumOffcoil, TPD.ProfileData).Value = highLimit - CoolingCoil.DeltaT

        'And Pipework
        _supplyJunc.SetPosition(100, 110)
        ' Positions and later AddNode calls only lay out the diagram. Supply runs left to right
        ' along y=100, and extract returns along the lower rows.
        _extractJunc.SetPosition(100, 190)
        _exchanger.SetPosition(160, 100)
        tpdOptimiser.SetPosition(240, 100)
        tpdheating.SetPosition(350, 100)

        mincoolcoil.SetPosition(310, 100)
        supplyfan.SetPosition(390, 100)
        tpdExtractFan.SetPosition(380, 240)
        damper.SetPosition(530, 90)
        tpdzone.SetPosition(630, 80)
        bypassjunc.SetPosition(240, 200)

        tpdExtractFan.SetDirection(TPD.tpdDirection.dirLeft)
        _extractJunc.SetDirection(TPD.tpdDirection.dirLeft)
        bypassjunc.SetDirection(TPD.tpdDirection.dirDown)

        Dim preheat As TPD.HeatingCoil = Nothing
        ' The pre-heat coil is exported and ducted in only when enabled. Otherwise the supply
        ' junction feeds exchanger port 1 directly, and preheat stays Nothing.
        If PreHeatCoil.Enabled Then
            preheat = PreHeatCoil.Export(_system, True)
            preheat.SetPosition(130, 100)
            _system.AddDuct(_supplyJunc, 1, preheat, 1)
            _system.AddDuct(preheat, 1, _exchanger, 1)
        Else
            _system.AddDuct(_supplyJunc, 1, _exchanger, 1)
        End If

        ' Supply path: exchanger port 1, optimiser, cooling coil, heating coil, supply fan,
        ' damper, zone. By duct order, cooling comes before heating.
        _system.AddDuct(_exchanger, 1, tpdOptimiser, 1)
        _system.AddDuct(tpdOptimiser, 1, mincoolcoil, 1)
        _system.AddDuct(mincoolcoil, 1, tpdheating, 1)
        ' This duct, between the heating coil and the supply fan, is kept because the exchanger
        ' and mixing box controllers both sense on it.
        Dim supduct As TPD.Duct = _system.AddDuct(tpdheating, 1, supplyfan, 1)
        _system.AddDuct(supplyfan, 1, damper, 1)

        _system.AddDuct(damper, 1, tpdzone, 1)
        ' Return path: the zone feeds the extract fan, which feeds the bypass junction. The
        ' junction splits to exchanger port 2 and optimiser port 2, and exchanger port 2 exits
        ' through the extract junction.
        Dim extductZone As TPD.Duct = _system.AddDuct(tpdzone, 1, tpdExtractFan, 1)
        extductZone.AddNode(680, 110)
        extductZone.AddNode(680, 260)
        _system.AddDuct(tpdExtractFan, 1, bypassjunc, 1).AddNode(250, 250)
        _system.AddDuct(bypassjunc, 1, _exchanger, 2)
        _system.AddDuct(bypassjunc, 1, tpdOptimiser, 2)

        _system.AddDuct(_exchanger, 2, _extractJunc, 1)

        'And our controllers
        'Our 'optimiser' component allows a heating cotent as well as an extract damper so we need another Mixing Box.

        Dim heatGroupControlM2s As TPD.Controller = _system.AddController
        ' Heating and cooling each use two controllers. The combiner drives its coil through a
        ' control arc and is chained to a second controller that senses the zone.
        heatGroupControlM2s.Name = RM.GetString("LBL_HeatGroupCombiner")
        heatGroupControlM2s.SetPosition(370, 160)

        Dim heatGroupControlM1s As TPD.Controller = _system.AddController
        heatGroupControlM1s.Name = RM.GetString("LBL_HeatGroup")
        heatGroupControlM1s.SetPosition(570, 160)

        'Cooling Group Control
        Dim coolGroupControlM2s As TPD.Controller = _system.AddController
        coolGroupControlM2s.Name = RM.GetString("LBL_CoolGroupCombiner")
        coolGroupControlM2s.SetPosition(330, 180)

        Dim coolGroupControlM1s As TPD.Controller = _system.AddController
        coolGroupControlM1s.Name = RM.GetString("LBL_CoolGroup")
        coolGroupControlM1s.SetPosition(540, 180)

        'Pass through control
        Dim exchangerOnOffControl As TPD.Controller = _system.AddController
        exchangerOnOffControl.Name = RM.GetString("LBL_PassThroughEx")
        exchangerOnOffControl.SetPosition(320, 40)

        'Add our control arcs
        'Heating
        Dim heatM2ControlArc As TPD.ControlArc = heatGroupControlM2s.AddControlArc(tpdheating)
        heatM2ControlArc.AddNode(360, 170)
        ' The chain arc links the combiner to the zone-sensing controller, so the coil's control
        ' depends on the zone sensor.
        Dim heatM2M1ControlArc As TPD.ControlArc = heatGroupControlM2s.AddChainArc(heatGroupControlM1s)
        heatM2M1ControlArc.AddNode(380, 170)

        'Cooling
        Dim coolM2ControlArc As TPD.ControlArc = coolGroupControlM2s.AddControlArc(mincoolcoil)
        coolM2ControlArc.AddNode(320, 190)
        Dim coolM2M1ControlArc As TPD.ControlArc = coolGroupControlM2s.AddChainArc(coolGroupControlM1s)
        coolM2M1ControlArc.AddNode(340, 190)

        'Control over the exchanger bypass
        Dim exbypassControlArc As TPD.ControlArc = exchangerOnOffControl.AddControlArc(_exchanger)
        exbypassControlArc.AddNode(180, 50)

        'These control arcs are slightly different
        heatGroupControlM2s.ControlType = TPD.tpdControlType.ctHeating
        coolGroupControlM2s.ControlType = TPD.tpdControlType.ctCooling

        'We then add our sensor arcs
        'Heating
        Dim heatLlsSensor As TPD.SensorArc = heatGroupControlM1s.AddSensorArcToComponent(tpdzone, 1)
        heatLlsSensor.AddNode(645, 170)
        heatGroupControlM1s.SensorArc1 = heatLlsSensor
        ' Both zone sensors read the system zone's port 1. Under LCUKBR the heating setup uses
        ' -0.25 and the cooling setup 0.25 where the other path uses 0; the last argument is 0.5
        ' in all four calls.
        If LCUKBR() Then
            SetupASCtrl(heatGroupControlM1s, CtrlSetup.ThermLL, -0.25, 0.5)
        Else
            SetupASCtrl(heatGroupControlM1s, CtrlSetup.ThermLL, 0, 0.5)
        End If

        'Cooling
        Dim coolUlsSensor As TPD.SensorArc = coolGroupControlM1s.AddSensorArcToComponent(tpdzone, 1)
        coolUlsSensor.AddNode(645, 190)
        coolGroupControlM1s.SensorArc1 = coolUlsSensor
        If LCUKBR() Then
            SetupASCtrl(coolGroupControlM1s, CtrlSetup.ThermUL, 0.25, 0.5)
        Else
            SetupASCtrl(coolGroupControlM1s, CtrlSetup.ThermUL, 0, 0.5)
        End If

        'Exchanger Plate On/Off
        Dim exBypassSensor As TPD.SensorArc = exchangerOnOffControl.AddSensorArc(supduct)
        exBypassSensor.AddNode(380, 50)
        exchangerOnOffControl.SensorArc1 = exBypassSensor
        ' The exchanger controller senses the supply duct after the heating coil and is configured
        ' as a temperature pass-through with zero arguments.
        SetupASCtrl(exchangerOnOffControl, CtrlSetup.TempPassThrough, 0, 0)

        'And the Exchanger control behaviour
        If LCUKBR() Then
            ' The Or keeps any flags already set on the exported exchanger and adds bit value 1 or
            ' 2 depending on LCUKBR.
            _exchanger.Flags = _exchanger.Flags Or 1
        Else
            _exchanger.Flags = _exchanger.Flags Or 2
        End If

        'And the Mixing box control
        Dim mixingBoxArc As TPD.Controller = _system.AddController
        mixingBoxArc.SetPosition(320, 70)
        Dim mixingBoxM1 As TPD.ControlArc = mixingBoxArc.AddControlArc(tpdOptimiser)
        mixingBoxM1.AddNode(270, 80)
        Dim mixingBoxArcSensor As TPD.SensorArc = mixingBoxArc.AddSensorArc(supduct)
        mixingBoxArcSensor.AddNode(380, 80)
        mixingBoxArc.SensorArc1 = mixingBoxArcSensor
        ' With Optimiser behaviour, the mixing box controller passes the sensed supply temperature
        ' through and is renamed. Any other behaviour sets it to always return one, and it keeps
        ' no assigned name.
        If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
            SetupASCtrl(mixingBoxArc, CtrlSetup.TempPassThrough, 0, 0)
            mixingBoxArc.Name = RM.GetString("LBL_PassThroughOp")
        Else
            SetupASCtrl(mixingBoxArc, CtrlSetup.AlwaysReturnOne, 0, 0)
        End If

        'And Seasons.
        For k As Integer = 1 To plant.GetEnergyCentre().GetCalendar().GetDayTypeCount() Step +1
            Dim _daytype As TPD.PlantDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(k)
            heatGroupControlM2s.AddDayType(_daytype)
            heatGroupControlM1s.AddDayType(_daytype)
            coolGroupControlM2s.AddDayType(_daytype)
            coolGroupControlM1s.AddDayType(_daytype)
            exchangerOnOffControl.AddDayType(_daytype)

            ' The mixing box controller gets no day types when LCUKBR is set and the behaviour is
            ' MixingBox. In every other case it gets all of them.
            If Not LCUKBR() OrElse Not Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then
                mixingBoxArc.AddDayType(_daytype)
            End If
        Next

        'Make our AHU Group
        Dim _AHUcomps(1) As TPD.SystemComponent, _AHUctrls(1) As TPD.Controller
        ' The group holds the damper and system zone together with the two zone-sensing
        ' controllers. Export repeats it once per member, so with no members the multiplicity is
        ' 0.
        _AHUcomps(0) = damper
        _AHUcomps(1) = tpdzone
        _AHUctrls(0) = heatGroupControlM1s 'controls damper btw
        _AHUctrls(1) = coolGroupControlM1s
        Dim AHUGroup As TPD.ComponentGroup = _system.AddGroup(_AHUcomps, _AHUctrls)
        AHUGroup.SetMultiplicity(Members.Count)

        'Add the terminal equipment
        For Each _member As sysCAVTerminalMember In Members
            _member.Damper.Name = FmtStr("FMT_NameDamper", _member.Zone.Name)
            ' The component index is 2 + 2·index + 1 for the damper and + 2 for the zone. The
            ' member at index 0 uses components 3 and 4, index 1 uses 5 and 6, and so on. This
            ' relies on Members order matching the order of the group's copies.
            Dim tpdzoneDamper As TPD.Damper = _member.Damper.Export(AHUGroup.GetComponent(2 + (Members.IndexOf(_member) * 2) + 1), False)
            Dim tpdzoneSystem As TPD.SystemZone = _member.Zone.Export(AHUGroup.GetComponent(2 + (Members.IndexOf(_member) * 2) + 2), False, Optimiser, FreshAirFan)
            ' Each member is exported as a fan-coil unit built from its terminal fan and radiator,
            ' with Nothing in the third slot, and placed in that member's system zone.
            Dim fcu As TPD.FanCoilUnit = New compFanCoilUnit(_member, _member.TerminalFan, _member.Radiator, Nothing, ZoneCompPositionType.Terminal).Export(tpdzoneSystem, True)

            If Not CoolingCoil.DesignCondition Is Nothing Then fcu.HeatingDuty.AddDesignCondition(CoolingCoil.DesignCondition.TPDObject)

            'So a CAVTermainal member is essentially an Induction unit, but equally its an FCU with a calculated volume flowrate, and a fixed temperature difference
            tpdzoneDamper.Capacity = _member.Zone.GetZoneLoad(_system.GetPlantRoom().GetEnergyCentre()).FloorArea

            ' Under LCUKBR the energy centre's null design condition is removed from both duties
            ' of the unit. Otherwise it is added to both. In that case, when the supply fan is
            ' Sized, the zone flow rate is also sized from the heating and cooling DeltaT values.
            If LCUKBR() Then
                fcu.CoolingDuty.RemoveDesignCondition(plant.GetEnergyCentre().GetNullDesignCondition())
                fcu.HeatingDuty.RemoveDesignCondition(plant.GetEnergyCentre().GetNullDesignCondition())
            Else
                fcu.CoolingDuty.AddDesignCondition(plant.GetEnergyCentre().GetNullDesignCondition())
                fcu.HeatingDuty.AddDesignCondition(plant.GetEnergyCentre().GetNullDesignCondition())

                If FreshAirFan.FanType = FanType.Sized Then
                    tpdzoneSystem.FlowRate.SizeValue1 = HeatingCoil.DeltaT
                    tpdzoneSystem.FlowRate.SizeValue2 = CoolingCoil.DeltaT
                End If
            End If

        Next

        'Set up the system
        _system.Multiplicity = Multiplicity
        _system.Description = Description

        ' Outside LCUKBR, the optimiser's minimum fresh air and the design flows of both fans and
        ' the optimiser switch to sized types. This happens after all terminals are exported.
        If Not LCUKBR() Then
            tpdOptimiser.MinFreshAirType = TPD.tpdFlowRateType.ftSized
            supplyfan.DesignFlowType = TPD.tpdFlowRateType.ftSizedDeltaT
            tpdExtractFan.DesignFlowType = TPD.tpdFlowRateType.ftSizedDeltaT
            tpdOptimiser.DesignFlowType = TPD.tpdFlowRateType.ftSizedDeltaT
        End If
    End Sub

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        Optimiser.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOptimiserScheduleModeOn

        ' The schedule is attached first and then removed for MixingBox. That behaviour ends
        ' with no schedule while the mode stays On.
        If Optimiser.Behaviour = MixingBoxType.MixingBox Then Optimiser.TPDObject.RemoveSchedule()
    End Sub


    ''' <summary>
    ''' The new system's constructor builds default components, and each is then replaced by a clone
    ''' made with the design condition and group maps. InitComponents rebuilds Components around the
    ''' clones. The GUID is copied unchanged.
    ''' </summary>
    Public Overrides Function Clone(ByVal model As Model, ByVal zones As Generic.Dictionary(Of String, Zone), ByVal grps As Generic.Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Generic.Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim _newsys As New sysCAVTerminal(model)
        _newsys.Description = Description
        _newsys.Multiplicity = Multiplicity
        _newsys.Name = Name
        _newsys.GUID = GUID
        _newsys.ExcludeFromExport = ExcludeFromExport
        _newsys.ExtractFan = ExtractFan.Clone(_newsys, dcs, grps)
        _newsys.FreshAirFan = FreshAirFan.Clone(_newsys, dcs, grps)
        _newsys.Exchanger = Exchanger.Clone(_newsys, dcs, grps)
        _newsys.Optimiser = Optimiser.Clone(_newsys, dcs, grps)
        _newsys.HeatingCoil = HeatingCoil.Clone(_newsys, dcs, grps)
        _newsys.CoolingCoil = CoolingCoil.Clone(_newsys, dcs, grps)
        _newsys.PreHeatCoil = PreHeatCoil.Clone(_newsys, dcs, grps)
        _newsys.InitComponents()

        ' Each zone is mapped through the dictionary keyed by the source zone's GUID; a missing
        ' key throws. Assigning Zones makes the setter create default members, which the loop
        ' below overwrites.
        Dim _zonelist As New ObjectModel.Collection(Of Zone)
        For Each _zone As Zone In Me.Zones
            _zonelist.Add(zones(_zone.GUID))
        Next
        _newsys.Zones = _zonelist

        For Each _member As sysCAVTerminalMember In _newsys.Members
            ' The source member is found in this system using the cloned zone's GUID. Its
            ' radiator, damper and terminal fan are cloned with the maps and owned by the new
            ' member, and its extra extract options are copied across before the member is
            ' re-initialised.
            Dim _oldmember As sysCAVTerminalMember = FindMemberByGUID(_member.Zone.GUID)
            _member.Description = _oldmember.Description
            _member.Radiator = DirectCast(_oldmember.Radiator.Clone(_member, dcs, grps), compHeatCoil)
            _member.Damper = DirectCast(_oldmember.Damper.Clone(_member, dcs, grps), compDamper)
            _member.TerminalFan = DirectCast(_oldmember.TerminalFan.Clone(_member, dcs, grps), compFan)
            _member.Zone.System = _newsys

            _oldmember.CopyAdditionalExtractOptionsToArgObject(_member, grps, dcs)

            _member.InitComponents()
        Next

        ' The regulations object is cloned only when one is present.
        If Not RegsObject Is Nothing Then _newsys.RegsObject = RegsObject.Clone(model)

        Return _newsys
    End Function

    ''' <summary>
    ''' The first member is read before any flag is set. With no members, Item(0) throws, and the
    ''' base method handles the store instead. Any other exception in this block takes the same
    ''' fallback, leaving earlier assignments in place.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()

        If IsNothing(PropertyTransferStore) Then PropertyTransferStore = New PropertyTransferStore

        Dim _membermain As sysCAVTerminalMember

        Try

            _membermain = Members.Item(0)

            PropertyTransferStore.SupplyFanSet = True
            PropertyTransferStore.SupplyFanSFP = FreshAirFan.SFP
            PropertyTransferStore.SupplyFanHeatGain = FreshAirFan.HeatGainFactor

            PropertyTransferStore.ExtractFanSet = True
            PropertyTransferStore.ExtractFanSFP = ExtractFan.SFP
            PropertyTransferStore.ExtractFanHeatGain = ExtractFan.HeatGainFactor

            PropertyTransferStore.ExchangerSet = True
            PropertyTransferStore.ExchangerSensEff = Exchanger.SensibleEfficiency
            PropertyTransferStore.ExchangerLateEff = Exchanger.LatentEfficiency

            PropertyTransferStore.TerminalFanSet = True
            ' Only the flow value matching the terminal fan's type is stored: ACH, per-area or
            ' absolute. A Sized fan stores none of the three, but the type itself is always
            ' recorded below.
            If _membermain.TerminalFan.FanType = FanType.AirChangesPerHour Then
                PropertyTransferStore.TerminalFanFlowRateACH = _membermain.TerminalFan.FlowRateACH
            ElseIf _membermain.TerminalFan.FanType = FanType.LitrePerSecPerMetreSq Then
                PropertyTransferStore.TerminalFanFlowPerArea = _membermain.TerminalFan.FlowRatePerMetreSq
            ElseIf _membermain.TerminalFan.FanType <> FanType.Sized Then
                PropertyTransferStore.TerminalFanFlowRate = _membermain.TerminalFan.FlowRate
            End If

            PropertyTransferStore.TerminalFanSFP = _membermain.TerminalFan.SFP
            PropertyTransferStore.TerminalFanHeatGain = _membermain.TerminalFan.HeatGainFactor
            PropertyTransferStore.TerminalFanFlowSizeType = _membermain.TerminalFan.FanType

            ' The UK adjustment is applied only after every value has been filled.
            If LCUKBR() Then PropertyTransferStore.AmendForUKBR()

        Catch ex As Exception
            DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Each group of values is applied only when its Set flag is true. Terminal values go to every
    ''' member.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()

        Try

            With PropertyTransferStore

                If .SupplyFanSet Then
                    FreshAirFan.SFP = .SupplyFanSFP
                    FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                End If

                If .ExtractFanSet Then
                    ExtractFan.SFP = .ExtractFanSFP
                    ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                End If

                If .ExchangerSet Then
                    Exchanger.SensibleEfficiency = .ExchangerSensEff
                    Exchanger.LatentEfficiency = .ExchangerLateEff
                End If

                If .TerminalFanSet Then
                    For Each _member As sysCAVTerminalMember In Members
                        _member.TerminalFan.SFP = .TerminalFanSFP
                        ' Zero is treated as "not given", so a flow value is overwritten only when
                        ' the store holds a nonzero value. For example, a store with ACH 6 and the
                        ' others 0 changes only FlowRateACH before the fan type is assigned.
                        If Not .TerminalFanFlowRateACH = 0 Then _member.TerminalFan.FlowRateACH = .TerminalFanFlowRateACH
                        If Not .TerminalFanFlowRate = 0 Then _member.TerminalFan.FlowRate = .TerminalFanFlowRate
                        If Not .TerminalFanFlowPerArea = 0 Then _member.TerminalFan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                        _member.TerminalFan.HeatGainFactor = .TerminalFanHeatGain
                        _member.TerminalFan.FanType = .TerminalFanFlowSizeType
                    Next
                End If
            End With

        Catch ex As Exception
            DBGMSG("Something went wrong")
            ' On any exception the base handling runs. Values already applied before the failure
            ' are not rolled back.
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        ' Each component is written or read under its own node name, with this system passed as an
        ' extra argument.
        node.Serialise("Exchanger", ExchangerField, New Object() {Me})
        node.Serialise("FreshAirFan", FreshAirFanField, New Object() {Me})
        node.Serialise("ExtractFan", ExtractFanField, New Object() {Me})
        node.Serialise("Optimiser", OptimiserField, New Object() {Me})
        node.Serialise("HeatingCoil", HeatingCoilField, New Object() {Me})
        node.Serialise("CoolingCoil", CoolingCoilField, New Object() {Me})
        node.Serialise("PreHeatCoil", PreHeatCoilField, New Object() {Me})

        ' On read the component list is rebuilt so it refers to the fields just handled.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub


    Public Overrides Sub RetreieveResults(ByVal tpdSystem As TPD.System)

        ' The GUID check ties these results to the system created by Export, which stored the TPD
        ' system's GUID on this object.
        If Not DirectCast(tpdSystem, TPD.ISystem).GUID = GUID Then
            Throw New Exception("Retreiving Results for the incorrect air side system!")
        End If

        'Make sure the components for each zone have the correct results
        For Each _member As sysCAVTerminalMember In Members
            ' Each member's radiator results are fetched by the radiator's GUID from the same TPD
            ' system.
            _member.RetreieveHeatingDemandResults(DirectCast(tpdSystem, TPD.ISystem).GetComponentByGUID(_member.Radiator.GUID))
        Next

        ' TryCast yields Nothing when the component is missing or is not a heating coil. In that
        ' case the coil's TPD object and the monthly AHU heating are left unchanged.
        Dim tpdHeatingCoil As TPD.HeatingCoil = TryCast(DirectCast(tpdSystem, TPD.ISystem).GetComponentByGUID(HeatingCoil.GUID), TPD.HeatingCoil)

        If Not tpdHeatingCoil Is Nothing Then
            HeatingCoil.TPDObject = tpdHeatingCoil
            MonthlyAHUHeating = HeatingCoil.getHeatingDemandFromHeatingCoil()
        End If
    End Sub
End Class
