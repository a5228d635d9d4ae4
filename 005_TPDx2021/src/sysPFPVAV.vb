''' <summary>
''' Models a central air-handling system that serves each zone through a member object carrying a
''' damper, a terminal fan and a radiator, and writes the whole system out as a TPD plant system.
''' The constructor builds the central components, and InitComponents registers them in Components.
''' Any later replacement of a component field, as done by Clone and Serialise, must be followed by
''' InitComponents. The Zones setter and AddZone keep Members in step with the zone list by creating
''' one member per zone. Export reads the components, zones and members to lay out ducts,
''' controllers, a multiplied zone group and per-member fan coil units. The property transfer
''' methods copy fan, exchanger and terminal fan settings to and from a PropertyTransferStore.
''' </summary>
Public Class sysPFPVAV

    Inherits HVACSystem

    ''' <summary>
    ''' Creates each central component owned by this system and gives it a default name and
    ''' settings. InitComponents runs last because it registers whatever the component fields hold
    ''' at that moment.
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
        ' The supply fan starts with an SFP of 1.2 and the extract fan with 0.9.
        ' ApplyPropertyTransferStore and Clone can later overwrite both.
        FreshAirFanField.SFP = 1.2
        FreshAirFanField.Name = RM.GetString("LBL_SupplyFan")
        ExtractFanField.SFP = 0.9
        ExtractFanField.Name = RM.GetString("LBL_ExtractFan")
        OptimiserField.Name = RM.GetString("LBL_MixingBox")
        HeatingCoilField.Name = RM.GetString("LBL_HeatingCoil")
        CoolingCoilField.Name = RM.GetString("LBL_CoolingCoil")
        PreHeatCoilField.Name = RM.GetString("LBL_PreHeatCoil")

        FreshAirFanField.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.FanType = tpdxEnums.FanType.Sized
        ' Extra option 2 is switched on for the cooling coil and the supply fan. Export itself
        ' only tests option 1 on these components.
        CoolingCoil.SetExtraOption(2, True)
        ' This dewpoint of 5.0 is added to the minimum off-coil temperature at the 0.5 point of
        ' the wet-bulb modifier table, which Export builds only when cooling coil extra option 1
        ' is set.
        CoolingCoil.DehumDewpoint = 5.0
        FreshAirFan.SetExtraOption(2, True)
        InitComponents()
    End Sub

    ''' <summary>
    ''' Browsable(False) keeps Type and TypeStr out of property grids. Export compares Type against
    ''' sysBaseline6 to choose between a DX coil and a standard cooling coil, and compares TypeStr
    ''' against baseline labels.
    ''' </summary>
    <OurCategory("LBL_System"), ComponentModel.Browsable(False)>
    Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysPFPVAV
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Overrides ReadOnly Property TypeStr As String
        Get
            Return RM.GetString("LBL_PFPVAV")
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds Components from the current field values in a fixed order, preheat coil first and
    ''' cooling coil last. Call it after replacing any component field, because the property setters
    ''' do not touch the list. Both coils are flagged as having setpoints before the base step runs.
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

        HeatingCoilField.HasSetpoint = True
        CoolingCoilField.HasSetpoint = True
        MyBase.InitComponents()
    End Sub
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        'Do nothing for now
        MyBase.InitSpecial(type)
    End Sub
    ''' <summary>
    ''' Backing field for ExtractFan. Like the other component fields below, setting it through its
    ''' property swaps only the field, so Components keeps the previous instance until
    ''' InitComponents is called.
    ''' </summary>
    Private ExtractFanField As compFan = Nothing
    Property ExtractFan As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property
    Private FreshAirFanField As compFan = Nothing
    Property FreshAirFan As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
        End Set
    End Property
    Private PreHeatCoilField As compPreHeat = Nothing
    Property PreHeatCoil As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property
    Private ExchangerField As compExchanger = Nothing
    Property Exchanger As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(value As compExchanger)
            ExchangerField = value
        End Set
    End Property
    Private OptimiserField As compOptimiser = Nothing
    Property Optimiser As compOptimiser
        Get
            Return OptimiserField
        End Get
        Set(value As compOptimiser)
            OptimiserField = value
        End Set
    End Property
    Private HeatingCoilField As compHeatCoil = Nothing
    Property HeatingCoil As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property
    Private CoolingCoilField As compCoolCoil = Nothing
    Property CoolingCoil As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns ZonesField while the setter stores through MyBase.Zones. The setter then
    ''' reconciles Members with the new list.
    ''' </summary>
    <OurCategory("LBL_System"), ComponentModel.Browsable(False)>
    Overrides Property Zones As ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal value As ObjectModel.Collection(Of Zone))
            ' After the base stores the list, Members is pruned and extended so that every zone
            ' has a member and no member points at a zone outside the list.
            MyBase.Zones = value
            ' Walks backwards so that removing the member at index i does not shift members that
            ' are still to be checked.
            For i As Integer = Members.Count - 1 To 0 Step -1
                Dim mbr As sysPFPVAVMember = Members(i)
                If Not (Zones.Contains(mbr.Zone)) Then
                    Members.Remove(mbr)
                End If
            Next
            ' Each zone is claimed by this system. A zone without a member gets a fresh one with a
            ' terminal fan FlowRateACH of 8.0. AddZone differs: it copies from the first member
            ' when one exists.
            For i As Integer = Zones.Count - 1 To 0 Step -1
                Dim z As Zone = Zones(i)
                z.System = Me
                Dim found As Boolean = False
                For j As Integer = 0 To Members.Count - 1
                    If Members(j).Zone Is z Then
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    Dim newMbr As New sysPFPVAVMember(Me)
                    newMbr.Zone = z
                    newMbr.TerminalFan.FlowRateACH = 8.0
                    Members.Add(newMbr)
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' A zone already in Zones is ignored, so a second call adds nothing. A new member takes clones
    ''' of the first existing member's radiator, damper and terminal fan, so zones added later
    ''' inherit the settings of Members.First(). With no members yet, the new member keeps its
    ''' defaults plus a FlowRateACH of 8.0.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me

            Dim found As Boolean = False
            For j As Integer = 0 To Members.Count - 1
                If Members(j).Zone Is _zone Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                Dim newMbr As New sysPFPVAVMember(Me)
                newMbr.Zone = _zone
                If Members.Count > 0 Then
                    Dim zM As sysPFPVAVMember = Members.First()
                    newMbr.Description = zM.Description
                    newMbr.Radiator = zM.Radiator.Clone(newMbr, Nothing, Nothing)
                    newMbr.Damper = zM.Damper.Clone(newMbr, Nothing, Nothing)
                    newMbr.TerminalFan = zM.TerminalFan.Clone(newMbr, Nothing, Nothing)

                    ' The heating and electrical groups are assigned directly from the first
                    ' member after cloning, so the new member joins the same groups.
                    If Not zM.Radiator.HeatingGroup Is Nothing Then
                        newMbr.Radiator.HeatingGroup = zM.Radiator.HeatingGroup
                    End If
                    If Not zM.TerminalFan.ElecGroup Is Nothing Then
                        newMbr.TerminalFan.ElecGroup = zM.TerminalFan.ElecGroup
                    End If
                    ' Rebuilds the new member's component list from the clones just assigned to
                    ' it.
                    newMbr.InitComponents()
                    newMbr.Zone.System = Me
                Else
                    newMbr.TerminalFan.FlowRateACH = 8.0
                End If
                Members.Add(newMbr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes this system into the plant room as one TPD system. It computes pressure drops and
    ''' temperature limits, adds and positions components, joins them with ducts, and adds
    ''' controllers with their sensor and chain arcs. It then exports each member into a zone group
    ''' repeated once per member.
    ''' </summary>
    Public Overrides Sub Export(plant As TPD.PlantRoom)
        ' Export also changes this model: the extract fan flow and the optimiser's maximum fresh
        ' air are both set to the supply fan flow before anything is written. Any earlier edits to
        ' those two values are overwritten.
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        Optimiser.MaxFreshAir = FreshAirFan.FlowRate

        ' Starts from 150 and -50 and narrows to the tightest band over all zones: the lowest
        ' upper limit and the highest lower limit. With upper limits 24 and 26 and lower limits 19
        ' and 21, LUL is 24 and LLL is 21. With no zones, the starting values remain.
        Dim LUL As Double = 150.0
        Dim LLL As Double = -50.0
        For Each z As Zone In Zones
            If z.UpperLimit < LUL Then LUL = z.UpperLimit
            If z.LowerLimit > LLL Then LLL = z.LowerLimit
        Next
        ' Splits the fan pressures into design drops for fadmpr (frdp), eadmpr (exdp) and the
        ' optimiser (dmdp), plus eadp for the extract pressure setpoint. For fp 600 and ep 300:
        ' frdp 395, exdp 205, dmdp 100, eadp 0. For fp and ep both 300: frdp 195, exdp 205, dmdp
        ' 20, eadp 20. For fp 300 and ep 600: frdp 195, exdp 405, dmdp 20, eadp 320.
        Dim fp As Double = FreshAirFan.Pressure
        Dim ep As Double = ExtractFan.Pressure
        Dim frdp As Double
        Dim exdp As Double
        Dim dmdp As Double
        Dim eadp As Double
        If fp > ep Then
            frdp = fp * 2 / 3 - 5
            exdp = ep * 2 / 3 + 5
            dmdp = (fp - ep) / 3
            eadp = 0.0
        ElseIf fp = ep Then
            frdp = fp * 2 / 3 - 5
            exdp = ep * 2 / 3 + 5
            dmdp = (frdp + 5) / 10
            eadp = dmdp
        Else
            frdp = fp * 2 / 3 - 5
            exdp = ep * 2 / 3 + 5
            dmdp = (frdp + 5) / 10
            eadp = dmdp + ep - fp
        End If

        ' The GUID of the new TPD system is stored back on this object, linking the two.
        Dim s As TPD.System = plant.AddSystem
        GUID = s.GUID
        ' When TypeStr equals the formatted baseline label for 6 or 8, that number is saved in the
        ' energy centre's additional data store under "AshraeSystemType" followed by the system
        ' GUID. Any other TypeStr stores nothing.
        Select Case TypeStr
            Case tpdxMisc.FmtStr("FMT_BaselineSystemNo", "6")
                DirectCast(s.GetPlantRoom().GetEnergyCentre().DataStore, TPD.IAdditionalDataStore).SetInt("AshraeSystemType" + s.GUID, 6)
            Case tpdxMisc.FmtStr("FMT_BaselineSystemNo", "8")
                DirectCast(s.GetPlantRoom().GetEnergyCentre().DataStore, TPD.IAdditionalDataStore).SetInt("AshraeSystemType" + s.GUID, 8)
        End Select
        Dim cc As TPD.CoolingCoil = Nothing
        Dim dxc As TPD.DXCoil = Nothing
        Dim tpdPreHeat As TPD.HeatingCoil = Nothing
        s.Name = TypeStr + " - " + Name

        ' jIn is where air enters the supply path. jOut receives the air leaving the exchanger's
        ' second side.
        Dim jIn As TPD.Junction = s.AddJunction()
        Dim jOut As TPD.Junction = s.AddJunction()
        Dim exch As TPD.Exchanger = Exchanger.Export(s, True)
        Dim ff As TPD.Fan = FreshAirFan.Export(s, True)
        Dim ef As TPD.Fan = ExtractFan.Export(s, True)
        Dim fadmpr As TPD.Damper = s.AddDamper()
        Dim eadmpr As TPD.Damper = s.AddDamper()
        Dim zn As TPD.SystemZone = s.AddSystemZone()
        Dim opt As TPD.Optimiser = Optimiser.Export(s, True)
        Dim jMbr As TPD.Junction = s.AddJunction()
        Dim hc As TPD.HeatingCoil = HeatingCoil.Export(s, True)

        ' Only one of dxc and cc is created, chosen by Type. Every later use repeats the same
        ' test, so the other one stays Nothing and is never touched.
        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            dxc = CoolingCoil.ExportDXCoolingCoil(s, True)
        Else
            cc = CoolingCoil.Export(s, True)
        End If

        ' Positions are fixed schematic coordinates. The supply path runs left to right along y
        ' 100, and the extract path returns lower down, which is why the extract items below are
        ' turned to face left.
        jIn.SetPosition(100, 110)
        jOut.SetPosition(100, 190)

        exch.SetPosition(160, 100)
        opt.SetPosition(240, 100)
        hc.SetPosition(350, 100)
        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            dxc.SetPosition(310, 100)
        Else
            cc.SetPosition(310, 100)
        End If
        ff.SetPosition(390, 100)

        ef.SetPosition(380, 240)

        fadmpr.SetPosition(530, 90)
        eadmpr.SetPosition(530, 240)
        zn.SetPosition(630, 80)
        jMbr.SetPosition(240, 200)

        ef.SetDirection(TPD.tpdDirection.tpdDirectionLeft)
        eadmpr.SetDirection(TPD.tpdDirection.tpdDirectionLeft)
        jOut.SetDirection(TPD.tpdDirection.tpdDirectionLeft)
        jMbr.SetDirection(TPD.tpdDirection.tpdDirectionRight)

        ' The derived drops go onto fadmpr, eadmpr and the optimiser. Each member's zone damper
        ' also receives frdp later.
        fadmpr.DesignPressureDrop = frdp
        eadmpr.DesignPressureDrop = exdp
        opt.DesignPressureDrop = dmdp

        ' The minimum off-coil temperature is LUL less the cooling coil DeltaT; for example, 24
        ' and 8 give 16. With cooling coil extra option 1, existing modifiers are replaced by one
        ' additive table on wet-bulb temperature with points at 0.5 and 0.6. At 0.5 it holds 16
        ' plus DehumDewpoint, which is 21 with the default 5.0. The two branches differ only in
        ' the coil object.
        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            dxc.MinimumOffcoil.Value = LUL - CoolingCoil.DeltaT
            If CoolingCoil.UsesExtraOption(1) = True Then
                dxc.MinimumOffcoil.ClearModifiers()
                Dim pdmt As TPD.ProfileDataModifierTable = dxc.MinimumOffcoil.AddModifierTable()
                pdmt.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierAdd
                pdmt.Clear()
                pdmt.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeWBTemp)
                pdmt.AddPoint(0.5, LUL - CoolingCoil.DeltaT + CoolingCoil.DehumDewpoint)
                pdmt.AddPoint(0.6, LUL - CoolingCoil.DeltaT)
            End If
        Else
            cc.MinimumOffcoil.Value = LUL - CoolingCoil.DeltaT
            If CoolingCoil.UsesExtraOption(1) = True Then
                cc.MinimumOffcoil.ClearModifiers()
                Dim pdmt As TPD.ProfileDataModifierTable = cc.MinimumOffcoil.AddModifierTable()
                pdmt.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierAdd
                pdmt.Clear()
                pdmt.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeWBTemp)
                pdmt.AddPoint(0.5, LUL - CoolingCoil.DeltaT + CoolingCoil.DehumDewpoint)
                pdmt.AddPoint(0.6, LUL - CoolingCoil.DeltaT)
            End If
        End If
        ' The heating coil maximum off-coil temperature is LLL plus the heating DeltaT; for
        ' example, 21 and 10 give 31.
        hc.MaximumOffcoil.Value = LLL + HeatingCoil.DeltaT
        Dim inDuct As TPD.Duct
        ' An enabled preheat coil sits between jIn and the exchanger. inDuct is kept in both cases
        ' because c2 senses it in the IsAshrae branch.
        If PreHeatCoil.Enabled = True Then
            tpdPreHeat = PreHeatCoil.Export(s, True)
            tpdPreHeat.SetPosition(130, 100)
            inDuct = s.AddDuct(jIn, 1, tpdPreHeat, 1)
            s.AddDuct(tpdPreHeat, 1, exch, 1)
        Else
            inDuct = s.AddDuct(jIn, 1, exch, 1)
        End If

        ' The supply chain runs: exchanger side 1, optimiser port 1, cooling coil, heating coil,
        ' supply fan, fadmpr, zone. sAHU (after the heating coil) and sMBr (after the supply fan)
        ' are kept as sensing points for controllers.
        s.AddDuct(exch, 1, opt, 1)
        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            s.AddDuct(opt, 1, dxc, 1)
            s.AddDuct(dxc, 1, hc, 1)
        Else
            s.AddDuct(opt, 1, cc, 1)
            s.AddDuct(cc, 1, hc, 1)
        End If
        Dim sAHU As TPD.Duct = s.AddDuct(hc, 1, ff, 1)
        Dim sMBr As TPD.Duct = s.AddDuct(ff, 1, fadmpr, 1)
        s.AddDuct(fadmpr, 1, zn, 1)
        ' The extract leg runs: zone, eadmpr, extract fan, jMbr. Controller cexfan senses eAHU,
        ' and cr2 senses eMBr in the IsAshrae branch.
        Dim eAHU As TPD.Duct = s.AddDuct(zn, 1, eadmpr, 1)
        eAHU.AddNode(680, 110)
        eAHU.AddNode(680, 260)
        s.AddDuct(eadmpr, 1, ef, 1)
        Dim eMBr As TPD.Duct = s.AddDuct(ef, 1, jMbr, 1)
        eMBr.AddNode(250, 250)
        ' jMbr splits the extract air between the exchanger's second side and the optimiser's
        ' second port. The exchanger's second side then exhausts to jOut.
        s.AddDuct(jMbr, 1, exch, 2)
        s.AddDuct(jMbr, 1, opt, 2)
        s.AddDuct(exch, 2, jOut, 1)
        ' controller
        Dim ch As TPD.Controller = s.AddController()
        ' Twelve controllers are always created here, each named from a resource label. The
        ' optional ones further down are added only under their conditions.
        ch.Name = RM.GetString("LBL_HeatMin")
        Dim chrz As TPD.Controller = s.AddController()
        chrz.Name = RM.GetString("LBL_HeatGroup")
        Dim cc1 As TPD.Controller = s.AddController()
        cc1.Name = RM.GetString("LBL_CoolMin")
        Dim cc1rz As TPD.Controller = s.AddController()
        cc1rz.Name = RM.GetString("LBL_CoolGroup")
        Dim cfan As TPD.Controller = s.AddController()
        cfan.Name = RM.GetString("LBL_FanPresure")
        Dim cexfan As TPD.Controller = s.AddController()
        cexfan.Name = RM.GetString("LBL_ExtractPresure")
        Dim ctrpbr As TPD.Controller = s.AddController()
        ctrpbr.Name = RM.GetString("LBL_PassThrough")
        Dim chrr As TPD.Controller = s.AddController()
        chrr.Name = RM.GetString("LBL_Heating")
        Dim cccr As TPD.Controller = s.AddController()
        cccr.Name = RM.GetString("LBL_Cooling")
        Dim cccf As TPD.Controller = s.AddController()
        cccf.Name = RM.GetString("LBL_NotCooling")
        Dim cmarr As TPD.Controller = s.AddController()
        cmarr.Name = RM.GetString("LBL_HeatingMin")
        Dim cmarrzd As TPD.Controller = s.AddController()
        cmarrzd.Name = RM.GetString("LBL_Max")

        ch.SetPosition(370, 180)
        chrz.SetPosition(540, 180)
        cc1.SetPosition(330, 200)
        cc1rz.SetPosition(570, 200)
        cfan.SetPosition(440, 140)
        cexfan.SetPosition(460, 280)
        ctrpbr.SetPosition(320, 30)
        chrr.SetPosition(600, 140)
        cccr.SetPosition(620, 160)
        cccf.SetPosition(510, 160)
        cmarr.SetPosition(570, 140)
        cmarrzd.SetPosition(540, 140)
        ' ch controls the heating coil and is chained to chrz, and cc1 does the same with the
        ' cooling coil and cc1rz. cmarrzd controls fadmpr and is chained to cccr and cmarr, which
        ' in turn is chained to chrr and cccf.
        ch.AddControlArc(hc).AddNode(360, 190)
        ch.AddChainArc(chrz).AddNode(380, 190)
        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            cc1.AddControlArc(dxc).AddNode(320, 210)
        Else
            cc1.AddControlArc(cc).AddNode(320, 210)
        End If
        cc1.AddChainArc(cc1rz).AddNode(340, 210)
        cfan.AddControlArc(ff).AddNode(410, 150)
        cexfan.AddControlArc(ef).AddNode(420, 290)
        ctrpbr.AddControlArc(exch).AddNode(180, 40)
        cmarr.AddChainArc(chrr).AddNode(580, 150)
        cmarr.AddChainArc(cccf).AddNode(580, 170)
        cmarrzd.AddChainArc(cccr).AddNode(550, 170)
        cmarrzd.AddChainArc(cmarr).AddNode(550, 150)
        cmarrzd.AddControlArc(fadmpr)


        ' Zone sensors on zn feed chrz, cc1rz, cccr and chrr. cexfan senses duct eAHU and cccf
        ' senses duct sMBr, each on a fixed SensorPort number. ctrpbr senses sAHU.
        Dim hrs As TPD.SensorArc = chrz.AddSensorArcToComponent(zn, 1)
        hrs.AddNode(645, 190)
        Dim cc1s As TPD.SensorArc = cc1rz.AddSensorArcToComponent(zn, 1)
        cc1s.AddNode(645, 210)
        Dim cfans As TPD.SensorArc = cexfan.AddSensorArc(eAHU)
        cfans.SensorPort = 778
        cfans.AddNode(630, 290)
        Dim hccs As TPD.SensorArc = cccr.AddSensorArcToComponent(zn, 1)
        hccs.AddNode(645, 170)
        Dim hs As TPD.SensorArc = chrr.AddSensorArcToComponent(zn, 1)
        hs.AddNode(645, 150)

        Dim coold As TPD.SensorArc = cccf.AddSensorArc(sMBr)
        coold.SensorPort = 875
        Dim ftpbs As TPD.SensorArc = ctrpbr.AddSensorArc(sAHU)
        ftpbs.AddNode(380, 40)
        ch.ControlType = TPD.tpdControlType.tpdControlTypeIntegral
        cc1.ControlType = TPD.tpdControlType.tpdControlTypeProportional

        chrz.SensorArc1 = hrs
        SetupASCtrl(chrz, tpdxEnums.CtrlSetup.ThermLL, 0.0, 0.5)
        cc1rz.SensorArc1 = cc1s
        SetupASCtrl(cc1rz, tpdxEnums.CtrlSetup.ThermUL, 0.0, 0.5)
        cexfan.SensorArc1 = cfans
        ' The extract pressure setpoint is eadp + 10 with a band of 5. That gives 10 when fp
        ' exceeds ep, and 30 when both pressures are 300 (eadp 20).
        SetupASCtrl(cexfan, tpdxEnums.CtrlSetup.Press, eadp + 10.0, 5.0)
        cexfan.Gradient = 1.0
        cmarrzd.ControlType = TPD.tpdControlType.tpdControlTypeProportional
        cmarr.ControlType = TPD.tpdControlType.tpdControlTypeIntegral
        chrr.SensorArc1 = hs
        SetupASCtrl(chrr, tpdxEnums.CtrlSetup.ThermLL, 0.0, 0.5)
        cccr.SensorArc1 = hccs
        SetupASCtrl(cccr, tpdxEnums.CtrlSetup.ThermUL, 0.0, 0.5)
        cccf.SensorArc1 = coold
        ' cccf uses a TempLowZero setup one degree below LLL; for example, 20 when LLL is 21.
        SetupASCtrl(cccf, tpdxEnums.CtrlSetup.TempLowZero, LLL - 1, 0.5)
        ctrpbr.SensorArc1 = ftpbs
        SetupASCtrl(ctrpbr, tpdxEnums.CtrlSetup.TempPassThrough, 0.0, 0.0)
        ' LCUKBR chooses which flag is OR'ed into the exchanger's flags, keeping the flags it
        ' already has.
        If LCUKBR() Then
            exch.Flags = exch.Flags Or TPD.tpdExchangerFlag.tpdExchangerFlagDemandExceedCapacity
        Else
            exch.Flags = exch.Flags Or TPD.tpdExchangerFlag.tpdExchangerFlagTestZeroFlow
        End If
        ' min fresh air

        Dim cffacz As TPD.Controller = Nothing
        Dim caffac As TPD.Controller = Nothing

        ' With supply fan extra option 1, two more controllers are added. cffacz senses zone flow
        ' rate with gradient -1 and is chained from cmarrzd, and caffac is chained from cfan and
        ' on to cmarrzd. cfan then becomes a min-max controller with output from 0.1 to 1.0.
        ' Otherwise cfan senses pressure on sMBr at frdp + eadp + 5; for equal pressures of 300,
        ' that is 195 + 20 + 5 = 220. Both extra controllers stay Nothing unless the option is
        ' set, and every later use re-tests the same option.
        If FreshAirFan.UsesExtraOption(1) = True Then
            cffacz = s.AddController()
            cffacz.Name = RM.GetString("LBL_MinFreshAir")
            cffacz.SetPosition(580, 120)
            Dim ffs As TPD.SensorArc = cffacz.AddSensorArcToComponent(zn, 1)
            ffs.AddNode(640, 130)
            cffacz.SensorArc1 = ffs
            cffacz.SensorType = TPD.tpdSensorType.tpdSensorTypeFlowRate
            cffacz.Setpoint = 0.0
            cffacz.Band = 2.0
            cffacz.Gradient = -1.0
            Dim ca1 As TPD.ControlArc = cmarrzd.AddChainArc(cffacz)
            ca1.AddNode(550, 150)

            caffac = s.AddController
            caffac.AddChainArc(cmarrzd).AddNode(480, 150)
            caffac.ControlType = TPD.tpdControlType.tpdControlTypeProportional
            caffac.SetPosition(470, 140)
            Dim ca2 As TPD.ControlArc = cfan.AddChainArc(caffac)
            ca2.AddNode(450, 150)
            cfan.ControlType = TPD.tpdControlType.tpdControlTypeMinMaxControl
            cfan.Setpoint = 0.99
            cfan.Band = 0.09
            cfan.Gradient = 1.0
            cfan.Min = 0.1
            cfan.Max = 1.0
        Else
            Dim cfansr As TPD.SensorArc = cfan.AddSensorArc(sMBr)
            cfansr.AddNode(490, 150)
            cfan.SensorArc1 = cfansr
            SetupASCtrl(cfan, tpdxEnums.CtrlSetup.Press, frdp + eadp + 5.0, 5.0)
            cfan.Gradient = -1.0
        End If
        Dim c1 As TPD.Controller = Nothing
        Dim c2 As TPD.Controller = Nothing
        Dim cr1 As TPD.Controller = Nothing
        Dim cr2 As TPD.Controller = Nothing
        Dim ctrmb As TPD.Controller = Nothing
        ' Under IsAshrae, c1 is a multi-state controller on the optimiser whose chain ports 0, 1
        ' and 2 lead to c2, cr2 and cr1. c2 senses inDuct against the optimiser's HighLimitShutoff
        ' with a 0.01 band, using enthalpy when SpecialOptions is 2 and temperature otherwise. cr1
        ' and cr2 pass through readings from sAHU and eMBr.
        If IsAshrae = True Then
            c1 = s.AddController()
            c2 = s.AddController()
            cr1 = s.AddController
            cr2 = s.AddController
            c1.SetPosition(270, 60)
            c2.SetPosition(200, 60)
            cr1.SetPosition(330, 60)
            cr2.SetPosition(290, 180)
            c1.AddControlArc(opt)
            Dim ca1 As TPD.ControlArc = c1.AddChainArc(c2)
            Dim ca2 As TPD.ControlArc = c1.AddChainArc(cr1)
            Dim ca3 As TPD.ControlArc = c1.AddChainArc(cr2)
            ca1.AddNode(270, 70)
            ca2.AddNode(270, 70)
            ca3.AddNode(300, 80)
            Dim sr1 As TPD.SensorArc = cr1.AddSensorArc(sAHU)
            sr1.AddNode(380, 70)
            Dim s2 As TPD.SensorArc = c2.AddSensorArc(inDuct)
            s2.AddNode(140, 70)
            c1.ControlType = TPD.tpdControlType.tpdControlTypeMultiState
            ca1.ControlPort = 0
            ca3.ControlPort = 1
            ca2.ControlPort = 2
            c2.SensorArc1 = s2
            If Optimiser.SpecialOptions = 2 Then
                SetupASCtrl(c2, tpdxEnums.CtrlSetup.EnthLowZero, Optimiser.HighLimitShutoff, 0.01)
            Else
                SetupASCtrl(c2, tpdxEnums.CtrlSetup.TempLowZero, Optimiser.HighLimitShutoff, 0.01)
            End If
            ' For Optimiser the outdoor controller output never drops below 1.
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                c2.Min = 1.0
            End If
            Dim s3 As TPD.SensorArc = cr2.AddSensorArc(eMBr)
            cr2.SensorArc1 = s3
            SetupASCtrl(cr2, tpdxEnums.CtrlSetup.TempPassThrough, 0.0, 0.0)
            cr1.SensorArc1 = sr1
            SetupASCtrl(cr1, tpdxEnums.CtrlSetup.TempPassThrough, 0.0, 0.0)
        Else
            ' Otherwise a single controller, ctrmb, senses sAHU and controls the optimiser. Its
            ' setup is pass-through when Behaviour is Optimiser and AlwaysReturnOne in every other
            ' case.
            ctrmb = s.AddController()
            ctrmb.SetPosition(320, 70)
            Dim srmb As TPD.SensorArc = ctrmb.AddSensorArc(sAHU)
            srmb.AddNode(380, 80)
            ctrmb.AddControlArc(opt).AddNode(270, 80)
            ctrmb.SensorArc1 = srmb
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                SetupASCtrl(ctrmb, tpdxEnums.CtrlSetup.TempPassThrough, 0.0, 0.0)
                ctrmb.Name = RM.GetString("LBL_PassThroughOp")
            Else
                SetupASCtrl(ctrmb, tpdxEnums.CtrlSetup.AlwaysReturnOne, 0.0, 0.0)
            End If
        End If

        ' Day types are numbered from 1, and every day type in the energy centre's calendar is
        ' added to each controller that exists. ctrmb gets day types only when Behaviour is not
        ' Optimiser, although it is created in both non-IsAshrae cases.
        For i As Integer = 1 To plant.GetEnergyCentre().GetCalendar().GetDayTypeCount()
            Dim dt As TPD.PlantDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(i)
            ch.AddDayType(dt)
            chrz.AddDayType(dt)
            cc1.AddDayType(dt)
            cc1rz.AddDayType(dt)
            ctrpbr.AddDayType(dt)
            cfan.AddDayType(dt)
            cexfan.AddDayType(dt)
            chrr.AddDayType(dt)
            cccr.AddDayType(dt)
            cccf.AddDayType(dt)
            cmarr.AddDayType(dt)
            cmarrzd.AddDayType(dt)
            If FreshAirFan.UsesExtraOption(1) = True Then
                caffac.AddDayType(dt)
                cffacz.AddDayType(dt)
            End If
            If IsAshrae = True Then
                c2.AddDayType(dt)
                c1.AddDayType(dt)
                cr2.AddDayType(dt)
                cr1.AddDayType(dt)
            Else
                If Not Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                    ctrmb.AddDayType(dt)
                End If
            End If
        Next

        ' CONTROL GROUP
        Dim groupMembers(1) As TPD.SystemComponent
        ' VB array bounds are upper indices, so groupMembers holds two items and groupCs holds
        ' seven. ReDim Preserve grows groupCs to eight when cffacz exists.
        groupMembers(0) = fadmpr
        groupMembers(1) = zn
        Dim groupCs(6) As TPD.Controller
        groupCs(0) = chrz
        groupCs(1) = cc1rz
        groupCs(2) = cccr
        groupCs(3) = chrr
        groupCs(4) = cccf
        groupCs(5) = cmarr
        groupCs(6) = cmarrzd
        If FreshAirFan.UsesExtraOption(1) = True Then
            ReDim Preserve groupCs(7)
            groupCs(7) = cffacz
        End If
        Dim grp As TPD.ComponentGroup = s.AddGroup(groupMembers, groupCs)
        ' Setting the multiplicity to Members.Count gives every member its own copy of fadmpr and
        ' zn inside the group.
        grp.SetMultiplicity(Members.Count)
        For Each zm As sysPFPVAVMember In Members
            zm.Damper.Name = tpdxMisc.FmtStr("FMT_NameDamper", zm.Zone.Name)
            ' Each member's damper and zone go to group components 2 + 2*index + 1 and 2 + 2*index
            ' + 2. For example, index 0 uses 3 and 4, and index 1 uses 5 and 6, so the order of
            ' Members decides which copies a member gets.
            Dim zdmpr As TPD.Damper = zm.Damper.Export(grp.GetComponent((2 + (Members.IndexOf(zm) * 2)) + 1), False)
            Dim zzn As TPD.SystemZone = zm.Zone.Export(grp.GetComponent((2 + (Members.IndexOf(zm) * 2)) + 2), False, Optimiser, FreshAirFan)
            ' A fan coil unit is built inside each exported zone from the member's terminal fan
            ' and radiator, placed as a parallel terminal. The cooling coil's design condition,
            ' when present, is added to this unit's heating duty.
            Dim fcu As TPD.FanCoilUnit = (New compFanCoilUnit(zm, zm.TerminalFan, zm.Radiator, Nothing, tpdxEnums.ZoneCompPositionType.ParrallelTerminal)).Export(zzn, True)

            If Not CoolingCoil.DesignCondition Is Nothing Then
                fcu.HeatingDuty.AddDesignCondition(DirectCast(CoolingCoil.DesignCondition.TPDObject, TPD.DesignConditionLoad))
            End If

            ' The zone damper capacity is the zone floor area, and its minimum flow is given per
            ' area. Its design pressure drop matches fadmpr's frdp.
            zdmpr.Capacity = zm.Zone.GetZoneLoad(s.GetPlantRoom().GetEnergyCentre()).FloorArea
            zdmpr.DesignPressureDrop = frdp
            zdmpr.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeFlowRatePerArea
            ' The zone flow takes the member's heating and cooling coil DeltaT values as size
            ' values only when the member's fresh air fan is Sized.
            If zm.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                zzn.FlowRate.SizeValue1 = zm.HeatingCoil.DeltaT
                zzn.FlowRate.SizeValue2 = zm.CoolingCoil.DeltaT
            End If
            ' Under IsAshrae, the fan coil design and minimum flows are sized against every design
            ' condition in the energy centre. They use this system's central coil DeltaT values,
            ' not the member's.
            If IsAshrae = True Then
                Dim ec As TPD.EnergyCentre = s.GetPlantRoom().GetEnergyCentre()
                For iDC As Integer = 1 To ec.GetDesignConditionCount()
                    fcu.DesignFlowRate.AddDesignCondition(ec.GetDesignCondition(iDC))
                    fcu.MinimumFlowRate.AddDesignCondition(ec.GetDesignCondition(iDC))
                Next
                fcu.DesignFlowRate.SizeValue1 = HeatingCoilField.DeltaT
                fcu.DesignFlowRate.SizeValue2 = CoolingCoilField.DeltaT
                fcu.MinimumFlowRate.SizeValue1 = HeatingCoilField.DeltaT
                fcu.MinimumFlowRate.SizeValue2 = CoolingCoilField.DeltaT
            End If
            ' LCUKBR decides whether the energy centre's null design condition is removed from or
            ' added to both fan coil duties.
            If LCUKBR() Then
                fcu.CoolingDuty.RemoveDesignCondition(plant.GetEnergyCentre().GetNullDesignCondition())
                fcu.HeatingDuty.RemoveDesignCondition(plant.GetEnergyCentre().GetNullDesignCondition())
            Else
                fcu.CoolingDuty.AddDesignCondition(plant.GetEnergyCentre().GetNullDesignCondition())
                fcu.HeatingDuty.AddDesignCondition(plant.GetEnergyCentre().GetNullDesignCondition())
            End If
        Next

        s.Multiplicity = Multiplicity
        s.Description = Description
        ' pfpvav specific
        opt.MinFreshAirType = TPD.tpdFlowRateType.tpdFlowRateTypeAirChangeRate
        ' These flow types are set after everything else. Minimum flows for the optimiser and both
        ' fans use air change rate, while design flows are absolute flow rates.
        ff.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeAirChangeRate
        ef.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeAirChangeRate
        ff.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeFlowRate
        ef.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeFlowRate

        eadmpr.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeFlowRate
        opt.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeFlowRate
    End Sub
    ''' <summary>
    ''' Works on Optimiser.TPDObject. The schedule mode is temperature unless IsAshrae switches it
    ''' to enthalpy. When Behaviour is Optimiser, the schedule just attached is removed again,
    ''' leaving none.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        Optimiser.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOptimiserScheduleModeTemperature
        If IsAshrae = True Then
            Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOptimiserScheduleModeEnthalpy
        End If
        If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
            Optimiser.TPDObject.RemoveSchedule()
        End If
    End Sub
    ''' <summary>
    ''' Builds a copy for the given model. The constructor first creates default components, which
    ''' are then replaced by clones mapped through dcs and grps, so InitComponents must run again to
    ''' put the clones into Components.
    ''' </summary>
    Public Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim rv As New sysPFPVAV(model)
        rv.Description = Me.Description
        rv.Multiplicity = Me.Multiplicity
        rv.Name = Me.Name
        rv.GUID = Me.GUID
        rv.ExcludeFromExport = Me.ExcludeFromExport
        rv.ExtractFan = Me.ExtractFan.Clone(rv, dcs, grps)
        rv.FreshAirFan = Me.FreshAirFan.Clone(rv, dcs, grps)
        rv.Exchanger = Me.Exchanger.Clone(rv, dcs, grps)
        rv.Optimiser = Me.Optimiser.Clone(rv, dcs, grps)
        rv.HeatingCoil = Me.HeatingCoil.Clone(rv, dcs, grps)
        rv.CoolingCoil = Me.CoolingCoil.Clone(rv, dcs, grps)
        rv.PreHeatCoil = Me.PreHeatCoil.Clone(rv, dcs, grps)
        rv.InitComponents()

        ' The zones dictionary maps source zone GUIDs to target zones. A source zone missing from
        ' it makes the indexer throw KeyNotFoundException. Assigning rv.Zones creates a default
        ' member per zone through the Zones setter.
        Dim zs As New ObjectModel.Collection(Of Zone)
        For Each z In Me.Zones
            zs.Add(zones(z.GUID))
        Next
        rv.Zones = zs

        ' Each new member is matched to this system's member by zone GUID. It takes clones of that
        ' member's radiator, damper and terminal fan, plus its additional extract options.
        ' Pointing the zone's System at rv ties the zone to the copy.
        For Each zmbr As sysPFPVAVMember In rv.Members
            Dim mm As sysPFPVAVMember = DirectCast(FindMemberByGUID(zmbr.Zone.GUID), sysPFPVAVMember)
            zmbr.Description = mm.Description
            zmbr.Radiator = mm.Radiator.Clone(zmbr, dcs, grps)
            zmbr.Damper = mm.Damper.Clone(zmbr, dcs, grps)
            zmbr.TerminalFan = mm.TerminalFan.Clone(zmbr, dcs, grps)
            zmbr.Zone.System = rv
            mm.CopyAdditionalExtractOptionsToArgObject(zmbr, grps, dcs)
            zmbr.InitComponents()
        Next
        ' RegsObject is cloned only when this system has one.
        If Not Me.RegsObject Is Nothing Then
            rv.RegsObject = Me.RegsObject.Clone(model)
        End If
        Return rv
    End Function
    ''' <summary>
    ''' Fills the store from the central fans, the exchanger and the first member's terminal fan,
    ''' which stands for all members. Only one flow value is stored, chosen by FanType: ACH,
    ''' per-area or absolute, with none for Sized. Any exception in the block is logged, and the
    ''' base version runs instead.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        If Me.PropertyTransferStore Is Nothing Then
            Me.PropertyTransferStore = New PropertyTransferStore
        End If
        Try
            Dim zm As sysPFPVAVMember = Members(0)
            PropertyTransferStore.SupplyFanSet = True
            PropertyTransferStore.SupplyFanSFP = Me.FreshAirFan.SFP
            PropertyTransferStore.SupplyFanHeatGain = Me.FreshAirFan.HeatGainFactor
            PropertyTransferStore.ExtractFanSet = True
            PropertyTransferStore.ExtractFanSFP = Me.ExtractFan.SFP
            PropertyTransferStore.ExtractFanHeatGain = Me.ExtractFan.HeatGainFactor
            PropertyTransferStore.ExchangerSet = True
            PropertyTransferStore.ExchangerSensEff = Me.Exchanger.SensibleEfficiency
            PropertyTransferStore.ExchangerLateEff = Me.Exchanger.LatentEfficiency
            PropertyTransferStore.TerminalFanSet = True
            If zm.TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                PropertyTransferStore.TerminalFanFlowRateACH = zm.TerminalFan.FlowRateACH
            ElseIf zm.TerminalFan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                PropertyTransferStore.TerminalFanFlowPerArea = zm.TerminalFan.FlowRatePerMetreSq
            ElseIf zm.TerminalFan.FanType <> tpdxEnums.FanType.Sized Then
                PropertyTransferStore.TerminalFanFlowRate = zm.TerminalFan.FlowRate
            End If
            PropertyTransferStore.TerminalFanSFP = zm.TerminalFan.SFP
            PropertyTransferStore.TerminalFanHeatGain = zm.TerminalFan.HeatGainFactor
            PropertyTransferStore.TerminalFanFlowSizeType = zm.TerminalFan.FanType
            If LCUKBR() Then
                PropertyTransferStore.AmendForUKBR()
            End If
        Catch
            DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub
    ''' <summary>
    ''' Applies the store to the components, running each section only when its Set flag is True. A
    ''' flow value of 0.0 counts as absent and leaves the member's value unchanged, but SFP, heat
    ''' gain and FanType are always overwritten on every member. If PropertyTransferStore is
    ''' Nothing, the first read throws and the catch falls back to the base method.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Dim pts As PropertyTransferStore
        Try
            pts = Me.PropertyTransferStore
            If pts.SupplyFanSet = True Then
                Me.FreshAirFan.SFP = pts.SupplyFanSFP
                Me.FreshAirFan.HeatGainFactor = pts.SupplyFanHeatGain
            End If
            If pts.ExtractFanSet = True Then
                Me.ExtractFan.SFP = pts.ExtractFanSFP
                Me.ExtractFan.HeatGainFactor = pts.ExtractFanHeatGain
            End If
            If pts.ExchangerSet = True Then
                Me.Exchanger.SensibleEfficiency = pts.ExchangerSensEff
                Me.Exchanger.LatentEfficiency = pts.ExchangerLateEff
            End If
            If pts.TerminalFanSet = True Then
                For Each zm As sysPFPVAVMember In Me.Members
                    zm.TerminalFan.SFP = pts.TerminalFanSFP
                    If pts.TerminalFanFlowRateACH <> 0.0 Then
                        zm.TerminalFan.FlowRateACH = pts.TerminalFanFlowRateACH
                    End If
                    If pts.TerminalFanFlowRate <> 0.0 Then
                        zm.TerminalFan.FlowRate = pts.TerminalFanFlowRate
                    End If
                    If pts.TerminalFanFlowPerArea <> 0.0 Then
                        zm.TerminalFan.FlowRatePerMetreSq = pts.TerminalFanFlowPerArea
                    End If
                    zm.TerminalFan.HeatGainFactor = pts.TerminalFanHeatGain
                    zm.TerminalFan.FanType = pts.TerminalFanFlowSizeType
                Next
            End If
        Catch
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub
    ''' <summary>
    ''' Base data goes first, then each component under a fixed element name. The same method both
    ''' reads and writes, so these names must stay stable for stored data to load. On read the
    ''' fields hold the newly read components, and InitComponents rebuilds Components from them.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("Exchanger", ExchangerField, Me)
        node.Serialise("FreshAirFan", FreshAirFanField, Me)
        node.Serialise("ExtractFan", ExtractFanField, Me)
        node.Serialise("Optimiser", OptimiserField, Me)
        node.Serialise("HeatingCoil", HeatingCoilField, Me)
        node.Serialise("CoolingCoil", CoolingCoilField, Me)
        node.Serialise("PreHeatCoil", PreHeatCoilField, Me)

        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub
End Class
