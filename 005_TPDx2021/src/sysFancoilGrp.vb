' Models a fan-coil system in which each zone gets its own terminal fan coil unit, while one
' shared ventilation path serves all of them: optional preheat, a heat-recovery exchanger, cooling
' and heating coils, a supply fan and an extract fan. Each zone is represented by a
' sysFancoilGrpMember, which the Zones setter and AddZone keep in step with Zones. The shared
' components live in private fields that InitComponents copies into the Components list, so
' InitComponents must run again whenever those fields are replaced, as Clone and XML reading do.
' Export turns the whole arrangement into a TPD plant-room system with ducts, controllers and a
' multiplied zone group. UpdatePropertyTransferStore and ApplyPropertyTransferStore copy fan and
' exchanger settings to and from a PropertyTransferStore.
Imports TPD

Public Class sysFancoilGrp
    Inherits HVACSystem

    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing

    Private CoolCoilField As compCoolCoil = Nothing
    Private HeatCoilField As compHeatCoil = Nothing
    ''' <summary>
    ''' Builds the default shared components: the supply fan starts at SFP 1.2 and the extract fan
    ''' at 0.9, and both are sized. InitComponents comes last so that it registers the objects just
    ''' created.
    ''' </summary>
    Public Sub New(model As Model)
        MyBase.New(model)
        ExchangerField = New compExchanger(Me, False)
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)
        CoolCoilField = New compCoolCoil(Me)
        HeatCoilField = New compHeatCoil(Me)
        PreHeatCoilField = New compPreHeat(Me)
        'default name
        ExchangerField.Name = RM.GetString("LBL_Exchanger")
        FreshAirFanField.SFP = 1.2
        FreshAirFanField.Name = RM.GetString("LBL_SupplyFan")
        ExtractFanField.SFP = 0.9
        ExtractFanField.Name = RM.GetString("LBL_ExtractFan")
        PreHeatCoilField.Name = RM.GetString("LBL_PreHeatCoil")

        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFan.FanType = tpdxEnums.FanType.Sized
        InitComponents()
    End Sub

    ''' <summary>
    ''' Hidden from the property grid. Type identifies this system kind.
    ''' </summary>
    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysFancoilGrp
        End Get
    End Property
    ''' <summary>
    ''' TypeStr is the localized label, and Export also uses it as the prefix of the exported system
    ''' name.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return RM.GetString("LBL_FancoilWithGroupedMechVent")
        End Get
    End Property


    ''' <summary>
    ''' Components ends up in this order: preheat, exchanger, supply fan, extract fan, cooling coil,
    ''' heating coil, then whatever the base adds. Clearing first means a repeated call replaces the
    ''' entries instead of duplicating them.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(PreHeatCoilField)

        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)

        Components.Add(CoolCoilField)
        Components.Add(HeatCoilField)
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' These setters replace only the field. Components keeps pointing at the old object until
    ''' InitComponents runs.
    ''' </summary>
    Public Property ExtractFan As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property

    Public Property FreshAirFan As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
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
    Public Property Exchanger As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(value As compExchanger)
            ExchangerField = value
        End Set
    End Property
    Public Property CoolCoil As compCoolCoil
        Get
            Return CoolCoilField
        End Get
        Set(value As compCoolCoil)
            CoolCoilField = value
        End Set
    End Property


    Public Property HeatCoil As compHeatCoil
        Get
            Return HeatCoilField
        End Get
        Set(value As compHeatCoil)
            HeatCoilField = value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides Property Zones As ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As ObjectModel.Collection(Of Zone))
            MyBase.Zones = value
            'remove any members
            For i As Integer = Members.Count - 1 To 0 Step -1
                ' Members is expected to hold only sysFancoilGrpMember objects; any other type
                ' makes this cast throw.
                Dim mem = CType(Members(i), sysFancoilGrpMember)
                If Not Zones.Contains(mem.Zone) Then
                    Members.Remove(mem)
                End If
            Next
            ' Each zone is claimed by this system and gets a member only if none already points at
            ' it, so existing member settings survive reassignment. New members here keep
            ' constructor defaults rather than copying another member.
            For i As Integer = Zones.Count - 1 To 0 Step -1
                Dim zon As Zone = Zones(i)
                zon.System = Me
                Dim existz As Boolean = False
                For j As Integer = 0 To Members.Count - 1
                    If Members(j).Zone Is zon Then
                        existz = True
                        Exit For
                    End If
                Next
                If Not existz Then
                    Dim newmem = New sysFancoilGrpMember(Me)
                    newmem.Zone = zon
                    Members.Add(newmem)
                End If
            Next

        End Set
    End Property
    ''' <summary>
    ''' A zone already in Zones is ignored. Otherwise it is appended and claimed, and a member is
    ''' added if none references it.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Zones.Contains(_zone) Then Exit Sub
        Zones.Add(_zone)
        _zone.System = Me
        Dim existz As Boolean = False
        For j As Integer = 0 To Members.Count - 1
            If Members(j).Zone Is _zone Then
                existz = True
                Exit For
            End If
        Next
        If Not existz Then
            Dim newmem = New sysFancoilGrpMember(Me)
            newmem.Zone = _zone
            ' The new member copies the first member's description and clones its damper, coils
            ' and terminal fan, with Nothing for both maps. Heating and cooling groups are
            ' assigned by reference, so the new coils join the same groups. With no existing
            ' members the new member keeps its constructor defaults, and InitComponents is not
            ' called on it here.
            If Members.Count > 0 Then
                Dim firstMember = CType(Members.First, sysFancoilGrpMember)
                newmem.Description = firstMember.Description
                newmem.Damper = CType(firstMember.Damper.Clone(newmem, Nothing, Nothing), compDamper)
                newmem.CoolingCoil = CType(firstMember.CoolingCoil.Clone(newmem, Nothing, Nothing), compCoolCoil)
                newmem.HeatingCoil = CType(firstMember.HeatingCoil.Clone(newmem, Nothing, Nothing), compHeatCoil)
                newmem.TerminalFan = CType(firstMember.TerminalFan.Clone(newmem, Nothing, Nothing), compFan)
                newmem.Zone.System = Me
                If Not (firstMember.HeatingCoil.HeatingGroup Is Nothing) Then
                    newmem.HeatingCoil.HeatingGroup = firstMember.HeatingCoil.HeatingGroup
                End If
                If Not (firstMember.CoolingCoil.CoolGroup Is Nothing) Then
                    newmem.CoolingCoil.CoolGroup = firstMember.CoolingCoil.CoolGroup
                End If
                newmem.InitComponents()
            End If
            Members.Add(newmem)
        End If
    End Sub

    Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)
        'flow rate is shared
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        ' Shared coil setpoints come from the strictest zone limits: cool is the lowest UpperLimit
        ' and heat is the highest LowerLimit. With upper limits 24 and 26 and lower limits 20 and
        ' 21, cool becomes 24 and heat 21. With no zones they stay at 150 and -50.
        Dim cool As Double = 150
        Dim heat As Double = -50
        For Each zon In Zones
            If (zon.UpperLimit < cool) Then
                cool = zon.UpperLimit
            End If
            If (zon.LowerLimit > heat) Then
                heat = zon.LowerLimit
            End If
        Next

        Dim sys = plant.AddSystem
        ' The new plant system's GUID is stored back on this object.
        GUID = sys.GUID
        Dim preheat As HeatingCoil = Nothing

        sys.Name = TypeStr & " - " & Name
        Dim jIn = sys.AddJunction
        Dim jOut = sys.AddJunction

        'exchanger
        Dim exch As Exchanger = CType(Exchanger.Export(sys, True), Exchanger)
        Dim ffan As Fan = CType(FreshAirFan.Export(sys, True), Fan)
        Dim efan As Fan = CType(ExtractFan.Export(sys, True), Fan)
        Dim damp = sys.AddDamper
        Dim szone = sys.AddSystemZone
        Dim ccoil As CoolingCoil = CType(CoolCoil.Export(sys, True), CoolingCoil)
        Dim hcoil As HeatingCoil = CType(HeatCoil.Export(sys, True), HeatingCoil)

        ' These coordinates place items on the drawing; the connections come from the AddDuct
        ' calls below.
        jIn.SetPosition(100, 110)
        jOut.SetPosition(100, 190)
        exch.SetPosition(160, 100)
        ffan.SetPosition(340, 100)
        efan.SetPosition(340, 190)
        damp.SetPosition(480, 90)
        szone.SetPosition(540, 80)
        ccoil.SetPosition(210, 100)
        hcoil.SetPosition(260, 100)
        efan.SetDirection(tpdDirection.tpd_DirFromTo)
        jOut.SetDirection(tpdDirection.tpd_DirFromTo)


        ' When enabled, preheat sits between the inlet junction and the exchanger; otherwise the
        ' inlet feeds exchanger port 1 directly.
        If PreHeatCoil.Enabled Then
            preheat = CType(PreHeatCoil.Export(sys, True), HeatingCoil)
            preheat.SetPosition(130, 100)
            sys.AddDuct(jIn, 1, preheat, 1)
            sys.AddDuct(preheat, 1, exch, 1)
        Else
            sys.AddDuct(jIn, 1, exch, 1)
        End If

        ' Supply path: exchanger port 1, cooling coil, heating coil, supply fan, damper, system
        ' zone. The duct after the heating coil (fsd) and the duct after the supply fan (szd) are
        ' kept as controller sensor points.
        sys.AddDuct(exch, 1, ccoil, 1)
        sys.AddDuct(ccoil, 1, hcoil, 1)
        Dim fsd As Duct = sys.AddDuct(hcoil, 1, ffan, 1)

        Dim szd As Duct = sys.AddDuct(ffan, 1, damp, 1)
        sys.AddDuct(damp, 1, szone, 1)
        ' Return path: system zone to extract fan, into exchanger port 2, then out to the outlet
        ' junction, so the exchanger carries supply on port 1 and extract on port 2. The two nodes
        ' added to zeff route this duct on the drawing.
        Dim zeff = sys.AddDuct(szone, 1, efan, 1)
        sys.AddDuct(efan, 1, exch, 2)
        sys.AddDuct(exch, 2, jOut, 1)

        zeff.AddNode(580, 110)
        zeff.AddNode(580, 210)
        exch.LatentEfficiency.Value = Exchanger.LatentEfficiency
        exch.SensibleEfficiency.Value = Exchanger.SensibleEfficiency
        exch.Setpoint.Value = Exchanger.Setpoint

        'ffan = mech vent
        ffan.DesignFlowRate.Value = FreshAirFan.FlowRate
        ffan.HeatGainFactor = FreshAirFan.HeatGainFactor
        ffan.OverallEfficiency.Value = FreshAirFan.Efficiency
        ffan.Pressure = FreshAirFan.Pressure

        'efan
        efan.DesignFlowRate.Value = FreshAirFan.FlowRate
        efan.HeatGainFactor = ExtractFan.HeatGainFactor
        efan.OverallEfficiency.Value = ExtractFan.Efficiency
        efan.Pressure = ExtractFan.Pressure

        'control
        'pass thru op
        Dim passop = sys.AddController
        passop.SetPosition(240, 60)
        Dim carc = passop.AddControlArc(exch)
        carc.AddNode(180, 70)
        Dim sarc = passop.AddSensorArc(fsd)
        sarc.AddNode(310, 70)
        passop.SensorArc1 = sarc
        SetupASCtrl(passop, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)
        passop.Name = RM.GetString("LBL_PassThroughOp")
        'cooling loadshed
        Dim crtrl = sys.AddController
        crtrl.SetPosition(210, 170)
        crtrl.AddControlArc(ccoil)
        sarc = crtrl.AddSensorArc(szd)
        sarc.AddNode(440, 180)
        crtrl.SensorArc1 = sarc
        SetupASCtrl(crtrl, tpdxEnums.CtrlSetup.TempLowZero, cool, 0.5)

        'heating loadshed
        Dim htrl = sys.AddController
        htrl.SetPosition(260, 150)
        htrl.AddControlArc(hcoil)
        sarc = htrl.AddSensorArc(szd)
        sarc.AddNode(440, 160)
        htrl.SensorArc1 = sarc
        SetupASCtrl(htrl, tpdxEnums.CtrlSetup.TempHighZero, heat, 0.5)
        'add daytypes
        For i As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
            Dim dt = plant.GetEnergyCentre.GetCalendar.GetDayType(i)
            crtrl.AddDayType(dt)
            htrl.AddDayType(dt)
            passop.AddDayType(dt)
        Next

        ' The damper and system zone form one group whose multiplicity equals the member count, so
        ' each member is exported into its own copy inside the group.
        Dim comps(1) As SystemComponent
        comps(0) = damp
        comps(1) = szone
        Dim group = sys.AddGroup(comps, Nothing)
        group.SetMultiplicity(Members.Count)

        ' Electrical groups are optional, and each is linked only when set.
        If FreshAirFan.ElecGroup IsNot Nothing Then
            ffan.SetElectricalGroup1(FreshAirFan.ElecGroup.TPDObject)
        End If

        If ExtractFan.ElecGroup IsNot Nothing Then
            efan.SetElectricalGroup1(ExtractFan.ElecGroup.TPDObject)
        End If

        For Each mem As sysFancoilGrpMember In Members
            ' Components are picked by member position: member 0 uses components 3 and 4, member 1
            ' uses 5 and 6, following 2 + index*2 + 1 and + 2.
            Dim tdamp As Damper = CType(mem.Damper.Export(group.GetComponent(2 + Members.IndexOf(mem) * 2 + 1), False), Damper)
            Dim tzone As SystemZone = mem.Zone.Export(group.GetComponent(2 + Members.IndexOf(mem) * 2 + 2), False, FreshAirFan, mem.TerminalFan)
            ' A temporary compFanCoilUnit combines the member's terminal fan and coils at the
            ' terminal position and is exported into that zone.
            Dim tfc As FanCoilUnit = CType(New compFanCoilUnit(mem, mem.TerminalFan, mem.HeatingCoil, mem.CoolingCoil, tpdxEnums.ZoneCompPositionType.Terminal, False).Export(tzone, True), FanCoilUnit)
            'set design load for sized flow rates
            If mem.TerminalFan.FanType = tpdxEnums.FanType.Sized Then
                If Not mem.HeatingCoil.DesignCondition Is Nothing Then
                    tzone.FlowRate.AddDesignCondition(mem.HeatingCoil.DesignCondition.TPDObject)
                End If
                If Not mem.CoolingCoil.DesignCondition Is Nothing Then
                    tzone.FlowRate.AddDesignCondition(mem.CoolingCoil.DesignCondition.TPDObject)
                End If
            End If
            'coilduty
            tfc.CoolingDuty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
            tfc.HeatingDuty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
            tdamp.DesignFlowType = 5
            tfc.DesignFlowType = 4
            tfc.MinimumFlowType = 5
            'szone flowrate
            If mem.TerminalFan.FanType = tpdxEnums.FanType.Sized Then
                tzone.FlowRate.SizeValue1 = mem.TerminalFan.SizingDeltaT
                tzone.FlowRate.SizeValue2 = mem.TerminalFan.SizingDeltaT
            End If
            tfc.ZonePosition = 0
        Next
        sys.Multiplicity = Multiplicity
        sys.Description = Description
        'since there is no spec option yet
        ffan.DesignFlowType = tpdFlowRateType.tpd_ST_SizedFlow
        efan.DesignFlowType = tpdFlowRateType.tpd_ST_SizedFlow
    End Sub

    ''' <summary>
    ''' Creates a separate system in model. Scalars are copied, and each shared component is cloned
    ''' with the dcs and grps maps. InitComponents then rebuilds Components so it lists the clones
    ''' instead of the constructor's defaults.
    ''' </summary>
    Public Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim res_sys As New sysFancoilGrp(model)
        res_sys.Description = Description
        res_sys.Multiplicity = Multiplicity
        res_sys.Name = Name
        res_sys.GUID = GUID
        res_sys.ExcludeFromExport = ExcludeFromExport
        res_sys.ExtractFan = CType(ExtractFan.Clone(res_sys, dcs, grps), compFan)
        res_sys.FreshAirFan = CType(FreshAirFan.Clone(res_sys, dcs, grps), compFan)
        res_sys.Exchanger = CType(Exchanger.Clone(res_sys, dcs, grps), compExchanger)
        res_sys.PreHeatCoil = CType(PreHeatCoil.Clone(res_sys, dcs, grps), compPreHeat)
        res_sys.CoolCoil = CType(CoolCoil.Clone(res_sys, dcs, grps), compCoolCoil)
        res_sys.HeatCoil = CType(HeatCoil.Clone(res_sys, dcs, grps), compHeatCoil)
        res_sys.InitComponents()

        ' Zones are looked up by GUID in the zones dictionary, so each zone of this system needs
        ' an entry there. Assigning Zones then creates one member per mapped zone.
        Dim newzones As New ObjectModel.Collection(Of Zone)
        For Each zon In Me.Zones
            newzones.Add(zones(zon.GUID))
        Next
        res_sys.Zones = newzones
        'modify members
        For Each memt In res_sys.Members
            Dim mem As sysFancoilGrpMember = CType(memt, sysFancoilGrpMember)
            ' Each new member is matched to its source member through its zone's GUID. Its damper,
            ' terminal coils and terminal fan are then cloned with the maps, and its extra extract
            ' options are copied. Finally InitComponents rebuilds its component list.
            Dim cmem As sysFancoilGrpMember = CType(FindMemberByGUID(mem.Zone.GUID), sysFancoilGrpMember)
            mem.Description = cmem.Description
            mem.Damper = CType(cmem.Damper.Clone(mem, dcs, grps), compDamper)
            mem.Zone.System = res_sys
            mem.TermHeatingCoil = CType(cmem.TermHeatingCoil.Clone(mem, dcs, grps), compHeatCoil)
            mem.TermCoolingCoil = CType(cmem.TermCoolingCoil.Clone(mem, dcs, grps), compCoolCoil)
            mem.TerminalFan = CType(cmem.TerminalFan.Clone(mem, dcs, grps), compFan)
            cmem.CopyAdditionalExtractOptionsToArgObject(mem, grps, dcs)
            mem.InitComponents()
        Next
        ' RegsObject is cloned only when present, so a clone of a system without one has none
        ' either.
        If Not (RegsObject Is Nothing) Then
            res_sys.RegsObject = RegsObject.Clone(model)
        End If
        Return res_sys
    End Function


    ''' <summary>
    ''' The same schedule drives both shared fans through their TPD objects; member terminal fans
    ''' are left alone.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As PlantSchedule)
        FreshAirFan.TPDObject.SetSchedule(sched)
        ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' The first member's terminal fan stands for all members. Only one terminal flow value is
    ''' stored, chosen by fan type: ACH, per-area, or plain flow rate for other unsized types; sized
    ''' fans store none. With no members, Members(0) throws before any flag here is set, and the
    ''' base implementation runs instead.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        If PropertyTransferStore Is Nothing Then
            PropertyTransferStore = New PropertyTransferStore
        End If
        Try
            Dim fc As sysFancoilGrpMember = CType(Members(0), sysFancoilGrpMember)
            'fresh air fan
            PropertyTransferStore.SupplyFanSet = True
            PropertyTransferStore.SupplyFanSFP = FreshAirFan.SFP
            PropertyTransferStore.SupplyFanHeatGain = FreshAirFan.HeatGainFactor

            'extract fan
            PropertyTransferStore.ExtractFanSet = True
            PropertyTransferStore.ExtractFanSFP = ExtractFan.SFP
            PropertyTransferStore.ExtractFanHeatGain = ExtractFan.HeatGainFactor

            'exchanger
            PropertyTransferStore.ExchangerSet = True
            PropertyTransferStore.ExchangerSensEff = Exchanger.SensibleEfficiency
            PropertyTransferStore.ExchangerLateEff = Exchanger.LatentEfficiency
            'terminal fan
            PropertyTransferStore.TerminalFanSet = True
            If fc.TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                PropertyTransferStore.TerminalFanFlowRateACH = fc.TerminalFan.FlowRateACH
            ElseIf fc.TerminalFan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                PropertyTransferStore.TerminalFanFlowPerArea = fc.TerminalFan.FlowRatePerMetreSq
            ElseIf fc.TerminalFan.FanType <> tpdxEnums.FanType.Sized Then
                PropertyTransferStore.TerminalFanFlowRate = fc.TerminalFan.FlowRate
            End If
            PropertyTransferStore.TerminalFanSFP = fc.TerminalFan.SFP
            PropertyTransferStore.TerminalFanHeatGain = fc.TerminalFan.HeatGainFactor
            PropertyTransferStore.TerminalFanFlowSizeType = fc.TerminalFan.FanType

        Catch ex As Exception
            DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Terminal settings go to every member. Zero flow values are skipped, so only nonzero ones
    ''' overwrite a member's current value, and FanType is set last. Any exception, including one
    ''' from a store that was never created, falls back to the base implementation.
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
                    For Each mem As sysFancoilGrpMember In Members
                        mem.TerminalFan.SFP = .TerminalFanSFP
                        If Not .TerminalFanFlowRateACH = 0 Then mem.TerminalFan.FlowRateACH = .TerminalFanFlowRateACH
                        If Not .TerminalFanFlowRate = 0 Then mem.TerminalFan.FlowRate = .TerminalFanFlowRate
                        If Not .TerminalFanFlowPerArea = 0 Then mem.TerminalFan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                        mem.TerminalFan.HeatGainFactor = .TerminalFanHeatGain
                        mem.TerminalFan.FanType = .TerminalFanFlowSizeType

                    Next
                End If
            End With
        Catch ex As Exception
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' One call order handles both writing and reading. On read, the fields hold newly read
    ''' objects, so InitComponents rebuilds Components from them.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField, Me)
        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField, Me)
        node.Serialise(Of compFan)("ExtractFan", ExtractFanField, Me)
        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField, Me)
        node.Serialise(Of compCoolCoil)("CoolCoil", CoolCoilField, Me)
        node.Serialise(Of compHeatCoil)("HeatCoil", HeatCoilField, Me)
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub


End Class
