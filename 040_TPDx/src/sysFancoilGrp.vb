''' <summary>
''' Models a fancoil system with grouped mechanical ventilation. A central fresh-air path (optional
''' pre-heat coil, heat exchanger, cooling and heating coils, supply and extract fans) feeds
''' per-zone fancoil members. Zones and Members are kept in step so that each distinct zone object
''' has one sysFancoilGrpMember, created by the Zones setter or by AddZone. Export builds the TPD
''' network, its controllers and a component group repeated once per member, then writes each
''' member's terminal settings into its copy of the group. Clone, Serialise and the property
''' transfer store methods work on the same component fields. InitComponents must be rerun whenever
''' those fields are replaced, so that the Components list matches them.
''' </summary>
Public Class sysFancoilGrp
    Inherits HVACSystem

    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    ''' <summary>
    ''' Not created in the constructor; the PreHeatCoil getter and Serialise create it on demand, so
    ''' reading through the property never yields Nothing.
    ''' </summary>
    Private PreHeatCoilField As compPreHeat = Nothing
    Private CoolCoilField As compCoolCoil = Nothing
    Private HeatCoilField As compHeatCoil = Nothing

    ''' <summary>
    ''' Supplies the localised labels used for component names, the type string and the exchanger
    ''' controller name.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    'constructor
    Public Sub New()
        MyBase.new()
        ExchangerField = New compExchanger
        ' Both central fans are built with the same constructor flags and differ only in the SFP
        ' and name set below.
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)
        CoolCoilField = New compCoolCoil(Me)
        HeatCoilField = New compHeatCoil(Me)

        With ExchangerField
            .Name = rm.GetString("LBL_Exchanger")
        End With
        With FreshAirFanField
            ' Default SFP values; ApplyPropertyTransferStore overwrites them when the store has
            ' its supply or extract fan flag set.
            .SFP = 1.2
            .Name = rm.GetString("LBL_FreshAirFan")
        End With
        With ExtractFanField
            .SFP = 0.9
            .Name = rm.GetString("LBL_ExtractFan")
        End With
        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFan.FanType = tpdxEnums.FanType.Sized
        ' Runs last so the list picks up the configured components. Its use of the PreHeatCoil
        ' property also creates the pre-heat coil through the lazy getter.
        InitComponents()
    End Sub

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysFancoilGrp
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_FancoilWithGroupedMechVent")
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds Components in a fixed order from the current fields. Going through the PreHeatCoil
    ''' property ensures a coil object is always added even when the field was still Nothing.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(PreHeatCoil)
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(CoolCoilField)
        Components.Add(HeatCoilField)
        MyBase.InitComponents()
    End Sub

    Public Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set(ByVal Value As compFan)
            ExtractFanField = Value
        End Set
    End Property

    Public Property FreshAirFan() As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(ByVal Value As compFan)
            FreshAirFanField = Value
        End Set
    End Property

    Public Property PreHeatCoil() As compPreHeat
        Get
            ' Lazy creation; a caller that assigns Nothing gets a fresh default coil on the next
            ' read.
            If PreHeatCoilField Is Nothing Then PreHeatCoilField = New compPreHeat
            Return PreHeatCoilField
        End Get
        Set(ByVal Value As compPreHeat)
            PreHeatCoilField = Value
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

    Public Property CoolCoil() As compCoolCoil
        Get
            Return CoolCoilField
        End Get
        Set(ByVal Value As compCoolCoil)
            CoolCoilField = Value
        End Set
    End Property

    Public Property HeatCoil() As compHeatCoil
        Get
            Return HeatCoilField
        End Get
        Set(ByVal Value As compHeatCoil)
            HeatCoilField = Value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal Value As System.Collections.ObjectModel.Collection(Of Zone))
            ' After the base assignment, the loops below reconcile Members with the new zone
            ' collection. Members created here get default components; AddZone instead copies from
            ' a template member.
            MyBase.Zones = Value

            ' remove members whose zone is not in the collection
            Dim idx As Integer
            ' Walks backwards so that removing an entry does not shift the members still to be
            ' visited.
            For idx = Members.Count - 1 To 0 Step -1
                Dim mbr As sysFancoilGrpMember = Members(idx)
                If Not Zones.Contains(mbr.Zone) Then
                    Members.Remove(mbr)
                End If
            Next

            ' add a member for each zone not yet having one
            For idx = Zones.Count - 1 To 0 Step -1
                Dim z As Zone = Zones(idx)
                ' Every zone is pointed at this system, including zones that already have a
                ' member.
                z.System = Me
                Dim bFound As Boolean = False
                ' Matching uses reference identity (Is). If the same zone object appears twice in
                ' the collection, the second pass finds the member added by the first, so only one
                ' member is created.
                For zidx = 0 To Members.Count - 1
                    If Members(zidx).Zone Is z Then
                        bFound = True
                        Exit For
                    End If
                Next
                If Not bFound Then Members.Add(New sysFancoilGrpMember(Me) With {.Zone = z})
            Next
        End Set
    End Property

    Public Overrides Sub AddZone(ByVal _zone As Zone)
        ' A zone already in Zones is ignored entirely, so repeated calls neither duplicate the
        ' zone nor reset its member.
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            ' if member exists for zone then return
            Dim bFound As Boolean = False
            For idx = 0 To Members.Count - 1
                If Members(idx).Zone Is _zone Then
                    bFound = True
                    Exit For
                End If
            Next
            If Not bFound Then
                Dim mbr2 As New sysFancoilGrpMember(Me) With {.Zone = _zone}
                ' With no existing members the new member keeps its default components. Otherwise
                ' the first member serves as the template for description, damper, coils and
                ' terminal fan.
                If Members.Count > 0 Then
                    Dim mbr As sysFancoilGrpMember = Members.First() 'use first member as a template
                    'new zone gets same as first one
                    mbr2.Description = mbr.Description
                    mbr2.Damper = mbr.Damper.Clone(Me, Nothing, Nothing, Nothing) : mbr2.CoolingCoil = mbr.CoolingCoil.Clone(Me, Nothing, Nothing, Nothing)
                    mbr2.HeatingCoil = mbr.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing)
                    mbr2.TerminalFan = mbr.TerminalFan.Clone(Me, Nothing, Nothing, Nothing)
                    mbr2.Zone.System = Me
                    'group the heating and cooling coils
                    If mbr.HeatingCoil.HeatingGroup IsNot Nothing Then mbr2.HeatingCoil.HeatingGroup = mbr.HeatingCoil.HeatingGroup
                    If mbr.CoolingCoil.CoolGroup IsNot Nothing Then mbr2.CoolingCoil.CoolGroup = mbr.CoolingCoil.CoolGroup
                    ' Rebuilds the member's component list after its components were replaced.
                    ' Only after that are the cloned parts re-parented to this system.
                    mbr2.InitComponents()
                    mbr2.HeatingCoil.ParentObject = Me
                    mbr2.CoolingCoil.ParentObject = Me
                    mbr2.TerminalFan.ParentObject = Me
                End If
                Members.Add(mbr2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one TPD system in the plant room. It exports the central components, adds the
    ''' per-zone branch (damper, zone, coils, fan, two junctions), wires ducts and controllers, and
    ''' groups the branch with multiplicity equal to the member count. It then writes each member's
    ''' settings into its copy of the branch.
    ''' </summary>
    Public Overrides Sub Export(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)

        ' Extract flow is forced to match supply flow before the fans are exported.
        ExtractFan.FlowRate = FreshAirFan.FlowRate

        'go through all spaces and get the min and max setpoints
        Dim tempMax As Double = 150.0 : Dim tempMin As Double = -50.0
        ' tempMax ends as the lowest zone upper limit and tempMin as the highest lower limit. For
        ' example, upper limits 26 and 24 with lower limits 18 and 20 give 24 and 20. With no
        ' zones they stay at 150 and -50. They become the duct setpoints of the central cooling
        ' and heating coil controllers.
        For Each sp As Zone In Zones
            If sp.UpperLimit < tempMax Then tempMax = sp.UpperLimit
            If sp.LowerLimit > tempMin Then tempMin = sp.LowerLimit
        Next
        ' The system's GUID is taken from the newly created TPD system, so each export replaces
        ' it.
        Dim sys As TPD.System = plant.AddSystem : GUID = sys.GUID
        sys.Name = TypeStr & " - " & Name
        ' clngA is the fresh-air inlet end of the network and clngB the exhaust outlet end.
        Dim clngA As TPD.Junction = sys.AddJunction
        Dim clngB As TPD.Junction = sys.AddJunction

        'system components in calc order
        'FRESH AIR
        Dim exch As TPD.Exchanger = Exchanger.Export(sys, True)
        Dim SFAN As TPD.Fan = FreshAirFan.Export(sys, True)
        'EXT AIR
        Dim EFAN As TPD.Fan = ExtractFan.Export(sys, True)


        'MIXED AIR
        Dim damA As TPD.Damper = sys.AddDamper
        ' These seven components form the per-zone branch that is later placed in the group.
        ' cmp_List must list them in the order that the member index arithmetic below expects.
        Dim fcoil As TPD.SystemZone = sys.AddSystemZone
        Dim cOilA As TPD.CoolingCoil = sys.AddCoolingCoil
        Dim hOilA As TPD.HeatingCoil = sys.AddHeatingCoil
        Dim pFanA As TPD.Fan = sys.AddFan
        Dim nFilB As TPD.Junction = sys.AddJunction
        Dim clngC As TPD.Junction = sys.AddJunction

        'control this earlier so we can use its components
        'heating and cooling coils from fancoils
        Dim cOilB As TPD.CoolingCoil = CoolCoil.Export(sys, True)
        Dim hOilB As TPD.HeatingCoil = HeatCoil.Export(sys, True)

        'Pre-heat coil
        Dim hOil0 As TPD.HeatingCoil

        'Layout
        clngA.SetPosition(100, 110)
        clngB.SetPosition(100, 190)
        exch.SetPosition(160, 100)
        SFAN.SetPosition(360, 100)
        EFAN.SetPosition(340, 190)
        damA.SetPosition(520, 90)
        fcoil.SetPosition(800, 70)
        nFilB.SetPosition(570, 100)
        cOilA.SetPosition(620, 90)
        hOilA.SetPosition(660, 90)
        pFanA.SetPosition(700, 90)
        clngC.SetPosition(570, 200)
        cOilB.SetPosition(210, 100)
        hOilB.SetPosition(260, 100)

        'set flow directions
        EFAN.SetDirection(TPD.tpdDirection.tpdUpward)
        clngB.SetDirection(TPD.tpdDirection.tpdUpward)
        clngC.SetDirection(TPD.tpdDirection.tpdUpward)

        'add pre-heat coil
        If PreHeatCoil.Enabled Then
            ' Exported only when enabled. It is then inserted between the inlet and exchanger port
            ' 1; otherwise the inlet connects to the exchanger directly.
            hOil0 = PreHeatCoil.Export(sys, True)
            hOil0.SetPosition(130, 100)
            sys.AddDuct(clngA, 1, hOil0, 1)
            sys.AddDuct(hOil0, 1, exch, 1)
        Else
            sys.AddDuct(clngA, 1, exch, 1)
        End If
        Dim ductB As TPD.Duct = Nothing
        Dim ductE As TPD.Duct = Nothing
        ' Supply chain: exchanger, cooling coil, heating coil, supply fan, damper. ductE and ductB
        ' are kept because the exchanger and central coil controllers sense them.
        sys.AddDuct(exch, 1, cOilB, 1)
        sys.AddDuct(cOilB, 1, hOilB, 1)
        ductE = sys.AddDuct(hOilB, 1, SFAN, 1)
        ductB = sys.AddDuct(SFAN, 1, damA, 1)


        ' Branch chain: junction nFilB, coils, fan, zone, then junction clngC. clngC feeds both
        ' the extract fan and back into nFilB, forming a recirculation loop through the fancoil.
        sys.AddDuct(damA, 1, nFilB, 1)
        sys.AddDuct(nFilB, 1, cOilA, 1)
        sys.AddDuct(cOilA, 1, hOilA, 1)
        sys.AddDuct(hOilA, 1, pFanA, 1)
        sys.AddDuct(pFanA, 1, fcoil, 1)
        ' AddNode adds a drawing bend point; it does not change the connection.
        sys.AddDuct(fcoil, 1, clngC, 1).AddNode(860, 210)
        sys.AddDuct(clngC, 1, EFAN, 1)
        ' Extract air passes through exchanger port 2 on its way to the exhaust junction.
        sys.AddDuct(EFAN, 1, exch, 2)
        sys.AddDuct(exch, 2, clngB, 1)
        sys.AddDuct(clngC, 1, nFilB, 1)

        'FROM Ventilation Tab
        With exch
            ' Exchanger performance is copied from the component's screen values after the export
            ' call.
            With .LatentEfficiency : .Value = Exchanger.LatentEfficiency : End With
            With .SensibleEfficiency : .Value = Exchanger.SensibleEfficiency : End With
            .Setpoint.Value = Exchanger.Setpoint ' Performance from screen                  
        End With
        With SFAN
            ' Both central fans are set to a calculated design flow, whatever their own flow
            ' settings.
            .DesignFlowType = TPD.tpdFlowRateType.tpdCalculated
            .HeatGainFactor = FreshAirFan.HeatGainFactor
            With .OverallEfficiency : .Value = FreshAirFan.Efficiency : End With
            .Pressure = FreshAirFan.Pressure
        End With
        With EFAN
            .DesignFlowType = TPD.tpdFlowRateType.tpdCalculated
            .HeatGainFactor = ExtractFan.HeatGainFactor
            With .OverallEfficiency : .Value = ExtractFan.Efficiency : End With
            .Pressure = ExtractFan.Pressure
        End With
        'COI mixed air
        'cooling coil
        Dim contA As TPD.Controller = sys.AddController
        ' contA drives the branch cooling coil from the zone's moisture content, using the cooling
        ' setpoint preset. Its gradient sign is the opposite of contB's.
        contA.SetPosition(620, 170)

        With contA
            .AddControlArc(cOilA)

            'sensor control arc for zone, senses moisture content of zone
            Dim xArcA As TPD.SensorArc = .AddSensorArcToComponent(fcoil, 1)
            xArcA.AddNode(815, 180)
            .Band = 1.0
            .ControlType = TPD.tpdControlType.tpdSenseControl
            .Gradient = 1.0
            .Max = 1.0
            .Min = 0.0
            .SensorArc1 = xArcA
            .SensorType = TPD.tpdSensorType.tpdSensorZoneMoistureContent
            .SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetCoolingSetpoint

        End With

        'heating coil
        Dim contB As TPD.Controller = sys.AddController
        ' contB drives the branch heating coil from zone temperature, using the heating setpoint
        ' preset.
        contB.SetPosition(660, 150)
        With contB
            .AddControlArc(hOilA)

            'sensor control arc for zone
            Dim xArcB As TPD.SensorArc = .AddSensorArcToComponent(fcoil, 1)
            xArcB.AddNode(815, 160)
            .Band = 1.0
            .ControlType = TPD.tpdControlType.tpdSenseControl
            .Gradient = -1.0
            .Max = 1.0
            .Min = 0.0
            .SensorArc1 = xArcB
            .SensorType = TPD.tpdSensorType.tpdZoneTemp
            .SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetHeatingSetpoint
        End With

        'FRESH AIR
        'inlet
        Dim contC As TPD.Controller = sys.AddController
        contC.SetPosition(240, 60)
        With contC
            ' contC optimises the exchanger against the duct between the central heating coil and
            ' the supply fan, with setpoint 0.
            .AddControlArc(exch).AddNode(180, 70)
            Dim xArcC As TPD.SensorArc = .AddSensorArc(ductE)
            xArcC.AddNode(320, 70)
            .SensorArc1 = xArcC
            .Name = rm.GetString("LBL_PassThroughOp")
            'param for 2000
            .ControlType = TPD.tpdControlType.tpdOptimiseControl
            .Setpoint = 0.0
        End With

        'cooling coil
        Dim contD As TPD.Controller = sys.AddController
        ' contD drives the central cooling coil from the supply duct temperature after the fan,
        ' using tempMax as setpoint and a 0.5 band.
        contD.SetPosition(210, 170)
        With contD
            .AddControlArc(cOilB)
            Dim xArcD As TPD.SensorArc = .AddSensorArc(ductB)
            xArcD.AddNode(470, 180)
            .SensorArc1 = xArcD
            'param for 2000
            .ControlType = TPD.tpdControlType.tpdSenseControl
            .SensorType = TPD.tpdSensorType.tpdSensorDuctTemp
            .Setpoint = tempMax
            .Band = 0.5
            .Gradient = 1.0

        End With
        'heating coil
        Dim contE As TPD.Controller = sys.AddController
        ' contE drives the central heating coil from the same duct, using tempMin as setpoint. It
        ' mirrors contD with a negative gradient.
        contE.SetPosition(260, 150)
        With contE
            .AddControlArc(hOilB)
            Dim xArcE As TPD.SensorArc = .AddSensorArc(ductB)
            xArcE.AddNode(470, 160)
            .SensorArc1 = xArcE
            'param for 2000
            .ControlType = TPD.tpdControlType.tpdSenseControl
            .SensorType = TPD.tpdSensorType.tpdSensorDuctTemp
            .Setpoint = tempMin
            .Band = 0.5
            .Gradient = (-1.0)

        End With
        'add freshair controllers to daytypes
        Dim day As TPD.PlantDayType
        ' Calendar day types are indexed from 1; every controller is attached to every day type.
        ' With a count of zero no day type is attached.
        Dim dcnt As Integer = doc.EnergyCentre.GetCalendar.GetDayTypeCount
        For idx = 1 To dcnt
            day = doc.EnergyCentre.GetCalendar.GetDayType(idx)
            contA.AddDayType(day)
            contB.AddDayType(day)
            contC.AddDayType(day)
            contD.AddDayType(day)
            contE.AddDayType(day)
        Next

        ' Upper bound 6 gives seven slots, one per branch component. Positions 0 to 4 line up with
        ' the offsets 1 to 5 used by GetComponent in the member loop.
        Dim cmp_List(6) As TPD.SystemComponent
        cmp_List(0) = damA
        cmp_List(1) = fcoil
        cmp_List(2) = cOilA
        cmp_List(3) = hOilA
        cmp_List(4) = pFanA
        cmp_List(5) = nFilB
        cmp_List(6) = clngC

        Dim cont_List(1) As TPD.Controller
        ' Only the branch controllers are grouped; contC, contD and contE stay at system level and
        ' are not repeated per member.
        cont_List(0) = contA : cont_List(1) = contB

        Dim grp As TPD.ComponentGroup _
            = sys.AddGroup(cmp_List, cont_List)
        ' The branch is replicated once per member, so the member loop below finds Members.Count
        ' copies inside the group.
        grp.SetMultiplicity(Members.Count)

        'electrical groupings
        Dim grp1 As ElecGroup
        ' Electrical groups are applied only to fans that have one assigned.
        If FreshAirFan.ElecGroup IsNot Nothing Then
            grp1 = FreshAirFan.ElecGroup
            SFAN.SetElectricalGroup1(grp1.TPDObject)
        End If
        If ExtractFan.ElecGroup IsNot Nothing Then
            grp1 = ExtractFan.ElecGroup
            EFAN.SetElectricalGroup1(grp1.TPDObject)
        End If

        ' uses override of Members
        'add multiple ducts and exports
        For Each mbr As sysFancoilGrpMember In Members
            ' Group components are addressed as 2 + memberIndex * 7 + position. For the second
            ' member (index 1) this gives damper 10, zone 11, cooling coil 12, heating coil 13 and
            ' fan 14.
            Dim dmp As TPD.Damper = mbr.Damper.Export(grp.GetComponent(2 + Members.IndexOf(mbr) * 7 + 1), False) '+2 because two common pre ducts
            dmp.DesignFlowType = TPD.tpdFlowRateType.tpdPercentOfSystem
            Dim coolOil As TPD.CoolingCoil = mbr.TermCoolingCoil.Export(grp.GetComponent(2 + Members.IndexOf(mbr) * 7 + 3), False)
            Dim heatOil As TPD.HeatingCoil = mbr.TermHeatingCoil.Export(grp.GetComponent(2 + Members.IndexOf(mbr) * 7 + 4), False)
            Dim pfan As TPD.Fan = mbr.TerminalFan.Export(grp.GetComponent(2 + Members.IndexOf(mbr) * 7 + 5), False)
            ' A sized terminal fan lets TPD size the flow; any other type switches to an equation
            ' flow carrying the member's FlowRate value.
            If mbr.TerminalFan.FanType = tpdxEnums.FanType.Sized Then
                pfan.DesignFlowType = TPD.tpdFlowRateType.tpdSized
            Else
                pfan.DesignFlowType = TPD.tpdFlowRateType.tpdEquation
                TryCast(pfan.DesignFlowRate, TPD.SizedFlowVariable).Value = mbr.TerminalFan.FlowRate
            End If
            pfan.HeatGainFactor = mbr.TerminalFan.HeatGainFactor
            pfan.OverallEfficiency.Value = mbr.TerminalFan.Efficiency
            pfan.Pressure = mbr.TerminalFan.Pressure

            ' The zone is exported into its slot in this member's copy of the branch.
            Dim mZone As TPD.SystemZone = mbr.Zone.Export(grp.GetComponent(2 + Members.IndexOf(mbr) * 7 + 2), False)

            If mbr.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then 'name clash between HVACSysMember and sysFancoilGrp
                ' For a sized member fan, the zone flow sizing uses the terminal coils' DeltaT
                ' values, heating first and cooling second.
                mZone.FlowRate.SizeValue1 = mbr.TermHeatingCoil.DeltaT
                mZone.FlowRate.SizeValue2 = mbr.TermCoolingCoil.DeltaT
            End If
            sys.Multiplicity = mbr.Multiplicity
        Next
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Model.RegsCountry = tpdxEnums.RegsType.NI Then
            ' The bit is ORed in, so any flags already set on the exchanger are kept.
            exch.Flags = exch.Flags Or 1
        End If
    End Sub

    Public Overrides Function Clone(ByVal zoneDict As System.Collections.Generic.Dictionary(Of String, Zone), ByVal grps As System.Collections.Generic.Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As System.Collections.Generic.Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        ' The constructor supplies default components; each one is then replaced by a clone owned
        ' by the new system.
        Dim tmr As New sysFancoilGrp
        'Assign system properties
        tmr.Description = Description
        tmr.Multiplicity = Multiplicity
        tmr.Name = Name
        tmr.GUID = GUID
        tmr.ExcludeFromExport = ExcludeFromExport
        'Assign components
        tmr.ExtractFan = ExtractFan.Clone(tmr, Nothing, dcs, grps)
        tmr.FreshAirFan = FreshAirFan.Clone(tmr, Nothing, dcs, grps)
        tmr.Exchanger = Exchanger.Clone(tmr, Nothing, dcs, grps)
        tmr.PreHeatCoil = PreHeatCoil.Clone(tmr, Nothing, dcs, grps)
        tmr.CoolCoil = CoolCoil.Clone(tmr, Nothing, dcs, grps)
        tmr.HeatCoil = HeatCoil.Clone(tmr, Nothing, dcs, grps)
        ' Must follow the component assignments so the new system's Components list holds the
        ' clones, not the constructor defaults.
        tmr.InitComponents()

        Dim zoneCol As New System.Collections.ObjectModel.Collection(Of Zone)
        For Each z As Zone In Zones
            ' Zones are mapped to their counterparts by GUID. A zone missing from zoneDict makes
            ' the lookup throw.
            zoneCol.Add(zoneDict(z.GUID))
        Next
        ' Assigning Zones runs the setter, which creates one default member per zone. The loop
        ' below then overwrites those members with clones of this system's matching member
        ' settings.
        tmr.Zones = zoneCol

        'add members of only one type
        For Each mbr As sysFancoilGrpMember In tmr.Members 'only one member per zone one when added
            ' The source member is found by zone GUID, which works because the mapped zones keep
            ' the originals' GUIDs.
            Dim mem As sysFancoilGrpMember = FindMemberByGUID(mbr.Zone.GUID)
            mbr.Description = mem.Description
            mbr.Damper = mem.Damper.Clone(tmr, Nothing, dcs, grps)
            mbr.Zone.System = tmr
            mbr.TermHeatingCoil = mem.TermHeatingCoil.Clone(tmr, Nothing, dcs, grps)
            mbr.TermCoolingCoil = mem.TermCoolingCoil.Clone(tmr, Nothing, dcs, grps)
            mbr.TerminalFan = mem.TerminalFan.Clone(tmr, Nothing, dcs, grps)
            ' Rebuilds the member's component list after all its components were replaced.
            mbr.InitComponents()
        Next
        ' The regs object is cloned only when present; otherwise the new system keeps its default.
        If RegsObject IsNot Nothing Then tmr.RegsObject = RegsObject.Clone()
        Return tmr
    End Function

    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        ' Only the central fans get the occupancy schedule, applied through their TPD objects.
        FreshAirFan.TPDObject.SetSchedule(sched)
        ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    Public Overrides Sub UpdatePropertyTransferStore()
        Try
            ' With no members this throws. Any exception in the block falls through to the base
            ' implementation, leaving the store partly filled.
            Dim smember As sysFancoilGrpMember = Members(0) 'pick first member
            'set flags indicating the object is present and details about other details not yet found
            PropertyTransferStore.SupplyFanSet = True
            With PropertyTransferStore
                .SupplyFanSFP = FreshAirFan.SFP
                .SupplyFanHeatGain = FreshAirFan.HeatGainFactor
                'transfer extract fan details
                .ExtractFanSet = True
                .ExtractFanSFP = ExtractFan.SFP
                .ExtractFanHeatGain = ExtractFan.HeatGainFactor
                'transfer exchanger values
                .ExchangerSet = True
                .ExchangerSensEff = Exchanger.SensibleEfficiency
                .ExchangerLateEff = Exchanger.LatentEfficiency
                'transfer Fan Air
                .TerminalFanSet = True
                ' The terminal fan flow goes into one of three store fields according to fan type.
                ' A sized fan writes none of them, only its type.
                If smember.TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                    .TerminalFanFlowRateACH = smember.TerminalFan.FlowRateACH
                ElseIf smember.TerminalFan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                    .TerminalFanFlowPerArea = smember.TerminalFan.FlowRatePerMetreSq
                ElseIf smember.TerminalFan.FanType <> tpdxEnums.FanType.Sized Then
                    .TerminalFanFlowRate = smember.TerminalFan.FlowRate
                End If
                .TerminalFanSFP = smember.TerminalFan.SFP
                .TerminalFanHeatGain = smember.TerminalFan.HeatGainFactor
                .TerminalFanFlowSizeType = smember.TerminalFan.FanType
                If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then .AmendForUKBR()
            End With
        Catch
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        Dim ps As PropertyTransferStore
        Try
            ps = PropertyTransferStore
            ' Each group of values is applied only when its flag is set, so absent store sections
            ' leave current values untouched.
            If ps.SupplyFanSet Then
                FreshAirFan.SFP = ps.SupplyFanSFP
                FreshAirFan.HeatGainFactor = ps.SupplyFanHeatGain
            End If
            If ps.ExtractFanSet Then
                ExtractFan.SFP = ps.ExtractFanSFP
                ExtractFan.HeatGainFactor = ps.ExtractFanHeatGain
            End If
            'transfer exchanger values
            If ps.ExchangerSet Then
                Exchanger.SensibleEfficiency = ps.ExchangerSensEff
                Exchanger.LatentEfficiency = ps.ExchangerLateEff
            End If
            'transfer Fan Air
            If ps.TerminalFanSet Then
                ' Terminal fan settings from the store are applied to every member alike.
                For Each smember As sysFancoilGrpMember In Members
                    smember.TerminalFan.SFP = ps.TerminalFanSFP
                    ' A zero store value is treated as absent, so the member keeps its current
                    ' flow setting.
                    If ps.TerminalFanFlowRateACH <> 0 Then smember.TerminalFan.FlowRateACH = ps.TerminalFanFlowRateACH
                    If ps.TerminalFanFlowRate <> 0 Then smember.TerminalFan.FlowRate = ps.TerminalFanFlowRate
                    If ps.TerminalFanFlowPerArea <> 0 Then smember.TerminalFan.FlowRatePerMetreSq = ps.TerminalFanFlowPerArea
                    smember.TerminalFan.HeatGainFactor = ps.TerminalFanHeatGain
                    ' The fan type is set after the flow values, so the stored type is the one
                    ' left in force.
                    smember.TerminalFan.FanType = ps.TerminalFanFlowSizeType
                Next
            End If

        Catch ex As Exception
            ' On any exception the base implementation runs, after whatever assignments already
            ' succeeded.
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        ' Ensures a pre-heat coil exists and is listed in Components before the base class
        ' serialises.
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat : InitComponents()
        End If
        MyBase.Serialise(node)
        ' These element names are the keys used both when writing and when reading. Renaming one
        ' stops existing data from loading into that field.
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField)
        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField)
        node.Serialise(Of compFan)("ExtractFan", ExtractFanField)
        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)
        node.Serialise(Of compCoolCoil)("CoolCoil", CoolCoilField)
        ' On read these calls replace the component fields, which is why the component list is
        ' rebuilt on the next line.
        node.Serialise(Of compHeatCoil)("HeatCoil", HeatCoilField)
        'add after deserialising
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub
End Class
