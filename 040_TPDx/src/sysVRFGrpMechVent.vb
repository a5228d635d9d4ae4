' Models a VRF system with grouped mechanical ventilation: one shared air-handling path (optional
' pre-heat coil, heat exchanger, fresh-air fan and extract fan) feeds a group of per-zone members,
' each with its own damper, fan, heating coil and cooling coil. The constructor and InitComponents
' assemble the shared parts, and the Zones setter and AddZone keep one member per zone. Export
' writes the plant layout, ducts, controllers and a repeated component group with one copy per
' member. Clone, Serialise and the property-transfer methods carry the shared parts and member
' parts across copies, files and transfer stores.
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.VisualBasic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Collections.Generic

Public Class sysVRFGrpMechVent
    Inherits HVACSystem

    ''' <summary>
    ''' Supplies the localised display names for the shared components and the system type string.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Creates the exchanger and both fans before InitComponents runs, because InitComponents adds
    ''' them to Components and would otherwise add Nothing entries.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Exchanger = New compExchanger(True)
        FreshAirFan = New compFan(Me, False, True, False)
        ExtractFan = New compFan(Me, False, True, False)

        Exchanger.Name = rm.GetString("LBL_Exchanger")

        ' Default specific fan powers differ between supply and extract (1.2 against 0.9); both
        ' fans start as Sized so their flows come from sizing rather than fixed values.
        FreshAirFan.SFP = 1.2
        FreshAirFan.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFan.SFP = 0.9
        ExtractFan.Name = rm.GetString("LBL_ExtractFan")
        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFan.FanType = tpdxEnums.FanType.Sized

        InitComponents()
    End Sub

    <OurCategory("LBL_System"), Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysVRFGrpMechVent
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_VRFWithGroupedMechanicalVentilation") 'Brings the effective name
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds Components from scratch, so calling it again after a part is replaced does not
    ''' duplicate entries. Reading PreHeatCoil here creates the coil on demand if none exists yet.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()

        Components.Add(PreHeatCoil)
        Components.Add(Exchanger)
        Components.Add(FreshAirFan)
        Components.Add(ExtractFan)

        MyBase.InitComponents()

    End Sub

    Private ExtractFanField As compFan = Nothing
    Public Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set(ByVal Value As compFan)
            ExtractFanField = Value
        End Set
    End Property

    Private FreshAirFanField As compFan = Nothing
    Public Property FreshAirFan() As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(ByVal Value As compFan)
            FreshAirFanField = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter creates the pre-heat coil the first time it is read, so callers never see
    ''' Nothing. Serialise works on the field directly and does its own creation check.
    ''' </summary>
    Private PreHeatCoilField As compPreHeat = Nothing
    Public Property PreHeatCoil() As compPreHeat
        Get
            If PreHeatCoilField Is Nothing Then PreHeatCoilField = New compPreHeat
            Return PreHeatCoilField
        End Get
        Set(ByVal Value As compPreHeat)
            PreHeatCoilField = Value
        End Set
    End Property

    Private ExchangerField As compExchanger = Nothing
    Public Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal Value As compExchanger)
            ExchangerField = Value
        End Set
    End Property

    <OurCategory("LBL_System"), Browsable(False)>
    Public Overrides Property Zones() As Collection(Of Zone)
        'inherits a collection of zones
        Get
            Return ZonesField
        End Get
        Set(value As Collection(Of Zone))
            ' After the base setter runs, members are brought in line with the new zone list:
            ' first stale members are dropped, then missing ones are added.
            MyBase.Zones = value
            Dim i As Integer
            Dim member As sysVRFGrpMechVentMember
            Dim z As Zone

            ' Walks backwards so that removing a member does not shift the indexes still to be
            ' visited.
            For i = Members.Count - 1 To 0 Step -1
                member = Members(i)
                If Not Zones.Contains(member.Zone) Then
                    Members.Remove(member)
                End If
            Next

            'add zones if not there
            For i = Zones.Count - 1 To 0 Step -1
                z = Zones(i)
                ' Each zone is pointed back at this system whether or not it already had a member.
                z.System = Me
                Dim found As Boolean = False
                For j As Integer = 0 To Members.Count - 1
                    ' Matches by reference (Is), so a member counts only if it holds this exact
                    ' Zone object.
                    If Members(j).Zone Is z Then found = True : Exit For
                Next

                If Not found Then
                    ' Members created here keep their own default parts. Unlike AddZone, nothing
                    ' is copied from an existing member.
                    Dim m As New sysVRFGrpMechVentMember(Me)
                    m.Zone = z
                    Members.Add(m)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Adding a zone that is already present does nothing. Otherwise the zone is appended, linked
    ''' to this system, and given a member if it lacks one.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Zones.Contains(_zone) Then Exit Sub

        Zones.Add(_zone)
        _zone.System = Me
        Dim found As Boolean = False
        For i As Integer = 0 To Members.Count - 1
            If Members(i).Zone Is _zone Then found = True : Exit For
        Next

        If Not found Then
            Dim m As New sysVRFGrpMechVentMember(Me)
            m.Zone = _zone

            'do a first copy if you can
            If Members.Count > 0 Then
                ' A new member copies the first member's description, coils, damper and fan. When
                ' there are no members yet, it keeps its own defaults.
                Dim first As sysVRFGrpMechVentMember = Members.First
                m.Description = first.Description
                ' Clones are made with Nothing maps, so design conditions and groups are not
                ' remapped here. The heating and cooling groups are reassigned below to the same
                ' group objects the first member uses.
                m.HeatingCoil = first.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing)
                m.CoolingCoil = first.CoolingCoil.Clone(Me, Nothing, Nothing, Nothing)
                m.Damper = first.Damper.Clone(Me, Nothing, Nothing, Nothing)
                m.Fan = first.Fan.Clone(Me, Nothing, Nothing, Nothing)
                ' The electrical group is shared by reference with the first member rather than
                ' cloned.
                If first.Fan.ElecGroup IsNot Nothing Then m.Fan.ElecGroup = first.Fan.ElecGroup
                m.Zone.System = Me 'must be done after cloning fumes

                'asign heating and cooling group
                If first.HeatingCoil.HeatingGroup IsNot Nothing Then
                    m.HeatingCoil.HeatingGroup = first.HeatingCoil.HeatingGroup
                End If
                If first.CoolingCoil.CoolGroup IsNot Nothing Then
                    m.CoolingCoil.CoolGroup = first.CoolingCoil.CoolGroup
                End If
                ' Runs after the parts are replaced so the member's component list holds the new
                ' clones and not the defaults from its constructor.
                m.InitComponents()
                m.HeatingCoil.ParentObject = Me
                m.CoolingCoil.ParentObject = Me
                m.Zone.System = Me

            End If

            Members.Add(m)
        End If

    End Sub


    ''' <summary>
    ''' Builds the system in the TPD document. The supply path runs from junction 1 through the
    ''' optional pre-heat coil into exchanger port 1, then the fresh-air fan, the matrix damper and
    ''' the grouped zone. The extract path runs from the extract fan back through exchanger port 2
    ''' to junction 2.
    ''' </summary>
    Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        ' Forces the extract flow to equal the fresh-air flow before exporting, so the two fan
        ' flows exported below match.
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        Dim sys As TPD.System = plant.AddSystem()
        GUID = sys.GUID


        sys.Name = TypeStr + " - " + Name

        Dim jnc1 As TPD.Junction = sys.AddJunction()
        Dim jnc2 As TPD.Junction = sys.AddJunction()

        Dim exch As TPD.Exchanger = Exchanger.Export(sys, True)
        Dim fanSA As TPD.Fan = FreshAirFan.Export(sys, True)
        Dim fanEA As TPD.Fan = ExtractFan.Export(sys, True)
        Dim matrixDamper As TPD.Damper = sys.AddDamper()
        Dim grpDampers As TPD.SystemZone = sys.AddSystemZone()

        ' Positions only place the components in the schematic. The extract fan and junction 2 are
        ' turned right-to-left because that branch flows back toward the exchanger.
        jnc1.SetPosition(100, 110)
        jnc2.SetPosition(100, 190)
        exch.SetPosition(160, 100)
        fanSA.SetPosition(340, 100)
        fanEA.SetPosition(340, 190)
        matrixDamper.SetPosition(480, 90)
        grpDampers.SetPosition(540, 80)

        fanEA.SetDirection(TPD.tpdDirection.tpdRightLeft)
        jnc2.SetDirection(TPD.tpdDirection.tpdRightLeft)

        Dim fanPH As TPD.HeatingCoil
        Dim coil1 As TPD.DXCoilUnit = Nothing
        Dim ductSA As TPD.Duct = Nothing
        Dim ductEA As TPD.Duct = Nothing

        ' ductSA always ends up as the duct entering exchanger port 1, whether it starts at the
        ' pre-heat coil or directly at junction 1, because ctrlBase senses that duct.
        If PreHeatCoil.Enabled Then
            fanPH = PreHeatCoil.Export(sys, True)
            fanPH.SetPosition(130, 100)
            sys.AddDuct(jnc1, 1, fanPH, 1)
            ductSA = sys.AddDuct(fanPH, 1, exch, 1)
        Else
            ductSA = sys.AddDuct(jnc1, 1, exch, 1)
        End If

        sys.AddDuct(exch, 1, fanSA, 1)
        sys.AddDuct(fanSA, 1, matrixDamper, 1)
        sys.AddDuct(matrixDamper, 1, grpDampers, 1)
        ' This duct loops from the grouped zone back round to the extract fan; the two nodes added
        ' below route it down the right-hand side.
        Dim ductGrpDampers As TPD.Duct = sys.AddDuct(grpDampers, 1, fanEA, 1)

        ductEA = sys.AddDuct(fanEA, 1, exch, 2)
        sys.AddDuct(exch, 2, jnc2, 1)
        ductGrpDampers.AddNode(580, 110)
        ductGrpDampers.AddNode(580, 210)

        exch.LatentEfficiency.Value = Exchanger.LatentEfficiency
        exch.SensibleEfficiency.Value = Exchanger.SensibleEfficiency
        exch.Setpoint.Value = Exchanger.Setpoint

        fanSA.DesignFlowRate.Value = FreshAirFan.FlowRate
        fanSA.HeatGainFactor = FreshAirFan.HeatGainFactor
        fanSA.OverallEfficiency.Value = FreshAirFan.Efficiency
        fanSA.Pressure = FreshAirFan.Pressure

        fanEA.DesignFlowRate.Value = FreshAirFan.FlowRate
        fanEA.HeatGainFactor = ExtractFan.HeatGainFactor
        fanEA.OverallEfficiency.Value = ExtractFan.Efficiency
        fanEA.Pressure = ExtractFan.Pressure

        Dim ctrlBase As TPD.Controller = Nothing
        Dim ctrlfreshAirDamper As TPD.Controller = Nothing
        Dim ctrlFaultDamper As TPD.Controller = Nothing
        Dim ctrlPreHeat As TPD.Controller = Nothing

        Dim senArcMat1 As TPD.SensorArc = Nothing
        Dim senArcMat2 As TPD.SensorArc = Nothing
        Dim senArcOaz As TPD.SensorArc = Nothing


        ' Controller chain: ctrlFaultDamper drives the exchanger and chains ctrlBase and
        ' ctrlPreHeat, and ctrlPreHeat in turn chains ctrlfreshAirDamper.
        ctrlBase = sys.AddController()
        ctrlfreshAirDamper = sys.AddController()
        ctrlFaultDamper = sys.AddController()
        ctrlPreHeat = sys.AddController()

        ctrlFaultDamper.AddControlArc(exch)
        ctrlFaultDamper.AddChainArc(ctrlBase)
        ctrlPreHeat.AddChainArc(ctrlfreshAirDamper)
        ctrlFaultDamper.AddChainArc(ctrlPreHeat)

        ' ctrlBase uses a differential sensor across the two ducts entering the exchanger (supply
        ' side port 1, extract side port 2).
        senArcMat1 = ctrlBase.AddSensorArc(ductSA)
        senArcMat2 = ctrlBase.AddSensorArc(ductEA)
        senArcOaz = ctrlfreshAirDamper.AddSensorArcToComponent(grpDampers, 1)

        ctrlFaultDamper.ControlType = TPD.tpdControlType.tpdControlIfBypass 'Fault control
        ctrlPreHeat.ControlType = TPD.tpdControlType.tpdControlIfFault 'PreHeat control
        ctrlBase.ControlType = TPD.tpdControlType.tpdControlMatchingMin ' Preset Control
        ctrlBase.Setpoint = 1
        ctrlBase.Band = 1
        ctrlBase.Gradient = 1
        ctrlBase.Max = 1
        ctrlBase.Min = 0
        ctrlBase.SensorArc1 = senArcMat1
        ctrlBase.SensorArc2 = senArcMat2
        ctrlBase.SensorType = TPD.tpdSensorType.tpdSensorDiff

        ' Gradient -1 gives the fresh-air damper controller an inverse response to the
        ' grouped-zone air temperature it senses.
        ctrlfreshAirDamper.Band = 1
        ctrlfreshAirDamper.ControlType = TPD.tpdControlType.tpdControlNone
        ctrlfreshAirDamper.Gradient = -1
        ctrlfreshAirDamper.Max = 1
        ctrlfreshAirDamper.Min = 0
        ctrlfreshAirDamper.SensorArc1 = senArcOaz
        ctrlfreshAirDamper.SensorType = TPD.tpdSensorType.tpdSensorAirTemp
        ctrlfreshAirDamper.SensorPresetType = TPD.tpdSensorPresetType.tpdUseDefaultSensorValue
        ctrlfreshAirDamper.Setpoint = -1

        ctrlBase.SetPosition(150, 280)
        ctrlfreshAirDamper.SetPosition(500, 160)
        ctrlFaultDamper.SetPosition(265, 250)
        ctrlPreHeat.SetPosition(380, 280)

        'add all day types
        Dim dt As TPD.PlantDayType
        ' The calendar's day types are 1-based, so the loop runs from 1 to the count, and every
        ' controller gets every day type.
        Dim numDayTypes As Integer = doc.EnergyCentre.GetCalendar().GetDayTypeCount()
        For dtidx As Integer = 1 To numDayTypes
            dt = doc.EnergyCentre.GetCalendar().GetDayType(dtidx)
            ctrlBase.AddDayType(dt)
            ctrlfreshAirDamper.AddDayType(dt)
            ctrlFaultDamper.AddDayType(dt)
            ctrlPreHeat.AddDayType(dt)

        Next

        ' VB array bounds are upper indexes, so this holds two components (matrix damper, then
        ' grouped zone) and the next holds one controller.
        Dim newGrp3Comps(1) As TPD.SystemComponent
        newGrp3Comps(0) = matrixDamper
        newGrp3Comps(1) = grpDampers
        Dim GrpDampGrpControls(0) As TPD.Controller
        GrpDampGrpControls(0) = ctrlfreshAirDamper

        Dim GrpDampGrp As TPD.ComponentGroup = sys.AddGroup(newGrp3Comps, GrpDampGrpControls)

        ' Repeats the damper-and-zone pair once per member. With no members the group has
        ' multiplicity zero.
        GrpDampGrp.SetMultiplicity(Members.Count)

        If FreshAirFan.ElecGroup IsNot Nothing Then
            fanSA.SetElectricalGroup1(FreshAirFan.ElecGroup.TPDObject)
        End If
        If ExtractFan.ElecGroup IsNot Nothing Then
            fanEA.SetElectricalGroup1(ExtractFan.ElecGroup.TPDObject)
        End If

        'do the dampers, zones and the heating coils
        For Each member As sysVRFGrpMechVentMember In Members

            ' Component indexes follow 2 + 2*i + 1 for the damper and 2 + 2*i + 2 for the zone,
            ' with i the member's position. For example, member 0 uses components 3 and 4 and
            ' member 1 uses 5 and 6, matching the damper-then-zone order the group was built with.
            Dim vrfDamper As TPD.Damper = member.Damper.Export(GrpDampGrp.GetComponent(2 + (Members.IndexOf(member) * 2) + 1), False)


            Dim szn As TPD.SystemZone = member.Zone.Export(GrpDampGrp.GetComponent(2 + (Members.IndexOf(member) * 2) + 2), False)
            ' A fan coil unit is built on the fly from the member's fan and coils and exported as
            ' a terminal in the member's zone.
            coil1 = New compFanCoilUnit(member, member.Fan, member.HeatingCoil, member.CoolingCoil, tpdxEnums.ZoneCompPositionType.Terminal, True).Export(szn, True)

            'size the FCU to the demand condition
            If member.Fan.FanType = tpdxEnums.FanType.Sized Then
                ' Each coil's design condition is added only if it exists, so a member with
                ' neither ends up with a sized flow type but no design conditions.
                If member.HeatingCoil.DesignCondition IsNot Nothing Then coil1.DesignFlowRate.AddDesignCondition(member.HeatingCoil.DesignCondition.TPDObject)
                If member.CoolingCoil.DesignCondition IsNot Nothing Then coil1.DesignFlowRate.AddDesignCondition(member.CoolingCoil.DesignCondition.TPDObject)
                coil1.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRate_Sized
                coil1.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateArea
            End If

            vrfDamper.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateArea

            ' Set on every pass, so after the loop the system keeps the multiplicity of the last
            ' member.
            sys.Multiplicity = member.Multiplicity
            'approach 1
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then

                ' Outside UKBR Studio, the sized zone flow uses the member fan's sizing delta-T
                ' for both size values, and the unit's zone position is cleared.
                If member.Fan.FanType = tpdxEnums.FanType.Sized Then

                    szn.FlowRate.SizeValue1 = member.Fan.SizingDeltaT
                    szn.FlowRate.SizeValue2 = member.Fan.SizingDeltaT
                End If
                coil1.ZonePosition = TPD.tpdZoneComponentPosition.tpdZoneComponentNone
            End If


        Next

        'check if calling regs Studio and switching on ErP
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Model.RegsCountry = tpdxEnums.RegsType.NI Then
            ' Sets bit 0 of the exchanger flags and keeps the other bits as they are, only for
            ' UKBR Studio with the NI regulations.
            exch.Flags = exch.Flags Or 1
        End If

        'dont AddP to default studio model

        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            ' Outside UKBR Studio, sized supply and extract fans are sized on the heating flow.
            If FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                fanSA.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateHeating
                fanEA.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateHeating
            End If
        End If

    End Sub

    ''' <summary>
    ''' Produces a deep copy that keeps the same GUID. The zones map must contain every zone GUID of
    ''' this system, or the lookup throws.
    ''' </summary>
    Public Overrides Function Clone(ByVal zones As Dictionary(Of String, Zone), ByVal grps As Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem

        Dim nsys As New sysVRFGrpMechVent()

        nsys.Description = Description
        nsys.Multiplicity = Multiplicity
        nsys.Name = Name
        nsys.GUID = GUID
        nsys.ExcludeFromExport = ExcludeFromExport
        ' Shared parts are cloned with the design-condition and group maps, so their references
        ' point into the copied model. InitComponents then lists the clones.
        nsys.ExtractFan = ExtractFan.Clone(nsys, Nothing, dcs, grps)
        nsys.FreshAirFan = FreshAirFan.Clone(nsys, Nothing, dcs, grps)
        nsys.Exchanger = Exchanger.Clone(nsys, Nothing, dcs, grps)

        nsys.PreHeatCoil = PreHeatCoil.Clone(nsys, Nothing, dcs, grps)
        nsys.InitComponents()

        Dim nzones As New Collection(Of Zone)
        For Each z As Zone In Me.Zones
            nzones.Add(zones(z.GUID))
        Next
        ' Assigning through the Zones setter creates one fresh member per zone. Each is then
        ' filled from the original member for the same zone GUID.
        nsys.Zones = nzones

        For Each member As sysVRFGrpMechVentMember In nsys.Members
            Dim omember As sysVRFGrpMechVentMember = FindMemberByGUID(member.Zone.GUID)
            member.Description = omember.Description
            member.HeatingCoil = omember.HeatingCoil.Clone(nsys, Nothing, dcs, grps)
            member.CoolingCoil = omember.CoolingCoil.Clone(nsys, Nothing, dcs, grps)
            member.Fan = omember.Fan.Clone(nsys, Nothing, dcs, grps)
            member.Damper = omember.Damper.Clone(nsys, Nothing, dcs, grps)
            member.Zone.System = nsys 'must be done after cloning fumes
            ' Rebuilds the member's components after all four parts are replaced, matching the
            ' order used in AddZone.
            member.InitComponents()

        Next

        If RegsObject IsNot Nothing Then
            nsys.RegsObject = RegsObject.Clone()
        End If

        Return nsys

    End Function

    ''' <summary>
    ''' Works on the fans' TPDObject, so both fans must already have one.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        Me.FreshAirFan.TPDObject.SetSchedule(sched)
        Me.ExtractFan.TPDObject.SetSchedule(sched)
    End Sub


    ''' <summary>
    ''' Copies the shared fan and exchanger values and the first member's terminal fan values into
    ''' the store. If there are no members, reading item 0 throws and the catch falls back to the
    ''' base behaviour.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        Try


            Dim member As sysVRFGrpMechVentMember = Me.Members.Item(0)

            Me.PropertyTransferStore.SupplyFanSet = True
            Me.PropertyTransferStore.SupplyFanSFP = FreshAirFan.SFP
            Me.PropertyTransferStore.SupplyFanHeatGain = FreshAirFan.HeatGainFactor
            Me.PropertyTransferStore.ExtractFanSet = True
            Me.PropertyTransferStore.ExtractFanSFP = ExtractFan.SFP
            Me.PropertyTransferStore.ExtractFanHeatGain = ExtractFan.HeatGainFactor

            Me.PropertyTransferStore.ExchangerSet = True
            Me.PropertyTransferStore.ExchangerSensEff = Exchanger.SensibleEfficiency
            Me.PropertyTransferStore.ExchangerLateEff = Exchanger.LatentEfficiency

            Me.PropertyTransferStore.TerminalFanSet = True
            ' Only one flow field is filled, chosen by fan type. For a Sized fan none is set and
            ' only the size type is recorded.
            If member.Fan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                Me.PropertyTransferStore.TerminalFanFlowRateACH = member.Fan.FlowRateACH
            ElseIf member.Fan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                Me.PropertyTransferStore.TerminalFanFlowPerArea = member.Fan.FlowRatePerMetreSq
            ElseIf member.Fan.FanType <> tpdxEnums.FanType.Sized Then
                'only sized is designType enabled, the rest belong to Prop, Studio is to populate
                Me.PropertyTransferStore.TerminalFanFlowRate = member.Fan.FlowRate
            End If
            Me.PropertyTransferStore.TerminalFanSFP = member.Fan.SFP
            Me.PropertyTransferStore.TerminalFanHeatGain = member.Fan.HeatGainFactor
            Me.PropertyTransferStore.TerminalFanFlowSizeType = member.Fan.FanType

            If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                Me.PropertyTransferStore.AmendForUKBR()
            End If

        Catch
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Writes stored values back. Each section applies only when its Set flag is on, and any
    ''' exception falls back to the base method.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try


            'apply the special properties to appropriate components
            With Me.PropertyTransferStore

                If .SupplyFanSet Then
                    Me.FreshAirFan.SFP = .SupplyFanSFP
                    Me.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                End If
                If .ExtractFanSet Then
                    Me.ExtractFan.SFP = .ExtractFanSFP
                    Me.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                End If

                If .ExchangerSet Then
                    Me.Exchanger.SensibleEfficiency = .ExchangerSensEff
                    Me.Exchanger.LatentEfficiency = .ExchangerLateEff
                End If

                If .TerminalFanSet Then
                    For Each member As sysVRFGrpMechVentMember In Members
                        member.Fan.SFP = .TerminalFanSFP
                        ' A stored flow value of 0 means unset, so the member keeps its current
                        ' value. The SFP, heat gain and fan type are always overwritten for every
                        ' member.
                        If .TerminalFanFlowRateACH <> 0 Then member.Fan.FlowRateACH = .TerminalFanFlowRateACH
                        If .TerminalFanFlowRate <> 0 Then member.Fan.FlowRate = .TerminalFanFlowRate
                        If .TerminalFanFlowPerArea <> 0 Then member.Fan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                        member.Fan.HeatGainFactor = .TerminalFanHeatGain
                        member.Fan.FanType = .TerminalFanFlowSizeType
                    Next
                End If

            End With
        Catch ex As Exception
            MyBase.ApplyPropertyTransferStore()
        End Try

    End Sub

    ''' <summary>
    ''' Creates the pre-heat coil before serialising so that a write never stores a missing coil.
    ''' After a read, InitComponents rebuilds Components so it holds the newly read parts instead of
    ''' the ones from the constructor.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat
            InitComponents()
        End If
        MyBase.Serialise(node)

        node.Serialise(Of compExchanger)("Exchanger", ExchangerField)
        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField)
        node.Serialise(Of compFan)("ExtractFan", ExtractFanField)
        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)

        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub

End Class
