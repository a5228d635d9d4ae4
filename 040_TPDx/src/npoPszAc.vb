' Models a single-zone packaged system in which each zone gets its own member, with fans, heating
' and cooling coils, an exchanger, a preheat coil and an optimiser. All instances of the class in
' a project share one heat-pump cooling circuit, with its refrigerant group, and one heating fuel
' group. The project constructor either reuses those from another instance or creates them and
' registers them in the plant room. Setting Zones or calling AddZone keeps one member per zone and
' stamps each member with the shared groups and fixed sizing values through SetupMember. Export
' writes one TPD system per member, and ClearSystem removes the shared groups only when no other
' instance of the same type remains.
Imports EDSL.Controls
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Resources

Partial Public Class npoPSZAC
    Inherits HVACSystem

    ''' <summary>
    ''' Shared heat-pump circuit. SetupMember and ClearSystem read its RefrigerantGroup, so it must
    ''' be set before either runs. The project constructor, Clone and SetCoolCirc set it; the
    ''' parameterless constructor leaves it Nothing.
    ''' </summary>
    Private coolCircField As hcHeatPump = Nothing
    ''' <summary>
    ''' Fuel group shared by the heating and preheat coils of every member of every instance.
    ''' </summary>
    Private heatCircField As FuelGroup = Nothing

    'Local reference to global resource manager
    Dim rm As ResourceManager = My.Resources.ResourceManager

    'Deserialisation constructor
    Public Sub New()

    End Sub

    'Construction from before.   
    Public Sub New(proj As Model)

        Dim newGroup As Boolean = True
        Dim coolingRefrigerantGroup As RefGroup = Nothing
        Dim heatingFuelGroup As FuelGroup = Nothing

        ' Looks for another system of exactly this class. The first one found supplies the circuit
        ' and fuel group, so all instances hold the same objects and nothing new is added to the
        ' plant room.
        For Each sys As HVACSystem In proj.Systems
            If sys Is Me = False And sys.GetType Is GetType(npoPSZAC) Then
                newGroup = False

                Dim s As npoPSZAC = CType(sys, npoPSZAC)
                coolCircField = CType(s.CoolCircuit, hcHeatPump)
                coolingRefrigerantGroup = coolCircField.RefrigerantGroup
                heatCircField = s.HeatCircuit
                heatingFuelGroup = heatCircField
                Exit For
            End If
        Next

        ' Only the first instance in a project creates the shared circuit and fuel group and adds
        ' them to the plant room lists.
        If newGroup = True Then

            'Create the refrigerant Group and heating fuel group for this system.
            coolingRefrigerantGroup = New RefGroup
            coolCircField = New hcHeatPump(coolingRefrigerantGroup)
            coolCircField.Locked = True
            coolCircField.RefrigerantGroup.CoolingOnly = True
            proj.Plantroom.Circuits.Add(coolCircField)

            ' These are the same 1.15 and 1.25 values that SetupMember puts on each member's
            ' cooling and heating coils, so plant and coil sizing use one pair.
            coolCircField.HeatPump.CoolingSizeFraction = 1.15
            coolCircField.HeatPump.HeatingSizeFraction = 1.25

            heatingFuelGroup = New FuelGroup
            heatCircField = heatingFuelGroup
            proj.Plantroom.FuelGroups.Add(heatingFuelGroup)
        End If

    End Sub

    ''' <summary>
    ''' The property is typed as BaseCircuit while the backing field is an hcHeatPump; the project
    ''' constructor casts it back when it reuses another instance's circuit.
    ''' </summary>
    Public ReadOnly Property CoolCircuit() As BaseCircuit
        Get
            Return coolCircField
        End Get
    End Property

    Public ReadOnly Property HeatCircuit() As FuelGroup
        Get
            Return heatCircField
        End Get
    End Property

    Public Overrides ReadOnly Property IsAshrae() As Boolean
        Get
            Return True
        End Get
    End Property

    <Browsable(False)>
    <OurCategory("LBL_System")>
    Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysBaseline3
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return rm.GetString("LBL_ASHRAESys3FullName")
        End Get
    End Property

    Public Overrides Property Zones As Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As Collections.ObjectModel.Collection(Of Zone))
            ' The base setter runs first because the loops below read the new collection through
            ' Zones.
            MyBase.Zones = value

            Dim mem As npoPSZACMember
            Dim z As Zone
            Dim i As Integer

            'loop through existing members and remove any whose zone is no longer present in the collection
            For i = Members.Count - 1 To 0 Step -1
                mem = CType(Members(i), npoPSZACMember)
                If Zones.Contains(mem.Zone) = False Then Members.Remove(mem)
            Next

            'loop through Zones.   If zone has no member, a new one will be created.
            Dim memberExistsForThisZone As Boolean
            ' Sets each zone's System back-reference and adds a bare member wherever no member
            ' refers to that zone object. Unlike AddZone, these members get no components copied
            ' from a prototype.
            For i = Zones.Count - 1 To 0 Step -1
                z = Zones(i)
                z.System = Me
                memberExistsForThisZone = False

                For j As Integer = 0 To Members.Count - 1
                    If Members(j).Zone Is z Then
                        memberExistsForThisZone = True
                        Exit For        'zone has a member
                    End If
                Next

                If memberExistsForThisZone = False Then
                    'Create a member for this zone
                    Dim offMem As npoPSZACMember = New npoPSZACMember(Me, False)
                    offMem.Zone = z
                    Members.Add(offMem)
                End If
            Next

            'Setup members with a fuel group, refrigerant group and mean statistical factor  
            For Each mem In Members
                SetupMember(mem)
            Next

        End Set
    End Property
    ''' <summary>
    ''' Returns early if the zone is already present, so no duplicate member is created. Otherwise
    ''' the new member is filled from the first existing member.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Zones.Contains(_zone) Then Return
        Zones.Add(_zone)
        _zone.System = Me

        'Now add a member
        Dim memberExistsForThisZone = False
        For i As Integer = 0 To Members.Count - 1
            If Members(i).Zone Is _zone Then
                memberExistsForThisZone = True
                Exit For        'zone has a member
            End If
        Next

        If memberExistsForThisZone = False Then
            'Create a member for this zone
            Dim newMember As npoPSZACMember = New npoPSZACMember(Me, False)
            newMember.Zone = _zone

            'We want to fill in the components from a prototype
            If Members.Count > 0 Then
                Dim prototypeMember As npoPSZACMember = CType(Members.First, npoPSZACMember)

                newMember.Description = prototypeMember.Description

                ' Clones are made with Nothing for the condition and group maps, so no group
                ' remapping happens there. The prototype's groups are re-attached by reference
                ' just below, and only when the prototype has one.
                newMember.ExtractFan = CType(prototypeMember.ExtractFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                newMember.FreshAirFan = CType(prototypeMember.FreshAirFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                newMember.HeatingCoil = CType(prototypeMember.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing), compHeatCoil)
                newMember.CoolingCoil = CType(prototypeMember.CoolingCoil.Clone(Me, Nothing, Nothing, Nothing), compCoolCoil)
                newMember.Exchanger = CType(prototypeMember.Exchanger.Clone(Me, Nothing, Nothing, Nothing), compExchanger)
                newMember.PreHeatCoil = CType(prototypeMember.PreHeatCoil.Clone(Me, Nothing, Nothing, Nothing), compPreHeat)

                If prototypeMember.ExtractFan.ElecGroup Is Nothing = False Then newMember.ExtractFan.ElecGroup = prototypeMember.ExtractFan.ElecGroup
                If prototypeMember.FreshAirFan.ElecGroup Is Nothing = False Then newMember.FreshAirFan.ElecGroup = prototypeMember.FreshAirFan.ElecGroup
                If prototypeMember.HeatingCoil.HeatingGroup Is Nothing = False Then newMember.HeatingCoil.HeatingGroup = prototypeMember.HeatingCoil.HeatingGroup
                If prototypeMember.CoolingCoil.CoolGroup Is Nothing = False Then newMember.CoolingCoil.CoolGroup = prototypeMember.CoolingCoil.CoolGroup
                If prototypeMember.PreHeatCoil.HeatingGroup Is Nothing = False Then newMember.PreHeatCoil.HeatingGroup = prototypeMember.PreHeatCoil.HeatingGroup
                ' Runs after all six components have been replaced, so the member initialises
                ' against the new copies.
                newMember.InitComponents()

                newMember.HeatingCoil.ParentObject = Me
                newMember.CoolingCoil.ParentObject = Me
                newMember.Zone.System = Me
            End If

            Members.Add(newMember)

            'Setup with a fuel group, refrigerant group and mean statistical factor
            SetupMember(newMember)

        End If
    End Sub

    ''' <summary>
    ''' Applies the fixed values every member of this system uses. The coil groups come from the
    ''' shared fields, so those fields must be set before it runs.
    ''' </summary>
    Private Sub SetupMember(ByVal _mem As npoPSZACMember)

        _mem.CoolingCoil.RefrigerantGroup = coolCircField.RefrigerantGroup
        _mem.HeatingCoil.FuelGroup = Me.heatCircField
        _mem.PreHeatCoil.FuelGroup = Me.heatCircField
        _mem.CoolingCoil.SizeFraction = 1.15
        _mem.HeatingCoil.SizeFraction = 1.25

        ' Export uses these delta-T values for the coil off-coil limits and, when the fresh air
        ' fan is Sized, as the zone flow sizing values.
        _mem.CoolingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20)
        _mem.HeatingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20)

        _mem.Exchanger.SensibleEfficiency = 0.5
        _mem.Exchanger.LatentEfficiency = 0.5
        _mem.Exchanger.EnthLatentExchange = True
        ' Export uses this value as the outside-air damper controller setpoint. Because it is set
        ' here, the -1000 branch in Export is reached only if it is changed after setup.
        _mem.Optimiser.HighLimitShutoff = tpdxMisc.Temperature_CfromF(70)

    End Sub

    ''' <summary>
    ''' Counts other systems by their Type value in the global project, rather than by class as the
    ''' constructor does. Only when none remain are the shared fuel group, refrigerant group and
    ''' circuit removed from the plant room.
    ''' </summary>
    Public Overrides Sub ClearSystem(ByVal newType As tpdxEnums.SystemType)

        'The heating and cooling groups are shared between all instances of this system.  Check to see whether this is the last one to be deleted
        Dim lastInstance As Boolean = True
        For Each sys As HVACSystem In tpdxGlobals.TheProject.Systems
            If sys Is Me = False And sys.Type = tpdxEnums.SystemType.sysBaseline3 Then
                lastInstance = False
                Exit For
            End If
        Next

        If lastInstance Then
            'Tidy up the shared refrigerant and heating fuel groups.
            tpdxGlobals.TheProject.Plantroom.FuelGroups.Remove(heatCircField)
            tpdxGlobals.TheProject.Plantroom.RefrigerantGroups.Remove(Me.coolCircField.RefrigerantGroup)
            tpdxGlobals.TheProject.Plantroom.Circuits.Remove(coolCircField)
        End If
    End Sub


    Public Overrides Sub Export(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        For Each mem As npoPSZACMember In Members
            ' Writes to the model itself before exporting: extract fan flow and optimiser maximum
            ' fresh air are forced to the fresh air fan flow, and these changes remain after
            ' Export.
            mem.ExtractFan.FlowRate = mem.FreshAirFan.FlowRate
            mem.Optimiser.MaxFreshAir = mem.FreshAirFan.FlowRate


            Dim sys As TPD.System = plant.AddSystem
            ' GUID is read from the TPD system here, so fuel source assignment relies on Export
            ' having run first.
            mem.GUID = sys.GUID         'record the TPD GUID of the exported tpd.system for use when assigning fuel sources later
            sys.Multiplicity = mem.Multiplicity

            ' Tags the exported system in the energy centre's additional data store under a key
            ' built from its GUID.
            CType(sys.GetPlantRoom.GetEnergyCentre.DataStore, TPD.IAdditionalDataStore).SetInt("AshraeSystemType" & sys.GUID, 3)

            sys.Name = TypeStr & " - " & mem.Zone.Name

            ' jn6 is the outside-air inlet, jn5 is where exhaust leaves the exchanger, and jEnd is
            ' the return junction that feeds exchanger port 2 and optimiser port 2.
            Dim jn6 As TPD.Junction = sys.AddJunction
            Dim jn5 As TPD.Junction = sys.AddJunction
            Dim jEnd As TPD.Junction
            Dim op As TPD.Optimiser = CType(mem.Optimiser.Export(sys, True), TPD.Optimiser)
            jEnd = sys.AddJunction
            Dim htc As TPD.HeatingCoil = CType(mem.HeatingCoil.Export(sys, True), TPD.HeatingCoil)
            Dim dx As TPD.DXCoil = CType(mem.CoolingCoil.ExportDXCoolingCoil(sys, True), TPD.DXCoil)
            Dim ex As TPD.Exchanger = CType(mem.Exchanger.Export(sys, True), TPD.Exchanger)
            Dim ff As TPD.Fan = CType(mem.FreshAirFan.Export(sys, True), TPD.Fan)
            Dim ef As TPD.Fan = CType(mem.ExtractFan.Export(sys, True), TPD.Fan)
            Dim zc As TPD.SystemZone = mem.Zone.Export(sys, True)

            ' With a zone lower limit of 21 and a heating delta-T of 11, the heating coil's
            ' maximum off-coil is 21 + 11 = 32. Cooling works the other way: with an upper limit
            ' of 24 and a delta-T of 11, the minimum off-coil is 24 - 11 = 13.
            With CType(htc.MaximumOffcoil, TPD.IProfileData)
                .Value = mem.Zone.LowerLimit + mem.HeatingCoil.DeltaT
            End With
            With CType(dx.MinimumOffcoil, TPD.IProfileData)
                .Value = mem.Zone.UpperLimit - mem.CoolingCoil.DeltaT
            End With

            ' Assigned only when the preheat coil is enabled.
            Dim ph As TPD.HeatingCoil
            Dim ch As TPD.Controller = sys.AddController
            Dim cd As TPD.Controller = sys.AddController
            Dim ct As TPD.Controller = sys.AddController

            ' These positions and the AddNode calls below only place items in the system drawing;
            ' they do not change any connection.
            jn6.SetPosition(100, 110)
            jn5.SetPosition(100, 190)
            op.SetPosition(260, 100)
            jEnd.SetPosition(260, 200)
            htc.SetPosition(380, 100)
            dx.SetPosition(330, 100)
            ex.SetPosition(160, 100)
            ff.SetPosition(450, 100)
            ef.SetPosition(400, 240)
            zc.SetPosition(630, 80)

            ch.SetPosition(590, 170)
            cd.SetPosition(590, 210)
            ct.SetPosition(390, 40)

            ef.SetDirection(TPD.tpdDirection.LeftToRight)
            jn5.SetDirection(TPD.tpdDirection.LeftToRight)
            jEnd.SetDirection(TPD.tpdDirection.RightToLeft)

            Dim coAir As TPD.Duct

            ' The preheat coil, when present, sits between the inlet and the exchanger. Either way
            ' coAir is the duct leaving jn6, so the outside-air damper sensor reads inlet air
            ' before any preheat.
            If mem.PreHeatCoil.Enabled Then
                ph = CType(mem.PreHeatCoil.Export(sys, True), TPD.HeatingCoil)
                ph.SetPosition(130, 100)
                coAir = sys.AddDuct(jn6, 1, ph, 1)
                sys.AddDuct(ph, 1, ex, 1)
            Else
                coAir = sys.AddDuct(jn6, 1, ex, 1)
            End If

            ' The supply path runs exchanger, optimiser, DX coil, heating coil, fresh air fan,
            ' zone, then extract fan to the return junction.
            sys.AddDuct(ex, 1, op, 1)
            sys.AddDuct(op, 1, dx, 1)
            sys.AddDuct(dx, 1, htc, 1)
            ' d2 is the duct after the heating coil. Both the off-coil temperature controller and
            ' the exhaust damper controller sense it.
            Dim d2 As TPD.Duct = sys.AddDuct(htc, 1, ff, 1)
            sys.AddDuct(ff, 1, zc, 1)
            Dim exAir As TPD.Duct = sys.AddDuct(zc, 1, ef, 1)


            ' d6 is also sensed by the exhaust and supply split controller.
            Dim d6 As TPD.Duct = sys.AddDuct(ef, 1, jEnd, 1)        'return from fan to  jn4
            d6.AddNode(270, 250)

            sys.AddDuct(jEnd, 1, ex, 2)
            sys.AddDuct(jEnd, 1, op, 2)

            sys.AddDuct(ex, 2, jn5, 1)
            exAir.AddNode(730, 110)             'Extract air from zone
            exAir.AddNode(730, 260)             'Extract air from zone

            Dim ccd As TPD.ControlArc = ct.AddControlArc(ex)        'Offcoil temp. controller arc to exchanger
            Dim ccc As TPD.ControlArc = cd.AddControlArc(dx)        'Cooling controller arc to dx
            Dim cch As TPD.ControlArc = ch.AddControlArc(htc)        'Heating controller arc to heating coil

            Dim sText As TPD.SensorArc = ct.AddSensorArc(d2)        'Temp. controller from htc offcoil sensor)
            Dim sch As TPD.SensorArc = ch.AddSensorArcToComponent(zc, 1)     'Heating Coil controller from zone
            Dim scc As TPD.SensorArc = cd.AddSensorArcToComponent(zc, 1)     'DX Coil controller from zone

            ccd.AddNode(180, 50)            'Offcoil temp. controller arc to exchanger
            sText.AddNode(425, 50)          'Temp. controller from htc offcoil sensor
            cch.AddNode(390, 180)            'Heating controller arc to heating coil
            sch.AddNode(645, 180)           'Heating Coil controller from zone
            ccc.AddNode(340, 220)            'Cooling controller arc to dx
            scc.AddNode(645, 220)           'DX Coil controller from zone


            'Cooling Coil Controller
            With cd
                ' Cooling and heating controllers are both proportional over a 0.5 band with
                ' output limited to 0 to 1, both sensing the zone. They differ in gradient sign
                ' and sensor preset, so cooling responds in the opposite direction to heating.
                .Band = 0.5
                .ControlType = TPD.tpdControlType.tpdControlTypeProportional
                .Gradient = 1
                .Max = 1
                .Min = 0
                .SensorArc1 = scc
                .SensorType = TPD.tpdSensorType.tpdSensorZone
                .SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetTypeCooling
            End With

            'Heating Coil Controller
            With ch
                .Band = 0.5
                .ControlType = TPD.tpdControlType.tpdControlTypeProportional
                .Gradient = -1
                .Max = 1
                .Min = 0
                .SensorArc1 = sch
                .SensorType = TPD.tpdSensorType.tpdSensorZone
                .SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetTypeHeating
            End With

            'offcoil temp. controller setup
            With ct
                ' Maximum-type controller with setpoint 0 that drives the exchanger from the
                ' off-coil sensor on d2.
                .ControlType = TPD.tpdControlType.tpdControlTypeMax
                .Setpoint = 0.0
                .SensorArc1 = sText
            End With


            ' cEx drives the optimiser and, as a chain controller, combines the three controllers
            ' attached by chain arcs below.
            Dim cEx As TPD.Controller = sys.AddController
            Dim cOpDamper As TPD.Controller = sys.AddController
            Dim cExDamper As TPD.Controller = sys.AddController
            Dim cOpExSplit As TPD.Controller = sys.AddController
            cEx.SetPosition(270, 60)
            cOpDamper.SetPosition(200, 60)
            cExDamper.SetPosition(350, 60)
            cOpExSplit.SetPosition(300, 160)

            cEx.AddControlArc(op)

            Dim caArc1 As TPD.ControlArc = cEx.AddChainArc(cOpDamper)
            Dim caArc2 As TPD.ControlArc = cEx.AddChainArc(cExDamper)
            Dim caArc3 As TPD.ControlArc = cEx.AddChainArc(cOpExSplit)

            caArc1.AddNode(270, 70)
            caArc2.AddNode(270, 70)
            caArc3.AddNode(320, 80)

            Dim scEx As TPD.SensorArc = cExDamper.AddSensorArc(d2)
            Dim scOp As TPD.SensorArc = cOpDamper.AddSensorArc(coAir)

            scEx.AddNode(425, 70)
            scOp.AddNode(140, 70)

            cEx.ControlType = TPD.tpdControlType.tpdControlTypeChain
            caArc1.ControlPort = 0          'arc1 controls port 0 to 0.5
            caArc3.ControlPort = 1          'arc3 controls port 0.5 to 1
            caArc2.ControlPort = 2          'arc2 controls port 1 for reverse
            'both sensors in maximum mode reverses the split when both need cooling.

            With cOpDamper
                .ControlType = TPD.tpdControlType.tpdControlTypeProportional

                .SensorType = TPD.tpdSensorType.tpdSensorContinuity
                .Setpoint = mem.Optimiser.HighLimitShutoff        'Could be -1000

                .Band = 0.01
                .Gradient = 1
                .SensorArc1 = scOp
                ' A plain mixing box gets a minimum output of 1 when inactive. Other behaviours
                ' keep the shutoff setpoint, unless the shutoff is -1000, in which case setpoint
                ' and maximum are set to 0.
                If mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then       'hard shutoff
                    .Min = 1                                        'Minimum output when inactive
                ElseIf mem.Optimiser.HighLimitShutoff = -1000 Then       'Soft.  If no control temperature defined - inactive
                    .Setpoint = 0                                   'Controller sensor reading always less than setpoint
                    .Max = 0
                End If
            End With

            'Exhaust / Supply split controller
            With cOpExSplit
                .ControlType = TPD.tpdControlType.tpdControlTypeMax
                .Setpoint = 0.0
                .SensorType = TPD.tpdSensorType.tpdSensorContinuity
                .SensorArc1 = (.AddSensorArc(d6))
            End With

            With cExDamper
                .ControlType = TPD.tpdControlType.tpdControlTypeMax
                .Setpoint = 0.0
                .SensorType = TPD.tpdSensorType.tpdSensorContinuity
                .SensorArc1 = scEx
            End With

            ' Day types are indexed from 1 to the count, and each of the seven controllers created
            ' above is added to every day type.
            Dim sd As Integer = CType(doc.EnergyCentre.GetCalendar, TPD.IPlantCalendar).GetDayTypeCount

            'Add controllers to day type.
            For i As Integer = 1 To sd
                Dim d As TPD.PlantDayType = CType(doc.EnergyCentre.GetCalendar, TPD.IPlantCalendar).GetDayType(i)

                ch.AddDayType(d)
                cd.AddDayType(d)
                ct.AddDayType(d)
                cEx.AddDayType(d)
                cOpDamper.AddDayType(d)
                cExDamper.AddDayType(d)
                cOpExSplit.AddDayType(d)
            Next

            ' Sizing settings are skipped entirely for one launch client type; for all others they
            ' depend on the member's flow types.
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then

                If mem.Optimiser.FlowType = tpdxEnums.FanType.Sized Then
                    op.MinFreshAirType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                End If
                If mem.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                    ' With a Sized fresh air fan, the zone flow is sized from the heating and
                    ' cooling delta-T values, and both fans and the optimiser take zone-relative
                    ' design flows.
                    zc.FlowRate.SizeValue1 = mem.HeatingCoil.DeltaT
                    zc.FlowRate.SizeValue2 = mem.CoolingCoil.DeltaT
                    ff.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeZoneRelative
                    ef.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeZoneRelative
                    op.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeZoneRelative
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Copies scalar settings and shares, rather than copies, the circuit and fuel group, so the
    ''' clone stays on the same shared groups. Zones are mapped by GUID through the zones
    ''' dictionary, and the Dictionary indexer throws if a GUID is absent.
    ''' </summary>
    Public Overrides Function Clone(ByVal zones As Dictionary(Of String, Zone), ByVal grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim newSystem As npoPSZAC = New npoPSZAC
        newSystem.Description = Me.Description
        newSystem.Multiplicity = Me.Multiplicity
        newSystem.Name = Me.Name
        newSystem.GUID = Me.GUID
        newSystem.ExcludeFromExport = Me.ExcludeFromExport
        newSystem.coolCircField = Me.coolCircField
        newSystem.heatCircField = Me.heatCircField

        Dim cloneZones As Collection(Of Zone) = New Collection(Of Zone)
        For Each z As Zone In Me.Zones
            cloneZones.Add(zones(z.GUID))
        Next
        ' Assigning Zones runs the setter, which builds one member per mapped zone and stamps it
        ' through SetupMember. The components are then replaced by clones of the matching source
        ' member, so the cloned values replace those stamped ones.
        newSystem.Zones = cloneZones

        For Each connectedMember As npoPSZACMember In newSystem.Members
            Dim modelMember As npoPSZACMember = CType(Me.FindMemberByGUID(connectedMember.Zone.GUID), npoPSZACMember)
            connectedMember.Description = modelMember.Description
            ' Here the clones receive the condition and group maps, unlike AddZone, which passes
            ' Nothing.
            connectedMember.ExtractFan = CType(modelMember.ExtractFan.Clone(newSystem, Nothing, dcs, grps), compFan)
            connectedMember.FreshAirFan = CType(modelMember.FreshAirFan.Clone(newSystem, Nothing, dcs, grps), compFan)
            connectedMember.HeatingCoil = CType(modelMember.HeatingCoil.Clone(newSystem, Nothing, dcs, grps), compHeatCoil)
            connectedMember.CoolingCoil = CType(modelMember.CoolingCoil.Clone(newSystem, Nothing, dcs, grps), compCoolCoil)
            connectedMember.Exchanger = CType(modelMember.Exchanger.Clone(newSystem, Nothing, dcs, grps), compExchanger)
            connectedMember.PreHeatCoil = CType(modelMember.PreHeatCoil.Clone(newSystem, Nothing, dcs, grps), compPreHeat)
            connectedMember.InitComponents()

            connectedMember.HeatingCoil.ParentObject = newSystem
            connectedMember.CoolingCoil.ParentObject = newSystem
            connectedMember.Zone.System = newSystem
        Next

        ' The regulations object is cloned only when the source has one; otherwise the new system
        ' keeps its default.
        If Me.RegsObject IsNot Nothing Then
            newSystem.RegsObject = RegsObject.Clone
        End If

        Return newSystem
    End Function

    ''' <summary>
    ''' Only a fresh empty store is created; no properties are put into it.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        Me.PropertyTransferStore = New PropertyTransferStore
    End Sub


    ''' <summary>
    ''' Only clears the store; nothing is applied from it.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Me.PropertyTransferStore = Nothing
    End Sub

    ''' <summary>
    ''' Callback that Serialise uses to restore the shared circuit from its stored index.
    ''' </summary>
    Public Sub SetCoolCirc(ByVal y As hcHeatPump)
        coolCircField = y
    End Sub

    Public Sub SetHeatCirc(ByVal y As FuelGroup)
        Me.heatCircField = y
    End Sub

    ''' <summary>
    ''' Stores the shared circuit and fuel group as indices into the global project's plant room
    ''' lists. When reading, the callbacks set the fields from those lists, so the lists must
    ''' already hold the matching entries, and InitComponents runs afterwards.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        node.SerialiseIndex("coolCirc", tpdxGlobals.TheProject.Plantroom.Circuits, coolCircField, AddressOf SetCoolCirc)
        node.SerialiseIndex("heatCirc", tpdxGlobals.TheProject.Plantroom.FuelGroups, heatCircField, AddressOf SetHeatCirc)

        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub
End Class
