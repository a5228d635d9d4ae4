' Models a chilled-beam system whose zones share one grouped mechanical ventilation plant, and
' writes it into a TPD plant room. The system owns an exchanger, supply and extract fans, cooling
' and heating coils and an optional pre-heat coil. Each zone gets a sysChilledBeamGrpMember
' holding its damper, zone heating and chilled beam. InitComponents rebuilds the Components list
' from these fields, so the constructor, Clone and Serialise call it after the fields change.
' Export draws the air path and its controllers, then exports one damper/zone pair per member into
' a component group sized to the member count.
Imports TPD

Public Class sysChilledBeamGrp
    Inherits HVACSystem
    ''' <summary>
    ''' Created in the constructor, so it is never Nothing unless replaced through the Exchanger
    ''' property.
    ''' </summary>
    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    ''' <summary>
    ''' Left Nothing by the constructor and created on first read of PreHeatCoil, or in Serialise.
    ''' </summary>
    Private PreHeatCoilField As compPreHeat = Nothing

    Private ReadOnly rm As System.Resources.ResourceManager =
        My.Resources.ResourceManager

    ''' <summary>
    ''' Both fans use SFP 1.2 and 0.9 as starting values, and both are set to Sized, which later
    ''' decides how Export sizes the fan and zone flows. The pre-heat coil is created indirectly,
    ''' because InitComponents reads PreHeatCoil.
    ''' </summary>
    Public Sub New()
        ExchangerField = New compExchanger(False)
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)
        HeatingCoilField = New compHeatCoil(Me)
        CoolingCoilField = New compCoolCoil(Me)

        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        FreshAirFanField.SFP = 1.2
        FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFanField.SFP = 0.9
        ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
        HeatingCoilField.Name = rm.GetString("LBL_HeatingCoil")
        CoolingCoilField.Name = rm.GetString("LBL_CoolingCoil")

        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFan.FanType = tpdxEnums.FanType.Sized
        Call InitComponents()
    End Sub

    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysChilledBeamGrp
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_ChilledBeamWithGroupedMechVent")
        End Get
    End Property

    ''' <summary>
    ''' Clears Components and adds pre-heat, exchanger, both fans, heating coil and cooling coil in
    ''' that order. It also turns on the heating coil's target temperature and the cooling coil's
    ''' setpoint and dehumidification dew point, which Export reads. It then calls the base version.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Me.Components.Clear()

        ' Read through the property rather than the field, so the lazy getter creates the pre-heat
        ' coil if it does not exist yet.
        Me.Components.Add(Me.PreHeatCoil)

        Me.Components.Add(ExchangerField)
        Me.Components.Add(FreshAirFanField)
        Me.Components.Add(ExtractFanField)
        Me.Components.Add(Me.HeatingCoilField)
        Me.Components.Add(Me.CoolingCoilField)

        Me.HeatingCoil.HasTargetTemp = True
        Me.CoolingCoil.HasSetpoint = True
        Me.CoolingCoil.HasDehumDewpoint = True

        MyBase.InitComponents()
    End Sub

    Public Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set(ByVal value As compFan)
            ExtractFanField = value
        End Set
    End Property

    Public Property FreshAirFan() As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(ByVal value As compFan)
            FreshAirFanField = value
        End Set
    End Property

    ''' <summary>
    ''' Never returns Nothing, because a missing coil is created on read. The setter can still store
    ''' Nothing until the next read.
    ''' </summary>
    Public Property PreHeatCoil() As compPreHeat
        Get
            If PreHeatCoilField Is Nothing Then
                PreHeatCoilField = New compPreHeat
            End If
            Return Me.PreHeatCoilField
        End Get
        Set(ByVal value As compPreHeat)
            Me.PreHeatCoilField = value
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

    Public Property HeatingCoil() As compHeatCoil
        Get
            Return Me.HeatingCoilField
        End Get
        Set(ByVal Value As compHeatCoil)
            Me.HeatingCoilField = Value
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

    ''' <summary>
    ''' The setter keeps Members in step with the new zone list. It first removes members whose zone
    ''' is no longer listed, walking backwards so removals do not shift unvisited indexes. It then
    ''' gives each remaining zone a member, making a new one where none exists. Each zone's System
    ''' is pointed at this system.
    ''' </summary>
    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones() As Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of Zone))
            MyBase.Zones = value
            For i As Integer = Me.Members.Count - 1 To 0 Step -1
                Dim m As sysChilledBeamGrpMember = Me.Members.Item(i)
                If Not Zones.Contains(m.Zone) Then
                    Me.Members.Remove(m)
                End If
            Next
            For i As Integer = Zones.Count - 1 To 0 Step -1
                Dim _Zone As Zone = Zones(i)
                _Zone.System = Me
                Dim OK As Boolean = False
                ' Members are matched by reference, so an equal but different Zone instance still
                ' gets a new member.
                For index As Integer = 0 To Me.Members.Count - 1
                    If Me.Members(index).Zone Is _Zone Then
                        OK = True
                        Exit For
                    End If
                Next
                If Not OK Then
                    Dim Ms As New sysChilledBeamGrpMember(Me)
                    Ms.Zone = _Zone
                    Me.Members.Add(Ms)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Does nothing for a zone already in Zones. When members exist, a new member copies the first
    ''' member's description and a clone of its damper, then runs InitComponents. With no members
    ''' yet, the new member keeps its own defaults.
    ''' </summary>
    Public Overrides Sub AddZone(ByVal _Zone As Zone)
        If Not Zones.Contains(_Zone) Then
            Zones.Add(_Zone)
            _Zone.System = Me
            Dim OK As Boolean = False
            For i As Integer = 0 To Me.Members.Count - 1
                If Me.Members(i).Zone Is _Zone Then
                    OK = True
                    Exit For
                End If
            Next
            If Not OK Then
                Dim Ms As New sysChilledBeamGrpMember(Me)
                Ms.Zone = _Zone
                If Me.Members.Count > 0 Then
                    Dim Ms0 As sysChilledBeamGrpMember = Me.Members.First
                    Ms.Description = Ms0.Description
                    Ms.Damper = Ms0.Damper.Clone(Me, Nothing, Nothing, Nothing)
                    Ms.Zone.System = Me
                    Ms.InitComponents()
                    Ms.Zone.System = Me
                End If
                Me.Members.Add(Ms)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the TPD system in this order: air path, then supply-side controllers, then day types,
    ''' then the zone group and its per-member zones. Each setpoint is read from this object's
    ''' components at export time.
    ''' </summary>
    Public Overrides Sub Export(ByVal doc As Tpd.TPDDoc, ByVal plant As Tpd.PlantRoom)
        Dim Sys As Tpd.System
        Dim J1, J2 As Tpd.Junction
        Dim E As Tpd.Exchanger
        Dim F1, F2 As Tpd.Fan
        ' This ends as the lowest zone UpperLimit, capped at 150. Zones at 26 and
        ' 24 give 24, and with no zones it stays 150.
        Dim ZoneLowestUL As Double = 150
        ' The extract flow is forced equal to the supply flow before either fan is exported.
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        Sys = plant.AddSystem
        ' The exported system's GUID becomes this system's GUID, so it changes on every export.
        GUID = Sys.GUID
        For Each Z As Zone In Zones
            If Z.UpperLimit < ZoneLowestUL Then
                ZoneLowestUL = Z.UpperLimit
            End If
        Next

        Sys.Name = TypeStr & " - " & Name
        J1 = Sys.AddJunction()
        J2 = Sys.AddJunction()
        E = DirectCast(Exchanger.Export(Sys, True), Tpd.Exchanger)
        F1 = DirectCast(FreshAirFan.Export(Sys, True), Tpd.Fan)
        F2 = DirectCast(ExtractFan.Export(Sys, True), Tpd.Fan)
        Dim D3 As Tpd.Damper = Sys.AddDamper
        Dim H2 As Tpd.HeatingCoil = DirectCast(Me.HeatingCoil.Export(Sys, True), Tpd.HeatingCoil)
        Dim C1 As Tpd.CoolingCoil = DirectCast(CoolingCoil.Export(Sys, True), Tpd.CoolingCoil)

        Dim SZ2 As Tpd.SystemZone = Sys.AddSystemZone()


        J1.SetPosition(100, 110)
        J2.SetPosition(100, 190)
        E.SetPosition(160, 100)
        F1.SetPosition(450, 100)
        F2.SetPosition(250, 190)
        D3.SetPosition(600, 90)
        H2.setposition(350, 100)
        C1.setposition(250, 100)
        SZ2.SetPosition(700, 80)


        F2.SetDirection(Tpd.tpdDirection.tpdWest)
        J2.SetDirection(Tpd.tpdDirection.tpdWest)
        ' The supply path runs J1, then the optional pre-heat, then exchanger port 1, cooling
        ' coil, heating coil, supply fan, damper and zone. The return path runs zone, extract fan,
        ' exchanger port 2 and J2. Cooling therefore sits before heating on the supply side.
        If PreHeatCoil.Enabled Then
            Dim PH As Tpd.HeatingCoil = DirectCast(PreHeatCoil.Export(Sys, True), Tpd.HeatingCoil)
            PH.SetPosition(130, 100)
            Dim d As Tpd.Duct = Sys.AddDuct(J1, 1, PH, 1)
            d = Sys.AddDuct(PH, 1, E, 1)
        Else
            Dim d As Tpd.Duct = Sys.AddDuct(J1, 1, E, 1)
        End If
        Dim ductExchCool As Tpd.Duct = Sys.AddDuct(E, 1, C1, 1)
        Dim ductCoolHeat As Tpd.Duct = Sys.AddDuct(C1, 1, H2, 1)
        Dim duct0 As Tpd.Duct = Sys.AddDuct(H2, 1, F1, 1)
        Dim DF1 As Tpd.Duct = Sys.AddDuct(F1, 1, D3, 1)
        Dim D1 As Tpd.Duct = Sys.AddDuct(D3, 1, SZ2, 1)
        Dim D2 As Tpd.Duct = Sys.AddDuct(SZ2, 1, F2, 1)
        Dim ductReturn As Tpd.Duct = Sys.AddDuct(F2, 1, E, 2)
        Dim dp As Tpd.Duct = Sys.AddDuct(E, 2, J2, 1)
        ' These two nodes only route the return duct's drawing on the canvas.
        D2.AddNode(800, 110)
        D2.AddNode(800, 210)


        E.LatentEfficiency.Value = Exchanger.LatentEfficiency
        E.SensibleEfficiency.Value = Exchanger.SensibleEfficiency
        E.Setpoint.Value = Exchanger.Setpoint

        ' F2 takes the supply fan's flow value, which is the same as the extract fan's after the
        ' copy at the start of Export.
        F1.DesignFlowRate.Value = FreshAirFan.FlowRate
        F1.HeatGainFactor = FreshAirFan.HeatGainFactor
        F1.OverallEfficiency.Value = FreshAirFan.Efficiency
        F1.Pressure = FreshAirFan.Pressure
        F2.DesignFlowRate.Value = FreshAirFan.FlowRate
        F2.HeatGainFactor = ExtractFan.HeatGainFactor
        F2.OverallEfficiency.Value = ExtractFan.Efficiency
        F2.Pressure = ExtractFan.Pressure

        ' Controller c3 watches the duct after the heating coil and drives the exchanger in
        ' pass-through mode with setpoint 0.
        Dim c3 As Tpd.Controller = Sys.AddController
        c3.SetPosition(300, 250)
        Dim SA8 As Tpd.SensorArc = c3.AddSensorArc(duct0)
        c3.AddControlArc(E)
        c3.ControlType = tpdControlType.tpdPassThrough
        c3.Setpoint = 0
        c3.SensorArc1 = SA8
        c3.Name = rm.GetString("LBL_PassThrough")

        Dim cA As Tpd.Controller = Sys.AddController()
        Dim CX As Tpd.Controller = Sys.AddController()
        Dim cB As Tpd.Controller = Sys.AddController()
        Dim CY As Tpd.Controller = Sys.AddController()
        Dim CZ As Tpd.Controller = Sys.AddController()
        Dim CW As Tpd.Controller = Sys.AddController()

        cA.SetPosition(670, 170)
        CX.SetPosition(560, 170)
        cB.SetPosition(530, 150)
        CY.SetPosition(500, 180)
        CZ.SetPosition(480, 150)
        CW.SetPosition(420, 150)

        ' The cooling coil is driven by CW, which combines CY and CZ. CY takes the maximum of cB,
        ' a humidity-ratio control on the supply duct, and CX, which follows the room-temperature
        ' controller cA. CZ is a dry-bulb control on the same supply duct.
        Dim SAX As Tpd.SensorArc = cA.AddSensorArcToComponent(SZ2, 1)
        CX.AddChainArc(cA)
        Dim SAY As Tpd.SensorArc = cB.AddSensorArc(DF1)
        CY.AddChainArc(cB)
        CY.AddChainArc(CX)
        Dim SAZ As Tpd.SensorArc = CZ.AddSensorArc(DF1)
        CW.AddChainArc(CY)
        CW.AddChainArc(CZ)
        CW.AddControlArc(C1)

        cA.ControlType = tpdControlType.tpdModulate
        cA.SensorArc1 = SAX
        cA.SensorType = tpdSensorType.tpdSensorPresetRoomTemperatureControl
        cA.SensorPresetType = tpdSensorPresetType.tpdSensorPresetOccupiedZoneOnly
        cA.Gradient = 1
        cA.Max = 1
        cA.Min = 0
        cA.Band = 0.1

        CZ.ControlType = tpdControlType.tpdModulate
        CZ.SensorArc1 = SAZ
        CZ.SensorType = tpdSensorType.tpdSensorDryBulb
        ' With a lowest zone upper limit of 24 and a cooling coil DeltaT of 8, the supply dry-bulb
        ' setpoint is 16.
        CZ.Setpoint = ZoneLowestUL - Me.CoolingCoil.DeltaT
        CZ.Gradient = 1
        CZ.Max = 1
        CZ.Min = 0
        CZ.Band = 0.1

        cB.ControlType = tpdControlType.tpdModulate
        cB.SensorArc1 = SAY
        cB.SensorType = tpdSensorType.tpdSensorAirflowHumidityRatio
        ' The dehumidification dew point is turned into a humidity ratio, hence the much narrower
        ' 0.0001 band.
        cB.Setpoint = tpdxMisc.HumratFromDewpoint(Me.CoolingCoil.DehumDewpoint)
        cB.Gradient = 1
        cB.Max = 1
        cB.Min = 0
        cB.Band = 0.0001

        CX.ControlType = tpdControlType.tpdSlaveOfAnticyclic
        CY.ControlType = tpdControlType.tpdMax
        CW.ControlType = tpdControlType.tpdSlaveOfAnticyclic

        Dim CH As Tpd.Controller = Sys.AddController()
        CH.SetPosition(440, 50)
        Dim sa3 As Tpd.SensorArc = CH.AddSensorArc(DF1)
        CH.AddControlArc(H2)
        CH.ControlType = tpdControlType.tpdModulate
        CH.SensorArc1 = sa3
        CH.SensorType = tpdSensorType.tpdSensorDryBulb
        CH.Setpoint = HeatingCoil.TargetTemp
        CH.Band = 0.1
        ' The heating controller's gradient is -1, opposite to the +1 used by the cooling-side
        ' controllers, on the same supply-duct dry-bulb sensor.
        CH.Gradient = -1
        CH.Max = 1
        CH.Min = 0

        ' Day types are numbered from 1 up to the calendar's count. Every controller created above
        ' receives each of them.
        For idt = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount
            Dim DayType As Tpd.PlantDayType = doc.EnergyCentre.GetCalendar.GetDayType(idt)
            CZ.AddDayType(DayType)
            CW.AddDayType(DayType)
            cB.AddDayType(DayType)
            CY.AddDayType(DayType)
            c3.AddDayType(DayType)
            cA.AddDayType(DayType)
            CX.AddDayType(DayType)
            CH.AddDayType(DayType)
        Next


        ' The damper and zone, with their room controller cA, form one group repeated once per
        ' member.
        Dim DT(1) As Tpd.SystemComponent
        DT(0) = D3
        DT(1) = SZ2
        Dim cont(0) As Tpd.Controller
        cont(0) = cA
        Dim CG As Tpd.ComponentGroup = Sys.AddGroup(DT, cont)
        CG.SetMultiplicity(Me.Members.Count)

        If FreshAirFan.ElecGroup IsNot Nothing Then F1.SetElectricalGroup1(FreshAirFan.ElecGroup.TPDObject)
        If ExtractFan.ElecGroup IsNot Nothing Then F2.SetElectricalGroup1(ExtractFan.ElecGroup.TPDObject)


        For Each M As sysChilledBeamGrpMember In Members
            ' Each member's damper and zone go to group components at 2 + 2×index + 1 and + 2.
            ' Member 0 uses 3 and 4, and member 1 uses 5 and 6.
            Dim dr3 As Tpd.Damper = DirectCast(M.Damper.Export(CG.GetComponent(2 + Me.Members.IndexOf(M) * 2 + 1), False), Tpd.Damper)
            Dim Zn As Tpd.SystemZone = M.Zone.Export(CG.GetComponent(2 + Me.Members.IndexOf(M) * 2 + 2), False)
            ' Compared with the localised label, so the choice follows the resource text. An
            ' active beam with heating takes the zone-heating duty, design condition, group and
            ' size fraction and is exported alone. Any other beam type is exported with a separate
            ' zone heater.
            If M.ZoneChilledBeam.Type = rm.GetString("LBL_ActiveWithHeating") Then
                M.ZoneChilledBeam.HeatingDuty = M.ZoneHeating.Duty
                M.ZoneChilledBeam.HeatingDesignCondition = M.ZoneHeating.DesignCondition
                M.ZoneChilledBeam.HeatingGroup = M.ZoneHeating.Group
                M.ZoneChilledBeam.HeatingSizeFraction = M.ZoneHeating.SizeFraction
                Dim ctx As Tpd.ChilledBeam = M.ZoneChilledBeam.Export(Zn, True)
            Else
                Dim czh As Tpd.ZoneComponent = M.ZoneHeating.Export(Zn, True)
                Dim ctx As Tpd.ChilledBeam = M.ZoneChilledBeam.Export(Zn, True)
            End If
            dr3.DesignFlowType = tpdFlowRateType.tpdFlowRateNearestZoneFlowRate
            Sys.Multiplicity = M.Multiplicity
            ' A sized fan makes each zone's flow a fraction of fan flow equal to the induction
            ' ratio. Otherwise the flow is a fixed value: a fan flow of 0.5 with a ratio of 0.3
            ' gives 0.15.
            If FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                Zn.FlowRate.Type = tpdSizedVariable.tpdSized
                Zn.FlowRate.Method = tpdSizeFlowMethod.tpdApplyFlowFractionOfFanFlow
                Zn.FlowRate.SizeFraction = M.ZoneChilledBeam.InductionRatio
            Else
                Zn.FlowRate.Type = tpdSizedVariable.tpdSpecifiedValue
                Zn.FlowRate.Value = F1.DesignFlowRate.Value * M.ZoneChilledBeam.InductionRatio
            End If
        Next

        ' Sized fans then take their design flow from all attached zones, closing the loop with
        ' the zone fractions set above.
        If FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
            F1.DesignFlowType = tpdFlowRateType.tpdFlowRateAllAttachedZonesFlowRate
            F2.DesignFlowType = tpdFlowRateType.tpdFlowRateAllAttachedZonesFlowRate
        End If
    End Sub


    ''' <summary>
    ''' Copies the settings and a clone of every component into a new system before rebuilding
    ''' Components. It maps each zone through the zones dictionary by GUID, so a GUID missing from
    ''' it raises KeyNotFoundException. Assigning S.Zones creates the new members. Each is then
    ''' filled from the original member found by the same zone GUID.
    ''' </summary>
    Public Overrides Function Clone(zones As Dictionary(Of String, Zone),
     ByVal grps As Dictionary(Of BaseGroup, BaseGroup),
     ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)
    ) As HVACSystem
        Dim S As New sysChilledBeamGrp
        S.Description = Me.Description
        S.Multiplicity = Me.Multiplicity
        S.Name = Me.Name
        S.GUID = Me.GUID
        S.ExcludeFromExport = Me.ExcludeFromExport

        ' The component Clone calls take dcs before grps, the reverse of this method's parameter
        ' order.
        S.ExtractFan = DirectCast(Me.ExtractFan.Clone(S, Nothing, dcs, grps), compFan)
        S.FreshAirFan = DirectCast(Me.FreshAirFan.Clone(S, Nothing, dcs, grps), compFan)
        S.Exchanger = DirectCast(Me.Exchanger.Clone(S, Nothing, dcs, grps), compExchanger)
        S.PreHeatCoil = DirectCast(Me.PreHeatCoil.Clone(S, Nothing, dcs, grps), compPreHeat)
        S.HeatingCoilField = DirectCast(Me.HeatingCoilField.Clone(S, Nothing, dcs, grps), compHeatCoil)
        S.CoolingCoilField = DirectCast(Me.CoolingCoilField.Clone(S, Nothing, dcs, grps), compCoolCoil)

        ' Runs after the component fields are replaced so Components holds the clones and not the
        ' constructor's defaults.
        S.InitComponents()
        Dim _Zns As New Collections.ObjectModel.Collection(Of Zone)
        For Each Z As Zone In Me.Zones
            _Zns.Add(zones.Item(Z.GUID))
        Next
        S.Zones = _Zns

        For Each MS As sysChilledBeamGrpMember In S.Members
            Dim m As sysChilledBeamGrpMember = Me.FindMemberByGUID(MS.Zone.GUID)
            MS.Description = m.Description
            MS.Damper = DirectCast(m.Damper.Clone(S, Nothing, dcs, grps), compDamper)
            MS.ZoneHeating = DirectCast(m.ZoneHeating.Clone(S, Nothing, dcs, grps), compZoneHeating)
            MS.ZoneChilledBeam = DirectCast(m.ZoneChilledBeam.Clone(S, Nothing, dcs, grps), compChilledBeam)
            MS.Zone.System = S
            MS.InitComponents()
        Next

        If Me.RegsObject IsNot Nothing Then
            S.RegsObject = Me.RegsObject.Clone()
        End If
        Return S
    End Function

    ''' <summary>
    ''' Gives the supply and extract fans' TPD objects the same schedule.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As Tpd.PlantSchedule)
        Call Me.FreshAirFan.TPDObject.SetSchedule(sched)
        Call Me.ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' Records fan SFP and heat gain and exchanger efficiencies, marking each group as set. If
    ''' anything throws partway, the base implementation runs instead, and flags already written
    ''' stay.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        Try
            Me.PropertyTransferStore.SupplyFanSet = True
            Me.PropertyTransferStore.SupplyFanSFP = Me.FreshAirFan.SFP
            Me.PropertyTransferStore.SupplyFanHeatGain = Me.FreshAirFan.HeatGainFactor
            Me.PropertyTransferStore.ExtractFanSet = True
            Me.PropertyTransferStore.ExtractFanSFP = Me.ExtractFan.SFP
            Me.PropertyTransferStore.ExtractFanHeatGain = Me.ExtractFan.HeatGainFactor
            Me.PropertyTransferStore.ExchangerSet = True
            Me.PropertyTransferStore.ExchangerSensEff = Me.Exchanger.SensibleEfficiency
            Me.PropertyTransferStore.ExchangerLateEff = Me.Exchanger.LatentEfficiency
            If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                Me.PropertyTransferStore.AmendForUKBR()
            End If
        Catch
            Call MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Copies back only the groups whose Set flag is true, so unset groups leave the current values
    ''' alone. Any exception hands over to the base implementation.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            Dim pts As PropertyTransferStore = Me.PropertyTransferStore
            If pts.SupplyFanSet Then
                Me.FreshAirFan.SFP = pts.SupplyFanSFP
                Me.FreshAirFan.HeatGainFactor = pts.SupplyFanHeatGain
            End If
            If pts.ExtractFanSet Then
                Me.ExtractFan.SFP = pts.ExtractFanSFP
                Me.ExtractFan.HeatGainFactor = pts.ExtractFanHeatGain
            End If
            If pts.ExchangerSet Then
                Me.Exchanger.SensibleEfficiency = pts.ExchangerSensEff
                Me.Exchanger.LatentEfficiency = pts.ExchangerLateEff
            End If
        Catch ex As Exception
            Call MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' A missing pre-heat coil is created first, so the serialised node always has a PreHeatCoil
    ''' entry and Components includes it.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat
            InitComponents()
        End If
        Call MyBase.Serialise(node)
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField)
        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField)
        node.Serialise(Of compFan)("ExtractFan", ExtractFanField)
        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)
        node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField)
        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)
        ' For a Write wrapper, Components is rebuilt from the field values just handled.
        If node.Type = XmlWrapper.WRType.Write Then
            InitComponents()
        End If
    End Sub

End Class
