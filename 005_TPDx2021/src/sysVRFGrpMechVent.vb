' Models a VRF system whose central fresh-air path (an optional pre-heat coil, a heat exchanger, a
' supply fan and an extract fan) serves a group of zones, where each zone has a member carrying
' its own terminal fan, damper, heating coil and cooling coil. The Zones setter and AddZone keep
' one member per zone, and AddZone copies the first member's equipment into each new one. Export
' builds the matching TPD system: ducts, six chained controllers, and a component group whose
' multiplicity is the member count, with each member then exported into its own slot. Clone,
' Serialise and the constructor replace the four central component fields, so each calls
' InitComponents afterwards to rebuild Components from them.
Imports TPDx2021.tpdxEnums
Public Class sysVRFGrpMechVent
    Inherits HVACSystem

    ''' <summary>
    ''' The four central components are also held in Components, but only through InitComponents, so
    ''' replacing one of these fields leaves Components stale until InitComponents runs again.
    ''' </summary>
    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing


    Private PreHeatCoilField As compPreHeat = Nothing


    ''' <summary>
    ''' Creates default components with a supply fan SFP of 0.7 and an extract fan SFP of 0.4, both
    ''' sized, and then registers them.
    ''' </summary>
    Public Sub New(model As Model)
        MyBase.New(model)

        ExchangerField = New compExchanger(Me, True)
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)
        PreHeatCoilField = New compPreHeat(Me)

        ExchangerField.Name = RM.GetString("LBL_Exchanger")
        FreshAirFanField.SFP = 0.7
        FreshAirFanField.Name = RM.GetString("LBL_SupplyFan")
        ExtractFanField.SFP = 0.4
        ExtractFanField.Name = RM.GetString("LBL_ExtractFan")
        PreHeatCoilField.Name = RM.GetString("LBL_PreHeatCoil")

        ' These properties return the fields set just above, so they must already hold their new
        ' components at this point.
        FreshAirFan.FanType = FanType.Sized
        ExtractFan.FanType = FanType.Sized

        ' This must come after all four fields are created, or Components would be filled with
        ' Nothing.
        Me.InitComponents()
    End Sub

    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As SystemType
        Get
            Return SystemType.sysVRFGrpMechVent
        End Get
    End Property
    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return RM.GetString("LBL_VRFWithGroupedMechanicalVentilation")
        End Get
    End Property
    ''' <summary>
    ''' Clearing first lets this run again after a constructor, Clone or Serialise read without
    ''' adding duplicates. The order is pre-heat coil, exchanger, supply fan, extract fan, followed
    ''' by whatever the base adds.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(PreHeatCoilField)
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)

        MyBase.InitComponents()
    End Sub



    ''' <summary>
    ''' These setters swap only the field, so a caller that replaces a component must call
    ''' InitComponents afterwards, as Clone does.
    ''' </summary>
    Public Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property

    Public Property FreshAirFan() As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
        End Set
    End Property

    Public Property PreHeatCoil() As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value

        End Set
    End Property


    Public Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(value As compExchanger)
            ExchangerField = value
        End Set
    End Property


    ''' <remarks>The setter for Zones will not change the group multiplicity or anything in
    ''' the 'HVAC' layer.</remarks>
    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides Property Zones() As ObjectModel.Collection(Of Zone)
        Set(value As ObjectModel.Collection(Of Zone))
            ' The base stores the new collection first, because both passes below read Zones and
            ' not the value argument.
            MyBase.Zones = value

            'bug in fix up deleted zones
            'not removing systmemember
            'but will be ok when updated
            'as it builds TPD system anew
            'but may fail before that
            'so fix so extact system members

            For i As Integer = Members.Count - 1 To 0 Step -1
                ' Members are walked from the end so that a removal doesn't shift the indexes
                ' still to be visited. Every entry must be a sysVRFGrpMechVentMember or the cast
                ' throws. A member whose zone isn't in the new collection is dropped.
                Dim mem = CType(Members(i), sysVRFGrpMechVentMember)
                If Not Zones.Contains(mem.Zone) Then
                    Members.Remove(mem)
                End If
            Next

            ' Each zone is pointed at this system, and a zone without a member gets a new member
            ' with default equipment rather than a copy. For example, old zones A and B with new
            ' zones A and C means B's member is removed, A's is kept and C gets a fresh member.
            For i As Integer = Zones.Count - 1 To 0 Step -1
                Dim mem As Zone = Zones(i)
                mem.System = Me

                Dim pres As Boolean = False
                For j As Integer = 0 To Members.Count - 1
                    If Members(j).Zone Is mem Then
                        pres = True
                        Exit For
                    End If
                Next
                If pres = False Then
                    Dim m As New sysVRFGrpMechVentMember(Me)
                    m.Zone = mem
                    Members.Add(m)
                End If
            Next
        End Set

        Get
            Return ZonesField
        End Get
    End Property
    ''' <remarks>This will add a zone and a member, and duplicate from the existing member</remarks>
    Public Overrides Sub AddZone(_zone As Zone)
        ' A zone that is already present is ignored entirely, so calling this twice never creates
        ' two members.
        If Zones.Contains(_zone) = False Then
            Zones.Add(_zone)
            _zone.System = Me

            Dim pres As Boolean = False
            For j As Integer = 0 To Members.Count - 1
                If Members(j).Zone Is _zone Then
                    pres = True
                    Exit For
                End If
            Next
            ' When no member exists yet, the new member keeps its defaults and only later zones
            ' copy from it.
            If pres = False Then
                Dim m As New sysVRFGrpMechVentMember(Me)
                m.Zone = _zone

                ' The new member copies the first member's coils, damper and fan.
                If Members.Count > 0 Then
                    Dim the1 = CType(Members.First, sysVRFGrpMechVentMember)
                    m.Description = the1.Description
                    ' Coils, damper and fan are cloned with Nothing maps, so no design condition
                    ' or group translation happens here; the groups are reattached by reference
                    ' below.
                    m.HeatingCoil = CType(the1.HeatingCoil.Clone(m, Nothing, Nothing), compHeatCoil)
                    m.CoolingCoil = CType(the1.CoolingCoil.Clone(m, Nothing, Nothing), compCoolCoil)
                    m.Damper = CType(the1.Damper.Clone(m, Nothing, Nothing), compDamper)
                    m.Fan = CType(the1.Fan.Clone(m, Nothing, Nothing), compFan)
                    ' Copying the electrical group by reference makes the new terminal fan share
                    ' the first member's group instead of getting its own.
                    If the1.Fan.ElecGroup IsNot Nothing Then m.Fan.ElecGroup = the1.Fan.ElecGroup

                    m.Zone.System = Me


                    If the1.HeatingCoil.HeatingGroup IsNot Nothing Then
                        m.HeatingCoil.HeatingGroup = the1.HeatingCoil.HeatingGroup
                    End If
                    If the1.CoolingCoil.CoolGroup IsNot Nothing Then
                        m.CoolingCoil.CoolGroup = the1.CoolingCoil.CoolGroup
                    End If


                    ' InitComponents runs after the coil, damper and fan fields are replaced so
                    ' the member's component list holds the clones.
                    m.InitComponents()
                    m.Zone.System = Me
                End If
                Members.Add(m)
            End If
        End If
    End Sub

    Public Overrides Sub Export(plant As TPD.PlantRoom)

        ' The extract flow is forced to the supply flow before export, so both fans carry the same
        ' design flow. The same supply value is written to the extract fan again further down.
        ExtractFan.FlowRate = FreshAirFan.FlowRate

        'create system
        Dim sys As TPD.System = plant.AddSystem()
        ' The system keeps the GUID of the TPD system it has just created, so each export
        ' overwrites it.
        GUID = sys.GUID
        Dim preheatTPD As TPD.HeatingCoil = Nothing
        Dim newzonetpd As TPD.DXCoilUnit = Nothing


        sys.Name = TypeStr & " - " & Name

        'add junctions to system
        Dim joinetc As TPD.Junction = sys.AddJunction()
        Dim jcoilfan As TPD.Junction = sys.AddJunction()

        'add fans and exchanger
        Dim exchtpd As TPD.Exchanger = Exchanger.Export(sys, True)
        Dim faftpd As TPD.Fan = FreshAirFan.Export(sys, True)
        Dim exttpd As TPD.Fan = ExtractFan.Export(sys, True)


        'add extra components

        Dim dmptpd As TPD.Damper = sys.AddDamper()
        Dim syszone As TPD.SystemZone = sys.AddSystemZone()

        'position objects
        joinetc.SetPosition(100, 110)
        jcoilfan.SetPosition(100, 190)
        exchtpd.SetPosition(160, 100)
        faftpd.SetPosition(340, 100)
        exttpd.SetPosition(340, 190)
        dmptpd.SetPosition(480, 90)
        syszone.SetPosition(540, 80)

        exttpd.SetDirection(CType(1, TPD.tpdDirection))
        jcoilfan.SetDirection(CType(1, TPD.tpdDirection))

        ' preexch is always the duct that enters exchanger port 1, either straight from the
        ' junction or through the pre-heat coil. It is kept because jpre senses it later.
        Dim preexch As TPD.Duct
        If PreHeatCoil.Enabled Then
            preheatTPD = PreHeatCoil.Export(sys, True)
            preheatTPD.SetPosition(130, 100)
            sys.AddDuct(joinetc, 1, preheatTPD, 1)
            preexch = sys.AddDuct(preheatTPD, 1, exchtpd, 1)

        Else
            'need to keep ordering - add ducts to thingy and then do coils in user ordering
            'that way we relatively number the components per the user labels
            preexch = sys.AddDuct(joinetc, 1, exchtpd, 1)
        End If


        ' Supply runs from exchanger port 1 through the supply fan and damper to the system zone.
        ' Extract runs from the zone through the extract fan into exchanger port 2 and out to
        ' jcoilfan.
        sys.AddDuct(exchtpd, 1, faftpd, 1)
        sys.AddDuct(faftpd, 1, dmptpd, 1)
        sys.AddDuct(dmptpd, 1, syszone, 1)
        Dim extractponoff As TPD.Duct = sys.AddDuct(syszone, 1, exttpd, 1)
        Dim extpre As TPD.Duct = sys.AddDuct(exttpd, 1, exchtpd, 2)
        sys.AddDuct(exchtpd, 2, jcoilfan, 1)

        ' Two nodes route the extract duct down the right side of the layout, from y 110 to y 210
        ' at x 580.
        extractponoff.AddNode(580, 110)
        extractponoff.AddNode(580, 210)

        exchtpd.LatentEfficiency.Value = Exchanger.LatentEfficiency
        exchtpd.SensibleEfficiency.Value = Exchanger.SensibleEfficiency
        exchtpd.Setpoint.Value = Exchanger.Setpoint

        faftpd.DesignFlowRate.Value = FreshAirFan.FlowRate
        faftpd.HeatGainFactor = FreshAirFan.HeatGainFactor
        faftpd.OverallEfficiency.Value = FreshAirFan.Efficiency
        faftpd.Pressure = FreshAirFan.Pressure

        ' The extract fan's design flow is taken from the supply fan, matching the balancing done
        ' at the start of Export.
        exttpd.DesignFlowRate.Value = FreshAirFan.FlowRate
        exttpd.HeatGainFactor = ExtractFan.HeatGainFactor
        exttpd.OverallEfficiency.Value = ExtractFan.Efficiency
        exttpd.Pressure = ExtractFan.Pressure

        'controllers - supply temp control
        Dim jpre As TPD.Controller = sys.AddController()
        Dim jpost As TPD.Controller = sys.AddController()

        'extract co2
        Dim extPropFan As TPD.Controller = sys.AddController()
        Dim extProp As TPD.Controller = sys.AddController()
        Dim extOnOff As TPD.Controller = sys.AddController()
        Dim extOnOffFan As TPD.Controller = sys.AddController()

        'position controllers
        jpre.SetPosition(150, 280)
        jpost.SetPosition(265, 250)
        extOnOff.SetPosition(500, 280)
        extProp.SetPosition(500, 150)
        extOnOffFan.SetPosition(530, 310)
        extPropFan.SetPosition(530, 170)

        'supply air temp control
        jpost.AddControlArc(exchtpd)
        jpost.AddChainArc(jpre).ControlPort = 0
        jpost.ControlType = 5
        jpost.AddChainArc(extOnOff).ControlPort = 1
        jpost.AddChainArc(extOnOffFan).ControlPort = 2
        'prop & on/off
        extOnOff.AddChainArc(extProp)
        extOnOffFan.AddChainArc(extPropFan)
        extOnOff.ControlType = 4
        extOnOffFan.ControlType = 3


        'sensor arcs
        'sensor arcs are same as would set anyway
        jpre.SensorArc1 = jpre.AddSensorArc(preexch)
        jpre.SensorArc2 = jpre.AddSensorArc(extpre)

        SetupASCtrl(jpre, CtrlSetup.TempDifference, 0.5, 0.5)

        ' Both proportional controllers sense system zone port 1. One is set up as ThermUL and the
        ' other as ThermLL, each with the same 0 and 0.5 arguments.
        extProp.SensorArc1 = extProp.AddSensorArcToComponent(syszone, 1)
        SetupASCtrl(extProp, CtrlSetup.ThermUL, 0, 0.5)

        extPropFan.SensorArc1 = extPropFan.AddSensorArcToComponent(syszone, 1)
        SetupASCtrl(extPropFan, CtrlSetup.ThermLL, 0, 0.5)


        ' Or-ing 1 sets only the lowest bit of the exchanger flags and leaves any other bits
        ' unchanged.
        If LCUKBR() Then
            exchtpd.Flags = exchtpd.Flags Or 1
        End If

        'add daytypes
        Dim cnt As Integer = plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
        ' Day types are numbered from 1 to the count, and every controller gets every one. A count
        ' of zero adds none.
        For i = 1 To cnt
            Dim wgwds As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(i)
            jpre.AddDayType(wgwds)
            jpost.AddDayType(wgwds)
            extPropFan.AddDayType(wgwds)
            extProp.AddDayType(wgwds)
            extOnOff.AddDayType(wgwds)
            extOnOffFan.AddDayType(wgwds)
        Next

        'day types to be tpdd before group
        Dim groupcomps(0 To 1) As TPD.SystemComponent
        groupcomps(0) = dmptpd
        groupcomps(1) = syszone

        Dim groupcts(0 To 1) As TPD.Controller
        groupcts(0) = extProp
        groupcts(1) = extPropFan

        Dim groupx As TPD.ComponentGroup = sys.AddGroup(groupcomps, groupcts)
        ' The multiplicity equals the member count, so with no members the group is given a
        ' multiplicity of 0.
        groupx.SetMultiplicity(Members.Count)


        ' A central fan joins an electrical group only when one is set, so a fan with no group
        ' exports without one.
        If FreshAirFan.ElecGroup IsNot Nothing Then
            faftpd.SetElectricalGroup1(FreshAirFan.ElecGroup.TPDObject)
        End If

        If ExtractFan.ElecGroup IsNot Nothing Then
            exttpd.SetElectricalGroup1(ExtractFan.ElecGroup.TPDObject)
        End If

        'export members

        For Each m1 As sysVRFGrpMechVentMember In Members

            ' Group slots are read as 2 + index × 2 + 1 for the damper and + 2 for the zone. For
            ' example, member 0 uses components 3 and 4, and member 1 uses 5 and 6.
            Dim newdamper As TPD.Damper = m1.Damper.Export(groupx.GetComponent(2 + (Members.IndexOf(m1) * 2) + 1), False)
            Dim systemzone As TPD.SystemZone = m1.Zone.Export(groupx.GetComponent(2 + (Members.IndexOf(m1) * 2) + 2), False, FreshAirFan, m1.Fan)

            ' A temporary terminal compFanCoilUnit is built from the member's fan and coils and
            ' exported into the member's system zone to give its DX coil unit.
            newzonetpd = New compFanCoilUnit(m1, m1.Fan, m1.HeatingCoil, m1.CoolingCoil, ZoneCompPositionType.Terminal, True).Export(systemzone, True)

            ' Only sized terminal fans attach the coil design conditions to the zone flow rate,
            ' and each condition is added only if it is set.
            If m1.Fan.FanType = FanType.Sized Then
                If m1.HeatingCoil.DesignCondition IsNot Nothing Then
                    systemzone.FlowRate.AddDesignCondition(CType(m1.HeatingCoil.DesignCondition.TPDObject, TPD.DesignConditionLoad))
                End If
                If m1.CoolingCoil.DesignCondition IsNot Nothing Then
                    systemzone.FlowRate.AddDesignCondition(CType(m1.CoolingCoil.DesignCondition.TPDObject, TPD.DesignConditionLoad))
                End If
            End If


            ' Under LCUKBR the null design condition is removed from both duties. Otherwise it is
            ' added, and the damper flow types, unit flow types, sizing delta T and zone position
            ' are set instead.
            If LCUKBR() Then
                newzonetpd.CoolingDuty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
                newzonetpd.HeatingDuty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
            Else
                'null design conditions for coils
                newzonetpd.CoolingDuty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
                newzonetpd.HeatingDuty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)




                'set dampers and DX coil units for sizing and location
                newdamper.DesignFlowType = CType(5, TPD.tpdFlowRateType)

                newzonetpd.DesignFlowType = CType(4, TPD.tpdFlowRateType)
                newzonetpd.MinimumFlowType = CType(5, TPD.tpdFlowRateType)
                'zone component location ( for discharge and extract temperatures
                If m1.Fan.FanType = FanType.Sized Then
                    ' Both size values take the same SizingDeltaT from the member's fan.
                    systemzone.FlowRate.SizeValue1 = m1.Fan.SizingDeltaT
                    systemzone.FlowRate.SizeValue2 = m1.Fan.SizingDeltaT
                End If
                newzonetpd.ZonePosition = CType(0, TPD.tpdZoneComponentPosition)
            End If
        Next

        'multiplicity

        sys.Multiplicity = Multiplicity
        sys.Description = Description


        'set flowrate to flowrate if not KBR bug - thenit appears as airflowchanges per hour in system, messing up the energy centre function
        'I left the above comment in, but it no longer applies as the KBR flowbate hack has been removed, if flowrate reverts to KBR or zoneflowrate(LCU) then it will not apply
        If Not LCUKBR() Then
            ' Outside LCUKBR, both central fans are switched to flow rate type 3 after everything
            ' else has been exported.
            faftpd.DesignFlowType = CType(3, TPD.tpdFlowRateType)
            exttpd.DesignFlowType = CType(3, TPD.tpdFlowRateType)
        End If

    End Sub

    Public Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone),
                                    grps As Dictionary(Of BaseGroup, BaseGroup),
                                    dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        ' The new system starts with default components from its constructor, and these are then
        ' replaced by clones built with the design condition and group maps.
        Dim ret As New sysVRFGrpMechVent(model)

        ret.Description = Description
        ret.Multiplicity = Multiplicity
        ret.Name = Name
        ret.GUID = GUID
        ret.ExcludeFromExport = ExcludeFromExport

        ret.ExtractFan = CType(ExtractFan.Clone(ret, dcs, grps), compFan)
        ret.FreshAirFan = CType(FreshAirFan.Clone(ret, dcs, grps), compFan)
        ret.Exchanger = CType(Exchanger.Clone(ret, dcs, grps), compExchanger)
        ret.PreHeatCoil = CType(PreHeatCoil.Clone(ret, dcs, grps), compPreHeat)

        ' InitComponents is needed here because the property setters above only replaced the
        ' fields.
        ret.InitComponents()

        Dim z1 As New ObjectModel.Collection(Of Zone)


        For Each z As Zone In Me.Zones
            ' Zones are looked up by the source zone's GUID, and a zone missing from the
            ' dictionary throws. Assigning ret.Zones then creates a default member for each zone
            ' through the setter.
            z1.Add(zones(z.GUID))
        Next

        ret.Zones = z1

        'set other stuff
        For Each m1 As sysVRFGrpMechVentMember In ret.Members
            ' Each new member is matched to a source member through its zone's GUID, and that
            ' member's equipment is cloned over the defaults that the Zones setter created.
            Dim m As sysVRFGrpMechVentMember = CType(Me.FindMemberByGUID(m1.Zone.GUID), sysVRFGrpMechVentMember)
            m1.Description = m.Description
            m1.HeatingCoil = CType(m.HeatingCoil.Clone(m1, dcs, grps), compHeatCoil)
            m1.CoolingCoil = CType(m.CoolingCoil.Clone(m1, dcs, grps), compCoolCoil)
            m1.Fan = CType(m.Fan.Clone(m1, dcs, grps), compFan)
            m1.Damper = CType(m.Damper.Clone(m1, dcs, grps), compDamper)
            m1.Zone.System = ret
            m.CopyAdditionalExtractOptionsToArgObject(m1, grps, dcs) 'probably have to leave this in, as I think this is copying occupancy stuff
            m1.InitComponents()
        Next

        ' The regulations object is cloned only when present; otherwise the clone keeps whatever
        ' its constructor gave it.
        If RegsObject IsNot Nothing Then
            ret.RegsObject = RegsObject.Clone(model)
        End If
        Return ret
    End Function

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' Only the two central fans get the occupancy schedule. The members' terminal fans are not
        ' touched here.
        FreshAirFan.TPDObject.SetSchedule(sched)
        ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    Public Overrides Sub UpdatePropertyTransferStore()
        ' make the property transfer store to copy key things
        If PropertyTransferStore Is Nothing Then
            PropertyTransferStore = New PropertyTransferStore
        End If

        Try
            ' Reading Members(0) throws when there are no members, and that or any other failure
            ' in this block falls back to the base implementation through the Catch.
            Dim tot As sysVRFGrpMechVentMember = CType(Members(0), sysVRFGrpMechVentMember)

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

            ' Only the flow value that matches the first member's fan type is stored. For example,
            ' a fan typed AirChangesPerHour stores only the ACH value, and a sized fan stores no
            ' flow at all.
            If tot.Fan.FanType = FanType.AirChangesPerHour Then
                PropertyTransferStore.TerminalFanFlowRateACH = tot.Fan.FlowRateACH
            ElseIf tot.Fan.FanType = FanType.LitrePerSecPerMetreSq Then
                PropertyTransferStore.TerminalFanFlowPerArea = tot.Fan.FlowRatePerMetreSq
            ElseIf tot.Fan.FanType <> FanType.Sized Then
                PropertyTransferStore.TerminalFanFlowRate = tot.Fan.FlowRate
            End If

            PropertyTransferStore.TerminalFanSFP = tot.Fan.SFP
            PropertyTransferStore.TerminalFanHeatGain = tot.Fan.HeatGainFactor
            PropertyTransferStore.TerminalFanFlowSizeType = tot.Fan.FanType

            ' Under LCUKBR the store is adjusted after all values have been written.
            If LCUKBR() Then
                PropertyTransferStore.AmendForUKBR()
            End If
        Catch
            DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try

    End Sub

    ''' <summary>
    ''' Each block is applied only when its Set flag is on. A missing store throws inside the Try
    ''' and falls back to the base implementation.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()

        Try
            Dim pts As PropertyTransferStore = PropertyTransferStore

            If pts.SupplyFanSet Then
                FreshAirFan.SFP = pts.SupplyFanSFP
                FreshAirFan.HeatGainFactor = pts.SupplyFanHeatGain
            End If

            If pts.ExtractFanSet Then
                ExtractFan.SFP = pts.ExtractFanSFP
                ExtractFan.HeatGainFactor = pts.ExtractFanHeatGain
            End If

            If pts.ExchangerSet Then
                Exchanger.SensibleEfficiency = pts.ExchangerSensEff
                Exchanger.LatentEfficiency = pts.ExchangerLateEff
            End If

            If pts.TerminalFanSet Then
                ' Every member gets the same terminal values. A flow value of zero is treated as
                ' "leave unchanged", but FanType is always overwritten, so it can change even when
                ' no flow value is applied.
                For Each mem As sysVRFGrpMechVentMember In Members
                    mem.Fan.SFP = pts.TerminalFanSFP
                    If pts.TerminalFanFlowRateACH <> 0 Then
                        mem.Fan.FlowRateACH = pts.TerminalFanFlowRateACH
                    End If
                    If pts.TerminalFanFlowRate <> 0 Then
                        mem.Fan.FlowRate = pts.TerminalFanFlowRate
                    End If
                    If pts.TerminalFanFlowPerArea <> 0 Then
                        mem.Fan.FlowRatePerMetreSq = pts.TerminalFanFlowPerArea
                    End If
                    mem.Fan.HeatGainFactor = pts.TerminalFanHeatGain
                    mem.Fan.FanType = pts.TerminalFanFlowSizeType
                Next
            End If
        Catch
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try

    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        ' The base data is handled first, and then each of the four components under its own
        ' element name, on both read and write.
        MyBase.Serialise(node)


        node.Serialise("Exchanger", ExchangerField, Me)
        node.Serialise("FreshAirFan", FreshAirFanField, Me)
        node.Serialise("ExtractFan", ExtractFanField, Me)
        node.Serialise("PreHeatCoil", PreHeatCoilField, Me)

        ' On read the component fields have been replaced, so Components is rebuilt from them.
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub


End Class
