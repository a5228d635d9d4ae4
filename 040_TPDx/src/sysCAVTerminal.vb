''' <summary>
''' Models a central air-handling plant that serves its zones through one terminal member per zone,
''' each member holding a damper, a terminal fan and a radiator. The central components sit in
''' private fields, and InitComponents copies them into the shared Components list, so it must be
''' called again whenever a component field is replaced, as the constructor, Clone and a Serialise
''' read do. The Zones setter and AddZone keep Members matched to Zones by reference, creating or
''' dropping terminals as needed. Export turns this model into a TPD system of ducts, controllers
''' and sensor arcs, with one grouped damper and zone per member. Clone, the property transfer store
''' and Serialise copy, move or persist the same fields.
''' </summary>
Public Class sysCAVTerminal
    Inherits HVACSystem

#Region "Private Variables"
    ''' <summary>
    ''' Every user-visible name and label in this class is read from this resource manager, so it is
    ''' used by the constructor, TypeStr and Export.
    ''' </summary>
    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager
#End Region

    ''' <summary>
    ''' Builds the six central components, gives them localised names and default fan settings, then
    ''' registers them. The pre-heat coil is not built here; InitComponents reaches it through the
    ''' PreHeatCoil property, whose getter creates it on first use.
    ''' </summary>
    Public Sub New()

        ' Create the components

        ExchangerField = New compExchanger
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)
        OptimiserField = New compOptimiser
        HeatingCoilField = New compHeatCoil(Me)
        CoolingCoilField = New compCoolCoil(Me)

        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        ' Default specific fan powers are 1.2 for the supply fan and 0.9 for the extract fan;
        ' ApplyPropertyTransferStore may later overwrite both.
        FreshAirFanField.SFP = 1.2
        FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFanField.SFP = 0.9
        ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
        OptimiserField.Name = rm.GetString("LBL_MixingBox")
        HeatingCoilField.Name = rm.GetString("LBL_HeatingCoil")
        CoolingCoilField.Name = rm.GetString("LBL_CoolingCoil")
        ' Both fans start as Sized, which in Export turns on zone flow sizing from the coil DeltaT
        ' values and the design flow types, outside the UKBRStudio client.
        FreshAirFanField.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.FanType = tpdxEnums.FanType.Sized
        ' Must come last so that Components refers to the objects just created rather than to
        ' nothing.
        Me.InitComponents()

    End Sub

#Region "Public Properties"

    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysCAVTerminal
        End Get
    End Property
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_CAVTerminal")
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Rebuilds Components from the current fields in a fixed order: pre-heat, exchanger, supply
    ''' fan, extract fan, optimiser, heating coil, cooling coil. Clearing first lets it run
    ''' repeatedly without duplicating entries.
    ''' </summary>
    Public Overrides Sub InitComponents()

        Components.Clear()
        ' Goes through the property rather than the field, so a missing pre-heat coil is created
        ' here instead of adding Nothing to the list.
        Components.Add(PreHeatCoil)
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(OptimiserField)
        Components.Add(HeatingCoilField)
        Components.Add(CoolingCoilField)
        ' Both coils are marked as having a setpoint each time, so this is restored even after the
        ' coils have been replaced by Clone or deserialisation.
        HeatingCoilField.HasSetpoint = True
        CoolingCoilField.HasSetpoint = True
        MyBase.InitComponents()

    End Sub

    ''' <summary>
    ''' Passes the initialisation request to every terminal member only; the central components are
    ''' not visited here.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)

        For Each member As HVACSystemMember In Members
            member.InitSpecial(type)
        Next

    End Sub

#Region "Private fields"

    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private OptimiserField As compOptimiser = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing

#End Region

#Region "Public Properties"
    Public Property ExtractFan As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property

    ''' <summary>
    ''' The getter never returns Nothing: a missing coil is replaced by a default compPreHeat. The
    ''' setter can still store Nothing, which the next read then replaces.
    ''' </summary>
    Public Property PreHeatCoil As compPreHeat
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
    Public Property FreshAirFan As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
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
    Public Property Optimiser As compOptimiser
        Get
            Return OptimiserField
        End Get
        Set(value As compOptimiser)
            OptimiserField = value
        End Set
    End Property
    Public Property HeatingCoil As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property
    Public Property CoolingCoil As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property


#End Region

#Region "Zone handling"
    ''' <summary>
    ''' The getter returns the base field directly; the setter assigns through the base class and
    ''' then reconciles Members with the new zone list.
    ''' </summary>
    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As System.Collections.ObjectModel.Collection(Of Zone))
            MyBase.Zones = value
            'Get rid of members that are not in the zones collection
            For k = Members.Count - 1 To 0 Step -1
                Dim _cavtMem As sysCAVTerminalMember = Members(k)
                ' Membership is tested against the collection now returned by Zones, so a member
                ' whose zone was left out of the new value is dropped. For example, Zones {A, B}
                ' with Members for {A, C} removes the C member.
                If Not Zones.Contains(_cavtMem.Zone) Then
                    Members.Remove(_cavtMem)
                End If
            Next
            ' Each zone is claimed by this system, and a zone with no member referring to it
            ' (compared by reference) gets a new terminal. Continuing the example, B gets a new
            ' member while A keeps its existing one unchanged.
            For k = Zones.Count - 1 To 0 Step -1
                Dim _zone As Zone = Zones(k)
                _zone.System = Me
                Dim b = False
                For i = 0 To Members.Count - 1
                    If Members(i).Zone Is _zone Then
                        b = True
                        Exit For
                    End If
                Next
                If Not b Then
                    Dim mem = New sysCAVTerminalMember(Me)
                    mem.Zone = _zone
                    ' A new terminal created this way gets a fan rate of 8 air changes per hour
                    ' rather than a copy of another terminal.
                    mem.TerminalFan.FlowRateACH = 8
                    Members.Add(mem)
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Does nothing if the zone is already present. Otherwise it adds the zone, claims it for this
    ''' system and, unless a member already points at it, creates a terminal. That terminal is
    ''' either copied from the first member or given the 8 ACH default when there are no members
    ''' yet.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)

        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            Dim b = False
            For i = 0 To Members.Count - 1
                If Members(i).Zone Is _zone Then
                    b = True
                    Exit For
                End If
            Next
            If Not b Then
                Dim mem = New sysCAVTerminalMember(Me)
                mem.Zone = _zone
                If Members.Count > 0 Then 'when adding a zone, assume that the new zone is to be a copy of the first terminal
                    Dim previous As sysCAVTerminalMember = Members.First
                    mem.Description = previous.Description
                    ' The components are cloned with Nothing for the lookup dictionaries, so the
                    ' copies belong to this system but no design-condition or group mapping is
                    ' applied to them.
                    mem.Radiator = previous.Radiator.Clone(Me, Nothing, Nothing, Nothing)
                    mem.Damper = previous.Damper.Clone(Me, Nothing, Nothing, Nothing)
                    mem.TerminalFan = previous.TerminalFan.Clone(Me, Nothing, Nothing, Nothing)
                    mem.Zone.System = Me
                    ' The heating group and electrical group are then pointed at the first
                    ' member's existing group objects, so the new terminal shares those groups
                    ' instead of getting copies.
                    If previous.Radiator.HeatingGroup IsNot Nothing Then
                        mem.Radiator.HeatingGroup = previous.Radiator.HeatingGroup
                    End If
                    If previous.TerminalFan.ElecGroup IsNot Nothing Then
                        mem.TerminalFan.ElecGroup = previous.TerminalFan.ElecGroup
                    End If
                    ' Re-registers the member's components after its radiator, damper and fan have
                    ' been replaced.
                    mem.InitComponents()
                Else
                    mem.TerminalFan.FlowRateACH = 8
                End If
                Members.Add(mem)
            End If
        End If

    End Sub
#End Region

#Region "Export To TPD"

    ''' <summary>
    ''' Before anything is exported, the extract fan flow and the optimiser's maximum fresh air are
    ''' both forced to equal the supply fan flow.
    ''' </summary>
    Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        Optimiser.MaxFreshAir = FreshAirFan.FlowRate

        'First find the overall space limits
        Dim upper As Double = 150
        ' The limits start at 150 and -50, and the loop keeps the lowest upper limit and the
        ' highest lower limit across all zones. For zones with limits 20–26 and 21–24 this gives
        ' lower 21 and upper 24, so Htemp's setpoint becomes 21 + HeatingCoil.DeltaT and Ctemp's
        ' becomes 24 − CoolingCoil.DeltaT. With no zones the starting values are used.
        Dim lower As Double = -50
        For Each z In Zones
            If z.UpperLimit < upper Then upper = z.UpperLimit
            If z.LowerLimit > lower Then lower = z.LowerLimit
        Next

        'Create a system
        Dim _system As TPD.System = plant.AddSystem
        ' The system's GUID is taken from the newly created TPD system, so it changes on every
        ' export.
        GUID = _system.GUID
        ' This stays Nothing in the UKBRStudio-with-mixing-box case. The day-type loop repeats the
        ' same condition, so it is only used when it has been created.
        Dim controlarc2 As TPD.Controller = Nothing 'by default don't use controlarc2 controller
        With _system
            .Name = TypeStr & " - " & Name
            ' out1 is the outdoor air inlet and out2 the exhaust outlet; out3 splits the extracted
            ' air between the exchanger and the optimiser.
            Dim out1 As TPD.Junction = .AddJunction
            Dim out2 As TPD.Junction = .AddJunction
            Dim exch As TPD.Exchanger = Exchanger.Export(_system, True)
            Dim fan1 As TPD.Fan = FreshAirFan.Export(_system, True)
            Dim fan2 As TPD.Fan = ExtractFan.Export(_system, True)
            Dim dmpr As TPD.Damper = .AddDamper
            Dim r1 As TPD.SystemZone = .AddSystemZone
            Dim optim1 As TPD.Optimiser = Optimiser.Export(_system, True)
            Dim out3 As TPD.Junction = .AddJunction
            Dim heat2 As TPD.HeatingCoil = HeatingCoil.Export(_system, True)
            Dim cool2 As TPD.CoolingCoil = CoolingCoil.Export(_system, True)

            out1.SetPosition(100, 110)
            out2.SetPosition(100, 190)
            exch.SetPosition(160, 100)
            optim1.SetPosition(240, 100)
            heat2.SetPosition(350, 100)
            cool2.SetPosition(310, 100)
            fan1.SetPosition(390, 100)
            fan2.SetPosition(380, 240)
            out3.SetPosition(240, 200)
            dmpr.SetPosition(530, 90)
            r1.SetPosition(650, 80)
            fan2.SetDirection(tpdDirection.tpdDirectionLeft)
            out2.SetDirection(tpdDirection.tpdDirectionLeft)
            out3.SetDirection(tpdDirection.tpdDirectionRight)

            Dim tpdduct0 As TPD.Duct
            ' The pre-heat coil is exported and placed between the inlet and the exchanger only
            ' when enabled; otherwise the inlet is ducted straight to the exchanger.
            If PreHeatCoil.Enabled Then
                Dim Heat0 As TPD.HeatingCoil = PreHeatCoil.Export(_system, True)
                Heat0.SetPosition(130, 100)
                .AddDuct(out1, 1, Heat0, 1)
                .AddDuct(Heat0, 1, exch, 1)
            Else
                .AddDuct(out1, 1, exch, 1)
            End If
            ' The supply path runs exchanger → optimiser → cooling coil → heating coil → supply
            ' fan → damper → zone. tpdduct0 (after the heating coil) and tpdduct1 (after the
            ' supply fan) are kept because controllers below sense them.
            .AddDuct(exch, 1, optim1, 1)
            .AddDuct(optim1, 1, cool2, 1)
            .AddDuct(cool2, 1, heat2, 1)
            tpdduct0 = .AddDuct(heat2, 1, fan1, 1)
            Dim tpdduct1 As TPD.Duct = .AddDuct(fan1, 1, dmpr, 1)
            .AddDuct(dmpr, 1, r1, 1)
            ' The return path runs from the zone through the extract fan to out3. From there it
            ' feeds exchanger port 2 and optimiser port 2, and exchanger port 2 then leads to the
            ' exhaust junction out2.
            Dim tpdduct2 As TPD.Duct = .AddDuct(r1, 1, fan2, 1)
            tpdduct2.AddNode(730, 110)
            tpdduct2.AddNode(730, 260)
            Dim tpdduct3 As TPD.Duct = .AddDuct(fan2, 1, out3, 1)
            tpdduct3.AddNode(250, 250)
            .AddDuct(out3, 1, exch, 2)
            .AddDuct(out3, 1, optim1, 2)
            .AddDuct(exch, 2, out2, 1)

            ' Nine controllers are always created: a min/temperature/combiner/group set for
            ' heating, the same set for cooling, and a pass-through controller for the exchanger.
            Dim Hmin As TPD.Controller = .AddController
            Hmin.Name = rm.GetString("LBL_HeatMin")
            Dim Htemp As TPD.Controller = .AddController
            Htemp.Name = rm.GetString("LBL_HeatTemp")
            Dim Hcomb As TPD.Controller = .AddController
            Hcomb.Name = rm.GetString("LBL_HeatGroupCombiner")
            Dim Hgroup As TPD.Controller = .AddController
            Hgroup.Name = rm.GetString("LBL_HeatGroup")
            Dim Cmin As TPD.Controller = .AddController
            Cmin.Name = rm.GetString("LBL_CoolMin")
            Dim Ctemp As TPD.Controller = .AddController
            Ctemp.Name = rm.GetString("LBL_CoolTemp")
            Dim Ccomb As TPD.Controller = .AddController
            Ccomb.Name = rm.GetString("LBL_CoolGroupCombiner")
            Dim Cgroup As TPD.Controller = .AddController
            Cgroup.Name = rm.GetString("LBL_CoolGroup")
            Dim passexch As TPD.Controller = .AddController
            passexch.Name = rm.GetString("LBL_PassThroughEx")
            Hmin.SetPosition(350, 150)
            Htemp.SetPosition(460, 150)
            Hcomb.SetPosition(370, 180)
            Hgroup.SetPosition(630, 180)
            Cmin.SetPosition(310, 150)
            Ctemp.SetPosition(420, 150)
            Ccomb.SetPosition(330, 180)
            Cgroup.SetPosition(600, 200)
            passexch.SetPosition(320, 40)


            'control  arc to heating coil
            Dim arc = Hmin.AddControlArc(heat2)
            arc.AddNode(360, 160)
            'chain arc to heat temp
            arc = Hmin.AddChainArc(Htemp)
            arc.AddNode(360, 160)
            'chain arc to combiner
            arc = Hmin.AddChainArc(Hcomb)
            arc.AddNode(360, 190)
            arc.AddNode(360, 170)
            ' chain arc to hgroup
            arc = Hcomb.AddChainArc(Hgroup)
            arc.AddNode(380, 190)
            'control arc to cooling coil
            arc = Cmin.AddControlArc(cool2)
            arc.AddNode(320, 160)
            'chain arc to cool temp
            arc = Cmin.AddChainArc(Ctemp)
            arc.AddNode(320, 160)
            'chain arc to cool comb
            arc = Cmin.AddChainArc(Ccomb)
            arc.AddNode(320, 190)
            arc.AddNode(320, 170)
            'chain arc to cool group
            arc = Ccomb.AddChainArc(Cgroup)
            arc.AddNode(490, 210)
            arc.AddNode(490, 190)
            arc.AddNode(340, 190)

            'control arc to exchanger
            arc = passexch.AddControlArc(exch)
            arc.AddNode(180, 50)
            ' The group controllers sense the zone component r1, while the temperature controllers
            ' sense the supply duct after the fan.
            Dim SAHgroup As TPD.SensorArc = Hgroup.AddSensorArcToComponent(r1, 1)
            SAHgroup.AddNode(665, 190)
            'temp sensor arc for coils
            Dim SAHtemp As TPD.SensorArc = Htemp.AddSensorArc(tpdduct1)
            SAHtemp.AddNode(490, 160)
            Dim SACgroup As TPD.SensorArc = Cgroup.AddSensorArcToComponent(r1, 1)
            SACgroup.AddNode(665, 210)
            Dim SACtemp As TPD.SensorArc = Ctemp.AddSensorArc(tpdduct1)
            SACtemp.AddNode(490, 160)
            ' The exchanger's pass-through controller senses the duct just after the heating coil,
            ' the same duct controlarc2 uses.
            Dim SApass As TPD.SensorArc = passexch.AddSensorArc(tpdduct0)
            SApass.AddNode(380, 50)
            'controllers
            Hmin.ControlType = tpdControlType.tpdControlTypeMinimise
            Hcomb.ControlType = tpdControlType.tpdControlTypeMinimise
            Htemp.Band = 1
            Htemp.ControlType = tpdControlType.tpdControlTypeLinear
            ' Heating and cooling temperature controllers differ in gradient sign (−1 against +1)
            ' and in setpoint, which come from the zone limit band found above.
            Htemp.Gradient = -1
            Htemp.Max = 1
            Htemp.Min = 0
            Htemp.SensorArc1 = SAHtemp
            Htemp.SensorType = tpdSensorType.tpdSensorTypeTemperature
            Htemp.Setpoint = lower + HeatingCoil.DeltaT

            Hgroup.Band = 1
            Hgroup.ControlType = tpdControlType.tpdControlTypeLinear
            Hgroup.Gradient = -1
            Hgroup.Max = 1
            Hgroup.Min = 0
            Hgroup.SensorArc1 = SAHgroup
            Hgroup.SensorType = tpdSensorType.tpdSensorTypeMiscellaneous
            ' The two group controllers use different sensor presets: a user-defined boolean for
            ' heating and the zone flag for cooling.
            Hgroup.SensorPresetType = tpdSensorPresetType.tpdSensorPresetTypeUserDefinedBool
            Hgroup.Setpoint = 0
            Cmin.ControlType = tpdControlType.tpdControlTypeMinimise
            Ccomb.ControlType = tpdControlType.tpdControlTypeMaximise
            Ctemp.Band = 1
            Ctemp.ControlType = tpdControlType.tpdControlTypeLinear
            Ctemp.Gradient = 1
            Ctemp.Max = 1
            Ctemp.Min = 0
            Ctemp.SensorArc1 = SACtemp
            Ctemp.SensorType = tpdSensorType.tpdSensorTypeTemperature
            Ctemp.Setpoint = upper - CoolingCoil.DeltaT
            Cgroup.Band = 1
            Cgroup.ControlType = tpdControlType.tpdControlTypeLinear
            Cgroup.Gradient = 1
            Cgroup.Max = 1
            Cgroup.Min = 0
            Cgroup.SensorArc1 = SACgroup
            Cgroup.SensorType = tpdSensorType.tpdSensorTypeMiscellaneous
            Cgroup.SensorPresetType = tpdSensorPresetType.tpdSensorPresetTypeZoneFlag
            Cgroup.Setpoint = 0
            passexch.ControlType = tpdControlType.tpdControlTypePassThrough
            passexch.Setpoint = 0
            passexch.SensorArc1 = SApass

            ' The optimiser controller is added unless the client is UKBRStudio and the optimiser
            ' behaves as a plain mixing box.
            If Not (LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
                controlarc2 = .AddController
                controlarc2.SetPosition(320, 70)
                Dim SA2 As TPD.SensorArc = controlarc2.AddSensorArc(tpdduct0)
                SA2.AddNode(380, 80)
                arc = controlarc2.AddControlArc(optim1)
                arc.AddNode(270, 80)
                ' For Optimiser behaviour it passes the sensed value through; otherwise it is
                ' linear with Min and Max both 1, so its output is fixed at 1.
                If Optimiser.Behaviour = MixingBoxType.Optimiser Then
                    controlarc2.ControlType = tpdControlType.tpdControlTypePassThrough
                    controlarc2.Name = rm.GetString("LBL_PassThroughOp")
                Else
                    controlarc2.ControlType = tpdControlType.tpdControlTypeLinear
                    controlarc2.Min = 1
                    controlarc2.Max = 1
                End If
                controlarc2.Setpoint = 0
                controlarc2.SensorArc1 = SA2
            End If

            ' Day types are counted from 1, and every controller that exists receives every day
            ' type in the calendar.
            For scheduleIndex = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount
                Dim schedule As TPD.PlantDayType = doc.EnergyCentre.GetCalendar.GetDayType(scheduleIndex)
                Hmin.AddDayType(schedule)
                Htemp.AddDayType(schedule)
                Hcomb.AddDayType(schedule)
                Hgroup.AddDayType(schedule)
                Cmin.AddDayType(schedule)
                Ctemp.AddDayType(schedule)
                Ccomb.AddDayType(schedule)
                Cgroup.AddDayType(schedule)
                passexch.AddDayType(schedule)
                If Not (LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
                    controlarc2.AddDayType(schedule)
                End If
            Next

            ' Create Group
            Dim compArray(1) As TPD.SystemComponent
            compArray(0) = dmpr
            compArray(1) = r1
            Dim conArray(1) As TPD.Controller
            conArray(0) = Hgroup
            conArray(1) = Cgroup
            Dim grp As TPD.ComponentGroup = .AddGroup(compArray, conArray)
            grp.SetMultiplicity(Members.Count)

            For Each member1 As sysCAVTerminalMember In Members
                member1.Damper.Name = String.Format(rm.GetString("FMT_NameDamper"), member1.Zone.Name)
                ' The member at index i exports into group components 2+2i+1 and 2+2i+2. For
                ' example, i = 0 uses 3 and 4 and i = 1 uses 5 and 6, so the member order must
                ' match the group's slot order.
                Dim dmpr2 As TPD.Damper = member1.Damper.Export(grp.GetComponent(2 + Members.IndexOf(member1) * 2 + 1), False)
                Dim r As TPD.SystemZone = member1.Zone.Export(grp.GetComponent(2 + Members.IndexOf(member1) * 2 + 2), False)
                ' A fan coil unit built from the member's terminal fan and radiator is exported
                ' into the member's zone. The cooling coil's design condition is then attached to
                ' that unit's heating duty.
                Dim FCU As TPD.FanCoilUnit = New compFanCoilUnit(member1, member1.TerminalFan, member1.Radiator, Nothing, tpdxEnums.ZoneCompPositionType.Terminal).Export(r, True)
                If CoolingCoil.DesignCondition IsNot Nothing Then
                    FCU.HeatingDuty.AddDesignCondition(CoolingCoil.DesignCondition.TPDObject)
                End If
                ' The member's damper capacity is set to the zone's floor area, taken from its
                ' zone load.
                dmpr2.Capacity = member1.Zone.GetZoneLoad(.GetPlantRoom.GetEnergyCentre).FloorArea
                .Multiplicity = member1.Multiplicity

                ' Outside UKBRStudio and with a sized supply fan, each zone's flow is sized from
                ' the heating and cooling coil DeltaT values.
                If Not LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso FreshAirFan.FanType = tpdxEnums.FanType.Sized Then

                    r.FlowRate.SizeValue1 = HeatingCoil.DeltaT
                    r.FlowRate.SizeValue2 = CoolingCoil.DeltaT
                End If

            Next

            ' The perimeter flag is OR-ed into the exchanger flags only for UKBRStudio with NI
            ' regulations, leaving any existing flags in place.
            If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Model.RegsCountry = RegsType.NI Then
                exch.Flags = exch.Flags Or tpdExchangerFlags.tpdExchangerFlagPerimeter
            End If


            ' The design-flow and minimum-fresh-air types are changed only outside UKBRStudio, and
            ' only for the parts whose flow type is Sized.
            If Not LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                If Optimiser.FlowType = FanType.Sized Then
                    optim1.MinFreshAirType = CType(3, tpdFlowRateType)
                End If
                If FreshAirFan.FanType = FanType.Sized Then
                    fan1.DesignFlowType = CType(2, tpdFlowRateType)
                    fan2.DesignFlowType = CType(2, tpdFlowRateType)
                    optim1.DesignFlowType = CType(2, tpdFlowRateType)
                End If
            End If

        End With

    End Sub
#End Region

#Region "Apply schedule to correct components"

    ''' <summary>
    ''' Attaches the occupancy schedule to the exported optimiser and sets it to control the
    ''' scheduled damper. Because Not binds tighter than And, the removal runs when the client is
    ''' not UKBRStudio and the behaviour is MixingBox, unlike the Not(...) tests in Export.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        Optimiser.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOptimiserScheduleModeControlsScheduledDamper
        If Not LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then
            Optimiser.TPDObject.RemoveSchedule()
        End If
    End Sub

#End Region

#Region "Clone"
    ''' <summary>
    ''' Builds a new system and clones every central component with the new system as owner, then
    ''' registers them. Zones are mapped through the supplied dictionary by GUID, which throws if a
    ''' zone's GUID is absent.
    ''' </summary>
    Public Overrides Function Clone(zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim newsystem = New sysCAVTerminal
        newsystem.Description = Description
        newsystem.Multiplicity = Multiplicity
        newsystem.Name = Name
        newsystem.GUID = GUID
        newsystem.ExcludeFromExport = ExcludeFromExport
        newsystem.ExtractFan = ExtractFan.Clone(newsystem, Nothing, dcs, grps)
        newsystem.FreshAirFan = FreshAirFan.Clone(newsystem, Nothing, dcs, grps)
        newsystem.Exchanger = Exchanger.Clone(newsystem, Nothing, dcs, grps)
        newsystem.Optimiser = Optimiser.Clone(newsystem, Nothing, dcs, grps)
        newsystem.HeatingCoil = HeatingCoil.Clone(newsystem, Nothing, dcs, grps)
        newsystem.CoolingCoil = CoolingCoil.Clone(newsystem, Nothing, dcs, grps)
        newsystem.PreHeatCoil = PreHeatCoil.Clone(newsystem, Nothing, dcs, grps)
        newsystem.InitComponents()
        Dim newzones = New System.Collections.ObjectModel.Collection(Of Zone)
        For Each z As Zone In Me.Zones
            newzones.Add(zones(z.GUID))
        Next
        ' Assigning Zones makes the setter create a default member for each mapped zone; the loop
        ' below then overwrites each one from its source member.
        newsystem.Zones = newzones
        For Each mem As sysCAVTerminalMember In newsystem.Members
            ' The source member is looked up on this original system using the new member's zone
            ' GUID. Its radiator, damper and fan are cloned with the design-condition and group
            ' maps, so references are redirected to their copies.
            Dim oldmem As sysCAVTerminalMember = FindMemberByGUID(mem.Zone.GUID)
            mem.Description = oldmem.Description
            mem.Radiator = oldmem.Radiator.Clone(newsystem, Nothing, dcs, grps)
            mem.Damper = oldmem.Damper.Clone(newsystem, Nothing, dcs, grps)
            mem.TerminalFan = oldmem.TerminalFan.Clone(newsystem, Nothing, dcs, grps)
            mem.Zone.System = newsystem
            ' Re-registers the member's replaced components, and the zone is claimed by the new
            ' system.
            mem.InitComponents()
        Next
        If RegsObject IsNot Nothing Then
            ' The regulations object is copied only when present; otherwise the new system keeps
            ' whatever its constructor left.
            newsystem.RegsObject = RegsObject.Clone()
        End If
        Return newsystem
    End Function

#End Region

#Region "TransferStore"

    ''' <summary>
    ''' Stores the fan, exchanger and terminal-fan settings, using the first member as
    ''' representative of all terminals. With no members, Members(0) throws and the catch falls back
    ''' to the base implementation.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        Try
            Dim cavtmem As sysCAVTerminalMember = Members(0)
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
            ' Only the flow figure matching the terminal fan's type is stored: ACH, flow per area,
            ' or absolute flow. For a Sized fan no flow figure is stored, only the type.
            If cavtmem.TerminalFan.FanType = FanType.AirChangesPerHour Then
                PropertyTransferStore.TerminalFanFlowRateACH = cavtmem.TerminalFan.FlowRateACH
            ElseIf cavtmem.TerminalFan.FanType = FanType.LitrePerSecPerMetreSq Then
                PropertyTransferStore.TerminalFanFlowPerArea = cavtmem.TerminalFan.FlowRatePerMetreSq
            ElseIf Not cavtmem.TerminalFan.FanType = FanType.Sized Then
                PropertyTransferStore.TerminalFanFlowRate = cavtmem.TerminalFan.FlowRate
            End If
            PropertyTransferStore.TerminalFanSFP = cavtmem.TerminalFan.SFP
            PropertyTransferStore.TerminalFanHeatGain = cavtmem.TerminalFan.HeatGainFactor
            PropertyTransferStore.TerminalFanFlowSizeType = cavtmem.TerminalFan.FanType
            If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                PropertyTransferStore.AmendForUKBR()
            End If
        Catch
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the stored settings back, applying the terminal values to every member. A stored flow
    ''' of zero is treated as "not set" and leaves that member value unchanged.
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
                    For Each cav As sysCAVTerminalMember In Members
                        cav.TerminalFan.SFP = .TerminalFanSFP
                        If .TerminalFanFlowRateACH <> 0 Then
                            cav.TerminalFan.FlowRateACH = .TerminalFanFlowRateACH
                        End If
                        If .TerminalFanFlowRate <> 0 Then
                            cav.TerminalFan.FlowRate = .TerminalFanFlowRate
                        End If
                        If .TerminalFanFlowPerArea <> 0 Then
                            cav.TerminalFan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                        End If
                        cav.TerminalFan.HeatGainFactor = .TerminalFanHeatGain
                        ' The fan type is set after the flow values, so the type always comes from
                        ' the store even when no flow figure was applied.
                        cav.TerminalFan.FanType = .TerminalFanFlowSizeType
                    Next
                End If

            End With
        Catch ex As Exception
            ' Any exception falls back to the base implementation, but changes already written
            ' before the failure stay in place.
            MyBase.ApplyPropertyTransferStore()
        End Try

    End Sub
#End Region


#Region "Serialisation"


    ''' <summary>
    ''' Reads or writes the central components under fixed element names after the base data.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)

        ' The field is tested directly, without going through the property, so a missing pre-heat
        ' coil is created and registered before the base data and the component elements are
        ' processed.
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat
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


        ' After a read, the fields hold newly deserialised objects, so Components is rebuilt to
        ' point at them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

#End Region


End Class
