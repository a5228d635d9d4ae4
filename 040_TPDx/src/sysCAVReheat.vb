''' <summary>
''' Models a constant-air-volume system with zone reheat. It holds a supply fan, an extract fan, a
''' heat exchanger, a mixing box or optimiser, cooling and heating coils and a preheat coil, plus
''' one member per attached zone that carries that zone's radiator and damper. The constructor
''' builds the components, and InitComponents rebuilds the Components list and parent links whenever
''' component objects are replaced, as in Clone and Serialise. The Zones setter and AddZone keep
''' Members matched one-to-one with Zones. Export writes the system into a TPD plant room as ducts,
''' controllers, sensor arcs and a zone group repeated once per member, with supply setpoints taken
''' from the zones' temperature limits.
''' </summary>
Public Class sysCAVReheat
    Inherits HVACSystem

    ''' <summary>
    ''' Backing fields for the component properties; the constructor fills all of them except the
    ''' preheat coil, which the PreHeatCoil getter creates on first use.
    ''' </summary>
    Private ExchangerField As compExchanger = Nothing

    Private FreshAirFanField As compFan = Nothing

    Private ExtractFanField As compFan = Nothing

    Private OptimiserField As compOptimiser = Nothing

    Private HeatingCoilField As compHeatCoil = Nothing

    Private CoolingCoilField As compCoolCoil = Nothing

    ' Add support for UKBR PH Label
    Private PreHeatCoilField As compPreHeat = Nothing

    ''' <summary>
    ''' Supplies the localised strings used for component names, controller names, the type label
    ''' and the damper and radiator name formats.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Default specific fan powers are 1.2 for supply and 0.9 for extract, and both fans are set to
    ''' Sized, which later switches Export to threshold design flow and zone flow sizing outside
    ''' UKBR Studio.
    ''' </summary>
    Public Sub New()        ' constructor creates heating and cooling coils and sets parent object

        ExchangerField = New compExchanger
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)
        OptimiserField = New compOptimiser
        HeatingCoilField = New compHeatCoil(Me)
        CoolingCoilField = New compCoolCoil(Me)

        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        FreshAirFanField.SFP = 1.2
        FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFanField.SFP = 0.9
        ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
        OptimiserField.Name = rm.GetString("LBL_MixingBox")
        HeatingCoilField.Name = rm.GetString("LBL_HeatingCoil")
        CoolingCoilField.Name = rm.GetString("LBL_CoolingCoil")

        ' These go through the properties, which return the fields assigned just above.
        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFan.FanType = tpdxEnums.FanType.Sized

        ' Called last so the Components list is built from the objects created here.
        InitComponents()
    End Sub

    ''' <summary>
    ''' Clears and refills Components, so a component replaced through its setter only reaches this
    ''' list after a fresh call; Clone and Serialise make that call after swapping objects.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()

        ' Uses the property rather than the field, so a compPreHeat is created here if none exists
        ' and the list never receives Nothing for it.
        Components.Add(PreHeatCoil)
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(OptimiserField)
        Components.Add(HeatingCoilField)
        Components.Add(CoolingCoilField)

        ' heating, cooling coil always has a setpoint
        HeatingCoilField.HasSetpoint = True
        CoolingCoilField.HasSetpoint = True

        ' Components built in the constructor already point to Me; cloned or deserialised coils
        ' assigned through the setters may not, and DesignParams depends on this link.
        If CoolingCoil.ParentObject IsNot Me Then
            CoolingCoil.ParentObject = Me ' ParentObject is used by compbase.DesignParams
        End If
        If HeatingCoil.ParentObject IsNot Me Then
            HeatingCoil.ParentObject = Me ' ParentObject is used by compbase.DesignParams
        End If

        ' The base step runs after the list is complete, so it sees every component including the
        ' preheat coil.
        MyBase.InitComponents()
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_CAVWithReheat")
        End Get
    End Property

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysCAVReheat
        End Get
    End Property

    ''' <summary>
    ''' Forwards only to the zone members; the system-level components are not passed the init type
    ''' here.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        For Each mem As HVACSystemMember In Members
            mem.InitSpecial(type)
        Next
    End Sub

    ''' <summary>
    ''' Lazy getter; assigning Nothing through the setter is undone by the next read, which creates
    ''' a new default coil.
    ''' </summary>
    Public Property PreHeatCoil() As compPreHeat
        Get
            If PreHeatCoilField Is Nothing Then
                PreHeatCoilField = New compPreHeat
            End If

            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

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

    Public Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal value As compExchanger)
            ExchangerField = value
        End Set
    End Property

    Public Property Optimiser() As compOptimiser
        Get
            Return OptimiserField
        End Get
        Set(ByVal value As compOptimiser)
            OptimiserField = value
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

    Public Property CoolingCoil() As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(ByVal value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            ' Reads return the backing field that the base setter below assigns.
            Return ZonesField
        End Get
        Set(ByVal value As System.Collections.ObjectModel.Collection(Of Zone))
            ' Stores the new collection first so the Zones reads below see it.
            MyBase.Zones = value

            ' Walks backwards so removing an entry does not shift an unvisited index; drops
            ' members whose zone is no longer attached.
            For i As Integer = Members.Count - 1 To 0 Step -1
                ' The cast fails if a member is not a sysCAVReheatMember.
                Dim mem = CType(Members(i), sysCAVReheatMember)
                If Zones.Contains(mem.Zone) = False Then
                    Members.Remove(mem)
                End If
            Next

            ' Each zone is pointed back at this system and gets a member if none refers to it;
            ' matching is by reference. For example, with members for A and B and new zones B and
            ' C, A's member is removed, B's is kept and a default member is made for C.
            For i As Integer = Zones.Count - 1 To 0 Step -1
                Dim zn As Zone = Zones(i)

                zn.System = Me

                Dim found = False

                For j As Integer = 0 To Members.Count - 1
                    If Members(j).Zone Is zn Then
                        found = True
                        Exit For
                    End If
                Next

                If found = False Then
                    ' Unlike AddZone, members created here start with default radiator and damper;
                    ' Clone overwrites them afterwards.
                    Dim mem As New sysCAVReheatMember(Me)

                    mem.Zone = zn
                    Members.Add(mem)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' A zone already in the list is ignored, so adding twice creates no second member.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Zones.Contains(_zone) = False Then
            Zones.Add(_zone)
            _zone.System = Me

            Dim found = False

            For j As Integer = 0 To Members.Count - 1
                If Members(j).Zone Is _zone Then
                    found = True
                    Exit For
                End If
            Next

            If found = False Then
                Dim mem As New sysCAVReheatMember(Me)

                mem.Zone = _zone
                ' A new member copies the description from the first existing member and gets its
                ' own clones of that member's radiator and damper; with no members yet, it keeps
                ' its defaults.
                If Members.Count > 0 Then
                    Dim mem1 = CType(Members.First, sysCAVReheatMember)
                    mem.Description = mem1.Description
                    mem.Radiator = CType(mem1.Radiator.Clone(Me, Nothing, Nothing, Nothing), compZoneHeating)
                    mem.Damper = CType(mem1.Damper.Clone(Me, Nothing, Nothing, Nothing), compDamper)
                    ' The clone call passes no group dictionary, so the first member's radiator
                    ' group is reassigned here so both radiators share it.
                    If mem1.Radiator.Group IsNot Nothing Then
                        mem.Radiator.Group = mem1.Radiator.Group
                    End If
                    mem.InitComponents()
                    mem.Zone.System = Me
                End If
                Members.Add(mem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires the calendar's day types to exist, since every controller is given each of them;
    ''' all TPD objects are created in the given plant room.
    ''' </summary>
    Public Overrides Sub [Export](doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        ' tmin starts at 150 and tmax at -50 so the first zone replaces both; the loop finds the
        ' lowest upper limit and the highest lower limit. Zones with limits 20–24 and 21–26 give
        ' tmin 24 and tmax 21. With no zones the starting values stay and flow into the setpoints.
        Dim tmin = 150.0
        Dim tmax = -50.0

        ' Extract flow and the optimiser's maximum fresh air are matched to the supply fan flow
        ' before the components are exported.
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        Optimiser.MaxFreshAir = FreshAirFan.FlowRate

        For Each zn In Zones
            If zn.UpperLimit < tmin Then
                tmin = zn.UpperLimit
            End If
            If zn.LowerLimit > tmax Then
                tmax = zn.LowerLimit
            End If
        Next

        ' The stored GUID is replaced by the one of the newly created TPD system.
        Dim sys = plant.AddSystem
        GUID = sys.GUID

        ' Ahu doesn't rename system properly
        Dim ctrlPassThru As TPD.Controller = Nothing
        sys.Name = TypeStr & " - " & Name

        ' j1 is the outdoor-air inlet and j2 the exhaust outlet from the exchanger's second side;
        ' j3 splits the extract air between the exchanger and the optimiser.
        Dim j1 = sys.AddJunction
        Dim j2 = sys.AddJunction
        Dim excg = CType(Exchanger.Export(sys, True), TPD.Exchanger)
        Dim fan1 = CType(FreshAirFan.Export(sys, True), TPD.Fan)
        Dim fan2 = CType(ExtractFan.Export(sys, True), TPD.Fan)
        Dim d1 = sys.AddDamper
        Dim sz = sys.AddSystemZone
        Dim opt = CType(Optimiser.Export(sys, True), TPD.Optimiser)
        Dim j3 = sys.AddJunction
        Dim hc = CType(HeatingCoil.Export(sys, True), TPD.HeatingCoil)
        Dim cc = CType(CoolingCoil.Export(sys, True), TPD.CoolingCoil)

        ' Positions and directions only lay out the diagram; the cooling coil sits left of the
        ' heating coil to match the duct order below.
        j1.SetPosition(100, 110)
        j2.SetPosition(100, 190)
        excg.SetPosition(160, 100)
        opt.SetPosition(240, 100)
        hc.SetPosition(350, 100)
        cc.SetPosition(310, 100)
        fan1.SetPosition(390, 100)
        fan2.SetPosition(380, 240)
        d1.SetPosition(530, 90)
        sz.SetPosition(630, 80)
        j3.SetPosition(240, 200)
        fan2.SetDirection(TPD.tpdDirection.tpdDirUp)
        j2.SetDirection(TPD.tpdDirection.tpdDirUp)
        j3.SetDirection(TPD.tpdDirection.tpdDirRight)

        Dim d2 As TPD.Duct
        ' Add support for UKBR PH Label
        If PreHeatCoil.Enabled Then
            Dim prehc = CType(PreHeatCoil.Export(sys, True), TPD.HeatingCoil)
            prehc.SetPosition(130, 100)
            sys.AddDuct(CType(j1, TPD.SystemComponent), 1, CType(prehc, TPD.SystemComponent), 1)
            sys.AddDuct(CType(prehc, TPD.SystemComponent), 1, CType(excg, TPD.SystemComponent), 1)
        Else
            sys.AddDuct(CType(j1, TPD.SystemComponent), 1, CType(excg, TPD.SystemComponent), 1)
        End If


        ' Supply path: exchanger, optimiser, cooling coil, heating coil, supply fan, damper, zone.
        ' d2 leaves the heating coil and d3 leaves the supply fan; both are kept as sensor points.
        sys.AddDuct(CType(excg, TPD.SystemComponent), 1, CType(opt, TPD.SystemComponent), 1)
        sys.AddDuct(CType(opt, TPD.SystemComponent), 1, CType(cc, TPD.SystemComponent), 1)
        sys.AddDuct(CType(cc, TPD.SystemComponent), 1, CType(hc, TPD.SystemComponent), 1)
        d2 = sys.AddDuct(CType(hc, TPD.SystemComponent), 1, CType(fan1, TPD.SystemComponent), 1)
        Dim d3 = sys.AddDuct(CType(fan1, TPD.SystemComponent), 1, CType(d1, TPD.SystemComponent), 1)
        sys.AddDuct(CType(d1, TPD.SystemComponent), 1, CType(sz, TPD.SystemComponent), 1)
        ' Extract path: zone, extract fan, j3, which feeds port 2 of both the exchanger and the
        ' optimiser; the exchanger's port 2 then exhausts to j2. Extra nodes route the ducts
        ' around the diagram.
        Dim d4 = sys.AddDuct(CType(sz, TPD.SystemComponent), 1, CType(fan2, TPD.SystemComponent), 1)
        d4.AddNode(680, 110)
        d4.AddNode(680, 260)
        Dim d5 = sys.AddDuct(CType(fan2, TPD.SystemComponent), 1, CType(j3, TPD.SystemComponent), 1)
        d5.AddNode(250, 250)
        sys.AddDuct(CType(j3, TPD.SystemComponent), 1, CType(excg, TPD.SystemComponent), 2)
        sys.AddDuct(CType(j3, TPD.SystemComponent), 1, CType(opt, TPD.SystemComponent), 2)
        sys.AddDuct(CType(excg, TPD.SystemComponent), 2, CType(j2, TPD.SystemComponent), 1)

        ' -- Controllers --
        Dim ctrl1 = sys.AddController
        ' Nine controllers always exist: ctrl1 to ctrl4 drive heating, ctrl5 to ctrl8 drive
        ' cooling and ctrl9 drives the exchanger.
        ctrl1.Name = rm.GetString("LBL_HeatMin")

        Dim ctrl2 = sys.AddController
        ctrl2.Name = rm.GetString("LBL_HeatTemp")

        Dim ctrl3 = sys.AddController
        ctrl3.Name = rm.GetString("LBL_HeatGroupCombiner")

        Dim ctrl4 = sys.AddController
        ctrl4.Name = rm.GetString("LBL_HeatGroup")

        Dim ctrl5 = sys.AddController
        ctrl5.Name = rm.GetString("LBL_CoolMin")

        Dim ctrl6 = sys.AddController
        ctrl6.Name = rm.GetString("LBL_CoolTemp")

        Dim ctrl7 = sys.AddController
        ctrl7.Name = rm.GetString("LBL_CoolGroupCombiner")

        Dim ctrl8 = sys.AddController
        ctrl8.Name = rm.GetString("LBL_CoolGroup")

        Dim ctrl9 = sys.AddController
        ctrl9.Name = rm.GetString("LBL_PassThroughEx")

        ctrl1.SetPosition(350, 150)
        ctrl2.SetPosition(460, 150)
        ctrl3.SetPosition(370, 180)
        ctrl4.SetPosition(570, 160)
        ctrl5.SetPosition(310, 150)
        ctrl6.SetPosition(420, 150)
        ctrl7.SetPosition(330, 180)
        ctrl8.SetPosition(540, 180)
        ctrl9.SetPosition(320, 40)

        ' hc wch to ctrl1
        Dim arc1 = ctrl1.AddControlArc(CType(hc, TPD.SystemComponent))
        arc1.AddNode(360, 160)

        ' ctrl1 wch to ctrl2
        Dim arc2 = ctrl1.AddChainArc(ctrl2)
        arc2.AddNode(360, 160)

        ' ctrl1 wch to ctrl3
        Dim arc3 = ctrl1.AddChainArc(ctrl3)
        arc3.AddNode(360, 190)
        arc3.AddNode(360, 170)

        ' ctrl3 wch to ctrl4
        Dim arc6 = ctrl3.AddChainArc(ctrl4)
        arc6.AddNode(530, 170)
        arc6.AddNode(530, 190)
        arc6.AddNode(380, 190)

        ' cc wch to ctrl5
        Dim arc4 = ctrl5.AddControlArc(CType(cc, TPD.SystemComponent))
        arc4.AddNode(320, 160)

        ' ctrl5 wch to ctrl6
        Dim arc5 = ctrl5.AddChainArc(ctrl6)
        arc5.AddNode(320, 160)

        ' ctrl5 wch to ctrl7
        Dim arc7 = ctrl5.AddChainArc(ctrl7)
        arc7.AddNode(320, 190)
        arc7.AddNode(320, 170)

        ' ctrl7 wch to ctrl8
        Dim arc8 = ctrl7.AddChainArc(ctrl8)
        arc8.AddNode(340, 190)

        ' excg wch to ctrl9
        Dim arc9 = ctrl9.AddControlArc(CType(excg, TPD.SystemComponent))
        arc9.AddNode(180, 50)


        ' -- Sensor Arcs --
        Dim sa2 = ctrl4.AddSensorArcToComponent(CType(sz, TPD.SystemComponent), 1)
        ' ctrl4 and ctrl8 sense the zone component of the group, and ctrl2 and ctrl6 sense d3
        ' after the supply fan.
        sa2.AddNode(645, 170)

        Dim sa1 = ctrl2.AddSensorArc(d3)
        sa1.AddNode(490, 160)

        Dim sa4 = ctrl8.AddSensorArcToComponent(CType(sz, TPD.SystemComponent), 1)
        sa4.AddNode(645, 190)

        Dim sa3 = ctrl6.AddSensorArc(d3)
        sa3.AddNode(490, 160)

        ' ctrl9 senses d2, the air leaving the heating coil.
        Dim sa5 = ctrl9.AddSensorArc(d2)
        sa5.AddNode(380, 50)

        ' -- Set some of the properties --
        ctrl1.ControlType = TPD.tpdControlType.tpdCP
        ctrl3.ControlType = TPD.tpdControlType.tpdCP

        ' PI output is limited to 0..1 with a band of 1. The gradient of -1 here against +1 on
        ' ctrl6 gives the heating and cooling loops opposite directions of action.
        ctrl2.Band = 1
        ctrl2.ControlType = TPD.tpdControlType.tpdPI
        ctrl2.Gradient = -1
        ctrl2.Max = 1
        ctrl2.Min = 0
        ctrl2.SensorArc1 = sa1
        ctrl2.SensorType = TPD.tpdSensorType.tpdSystem
        ' Heating supply setpoint is the highest zone lower limit plus the heating coil DeltaT;
        ' with tmax 21 and DeltaT 10 it is 31.
        ctrl2.Setpoint = tmax + HeatingCoil.DeltaT

        ctrl4.Band = 1
        ctrl4.ControlType = TPD.tpdControlType.tpdPI
        ctrl4.Gradient = -1
        ctrl4.Max = 1
        ctrl4.Min = 0
        ctrl4.SensorArc1 = sa2
        ctrl4.SensorType = TPD.tpdSensorType.tpdZone
        ctrl4.SensorPresetType = TPD.tpdSensorPresetType.tpdTempSensor
        ctrl4.Setpoint = 0

        ctrl5.ControlType = TPD.tpdControlType.tpdCP
        ctrl7.ControlType = TPD.tpdControlType.tpdCS
        ctrl6.Band = 1
        ctrl6.ControlType = TPD.tpdControlType.tpdPI
        ctrl6.Gradient = 1
        ctrl6.Max = 1
        ctrl6.Min = 0
        ctrl6.SensorArc1 = sa3
        ctrl6.SensorType = TPD.tpdSensorType.tpdSystem
        ' Cooling supply setpoint is the lowest zone upper limit minus the cooling coil DeltaT;
        ' with tmin 24 and DeltaT 10 it is 14.
        ctrl6.Setpoint = tmin - CoolingCoil.DeltaT

        ctrl8.Band = 1
        ctrl8.ControlType = TPD.tpdControlType.tpdPI
        ctrl8.Gradient = 1
        ctrl8.Max = 1
        ctrl8.Min = 0
        ctrl8.SensorArc1 = sa4
        ctrl8.SensorType = TPD.tpdSensorType.tpdZone
        ' The cooling zone controller uses the humidity sensor preset, while ctrl4 uses the
        ' temperature preset.
        ctrl8.SensorPresetType = TPD.tpdSensorPresetType.tpdHumiditySensor
        ctrl8.Setpoint = 0

        ctrl9.ControlType = TPD.tpdControlType.tpdWCH
        ctrl9.Setpoint = 0
        ctrl9.SensorArc1 = sa5

        ' The optimiser's pass-through controller is left out only for UKBR Studio with a plain
        ' mixing box. When left out, ctrlPassThru stays Nothing, so the day-type loop repeats the
        ' same test before using it.
        If Not (LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
            Dim ctrl10 = sys.AddController
            ctrlPassThru = ctrl10
            ctrl10.SetPosition(320, 70)

            Dim arc10 = ctrl10.AddControlArc(CType(opt, TPD.SystemComponent))
            arc10.AddNode(270, 80)
            Dim sa6 = ctrl10.AddSensorArc(d2)
            sa6.AddNode(380, 80)

            ' Optimiser behaviour gives a tpdWCH controller; any other behaviour gives a PI
            ' controller with Min and Max both 1, fixing its output at 1.
            If (Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser) Then
                ctrl10.ControlType = TPD.tpdControlType.tpdWCH
                ctrl10.Name = rm.GetString("LBL_PassThroughOp")

            Else
                ctrlPassThru.ControlType = TPD.tpdControlType.tpdPI ' Ahu doesn't rename system properly
                ctrl10.Min = 1
                ctrl10.Max = 1
            End If

            ctrl10.Setpoint = 0
            ctrl10.SensorArc1 = sa6
        End If

        Dim i As Integer
        ' Day types are numbered from 1, and each one in the calendar is added to every
        ' controller.
        For i = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount()
            Dim dt As TPD.PlantDayType = doc.EnergyCentre.GetCalendar.GetDayType(i)
            ctrl1.AddDayType(dt)
            ctrl2.AddDayType(dt)
            ctrl3.AddDayType(dt)
            ctrl4.AddDayType(dt)
            ctrl5.AddDayType(dt)
            ctrl6.AddDayType(dt)
            ctrl7.AddDayType(dt)
            ctrl8.AddDayType(dt)
            ctrl9.AddDayType(dt)
            If Not (LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
                ctrlPassThru.AddDayType(dt)
            End If
        Next

        ' -- Add the Group --
        Dim _comps(1) As TPD.SystemComponent
        ' The group template is the damper and zone pair with the two zone-level controllers ctrl4
        ' and ctrl8, repeated once per member.
        _comps(0) = CType(d1, TPD.SystemComponent)
        _comps(1) = CType(sz, TPD.SystemComponent)

        Dim _ctrls(1) As TPD.Controller
        _ctrls(0) = ctrl4
        _ctrls(1) = ctrl8

        Dim grp = sys.AddGroup(_comps, _ctrls)
        grp.SetMultiplicity(Members.Count)

        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            If Model.RegsCountry = tpdxEnums.RegsType.NI Then
                ' For UKBR Studio with NI regulations, bit 1 of the exchanger flags is set while
                ' the other bits are kept.
                excg.Flags = excg.Flags Or 1
            End If
        End If

        For Each mm In Members
            Dim m = CType(mm, sysCAVReheatMember)
            ' Damper and radiator names are rebuilt from the zone name on every export.
            m.Damper.Name = String.Format(rm.GetString("FMT_NameDamper"), m.Zone.Name)
            m.Radiator.Name = String.Format(rm.GetString("FMT_NameRadiator"), m.Zone.Name)

            ' Each member's damper and zone are looked up in the group as 2 + 2·index + 1 and + 2,
            ' so member 0 uses components 3 and 4 and member 1 uses 5 and 6.
            Dim dmp As TPD.Damper = CType(m.Damper.Export(grp.GetComponent(2 + (Members.IndexOf(m) * 2) + 1), False), TPD.Damper)
            Dim zn = m.Zone.Export(grp.GetComponent(2 + (Members.IndexOf(m) * 2) + 2), False)
            Dim rad As TPD.ZoneComponent = CType(m.Radiator.Export(zn, True), TPD.ZoneComponent)

            '' Add DC Page to Zone Radiator
            ' Issue with zone radiator sizing in UKBR
            If CoolingCoil.DesignCondition IsNot Nothing Then
                ' Adds the cooling coil's design condition to the radiator's sized duty; the cast
                ' fails if the exported zone component is not a TPD.Radiator.
                CType(CType(rad, TPD.Radiator).Duty, TPD.SizedVariable).AddDesignCondition(CType(CoolingCoil.DesignCondition.TPDObject, TPD.DesignConditionLoad))
            End If

            ' Damper capacity is set to the floor area reported by the zone load.
            dmp.Capacity = m.Zone.GetZoneLoad(sys.GetPlantRoom().GetEnergyCentre()).FloorArea
            ' Assigned on every pass, so after the loop the system multiplicity is that of the
            ' last member.
            sys.Multiplicity = m.Multiplicity

            If Not LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                If (FreshAirFan.FanType = tpdxEnums.FanType.Sized) Then
                    ' Outside UKBR Studio with sized fans, zone flow is sized from the heating
                    ' DeltaT and the cooling DeltaT.
                    CType(zn.FlowRate, TPD.SizedFlowVariable).SizeValue1 = HeatingCoil.DeltaT
                    CType(zn.FlowRate, TPD.SizedFlowVariable).SizeValue2 = CoolingCoil.DeltaT
                End If
            End If
        Next

        ' Outside UKBR Studio, sized optimiser flow takes minimum fresh air from all attached
        ' zones, and sized fans switch fan and optimiser design flow to threshold.
        If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            If (Optimiser.FlowType = tpdxEnums.FanType.Sized) Then
                opt.MinFreshAirType = TPD.tpdFlowRateType.tpdAllAttachedZonesFreshAir
            End If

            If FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                fan1.DesignFlowType = TPD.tpdFlowRateType.tpdThreshold
                fan2.DesignFlowType = TPD.tpdFlowRateType.tpdThreshold
                opt.DesignFlowType = TPD.tpdFlowRateType.tpdThreshold
            End If
        End If
    End Sub

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' The schedule is attached in fresh-air override mode first; outside UKBR Studio a plain
        ' mixing box then has it removed again.
        Optimiser.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdFreshAirOverride

        ' remove mixing box schedule if has one (and removed from System)
        If Not LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then
            'UKBR doesn't allow Schedule to be removed from MB
            Optimiser.TPDObject.RemoveSchedule()
        End If
    End Sub

    ''' <summary>
    ''' Components are cloned with the design-condition and group maps, then InitComponents rebuilds
    ''' the list from the clones. Zones are mapped by GUID through the given dictionary, so a
    ''' missing GUID throws.
    ''' </summary>
    Public Overrides Function Clone(zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim newSys As New sysCAVReheat

        newSys.Description = Description
        newSys.Multiplicity = Multiplicity
        newSys.Name = Name
        newSys.GUID = GUID
        newSys.ExcludeFromExport = ExcludeFromExport
        newSys.ExtractFan = CType(ExtractFan.Clone(newSys, Nothing, dcs, grps), compFan)
        newSys.FreshAirFan = CType(FreshAirFan.Clone(newSys, Nothing, dcs, grps), compFan)
        newSys.Exchanger = CType(Exchanger.Clone(newSys, Nothing, dcs, grps), compExchanger)
        newSys.Optimiser = CType(Optimiser.Clone(newSys, Nothing, dcs, grps), compOptimiser)
        newSys.HeatingCoil = CType(HeatingCoil.Clone(newSys, Nothing, dcs, grps), compHeatCoil)
        newSys.CoolingCoil = CType(CoolingCoil.Clone(newSys, Nothing, dcs, grps), compCoolCoil)
        newSys.PreHeatCoil = CType(PreHeatCoil.Clone(newSys, Nothing, dcs, grps), compPreHeat)
        newSys.InitComponents()

        Dim newZones As New System.Collections.ObjectModel.Collection(Of Zone)
        For Each zn As Zone In Me.Zones
            newZones.Add(zones(zn.GUID))
        Next
        ' The Zones setter creates fresh members; the loop below fills each one from the source
        ' member found by its zone's GUID, and a failed lookup throws on the description copy.
        newSys.Zones = newZones

        For Each mm In newSys.Members
            Dim mem = CType(mm, sysCAVReheatMember)
            Dim srcMem = CType(FindMemberByGUID(mem.Zone.GUID), sysCAVReheatMember)
            mem.Description = srcMem.Description
            mem.Radiator = CType(srcMem.Radiator.Clone(newSys, Nothing, dcs, grps), compZoneHeating)
            mem.Damper = CType(srcMem.Damper.Clone(newSys, Nothing, dcs, grps), compDamper)
            ' Each new member's zone is repointed at the clone and its components re-initialised
            ' after its radiator and damper are replaced.
            mem.Zone.System = newSys
            mem.InitComponents()
        Next

        If RegsObject IsNot Nothing Then
            ' Regulations data is cloned only when present; otherwise the new system keeps its own
            ' default.
            newSys.RegsObject = RegsObject.Clone()
        End If

        Return newSys
    End Function

    ''' <summary>
    ''' PropertyTransferStore. See derived HVACSystem class
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        ' Records the supply fan, extract fan and exchanger values and marks each group as set so
        ' ApplyPropertyTransferStore copies them back. Any exception falls back to the base
        ' implementation.
        Try
            PropertyTransferStore.SupplyFanSet = True
            PropertyTransferStore.SupplyFanSFP = Me.FreshAirFan.SFP
            PropertyTransferStore.SupplyFanHeatGain = Me.FreshAirFan.HeatGainFactor
            PropertyTransferStore.ExtractFanSet = True
            PropertyTransferStore.ExtractFanSFP = Me.ExtractFan.SFP
            PropertyTransferStore.ExtractFanHeatGain = Me.ExtractFan.HeatGainFactor
            PropertyTransferStore.ExchangerSet = True
            PropertyTransferStore.ExchangerSensEff = Me.Exchanger.SensibleEfficiency
            PropertyTransferStore.ExchangerLateEff = Me.Exchanger.LatentEfficiency

            If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                PropertyTransferStore.AmendForUKBR()
            End If
        Catch ex As Exception
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' See derived HVACSystem class
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        ' Copies back only the groups whose flag is set; any exception falls back to the base
        ' implementation.
        Try
            With PropertyTransferStore
                If (.SupplyFanSet = True) Then
                    Me.FreshAirFan.SFP = .SupplyFanSFP
                    Me.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                End If

                If (.ExtractFanSet = True) Then
                    Me.ExtractFan.SFP = .ExtractFanSFP
                    Me.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                End If

                If (.ExchangerSet = True) Then
                    Me.Exchanger.SensibleEfficiency = .ExchangerSensEff
                    Me.Exchanger.LatentEfficiency = .ExchangerLateEff
                End If


            End With
        Catch ex As Exception
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        ' A system without a preheat coil gets one here, and InitComponents is called so it is
        ' written and listed in Components.
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat()
            InitComponents()
        End If

        MyBase.Serialise(node)
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField)
        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField)
        node.Serialise(Of compFan)("ExtractFan", ExtractFanField)
        node.Serialise(Of compOptimiser)("Optimiser", OptimiserField)
        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)
        node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField)
        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)

        ' After a read the fields hold newly read objects, so Components and the coil parent links
        ' are rebuilt to point at them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub
End Class
