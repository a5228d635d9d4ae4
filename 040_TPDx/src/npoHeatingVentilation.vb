' Models a heating-and-ventilation HVAC system with one supply path: preheat coil, heat exchanger,
' mixing box or optimiser, heating coil and supply fan, plus one member per served zone. The
' constructor creates the system-level components, and InitComponents lists them in Components; it
' must run again whenever any of them is replaced, such as after cloning or loading. At
' construction a baseline-9 system links its heating to a shared FuelGroup, and any other type
' links to a shared ElecGroup. SetupMember pushes that group and fixed defaults onto members
' whenever zones are assigned or added. Export builds the matching plant-room network, controllers
' and per-zone dampers, and ClearSystem removes the linked group only when no other qualifying
' system still uses it.
Imports edsl.Language.VB
Imports TPDx.SysNPO

Public Class npoHeatingVentilation
    Inherits HVACSystem

    ''' <summary>
    ''' Heating fuel group used when Type is sysBaseline9; it may be the same instance another
    ''' baseline-9 system holds, which is why ClearSystem checks for other such systems before
    ''' removing it from the plant room.
    ''' </summary>
    Dim heatFuelField As FuelGroup = Nothing
    ''' <summary>
    ''' Electric heating group for the other types; at construction it can be borrowed from an
    ''' existing baseline 6, 8 or 10 system.
    ''' </summary>
    Dim heatElecField As ElecGroup = Nothing

    Dim ExchangerField As compExchanger = Nothing
    Dim SupplyFanField As compFan = Nothing
    Dim HeatingCoilField As compHeatCoil = Nothing
    ''' <summary>
    ''' Left Nothing at construction; the PreHeatCoil getter creates it the first time it is read.
    ''' </summary>
    Dim PreHeatCoilField As compPreHeat = Nothing
    Dim OptimiserField As compOptimiser = Nothing

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()

        MyBase.New()

        ExchangerField = New compExchanger(True)
        SupplyFanField = New compFan(Me, False, True, False)
        OptimiserField = New compOptimiser()
        HeatingCoilField = New compHeatCoil(Me)
        ' The preheat coil is not created above, but InitComponents reads it through the
        ' PreHeatCoil getter, which creates it, so all five components exist once this constructor
        ' finishes.
        InitComponents()
    End Sub

    ''' <summary>
    ''' Runs the parameterless constructor first, then searches proj.Systems for a heating group to
    ''' share, and creates and registers a new one in the plant room only when none is found. It
    ''' calls the overridable Type, so the branch depends on the concrete class; for example,
    ''' npoSystem9 takes the fuel-group branch.
    ''' </summary>
    Public Sub New(ByVal proj As Model)
        Me.New()

        ' Sets up the default gas boiler fuel group
        Dim DefaultHeatFuel As Boolean = True
        Dim HeatFuelGroup As FuelGroup = Nothing
        Dim HeatElecGroup As ElecGroup = Nothing
        If Type = tpdxEnums.SystemType.sysBaseline9 Then
            For Each sys As HVACSystem In proj.Systems
                ' Matches only instances whose exact runtime type is npoSystem9; the first match's
                ' HeatFuel is reused, so both systems point to the same FuelGroup.
                If Not sys Is Me And sys.GetType Is GetType(npoSystem9) Then
                    DefaultHeatFuel = False
                    Dim bSys As npoHeatingVentilation = CType(sys, npoHeatingVentilation)
                    heatFuelField = bSys.HeatFuel
                    HeatFuelGroup = heatFuelField
                    Exit For
                End If
            Next
            ' No other baseline-9 system was found, so a new FuelGroup is added to the plant room;
            ' members receive it later through SetupMember.
            If DefaultHeatFuel Then
                HeatFuelGroup = New FuelGroup
                heatFuelField = HeatFuelGroup
                proj.Plantroom.FuelGroups.Add(HeatFuelGroup)
            End If
        Else
            For Each sys As HVACSystem In proj.Systems
                ' Any other baseline 6, 8 or 10 system qualifies, and only the first in list order
                ' is used. Each type exposes its electric heating group through a different
                ' property, so the cast and property chosen depend on its Type.
                If Not sys Is Me And (sys.Type = tpdxEnums.SystemType.sysBaseline6 Or sys.Type = tpdxEnums.SystemType.sysBaseline8 Or sys.Type = tpdxEnums.SystemType.sysBaseline10) Then
                    DefaultHeatFuel = False
                    If sys.Type = tpdxEnums.SystemType.sysBaseline6 Then
                        Dim bSys As npoPackVAVPFP = CType(sys, npoPackVAVPFP)
                        heatElecField = bSys.HeatingCircuit
                        HeatElecGroup = heatElecField
                    ElseIf sys.Type = tpdxEnums.SystemType.sysBaseline8 Then
                        Dim bSys As npoVAVPFP = CType(sys, npoVAVPFP)
                        heatElecField = bSys.HeatingCircuit
                        HeatElecGroup = heatElecField
                    ElseIf sys.Type = tpdxEnums.SystemType.sysBaseline10 Then
                        Dim bSys As npoHeatingVentilation = CType(sys, npoHeatingVentilation)
                        heatElecField = bSys.HeatElec
                        HeatElecGroup = heatElecField
                    End If

                    Exit For
                End If
            Next

            ' Fallback when no such system exists: a new, named ElecGroup is registered in the
            ' plant room.
            If DefaultHeatFuel Then
                HeatElecGroup = New ElecGroup
                HeatElecGroup.Name = rm.GetString("LBL_ElectricalGroupDirectElectric")
                heatElecField = HeatElecGroup
                proj.Plantroom.ElectricGroups.Add(HeatElecGroup)
            End If

            ' The system-level coils are linked to the electric group here; member coils get the
            ' same group later in SetupMember.
            HeatingCoil.ElecGroup = HeatElecGroup
            PreHeatCoil.ElecGroup = HeatElecGroup

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds Components from the current fields in supply order, preheat first and heating coil
    ''' last, then names the components and forces the fan to Sized before the base class runs. If a
    ''' component field is replaced and this is not called again, Components keeps the old objects.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        ' Reading PreHeatCoil here creates the coil if it is missing, which the naming step below
        ' relies on because it uses the field directly.
        Components.Add(PreHeatCoil)
        Components.Add(ExchangerField)
        Components.Add(SupplyFanField)
        Components.Add(OptimiserField)
        Components.Add(HeatingCoilField)

        'Set the 'Names' of the components (this should only effect cooling and humidification coils)
        PreHeatCoilField.Name = rm.GetString("LBL_PreHeatCoil")
        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        SupplyFanField.Name = rm.GetString("LBL_SupplyFan")
        OptimiserField.Name = rm.GetString("LBL_MixingBox")
        HeatingCoilField.Name = rm.GetString("LBL_HeatingCoil")

        ' Set the fan type to 'Sized'
        SupplyFanField.FanType = tpdxEnums.FanType.Sized

        MyBase.InitComponents()
    End Sub

    Public Overloads Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        Exchanger.InitSpecial(type)
        SupplyFan.InitSpecial(type)
        Optimiser.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        MyBase.InitSpecial(type)
    End Sub

#Region "Variables"
    ''' <summary>
    ''' Fuel group - preheat and heat
    ''' </summary>
    Public ReadOnly Property HeatFuel() As FuelGroup
        Get
            Return heatFuelField
        End Get
    End Property

    ''' <summary>
    ''' Elec group - preheat and heat
    ''' </summary>
    Public ReadOnly Property HeatElec() As ElecGroup
        Get
            Return heatElecField
        End Get
    End Property

    ''' <summary>
    ''' Components in the system
    ''' </summary>
    Public Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal value As compExchanger)
            ExchangerField = value
        End Set
    End Property

    Public Property SupplyFan() As compFan
        Get
            Return SupplyFanField
        End Get
        Set(ByVal value As compFan)
            SupplyFanField = value
        End Set
    End Property

    Public Property HeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(ByVal value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the coil lazily, so this getter never returns Nothing, even after Nothing has been
    ''' assigned through the setter.
    ''' </summary>
    Public Property PreHeatCoil() As compPreHeat
        Get
            If PreHeatCoilField Is Nothing Then
                PreHeatCoilField = New compPreHeat
            End If

            Return PreHeatCoilField
        End Get
        Set(ByVal value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    Public Property Optimiser() As compOptimiser
        Get
            ' Every read through this property overwrites HighLimitShutoff with -1000, so no other
            ' value set on the optimiser survives a read through Optimiser; direct use of
            ' OptimiserField does not do this.
            OptimiserField.HighLimitShutoff = -1000
            Return OptimiserField
        End Get
        Set(ByVal value As compOptimiser)
            OptimiserField = value
        End Set
    End Property

    ''' <summary>
    ''' Get : Returns whether this system is defined in ASHRAE standard 90.1-2004
    ''' </summary>
    Public Overrides ReadOnly Property IsAshrae() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region

#Region "Zones"
    <OurCategory("LBL_System")> _
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal value As System.Collections.ObjectModel.Collection(Of Zone))
            ' Assigning the collection reconciles Members with it in three passes: drop members
            ' whose zone has gone, add a member for each zone that lacks one, then re-apply
            ' SetupMember to every member.
            MyBase.Zones = value

            ' Cycle backwards through our members, removing those that no longer
            ' have a zone attached (this should be our last member - when using removal)
            Dim Member As npoHeatingVentilationMember
            Dim curZone As Zone

            ' Runs backwards so that removing an item does not shift the indices still to be
            ' visited.
            For i As Integer = Members.Count - 1 To 0 Step -1
                Member = Members(i)
                If Not Zones.Contains(Member.Zone) Then
                    Members.Remove(Member)
                End If
            Next

            ' Add Zones that do not yet have system members added as members
            For i As Integer = Zones.Count - 1 To 0 Step -1
                curZone = Zones(i)
                ' Every zone in the new collection is claimed by this system, including zones that
                ' already had a member.
                curZone.System = Me
                Dim found As Boolean = False

                ' Members are matched to zones by reference, not by GUID.
                For j As Integer = 0 To Members.Count - 1
                    If Members(j).Zone Is curZone Then
                        found = True
                        Exit For
                    End If
                Next

                If Not found Then
                    ' New members here keep the member constructor's defaults; unlike in AddZone,
                    ' nothing is copied from an existing member.
                    Dim NewMember As New npoHeatingVentilationMember(Me, False)
                    NewMember.Zone = curZone
                    Members.Add(NewMember)
                End If
            Next

            ' Set up the zone members
            For Each mem As npoHeatingVentilationMember In Members
                ' This also runs for existing members, so edits to the values SetupMember writes
                ' (size fractions, exchanger settings, fan SFP, mixing-box behaviour) are reset
                ' each time Zones is assigned.
                SetupMember(mem)
            Next

        End Set
    End Property
    ''' <summary>
    ''' Adds one zone, ignoring it entirely if it is already present, and gives it a member. When
    ''' other members exist, the new member copies the first member's description and a clone of its
    ''' damper, so new zones match existing ones. Only the new member goes through SetupMember; the
    ''' Zones setter, by contrast, redoes all members.
    ''' </summary>
    Public Overrides Sub AddZone(ByVal _zone As Zone)
        ' Make sure we don't have a duplicate
        If Not Zones.Contains(_zone) Then
            ' Add the new zone
            Zones.Add(_zone)
            _zone.System = Me
            'Check for an existing member
            Dim found As Boolean = False
            For j As Integer = 0 To Members.Count - 1
                If Members(j).Zone Is _zone Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                Dim NewMember As New npoHeatingVentilationMember(Me, False)
                NewMember.Zone = _zone
                If Members.Count > 0 Then
                    ' The Count check above keeps First from throwing on an empty list; the first
                    ' member in list order serves as the template.
                    Dim preMem As npoHeatingVentilationMember = CType(Linq.Enumerable.First(Of HVACSystemMember)(Members), npoHeatingVentilationMember)
                    NewMember.Description = preMem.Description
                    NewMember.Damper = CType(preMem.Damper.Clone(Me, Nothing, Nothing, Nothing), compDamper)
                    NewMember.InitComponents()
                    NewMember.Zone.System = Me
                End If
                Members.Add(NewMember)
                SetupMember(NewMember)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets up some special defaults for the member
    ''' </summary>
    ''' <param name="_mem"></param>
    ''' <remarks></remarks>
    Private Sub SetupMember(ByVal _mem As npoHeatingVentilationMember)
        ' Baseline 9 links member heating to the shared fuel group and baseline 10 to the shared
        ' electric group; for any other Type the member's groups are left as they are. The size
        ' fractions and the other defaults below apply to every type.
        If Type = tpdxEnums.SystemType.sysBaseline9 Then
            _mem.HeatingCoil.FuelGroup = heatFuelField
            _mem.ZoneHeating.Group = heatFuelField
            _mem.PreHeatCoil.FuelGroup = heatFuelField
        ElseIf Type = tpdxEnums.SystemType.sysBaseline10 Then
            _mem.HeatingCoil.ElecGroup = heatElecField
            _mem.ZoneHeating.Group = heatElecField
            _mem.PreHeatCoil.ElecGroup = heatElecField
        End If

        'special: Hotels, Hospitals, Other(-exceptions) and Apartments Sprinklered
        _mem.HeatingCoil.SizeFraction = 1.25
        _mem.ZoneHeating.SizeFraction = 1.25

        ' Exchanger
        _mem.Exchanger.SensibleEfficiency = 0.5
        _mem.Exchanger.LatentEfficiency = 0.5
        _mem.Exchanger.EnthLatentExchange = True
        ' The same 105 value passed through Temperature_CfromF is used for the T2 setpoint and the
        ' fan's SizingDeltaT in Export.
        _mem.Exchanger.Setpoint = tpdxMisc.Temperature_CfromF(105)

        ' SupplyFan - arbitrary starting Pa based on the previous default
        'now this can change to SFP
        _mem.SupplyFan.SFP = 0.635664

        ' Mixingbox
        _mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox

    End Sub

#End Region

#Region "Build"

    ''' <summary>
    ''' Builds this system in the plant room. Fresh air passes OASupply, the optional preheat coil,
    ''' the exchanger's first side, the optimiser, the heating coil, the fan and the zone damper
    ''' into the zone. The return splits at MixedIn into the optimiser's second port and the
    ''' exchanger's second side, which leads to Return. The single damper and zone pair is wrapped
    ''' in a group whose multiplicity is the member count, and each member is exported into its own
    ''' slot of that group.
    ''' </summary>
    Public Overrides Sub Export(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        ' Define some defaults
        Optimiser.MaxFreshAir = SupplyFan.FlowRate

        ' Get the minimum lowerlimit for the system
        Dim sysMinLL As Double = -50

        For Each Zone As Zone In Zones
            ' Keeps the highest LowerLimit among the zones, starting from -50. For example, zones
            ' at 12 and 18 give 18; with no zones, or with all limits at or below -50, the value
            ' stays -50.
            If Zone.LowerLimit > sysMinLL Then
                sysMinLL = Zone.LowerLimit
            End If
        Next

        ' The fan's sizing difference is the 105 value from Temperature_CfromF minus that limit,
        ' so a higher zone limit gives a smaller difference.
        SupplyFan.SizingDeltaT = tpdxMisc.Temperature_CfromF(105) - sysMinLL

        ' Add the system to the plant
        Dim s As TPD.System = plant.AddSystem

        ' The GUID the plant gives the new system is stored on this object and also forms the
        ' DataStore key below.
        GUID = s.GUID
        s.Multiplicity = Multiplicity
        If Type = tpdxEnums.SystemType.sysBaseline9 Then
            ' Records the ASHRAE system number in the energy centre's DataStore under a key per
            ' system GUID; types other than 9 and 10 store nothing.
            s.GetPlantRoom().GetEnergyCentre().DataStore.SetInt("AshraeSystemType" & s.GUID, 9)
        ElseIf Type = tpdxEnums.SystemType.sysBaseline10 Then
            s.GetPlantRoom().GetEnergyCentre().DataStore.SetInt("AshraeSystemType" & s.GUID, 10)
        End If
        s.Name = TypeStr & " - " & Name

        ' Add our components
        Dim OASupply As TPD.Junction = s.AddJunction
        Dim [Return] As TPD.Junction = s.AddJunction
        Dim TPDOptimiser As TPD.Optimiser = Optimiser.Export(s, True)
        Dim MixedIn As TPD.Junction = s.AddJunction
        Dim TPDHeatingCoil As TPD.HeatingCoil = HeatingCoil.Export(s, True)
        Dim TPDExchanger As TPD.Exchanger = Exchanger.Export(s, True)
        Dim Fan As TPD.Fan = SupplyFan.Export(s, True)
        Dim DZDamp As TPD.Damper = s.AddDamper
        Dim DZ As TPD.SystemZone = s.AddSystemZone
        Dim T1 As TPD.Controller = s.AddController
        Dim T2 As TPD.Controller = s.AddController
        Dim T3 As TPD.Controller = s.AddController

        ' Position all of them
        OASupply.SetPosition(100, 110)
        [Return].SetPosition(100, 190)
        TPDOptimiser.SetPosition(260, 100)
        MixedIn.SetPosition(260, 200)
        TPDHeatingCoil.SetPosition(380, 100)
        TPDExchanger.SetPosition(160, 100)
        Fan.SetPosition(100 + 350, 100)
        DZDamp.setposition(550, 90)
        DZ.SetPosition(630 + 0, 80)
        T1.SetPosition(100 + 490, 70 + 100)
        T2.SetPosition(100 + 430, 70 + 80)
        T3.SetPosition(100 + 380, 70 + 80)
        [Return].SetDirection(CType(1, TPD.tpdDirection))
        MixedIn.SetDirection(CType(3, TPD.tpdDirection))

        ' Add the PreHeatCoil
        If PreHeatCoil.Enabled Then
            Dim preheatx As TPD.HeatingCoil = PreHeatCoil.Export(s, True)
            preheatx.SetPosition(130, 100)
            s.AddDuct(OASupply, 1, preheatx, 1)
            s.AddDuct(preheatx, 1, TPDExchanger, 1)
        Else
            s.AddDuct(OASupply, 1, TPDExchanger, 1)
        End If

        ' Add the rest
        s.AddDuct(TPDExchanger, 1, TPDOptimiser, 1)
        s.AddDuct(TPDOptimiser, 1, TPDHeatingCoil, 1)
        ' Duct11 (heating coil to fan) and Duct19 (fan to damper) are kept as the sensed ducts for
        ' OptCtrl and T2 below.
        Dim Duct11 As TPD.Duct = s.AddDuct(TPDHeatingCoil, 1, Fan, 1)
        Dim Duct19 As TPD.Duct = s.AddDuct(Fan, 1, DZDamp, 1)
        s.AddDuct(DZDamp, 1, DZ, 1)
        Dim RADZ As TPD.Duct
        RADZ = s.AddDuct(DZ, 1, MixedIn, 1)
        ' Return air from MixedIn feeds port 2 of both the exchanger and the optimiser, and
        ' exchanger port 2 then leads out to the Return junction.
        s.AddDuct(MixedIn, 1, TPDExchanger, 2)
        s.AddDuct(MixedIn, 1, TPDOptimiser, 2)
        s.AddDuct(TPDExchanger, 2, [Return], 1)

        ' Position the RAZM
        RADZ.AddNode(710, 110)
        RADZ.AddNode(710, 240)
        RADZ.AddNode(270, 240)

        ' Add the controllers and arcs
        Dim T4To12 As TPD.ControlArc = T3.AddControlArc(TPDHeatingCoil)
        Dim T4T5 As TPD.ControlArc = T3.AddChainArc(T2)
        Dim T4T9 As TPD.ControlArc = T3.AddChainArc(T1)
        Dim T5T20 As TPD.SensorArc = T2.AddSensorArc(Duct19)
        Dim T1T8 As TPD.SensorArc = T1.AddSensorArcToComponent(DZ, 1)
        ' Position the arcs
        T4To12.AddNode(100 + 290, 80 + 80)
        T4T5.AddNode(100 + 290, 80 + 80)
        T4T9.AddNode(100 + 290, 80 + 100)
        T5T20.AddNode(100 + 430, 80 + 80)
        T1T8.AddNode(100 + 545, 80 + 100)
        ' setup the controllers
        T3.ControlType = 3
        T2.Band = 1
        T2.ControlType = 0
        T2.Gradient = -1
        T2.Max = 1
        T2.Min = 0
        T2.SensorArc1 = T5T20
        T2.SensorType = 1
        T2.Setpoint = tpdxMisc.Temperature_CfromF(105)

        T1.Band = 1
        T1.ControlType = 0
        T1.Gradient = -1
        T1.Max = 1
        T1.Min = 0
        T1.SensorArc1 = T1T8
        T1.SensorType = 8
        T1.SensorPresetType = 1

        ' Add the new controller for the opt.
        Dim OptCtrl As TPD.Controller
        OptCtrl = s.AddController()
        OptCtrl.SetPosition(100 + 290, 0 + 70)
        Dim T2To6 As TPD.ControlArc = OptCtrl.AddControlArc(TPDOptimiser)
        T2To6.AddNode(100 + 190, 0 + 80)
        Dim T2T25 As TPD.SensorArc = OptCtrl.AddSensorArc(Duct11)
        T2T25.AddNode(100 + 325, 80)

        ' Set the control type
        If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
            OptCtrl.ControlType = 2
        Else
            OptCtrl.ControlType = 0
            OptCtrl.Min = 1
            OptCtrl.Max = 1
        End If
        OptCtrl.Setpoint = 0
        OptCtrl.SensorArc1 = T2T25

        ' Day types are indexed from 1, and every controller, including OptCtrl, gets every day
        ' type in the calendar.
        For i As Integer = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount
            Dim tsdt As TPD.PlantDayType = doc.EnergyCentre.GetCalendar().GetDayType(i)
            T1.AddDayType(tsdt)
            T2.AddDayType(tsdt)
            T3.AddDayType(tsdt)
            OptCtrl.AddDayType(tsdt)


        Next

        ' The group holds the template damper and zone together with T1; its multiplicity equals
        ' Members.Count, giving one copy per member.
        Dim arrSysCompgrp(1) As TPD.SystemComponent
        arrSysCompgrp(0) = DZDamp
        arrSysCompgrp(1) = DZ
        Dim arrCtrlgrp(0) As TPD.Controller
        arrCtrlgrp(0) = T1
        Dim grp As TPD.ComponentGroup
        grp = s.AddGroup(arrSysCompgrp, arrCtrlgrp)
        grp.SetMultiplicity(Members.Count)

        Dim TermDamper As TPD.Damper
        Dim TPDZone As TPD.SystemZone

        ' Export Members
        For Each m As npoHeatingVentilationMember In Members
            ' For member index i, the damper and zone use group slots 2*i+3 and 2*i+4: index 0
            ' uses 3 and 4, index 1 uses 5 and 6. The order of Members therefore decides which
            ' slot each zone gets.
            m.Damper.Name = String.Format(rm.GetString("FMT_NameDamper"), m.Zone.Name)
            ' Build the Damper and take zone size from it
            TermDamper = m.Damper.Export(grp.GetComponent(2 + (Members.IndexOf(m) * 2) + 1), False)
            ' Build the zone
            TPDZone = m.Zone.Export(grp.GetComponent(2 + (Members.IndexOf(m) * 2) + 2), False)
            ' Build the heating object
            Dim ZoneHeat As TPD.Radiator = CType(m.ZoneHeating.Export(TPDZone, True), TPD.Radiator)

            ' The terminal damper's capacity is set to the floor area from the zone's load.
            TermDamper.Capacity = CType(m.Zone.GetZoneLoad(s.GetPlantRoom().GetEnergyCentre()), TPD.IZoneLoad).FloorArea

            ' Assigned on every pass, so after the loop the plant system carries the last member's
            ' multiplicity instead of the value copied from Multiplicity earlier.
            s.Multiplicity = m.Multiplicity

            ' Set the duty for the fan
            If m.SupplyFan.FanType = tpdxEnums.FanType.Sized Then
                ' Both size values come from the member's own fan SizingDeltaT, not from the
                ' system fan's value computed above.
                TPDZone.FlowRate.SizeValue1 = m.SupplyFan.SizingDeltaT
                TPDZone.FlowRate.SizeValue2 = m.SupplyFan.SizingDeltaT
            End If

        Next

        ' Set the fan flow type depending on SDI
        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            ' These flow types are applied only when the launch client is not UKBRStudio.
            If Optimiser.FlowType = tpdxEnums.FanType.Sized Then
                TPDOptimiser.MinFreshAirType = CType(3, TPD.tpdFlowRateType)
            End If
            If SupplyFan.FanType = tpdxEnums.FanType.Sized Then
                Fan.DesignFlowType = CType(2, TPD.tpdFlowRateType)
                TPDOptimiser.DesignFlowType = CType(2, TPD.tpdFlowRateType)
            End If
        End If

    End Sub

    ''' <summary>
    '''  Special clone routine for NPO systems
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function Clone(ByVal zoneLookup As Dictionary(Of String, Zone), ByVal grps As Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        ' Create the new instance, of the same class so that npoSystem9 and npoSystem10 keep their type
        Dim newsys As npoHeatingVentilation = CType(Activator.CreateInstance(Me.GetType()), npoHeatingVentilation)

        ' Copy other properties
        newsys.Description = Description
        newsys.Multiplicity = Multiplicity
        newsys.Name = Name
        newsys.GUID = GUID
        newsys.ExcludeFromExport = ExcludeFromExport

        ' Copy our components
        newsys.Exchanger = CType(Exchanger.Clone(newsys, Nothing, dcs, grps), compExchanger)
        newsys.HeatingCoil = CType(HeatingCoil.Clone(newsys, Nothing, dcs, grps), compHeatCoil)
        newsys.Optimiser = CType(Optimiser.Clone(newsys, Nothing, dcs, grps), compOptimiser)
        newsys.PreHeatCoil = CType(PreHeatCoil.Clone(newsys, Nothing, dcs, grps), compPreHeat)
        newsys.SupplyFan = CType(SupplyFan.Clone(newsys, Nothing, dcs, grps), compFan)
        newsys.InitComponents()

        ' Copy the linked groups, mapped to their cloned counterparts where available
        If heatFuelField IsNot Nothing Then
            ' A group is mapped through grps when it has a counterpart there; otherwise the clone
            ' shares the original group. This must happen before Zones is assigned, because that
            ' setter calls SetupMember, which copies these fields into the members.
            newsys.heatFuelField = If(grps IsNot Nothing AndAlso grps.ContainsKey(heatFuelField), CType(grps(heatFuelField), FuelGroup), heatFuelField)
        End If
        If heatElecField IsNot Nothing Then
            newsys.heatElecField = If(grps IsNot Nothing AndAlso grps.ContainsKey(heatElecField), CType(grps(heatElecField), ElecGroup), heatElecField)
        End If

        ' Clear the zones
        Dim newzones As New Collections.ObjectModel.Collection(Of Zone)


        For Each z As Zone In Zones
            ' Each zone is swapped for its counterpart by GUID; a GUID missing from zoneLookup
            ' makes the dictionary lookup throw.
            newzones.Add(zoneLookup(z.GUID))
        Next

        ' The Zones setter creates one member per zone and applies the SetupMember defaults.
        newsys.Zones = newzones


        ' Clone the members
        For Each mem As npoHeatingVentilationMember In newsys.Members
            ' The old member is found on this source system by its zone's GUID; only its
            ' description is carried over.
            Dim oldmem As npoHeatingVentilationMember = CType(FindMemberByGUID(mem.Zone.GUID), npoHeatingVentilationMember)

            mem.Description = oldmem.Description

            mem.InitComponents()
            mem.HeatingCoil.ParentObject = newsys
            mem.Zone.System = newsys
        Next

        ' Set the regsobject if any
        If Not RegsObject Is Nothing Then
            newsys.RegsObject = RegsObject.Clone
        End If

        Return newsys
    End Function

    ''' <summary>
    ''' The optimiser follows the occupancy schedule only in Optimiser behaviour; otherwise its
    ''' schedule is removed. The schedule mode and the fan's schedule are set in both cases.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
            Optimiser.TPDObject.SetSchedule(sched)
        Else
            Optimiser.TPDObject.RemoveSchedule()
        End If
        Optimiser.TPDObject.ScheduleMode = CType(2, TPD.tpdOptimiserScheduleMode)
        SupplyFan.TPDObject.SetSchedule(sched)
    End Sub

    Public Overrides Sub UpdatePropertyTransferStore()
        ' Nothing is kept for this system: Update creates an empty store, and Apply discards it.
        Me.PropertyTransferStore = New PropertyTransferStore()
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        Me.PropertyTransferStore = Nothing
    End Sub


#End Region

#Region "Load Save"


    ''' <summary>
    ''' Assigns _heatfuel to the heatFuel variable (used in serialisation)
    ''' </summary>
    ''' <param name="_heatfuel"></param>
    ''' <remarks></remarks>
    Public Sub SetHeatFuel(ByVal _heatfuel As FuelGroup)
        heatFuelField = _heatfuel
    End Sub

    ''' <summary>
    ''' Assigns _heatElec to the heatElec variable (used in serialisation)
    ''' </summary>
    ''' <param name="_heatElec"></param>
    ''' <remarks></remarks>
    Public Sub SetHeatElec(ByVal _heatElec As ElecGroup)
        heatElecField = _heatElec
    End Sub

    ''' <summary>
    ''' Serialise - Output/input this class to an xml node
    ''' </summary>
    ''' <param name="node">XML node to serialise to/deserialise from</param>
    ''' <remarks></remarks>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        ' When no preheat coil exists yet, one is created and Components rebuilt before the base
        ' class serialises.
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat
            InitComponents()
        End If

        MyBase.Serialise(node)

        ' Fuel and electric groups
        node.SerialiseIndex(Of FuelGroup)("heatFuel", tpdxGlobals.TheProject.Plantroom.FuelGroups, heatFuelField, AddressOf SetHeatFuel)
        ' As with heatFuel, the electric group is serialised against the project's plant-room
        ' list, with its setter passed as the callback that assigns the field.
        node.SerialiseIndex(Of ElecGroup)("heatElec", tpdxGlobals.TheProject.Plantroom.ElectricGroups, heatElecField, AddressOf SetHeatElec)

        ' Components (note that we no longer need to check for previous serialisations
        ' and update components. All files should be converted to current format)
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField)
        node.Serialise(Of compFan)("SupplyFan", SupplyFanField)
        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)
        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)
        node.Serialise(Of compOptimiser)("Optimiser", OptimiserField)

        ' After a read, the component fields hold the loaded objects, so Components is rebuilt
        ' from them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

    ''' <summary>
    ''' Clears the type specific variables for this system, such as the linked fuels for Gas/Electric or Water circuits
    ''' </summary>
    ''' <param name="newType">Type that we are converting to</param>
    ''' <remarks></remarks>
    Public Overrides Sub ClearSystem(ByVal newType As tpdxEnums.SystemType)
        ' Clear the values - calling reciprocal subs if needed
        Dim DelLinked As Boolean = True
        ' The fuel group is removed only if no other baseline-9 system remains, since such systems
        ' share one FuelGroup.
        If Type = tpdxEnums.SystemType.sysBaseline9 Then

            For Each sys As HVACSystem In tpdxGlobals.TheProject.Systems
                If Not sys Is Me And sys.Type = tpdxEnums.SystemType.sysBaseline9 Then
                    'we have another, so don't do it.
                    DelLinked = False
                    Exit For
                End If
            Next
            If DelLinked Then
                'Check to see if another sysbaseline9 system uses this fuel...
                tpdxGlobals.TheProject.Plantroom.FuelGroups.Remove(heatFuelField)
            End If
        Else
            ' When converting to baseline 6 or 8, the electric group is left in place. Otherwise
            ' it is kept while any other baseline 6, 8 or 10 system exists, since those can share
            ' it.
            If newType = tpdxEnums.SystemType.sysBaseline6 Or newType = tpdxEnums.SystemType.sysBaseline8 Then
                'We will still be using that group. don't delete it yet.
                DelLinked = False
            Else
                For Each sys As HVACSystem In tpdxGlobals.TheProject.Systems
                    If Not sys Is Me And (sys.Type = tpdxEnums.SystemType.sysBaseline6 Or sys.Type = tpdxEnums.SystemType.sysBaseline8 Or sys.Type = tpdxEnums.SystemType.sysBaseline10) Then
                        'we have another, so don't do it.
                        DelLinked = False
                        Exit For
                    End If
                Next
            End If
            If DelLinked Then
                'No other system uses this electric group
                tpdxGlobals.TheProject.Plantroom.ElectricGroups.Remove(heatElecField)
            End If

        End If

    End Sub

#End Region

End Class
