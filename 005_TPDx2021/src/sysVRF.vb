''' <summary>
''' Models a VRF air-side system in which each served zone has one sysVRFMember holding its own DX
''' cooling coil, heating coil, terminal fan and flow rates. Zones and AddZone keep the member list
''' matched one-to-one with the zone list, and they point each zone's System back to this object.
''' Export takes one of two routes on tpdxMisc.LCUKBR. One route builds a separate TPD system per
''' member with an explicit duct and controller network. The other builds a single grouped TPD
''' system with one DX coil unit per member. Clone, the property-transfer pair and Serialise copy or
''' restore the member settings, and RetreieveResults reads heating demand back through the stored
''' GUIDs.
''' </summary>
Public Class sysVRF
    Inherits HVACSystem
    Public Sub New(ByVal model As Model)
        MyBase.New(model)
    End Sub

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysVRF
        End Get
    End Property
    <System.ComponentModel.Browsable(False)>
    Overrides ReadOnly Property TypeStr() As String
        Get
            Return tpdxGlobals.RM.GetString("LBL_VRFWithNaturalVentilation")
        End Get
    End Property

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set
            ' The base setter stores the new list before the members are reconciled against it.
            ' Members are walked backwards so that removing one does not shift the indices still
            ' to be visited. New members added here keep their constructor defaults, unlike those
            ' made in AddZone, so Clone overwrites them afterwards.
            MyBase.Zones = Value
            For i As Integer = Members.Count - 1 To 0 Step -1
                Dim x As sysVRFMember = DirectCast(Members.Item(i), sysVRFMember)
                If Not Zones.Contains(x.Zone) Then
                    Members.Remove(x)
                End If
            Next
            For i As Integer = Zones.Count - 1 To 0 Step -1
                Dim dim_zone As Zone = Zones(i)
                dim_zone.System = Me
                Dim has As Boolean = False
                For j As Integer = 0 To Members.Count - 1
                    If Members.Item(j).Zone Is dim_zone Then
                        has = True
                        Exit For
                    End If
                Next
                If Not has Then
                    Dim v As sysVRFMember = New sysVRFMember(Me)
                    v.Zone = dim_zone
                    Members.Add(v)
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Does nothing if the zone is already present. Otherwise it adds a member only when none
    ''' already points at the zone. The new member copies the first member's settings, so adding
    ''' zone C to a system whose members serve A and B gives C the description, flow rates, coils
    ''' and fan of A's member.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            Dim has As Boolean = False
            For j As Integer = 0 To Members.Count - 1
                If Members.Item(j).Zone Is _zone Then
                    has = True
                    Exit For
                End If
            Next
            If Not has Then
                Dim v As sysVRFMember = New sysVRFMember(Me)
                v.Zone = _zone
                If Members.Count > 0 Then
                    Dim mbr As sysVRFMember = DirectCast(Members.First, sysVRFMember)
                    v.Description = mbr.Description
                    ' The clones get the new member as parent and Nothing for the mapping
                    ' dictionaries. The group links are then copied across separately, and only
                    ' when the template has them set.
                    v.HeatingCoil = DirectCast(mbr.HeatingCoil.Clone(v, Nothing, Nothing), compHeatCoil)
                    v.CoolingCoil = DirectCast(mbr.CoolingCoil.Clone(v, Nothing, Nothing), compCoolCoil)
                    v.FreshAirFlowRate = mbr.FreshAirFlowRate
                    v.TerminalFlowRate = mbr.TerminalFlowRate
                    v.Fan = DirectCast(mbr.Fan.Clone(v, Nothing, Nothing), compFan)
                    If mbr.HeatingCoil.HeatingGroup IsNot Nothing Then v.HeatingCoil.HeatingGroup = mbr.HeatingCoil.HeatingGroup
                    If mbr.CoolingCoil.CoolGroup IsNot Nothing Then v.CoolingCoil.CoolGroup = mbr.CoolingCoil.CoolGroup
                    If mbr.Fan.ElecGroup IsNot Nothing Then v.Fan.ElecGroup = mbr.Fan.ElecGroup
                    ' Refreshes the Components list, because the coil and fan objects held by the
                    ' member were just replaced.
                    v.InitComponents()
                    v.Zone.System = Me
                End If
                Members.Add(v)
            End If
        End If
    End Sub

    Overrides Sub Export(plant As TPD.PlantRoom)
        If tpdxMisc.LCUKBR Then
            ExportUKBR(plant)
        Else
            ExportOther(plant)
        End If
    End Sub

    ''' <summary>
    ''' Builds one TPD system per member and stores its GUID on the member, which is why
    ''' sysVRFMember.RetreieveResults compares against the member's GUID. Fresh air enters at a1,
    ''' passes fan f, and mixes at rj with air recirculated from the extract junction ej. It then
    ''' runs through the cooler, heater and terminal fan into the zone, and leaves at ej for either
    ''' rj or exhaust a2.
    ''' </summary>
    Sub ExportUKBR(plant As TPD.PlantRoom)

        Dim t_sys As TPD.System = Nothing
        Dim tick As Integer = 50
        Dim tock As Integer = 0

        For Each x As sysVRFMember In Members
            t_sys = plant.AddSystem
            x.GUID = t_sys.GUID
            t_sys.Multiplicity = x.Multiplicity
            t_sys.Name = Me.TypeStr & " - " & x.Zone.Name

            ' The layout counters restart for each member because every member is placed on its
            ' own new system.
            tick = 70
            tock = 0

            Dim szone As TPD.SystemZone = x.Zone.Export(t_sys, True, Nothing, Nothing)

            ' Clears only the flag bit with value 4 on the system zone and leaves every other bit
            ' as it was.
            szone.Flags = szone.Flags And Not 4
            Dim a1 As TPD.Junction = t_sys.AddJunction
            Dim a2 As TPD.Junction = t_sys.AddJunction
            Dim f As TPD.Fan = t_sys.AddFan
            Dim rj As TPD.Junction = t_sys.AddJunction 'Return Junction 
            Dim ej As TPD.Junction = t_sys.AddJunction 'Extract Junction

            Dim c_heater As TPD.HeatingCoil = CType(x.HeatingCoil.Export(t_sys, True), TPD.HeatingCoil)
            Dim c_cooler As TPD.CoolingCoil = CType(x.CoolingCoil.Export(t_sys, True), TPD.CoolingCoil)
            ' The terminal fan is a new TPD fan rather than an export of x.Fan, which
            ' InitComponents also leaves out of Components on this route. Its pressure, heat gain
            ' and efficiency are set directly below.
            Dim c_fan As TPD.Fan = t_sys.AddFan

            c_heater.SetPosition(480, 90)
            c_cooler.SetPosition(440, 90)
            c_fan.SetPosition(520, 90)
            rj.SetPosition(360, 100)
            ej.SetPosition(360, 200)

            a1.SetPosition(100, 110)
            a2.SetPosition(100, 200)
            f.SetPosition(240, 100)

            a2.SetDirection(TPD.tpdDirection.tpdDirectionRight)
            ej.SetDirection(TPD.tpdDirection.tpdDirectionRight)

            Dim H1_CTRL As TPD.Controller = t_sys.AddController
            Dim C1_CTRL As TPD.Controller = t_sys.AddController

            H1_CTRL.SetPosition(590, 130)
            C1_CTRL.SetPosition(610, 150)

            t_sys.AddDuct(a1, 1, f, 1)
            t_sys.AddDuct(f, 1, rj, 1)
            t_sys.AddDuct(rj, 1, c_cooler, 1)
            t_sys.AddDuct(c_cooler, 1, c_heater, 1)
            t_sys.AddDuct(c_heater, 1, c_fan, 1)
            t_sys.AddDuct(c_fan, 1, szone, 1)
            Dim TH_DUCT As TPD.Duct = t_sys.AddDuct(szone, 1, ej, 1)
            t_sys.AddDuct(ej, 1, rj, 1)
            t_sys.AddDuct(ej, 1, a2, 1)

            TH_DUCT.AddNode(730, 100)
            TH_DUCT.AddNode(730, 210)

            c_fan.Pressure = 1000.0#
            c_fan.DesignFlowRate.Value = x.TerminalFlowRate
            c_fan.HeatGainFactor = 0.0#
            c_fan.OverallEfficiency.Value = 1.0#

            H1_CTRL.AddControlArc(c_heater).AddNode(490, 140)
            C1_CTRL.AddControlArc(c_cooler).AddNode(450, 160)

            ' Both controllers sense the same system zone. The cooling controller is set up as
            ' ThermUL with 0.25 and 0.5, and the heating controller as ThermLL with -0.25 and 0.5.
            Dim C1_CTRL_SA As TPD.SensorArc = C1_CTRL.AddSensorArcToComponent(szone, 1)

            C1_CTRL_SA.AddNode(645, 160)
            C1_CTRL.SensorArc1 = C1_CTRL_SA

            tpdxMisc.SetupASCtrl(C1_CTRL, tpdxEnums.CtrlSetup.ThermUL, 0.25, 0.5)

            Dim H1_CTRL_SA As TPD.SensorArc = H1_CTRL.AddSensorArcToComponent(szone, 1)

            H1_CTRL_SA.AddNode(645, 140)
            H1_CTRL.SensorArc1 = H1_CTRL_SA

            tpdxMisc.SetupASCtrl(H1_CTRL, tpdxEnums.CtrlSetup.ThermLL, -0.25, 0.5)

            'Add Day Types
            For dt As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
                Dim PDY_TYPE As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(dt)
                C1_CTRL.AddDayType(PDY_TYPE)
                H1_CTRL.AddDayType(PDY_TYPE)
            Next

            ' Keeps the fresh-air fan so that a later ApplyOccupancySchedule on this member can
            ' set its schedule. The fan's design flow comes from FreshAirFlowRate, and the
            ' terminal fan's comes from TerminalFlowRate.
            x.SetFAFanObject(f)
            f.Pressure = 1000.0#
            f.DesignFlowRate.Value = x.FreshAirFlowRate
            f.HeatGainFactor = 0.0#
            f.OverallEfficiency.Value = 1.0#


            szone.SetPosition(tock + 630, tick)
            tick = tick + 100

            If tick > 2400 Then
                tick = 50
                tock = tock + 150
            End If

        Next
    End Sub
    ''' <summary>
    ''' Builds a single TPD system for the whole VRF, and its GUID becomes this object's GUID, the
    ''' one checked in RetreieveResults. One system zone is wrapped in a group whose multiplicity
    ''' equals the member count. With three members the group has multiplicity 3, and members at
    ''' indices 0, 1 and 2 export into group components 1, 2 and 3.
    ''' </summary>
    Sub ExportOther(plant As TPD.PlantRoom)
        Dim t_sys As TPD.System = Nothing
        t_sys = plant.AddSystem
        Me.GUID = t_sys.GUID
        t_sys.Multiplicity = Me.Multiplicity
        t_sys.Name = Me.TypeStr & " - " & Me.Name
        Dim t_szone As TPD.SystemZone = t_sys.AddSystemZone()
        t_szone.SetPosition(630, 50)
        Dim d_grp As TPD.ComponentGroup = t_sys.AddGroup(New TPD.SystemComponent() {t_szone}, Nothing)
        'Set multiplicity
        d_grp.SetMultiplicity(Me.Members.Count)
        ' Export Each Member into this zone..
        For Each z As sysVRFMember In Members
            Dim t_zone As TPD.SystemZone = z.Zone.Export(d_grp.GetComponent((Me.Members.IndexOf(z) * 1) + 1), False, Nothing, z.Fan)
            ' The member's fan and coils are wrapped in a terminal fan-coil unit and exported into
            ' the zone. The result is cast to TPD.DXCoilUnit.
            Dim sz_dxcu As TPD.DXCoilUnit = DirectCast((New compFanCoilUnit(z, z.Fan, z.HeatingCoil, z.CoolingCoil, tpdxEnums.ZoneCompPositionType.Terminal, True)).Export(t_zone, True), TPD.DXCoilUnit)

            t_zone.Flags = t_zone.Flags And Not 4

            sz_dxcu.DesignFlowType = TPD.tpdFlowRateType.tpdSysDesignCondLoad
            t_zone.FreshAir.Type = TPD.tpdSizedVariable.tpdUserAnnualValue
            t_zone.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdFmSystem

            ' Only a Sized fan ties the zone flow rate to the coils' design conditions, and only
            ' to those that exist. Both size values come from the fan's SizingDeltaT.
            If z.Fan.FanType = tpdxEnums.FanType.Sized Then
                If z.HeatingCoil.DesignCondition IsNot Nothing Then
                    t_zone.FlowRate.AddDesignCondition(DirectCast(z.HeatingCoil.DesignCondition.TPDObject, TPD.DesignConditionLoad))
                End If
                If z.CoolingCoil.DesignCondition IsNot Nothing Then
                    t_zone.FlowRate.AddDesignCondition(DirectCast(z.CoolingCoil.DesignCondition.TPDObject, TPD.DesignConditionLoad))
                End If
                t_zone.FlowRate.SizeValue1 = z.Fan.SizingDeltaT
                t_zone.FlowRate.SizeValue2 = z.Fan.SizingDeltaT
            End If

            sz_dxcu.ZonePosition = TPD.tpdZoneComponentPosition.tpdZoneCompPosRoom

            ' Takes the energy centre's null design condition off both duties.
            sz_dxcu.CoolingDuty.RemoveDesignCondition(plant.GetEnergyCentre().GetNullDesignCondition())
            sz_dxcu.HeatingDuty.RemoveDesignCondition(plant.GetEnergyCentre().GetNullDesignCondition())
        Next
    End Sub

    ''' <summary>
    ''' Depends on the dictionary mapping every zone GUID of this system to its zone in the target
    ''' model, and a missing GUID throws. Setting ret.Zones creates default members, and each is
    ''' then filled from the source member found by its zone's GUID. Coils and fan are cloned with
    ''' dcs and grps, so design conditions and groups can be remapped.
    ''' </summary>
    Public Overrides Function Clone(model As Model, zones As Generic.Dictionary(Of String, Zone), grps As Generic.Dictionary(Of BaseGroup, BaseGroup), dcs As Generic.Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim ret As sysVRF = New sysVRF(model)
        ret.Description = Description
        ret.Multiplicity = Multiplicity
        ret.Name = Name
        ret.GUID = GUID
        ret.ExcludeFromExport = ExcludeFromExport

        Dim coll As Collections.ObjectModel.Collection(Of Zone) = New Collections.ObjectModel.Collection(Of Zone)
        For Each z As Zone In Me.Zones
            coll.Add(zones(z.GUID))
        Next


        ret.Zones = coll
        For Each y As sysVRFMember In ret.Members
            Dim x As sysVRFMember = DirectCast(FindMemberByGUID(y.Zone.GUID), sysVRFMember)
            y.Description = x.Description
            y.HeatingCoil = DirectCast(x.HeatingCoil.Clone(y, dcs, grps), compHeatCoil)
            y.CoolingCoil = DirectCast(x.CoolingCoil.Clone(y, dcs, grps), compCoolCoil)


            y.FreshAirFlowRate = x.FreshAirFlowRate
            y.TerminalFlowRate = x.TerminalFlowRate


            y.Fan = DirectCast(x.Fan.Clone(y, dcs, grps), compFan)

            x.CopyAdditionalExtractOptionsToArgObject(y, grps, dcs)


            y.InitComponents()
            y.Zone.System = ret

        Next

        If RegsObject IsNot Nothing Then
            ret.RegsObject = RegsObject.Clone(model)
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Reads fan settings from the first member only, as representative of the system. If Members
    ''' is empty, Members(0) throws and the Catch falls back to the base implementation.
    ''' </summary>
    Overrides Sub UpdatePropertyTransferStore()
        If Me.PropertyTransferStore Is Nothing Then Me.PropertyTransferStore = New PropertyTransferStore


        Try
            Dim MBR As sysVRFMember = DirectCast(Members(0), sysVRFMember)

            PropertyTransferStore.TerminalFanSet = True
            ' Only the flow value that matches the fan type is stored, and a Sized fan stores none
            ' of the three.
            If MBR.Fan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                PropertyTransferStore.TerminalFanFlowRateACH = MBR.Fan.FlowRateACH
            ElseIf MBR.Fan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                PropertyTransferStore.TerminalFanFlowPerArea = MBR.Fan.FlowRatePerMetreSq
            ElseIf MBR.Fan.FanType <> tpdxEnums.FanType.Sized Then
                PropertyTransferStore.TerminalFanFlowRate = MBR.Fan.FlowRate
            End If
            PropertyTransferStore.TerminalFanSFP = MBR.Fan.SFP
            PropertyTransferStore.TerminalFanHeatGain = MBR.Fan.HeatGainFactor
            PropertyTransferStore.TerminalFanFlowSizeType = MBR.Fan.FanType
            If tpdxMisc.LCUKBR Then
                Me.PropertyTransferStore.AmendForUKBR()
            End If
        Catch
            tpdxMisc.DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try

    End Sub
    ''' <summary>
    ''' Applies the stored fan settings to every member. A flow value of zero counts as unset and
    ''' leaves that member's value alone, while SFP, heat gain and fan type are always overwritten.
    ''' Any exception falls back to the base implementation.
    ''' </summary>
    Overrides Sub ApplyPropertyTransferStore()
        Try
            With Me.PropertyTransferStore
                If .TerminalFanSet Then
                    For Each member As sysVRFMember In Members
                        member.Fan.SFP = .TerminalFanSFP
                        If .TerminalFanFlowRateACH <> 0 Then member.Fan.FlowRateACH = .TerminalFanFlowRateACH
                        If .TerminalFanFlowRate <> 0 Then member.Fan.FlowRate = .TerminalFanFlowRate
                        If .TerminalFanFlowPerArea <> 0 Then member.Fan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                        member.Fan.HeatGainFactor = .TerminalFanHeatGain
                        member.Fan.FanType = .TerminalFanFlowSizeType
                    Next
                End If
            End With
        Catch
            tpdxMisc.DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' After a read, the component lists are rebuilt from the restored members.
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()

    End Sub

    ''' <summary>
    ''' Expects the TPD system built by ExportOther, whose GUID equals this object's. Each member's
    ''' heating coil is then looked up in it by GUID.
    ''' </summary>
    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        If tpdSystem.GUID <> GUID Then
            Throw New Exception("Retreiving Results for the incorrect air side system!")
        End If
        For Each member As sysVRFMember In Members
            member.RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(member.HeatingCoil.GUID))
        Next
    End Sub

End Class

Public Class sysVRFMember
    Inherits HVACSystemMember
    ''' <summary>
    ''' The parts of one member, built by Init and replaced by AddZone, Clone and Serialise.
    ''' </summary>
    Private CoolingCoilField As compCoolCoil = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private FanField As compFan = Nothing
    Private FreshAirFlowRateField As Double = 0
    Private TerminalFlowRateField As Double = 0
    ''' <summary>
    ''' Set only by ExportUKBR, so it stays Nothing after the other export route.
    ''' </summary>
    Private FAFanObject As TPD.Fan = Nothing
    Private ZoneField As Zone = Nothing
    Public Sub New(parent As sysVRF)
        MyBase.New(parent)
        Init()
    End Sub
    ''' <summary>
    ''' Coil names and fan defaults depend on tpdxMisc.LCUKBR. Outside that mode the fan starts as
    ''' Sized with an SFP of 0.6.
    ''' </summary>
    Private Sub Init()
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)
        FanField = New compFan(Me, True, True, False)
        If tpdxMisc.LCUKBR Then
            CoolingCoilField.Name = tpdxGlobals.RM.GetString("LBL_TerminalCoolingCoil")
            HeatingCoilField.Name = tpdxGlobals.RM.GetString("LBL_TerminalHeatingCoil")
        Else
            CoolingCoilField.Name = tpdxGlobals.RM.GetString("LBL_DXCoil")
            HeatingCoilField.Name = tpdxGlobals.RM.GetString("LBL_DXCoil")
            FanField.SFP = 0.6
            FanField.FanType = tpdxEnums.FanType.Sized


        End If
        InitComponents()

        If tpdxMisc.LCUKBR Then
            ' The parent's zone count is read at construction time. AddZone adds the zone before
            ' creating its member, so the member for the first zone added sees a count of 1 and
            ' gets InitBRUKL.
            If Me.Parent.Zones.Count = 1 Then
                InitBRUKL()
            End If
        End If
    End Sub

    Overrides Sub InitBRUKL()
        Me.HVACType.Type = TPDx2021.HvacType.SplitOrMultiSplitSystem
        Me.PumpConfigType.Type = EnumPumpConfig.CSP
        Me.DemandControlType.Type = TPDx2021.DemandControlType.None
        Me.CoolingConfigType.Type = hvacTypeCooling.SMSAC
        Me.DHWConfigType.Type = hvacTypeDHW.DFng
        Me.HeatingConfigType.Type = hvacTypeHeating.BNBNG
        Me.HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        Me.FanType.Type = hvacTypeFan.NoCentralMechVentAssociated
        Me.ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        Me.ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        Me.HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub

    ''' <summary>
    ''' Only the two coils receive the special initialisation, and the fan does not.
    ''' </summary>
    Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
    End Sub
    Overrides Sub InitComponents()
        ' The list is cleared first so repeated calls do not add duplicates. The order is cooling
        ' coil, heating coil, then fan, and the fan is left out when tpdxMisc.LCUKBR is set.
        Components.Clear()
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        If Not tpdxMisc.LCUKBR Then Components.Add(FanField)
        MyBase.InitComponents()
    End Sub

    Public Sub SetFAFanObject(fan As TPD.Fan)
        FAFanObject = fan
    End Sub

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DXTerminalFan")>
    Public Property Fan() As compFan
        Get
            Return FanField
        End Get
        Set
            FanField = Value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DXHeating")>
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set
            HeatingCoilField = Value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DXCooling")>
    Public Property CoolingCoil() As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set
            CoolingCoilField = Value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set
            ZoneField = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_FreshAirFlowRate")>
    Public Property FreshAirFlowRate As Double
        Get
            Return FreshAirFlowRateField
        End Get
        Set(value As Double)
            FreshAirFlowRateField = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalFlowRate")>
    Public Property TerminalFlowRate As Double
        Get
            Return TerminalFlowRateField
        End Get
        Set(value As Double)
            TerminalFlowRateField = value
        End Set
    End Property

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' Has no effect unless ExportUKBR has stored a fresh-air fan for this member.
        If FAFanObject IsNot Nothing Then
            FAFanObject.SetSchedule(sched)
        End If
    End Sub
    Public Sub SetZone(y As Zone)
        Me.ZoneField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField, Me)
        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField, Me)
        node.Serialise(Of compFan)("Fan", FanField, Me)
        node.Serialise("FreshAirFlowRate", FreshAirFlowRateField)
        node.Serialise("TerminalFlowRate", TerminalFlowRateField)

        ' The zone is written as an index into the project's zone list. On read it is restored
        ' through SetZone.
        node.SerialiseIndex(Of Zone)("Zone", Parent.Project.Zones, ZoneField, AddressOf SetZone)

        If node.Type = XmlWrapper.WRType.Read Then
            ' A read that supplied no fan still leaves a default fan, so later code that reads Fan
            ' finds an object.
            If FanField Is Nothing Then
                FanField = New compFan(Me, True, True, False)
            End If

            InitComponents()
        End If

    End Sub
    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)

        ' A component of any other type, or a missing one, is ignored and leaves MonthlyHeating
        ' unchanged.
        Dim tpdHeatingCoil As TPD.HeatingCoil = TryCast(tpdComp, TPD.HeatingCoil)
        If tpdHeatingCoil IsNot Nothing Then
            HeatingCoil.TPDObject = tpdHeatingCoil
            MonthlyHeating = HeatingCoil.getHeatingDemandFromHeatingCoil
        End If

    End Sub

    ''' <summary>
    ''' Expects a TPD system from ExportUKBR, where the member's GUID was set from its own system.
    ''' </summary>
    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        If tpdSystem.GUID <> GUID Then
            Throw New Exception("Retreiving Results for the incorrect air side system!")
        End If
        RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(HeatingCoil.GUID))
    End Sub
End Class
