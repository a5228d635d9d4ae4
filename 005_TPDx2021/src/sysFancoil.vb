' Models a fan-coil air-side system as one sysFancoilMember per served zone and writes those
' members into a TPD plant room. The Zones setter and AddZone keep the member list in step with
' the zone list, and AddZone copies the first member's components and group links so a new zone
' inherits its setup. Export builds one TPD system per member when LCUKBR() is true. Otherwise it
' builds one shared template whose component group is multiplied by the member count and then set
' up member by member. Clone, the property-transfer pair and Serialise carry ECVAV and the member
' components through copies, bulk edits and file reads, and RetreieveResults reads heating-coil
' results back by GUID.
Imports System.Xml.Serialization

''' <summary>
''' In the Zones setter and AddZone, members are matched to zones by object reference; Clone matches
''' them by zone GUID through FindMemberByGUID.
''' </summary>
Public Class sysFancoil
    Inherits HVACSystem

Public Sub New(ByVal model As Model)
    MyBase.New(model)
End Sub

''' <summary>
''' Hidden from the property grid; the fixed enum value lets callers tell this system kind apart
''' without a type check.
''' </summary>
<OurCategory("LBL_System")>
<System.ComponentModel.Browsable(False)>
Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
    Get
        Return tpdxEnums.SystemType.sysFancoil
    End Get
End Property
<System.ComponentModel.Browsable(False)>
Public Overrides ReadOnly Property TypeStr() As String
    Get
        ' Localised label, also used as the prefix of exported system names, as in "<label> -
        ' <zone name>".
        Return RM.GetString("LBL_Fancoil")
    End Get
End Property

''' <summary>
''' Backing field for ECVAV. It is written by Serialise and copied by Clone. In the per-member
''' export it adds a zone-fan controller, and in the grouped export it picks the modulated fan-coil
''' control method.
''' </summary>
Private ECVAVField As Boolean = False
<OurCategory("LBL_System")>
Public Overridable Property ECVAV() As Boolean
    Get
        Return ECVAVField
    End Get
    Set(ByVal value As Boolean)
        ECVAVField = value
    End Set
End Property

''' <summary>
''' Replacing the list reconciles Members: members whose zone left the list are dropped, and zones
''' without a member get a new member with default components.
''' </summary>
<OurCategory("LBL_System")>
<System.ComponentModel.Browsable(False)>
Public Overrides Property Zones() As Collections.ObjectModel.Collection(Of Zone)
    Get
        Return ZonesField
    End Get
    Set(ByVal value As Collections.ObjectModel.Collection(Of Zone))
        ' The base setter must run first, because the loops below read the new list back through
        ' the Zones getter.
        MyBase.Zones = value

        Dim m As sysFancoilMember

        ' Remove member not in zone list
        For i As Integer = Members.Count - 1 To 0 Step -1
            m = CType(Members(i), sysFancoilMember)
            If (Not Zones.Contains(m.Zone)) Then
                Members.Remove(m)
            End If
        Next

        ' Add members for zones without members
        For j As Integer = Zones.Count - 1 To 0 Step -1
            Dim z As Zone = Zones(j)
            z.System = Me

            Dim found As Boolean = False

            ' Linear search by reference, so reconciling costs zones × members comparisons.
            For i As Integer = 0 To Members.Count - 1
                If Members(i).Zone Is z Then
                    found = True
                    Exit For
                End If
            Next

            If Not found Then
                ' Unlike AddZone, members created here start from the member defaults rather than
                ' copying the first member.
                Dim newMember As New sysFancoilMember(Me)
                newMember.Zone = z
                Members.Add(newMember)
            End If
        Next
    End Set
End Property

''' <summary>
''' Adding a zone that is already listed returns at once and changes nothing.
''' </summary>
Public Overrides Sub AddZone(ByVal _zone As Zone)
    If Zones.Contains(_zone) Then Return
    Zones.Add(_zone)
    _zone.System = Me

    ' A member may still exist for this zone; if so it is kept unchanged and no new one is added.
    Dim found As Boolean = False

    For i As Integer = 0 To Members.Count - 1
        If Members(i).Zone Is _zone Then
            found = True
            Exit For
        End If
    Next

    If Not found Then
        Dim newMember As New sysFancoilMember(Me)
        newMember.Zone = _zone

        ' The first member acts as a template. For example, with two members a third zone gets
        ' clones of Members.First's fans, coils, exchanger and pre-heat coil. A first zone added
        ' to an empty system keeps the defaults.
        If Members.Count > 0 Then
            Dim m As sysFancoilMember = CType(Members.First, sysFancoilMember)
            newMember.Description = m.Description
            ' Clone is given Nothing for the design-condition and group maps, so group links are
            ' set explicitly below.
            newMember.ExtractFan = CType(m.ExtractFan.Clone(newMember, Nothing, Nothing), compFan)
            newMember.FreshAirFan = CType(m.FreshAirFan.Clone(newMember, Nothing, Nothing), compFan)
            newMember.TerminalFan = CType(m.TerminalFan.Clone(newMember, Nothing, Nothing), compFan)
            newMember.HeatingCoil = CType(m.HeatingCoil.Clone(newMember, Nothing, Nothing), compHeatCoil)
            newMember.CoolingCoil = CType(m.CoolingCoil.Clone(newMember, Nothing, Nothing), compCoolCoil)
            newMember.Exchanger = CType(m.Exchanger.Clone(newMember, Nothing, Nothing), compExchanger)
            newMember.PreHeatCoil = CType(m.PreHeatCoil.Clone(newMember, Nothing, Nothing), compPreHeat)

            ' Groups are shared by reference, so the new member joins the same electrical, heating
            ' and cooling groups as the template. Each link is copied only when the template has
            ' one.
            If m.ExtractFan.ElecGroup IsNot Nothing Then
                newMember.ExtractFan.ElecGroup = m.ExtractFan.ElecGroup
            End If
            If m.FreshAirFan.ElecGroup IsNot Nothing Then
                newMember.FreshAirFan.ElecGroup = m.FreshAirFan.ElecGroup
            End If
            If m.TerminalFan.ElecGroup IsNot Nothing Then
                newMember.TerminalFan.ElecGroup = m.TerminalFan.ElecGroup
            End If
            If m.HeatingCoil.HeatingGroup IsNot Nothing Then
                newMember.HeatingCoil.HeatingGroup = m.HeatingCoil.HeatingGroup
            End If
            If m.CoolingCoil.CoolGroup IsNot Nothing Then
                newMember.CoolingCoil.CoolGroup = m.CoolingCoil.CoolGroup
            End If
            If m.PreHeatCoil.HeatingGroup IsNot Nothing Then
                newMember.PreHeatCoil.HeatingGroup = m.PreHeatCoil.HeatingGroup
            End If

            ' Runs only after every component is assigned, so initialisation sees the cloned set.
            newMember.InitComponents()
            newMember.Zone.System = Me
        End If

        Members.Add(newMember)
    End If
End Sub

''' <summary>
''' LCUKBR() chooses between a separate TPD system per zone and one grouped system for all zones.
''' </summary>
Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)
    If LCUKBR() Then
        ExportUKBR(plant)
    Else
        ExportOther(plant)
    End If
End Sub
''' <summary>
''' Each member becomes its own TPD system, named from TypeStr and the zone name. The member's GUID
''' is overwritten with the new system's GUID.
''' </summary>
Public Sub ExportUKBR(ByVal plant As TPD.PlantRoom)

    Dim DampersOpposite As Boolean = False

    Dim m As sysFancoilMember

    For Each member As sysFancoilMember In Members
        m = member
        ' Extract flow is forced to equal fresh-air flow before export, which also changes the
        ' member's own model values.
        m.ExtractFan.FlowRate = m.FreshAirFan.FlowRate

        Dim sys As TPD.System = plant.AddSystem

        m.GUID = sys.GUID
        sys.Multiplicity = m.Multiplicity
        sys.Name = TypeStr & " - " & m.Zone.Name

        ' j1 is the fresh-air inlet and j2 the exhaust outlet. j3 mixes fresh and recirculated air
        ' before the cooling coil, and j4 splits the zone return.
        Dim j1 As TPD.Junction = sys.AddJunction    ' TPD Junction - fresh air
        Dim j2 As TPD.Junction = sys.AddJunction   ' TPD Junction - fresh air
        Dim j3 As TPD.Junction = sys.AddJunction
        Dim j4 As TPD.Junction = sys.AddJunction

        Dim tpdheat As TPD.HeatingCoil = CType(m.HeatingCoil.Export(sys, True), TPD.HeatingCoil)
        Dim tpdcool As TPD.CoolingCoil = CType(m.CoolingCoil.Export(sys, True), TPD.CoolingCoil)
        Dim tpdsuppfan As TPD.Fan = CType(m.FreshAirFan.Export(sys, True), TPD.Fan)
        Dim tpdzonefan As TPD.Fan = CType(m.TerminalFan.Export(sys, True), TPD.Fan)
        Dim tpdzone As TPD.SystemZone = m.Zone.Export(sys, True)
        Dim tpdextractfan As TPD.Fan = Nothing
        Dim tpdhrc As TPD.Exchanger = Nothing

        ' With ReferenceEnabled, no exchanger or extract fan is exported, so the extract fan
        ' pressure is added to the supply fan. For example, 100 and 50 give a supply pressure of
        ' 150.
        If m.PreHeatCoil.ReferenceEnabled Then
            ' Fan coil pre heat coil doesnt come with a fan...
            tpdsuppfan.Pressure += m.ExtractFan.Pressure
        Else
            tpdhrc = CType(m.Exchanger.Export(sys, True), TPD.Exchanger)
            tpdextractfan = CType(m.ExtractFan.Export(sys, True), TPD.Fan)
        End If

        j1.SetPosition(100, 110)
        j2.SetPosition(100, 190)
        j3.SetPosition(360, 100)
        j4.SetPosition(360, 200)
        tpdheat.SetPosition(480, 90)
        tpdcool.SetPosition(440, 90)
        tpdsuppfan.SetPosition(240, 100)
        tpdzonefan.SetPosition(520, 90)
        tpdzone.SetPosition(630, 70)
        ' tpdhrc and tpdextractfan are Nothing in the ReferenceEnabled case, so each use of them
        ' is guarded by the same test.
        If Not m.PreHeatCoil.ReferenceEnabled Then
            tpdhrc.SetPosition(160, 100)
            tpdextractfan.SetPosition(240, 190)
            tpdextractfan.SetDirection(1)
        End If
        j2.SetDirection(1)
        j4.SetDirection(1)

        ' The heating and cooling reset controllers are added in both layouts; the positions only
        ' affect the drawing.
        Dim hotresetalways As TPD.Controller = sys.AddController
        hotresetalways.SetPosition(590, 130)
        Dim coolresetalways As TPD.Controller = sys.AddController
        coolresetalways.SetPosition(560, 150)

        ' The four heat-recovery controllers exist only when an exchanger is exported; every later
        ' use is guarded by the same condition.
        Dim HRpumpon As TPD.Controller = Nothing
        Dim HRvalve As TPD.Controller = Nothing
        Dim HRpumpHighTemp As TPD.Controller = Nothing
        Dim HRpumpLowTemp As TPD.Controller = Nothing

        If Not m.PreHeatCoil.ReferenceEnabled Then

            HRpumpon = sys.AddController
            HRpumpon.SetPosition(400, 160)
            HRvalve = sys.AddController
            HRvalve.SetPosition(150, 280)
            HRpumpHighTemp = sys.AddController
            HRpumpHighTemp.SetPosition(380, 280)
            HRpumpLowTemp = sys.AddController
            HRpumpLowTemp.SetPosition(265, 250)

        End If
        Dim tpdprehcoil As TPD.HeatingCoil = CType(m.PreHeatCoil.Export(sys, True), TPD.HeatingCoil)
        tpdprehcoil.SetPosition(210, 100)

        ' This fixed setpoint is reused below as the high-temperature limit of HRpumpHighTemp.
        tpdprehcoil.Setpoint.Value = 16.49
        If DampersOpposite AndAlso m.PreHeatCoil.ReferenceEnabled Then
            tpdprehcoil.Setpoint.Value = 16.49 + m.Zone.LowerLimit - 17
        End If

        ' E&M 
        If m.HeatingCoil.ElecGroup IsNot Nothing Then
            ' The pre-heat coil takes its group from the main heating coil. The electrical, fuel
            ' and heating groups are tried in that order, so when several are set the heating
            ' group wins.
            With m.HeatingCoil.ElecGroup
                tpdprehcoil.SetHeatingGroup(.TPDObject)
            End With
        End If

        If m.HeatingCoil.FuelGroup IsNot Nothing Then
            With m.HeatingCoil.FuelGroup
                tpdprehcoil.SetHeatingGroup(.TPDObject)
            End With
        End If

        If m.HeatingCoil.HeatingGroup IsNot Nothing Then
            With m.HeatingCoil.HeatingGroup
                tpdprehcoil.SetHeatingGroup(.TPDObject)
            End With
        End If
        tpdprehcoil.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariableFixed

        ' Fresh-air path is j1 → pre-heat coil, or j1 → exchanger port 1 → pre-heat coil when an
        ' exchanger is present.
        If m.PreHeatCoil.ReferenceEnabled Then
            sys.AddDuct(j1, 1, tpdprehcoil, 1)
        Else
            sys.AddDuct(j1, 1, tpdhrc, 1)
            sys.AddDuct(tpdhrc, 1, tpdprehcoil, 1)
        End If
        ' Kept as a sensor point for the pre-heat fan controller or for HRpumpHighTemp.
        Dim prehToSuppDuct As TPD.Duct = sys.AddDuct(tpdprehcoil, 1, tpdsuppfan, 1)

        Dim tpdprehfan As TPD.Controller = Nothing
        If m.PreHeatCoil.ReferenceEnabled Then

            ' Without an exchanger, fresh air and supply fan flows are sized naturally from total
            ' outside air. A controller acting on the supply fan senses the duct after the
            ' pre-heat coil.
            tpdzone.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableNatural
            tpdzone.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowMethodUseTotalOA
            tpdsuppfan.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableNatural
            tpdsuppfan.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeMaxFlow
            tpdsuppfan.MinimumFlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableNatural
            tpdsuppfan.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeMaxFlow

            tpdprehfan = sys.AddController
            tpdprehfan.SetPosition(250, 50)

            tpdprehfan.AddControlArc(tpdsuppfan)
            tpdprehfan.SensorArc1 = tpdprehfan.AddSensorArc(prehToSuppDuct)
            tpdprehfan.Setpoint = 150
        End If

        ' Supply chain is j3 → cooling → heating → terminal fan → zone; the return runs zone → j4,
        ' then back to j3 as recirculation.
        sys.AddDuct(tpdsuppfan, 1, j3, 1)
        sys.AddDuct(j3, 1, tpdcool, 1)
        sys.AddDuct(tpdcool, 1, tpdheat, 1)
        sys.AddDuct(tpdheat, 1, tpdzonefan, 1)
        sys.AddDuct(tpdzonefan, 1, tpdzone, 1)

        Dim returnDuct As TPD.Duct = sys.AddDuct(tpdzone, 1, j4, 1)

        sys.AddDuct(j4, 1, j3, 1)
        Dim returnToExtractDuct As TPD.Duct = Nothing
        ' Exhaust leaves j4 either straight to j2 or through the extract fan and exchanger port 2.
        ' returnToExtractDuct is kept for the HRvalve sensor.
        If m.PreHeatCoil.ReferenceEnabled Then
            returnToExtractDuct = sys.AddDuct(j4, 1, j2, 1)
        Else
            sys.AddDuct(j4, 1, tpdextractfan, 1)
            returnToExtractDuct = sys.AddDuct(tpdextractfan, 1, tpdhrc, 2)
            sys.AddDuct(tpdhrc, 2, j2, 1)
        End If

        ' Route nodes draw the return duct around the right-hand side of the zone.
        returnDuct.AddNode(730, 100)
        returnDuct.AddNode(730, 210)

        ' Heating Controller Sensor
        Dim heatctrlarc As TPD.ControlArc = hotresetalways.AddControlArc(tpdheat)
        heatctrlarc.AddNode(490, 140)

        ' Cooling Controller Sensor
        Dim coolctrlarc As TPD.ControlArc = coolresetalways.AddControlArc(tpdcool)
        coolctrlarc.AddNode(450, 160)


        ' HRpumpon is chained to the cooling controller and set to greater-than with setpoint and
        ' band both 0.001, so it responds to any cooling output above about that level.
        If Not m.PreHeatCoil.ReferenceEnabled Then

            Dim HRpumponamp As TPD.ControlArc = HRpumpon.AddChainArc(coolresetalways)
            HRpumpon.ControlType = TPD.tpdControlType.tpdControlTypeSensorGreaterThanSetpoint
            HRpumpon.Setpoint = 0.001
            HRpumpon.Band = 0.001
            HRpumponamp.ControlPort = 0

            Dim hrvalveComp As TPD.SystemComponent = tpdhrc

            ' HRpumpLowTemp drives the exchanger and combines its chained inputs by port: 0 is
            ' pump-on, 1 is high-temperature and 2 is the valve. This order differs from the order
            ' the arcs are created in.
            HRpumpLowTemp.AddControlArc(hrvalveComp)
            Dim amp1 As TPD.ControlArc = HRpumpLowTemp.AddChainArc(HRpumpon)
            Dim amp2 As TPD.ControlArc = HRpumpLowTemp.AddChainArc(HRvalve)
            Dim amp3 As TPD.ControlArc = HRpumpLowTemp.AddChainArc(HRpumpHighTemp)

            HRpumpLowTemp.ControlType = TPD.tpdControlType.tpdControlTypeLowLimitWithBand

            amp1.ControlPort = 0
            amp3.ControlPort = 1
            amp2.ControlPort = 2

            ' HRvalve senses the exhaust duct into the exchanger, and HRpumpHighTemp senses the
            ' duct after the pre-heat coil using that coil's setpoint with a 0.5 band.
            HRvalve.SensorArc1 = HRvalve.AddSensorArc(returnToExtractDuct)
            SetupASCtrl(HRvalve, tpdxEnums.CtrlSetup.AlwaysReturnOne, 0, 0)
            HRpumpHighTemp.SensorArc1 = HRpumpHighTemp.AddSensorArc(prehToSuppDuct)
            SetupASCtrl(HRpumpHighTemp, tpdxEnums.CtrlSetup.TempHighZero, tpdprehcoil.Setpoint.Value, 0.5)
            ' Or sets the pump-control flag without clearing any flags already set.
            tpdhrc.Flags = tpdhrc.Flags Or TPD.tpdHRCFlags.tpdHRCPumpControlType

        End If


        ' Controls
        Dim s1 As TPD.SensorArc = coolresetalways.AddSensorArcToComponent(tpdzone, 1)
        s1.AddNode(645, 160)
        coolresetalways.SensorArc1 = s1
        ' The cooling and heating thermostats share the zone sensor and use offsets of +0.25 and
        ' -0.25 with the same 0.5 band.
        SetupASCtrl(coolresetalways, tpdxEnums.CtrlSetup.ThermUL, 0.25, 0.5)

        Dim s2 As TPD.SensorArc = hotresetalways.AddSensorArcToComponent(tpdzone, 1)
        s2.AddNode(645, 140)
        hotresetalways.SensorArc1 = s2
        SetupASCtrl(hotresetalways, tpdxEnums.CtrlSetup.ThermLL, -0.25, 0.5)

        'Day Types
        For d As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
            Dim dt As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(d)

            coolresetalways.AddDayType(dt)
            hotresetalways.AddDayType(dt)

            If m.PreHeatCoil.ReferenceEnabled Then
                tpdprehfan.AddDayType(dt)
            Else
                HRvalve.AddDayType(dt)
                HRpumpLowTemp.AddDayType(dt)
                HRpumpHighTemp.AddDayType(dt)
                HRpumpon.AddDayType(dt)
            End If
        Next

        Dim ctrl As TPD.Controller = Nothing
        ' With ECVAV, an extra controller modulates the terminal fan from the zone temperature and
        ' gets its own pass over the day types.
        If ECVAV Then

            ctrl = sys.AddController
            ctrl.SetPosition(620, 150)

            Dim heatresetventout As TPD.ControlArc = ctrl.AddControlArc(tpdzonefan)
            Dim s3 As TPD.SensorArc = ctrl.AddSensorArcToComponent(tpdzone, 1)
            ctrl.SensorArc1 = s3
            SetupASCtrl(ctrl, tpdxEnums.CtrlSetup.ThermBothL, 0.6, 0.5)

            For d As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
                Dim dt As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(d)
                ctrl.AddDayType(dt)
            Next

        End If
    Next

End Sub
''' <summary>
''' Builds one template system for all members, named from the system Name; Members(0) fixes the
''' exchanger and the pre-heat choice. The GUID stored is this system's, which RetreieveResults
''' later checks.
''' </summary>
Public Sub ExportOther(ByVal plant As TPD.PlantRoom)
    Dim sys As TPD.System = plant.AddSystem

    GUID = sys.GUID
    sys.Name = TypeStr & " - " & Name

    Dim m As sysFancoilMember = CType(Members(0), sysFancoilMember)

    Dim j1 As TPD.Junction = sys.AddJunction    ' TPD Junction - fresh air
    Dim j2 As TPD.Junction = sys.AddJunction   ' TPD Junction - fresh air
    ' The fans and zone are bare placeholders; each member's own settings are exported later onto
    ' its copy in the group.
    Dim tpdhrc As TPD.Exchanger = CType(m.Exchanger.Export(sys, True), TPD.Exchanger)
    Dim tpdsuppfan As TPD.Fan = sys.AddFan
    Dim tpdextractfan As TPD.Fan = sys.AddFan
    Dim tpdzone As TPD.SystemZone = sys.AddSystemZone
    Dim tpdprehcoil As TPD.HeatingCoil = Nothing
    Dim ctrl As TPD.Controller = sys.AddController
    Dim ctrl2 As TPD.Controller = sys.AddController
    Dim ctrl3 As TPD.Controller = sys.AddController
    Dim ctrl4 As TPD.Controller = sys.AddController

    j1.SetPosition(100, 110)
    j2.SetPosition(100, 190)
    tpdhrc.SetPosition(160, 100)
    tpdsuppfan.SetPosition(240, 100)
    tpdextractfan.SetPosition(240, 190)
    tpdzone.SetPosition(380, 80)
    ctrl3.SetPosition(150, 280)
    ctrl.SetPosition(380, 280)
    ctrl2.SetPosition(350, 250)
    ctrl4.SetPosition(265, 250)
    tpdextractfan.SetDirection(1)
    j2.SetDirection(1)

    Dim tpdprehductArg As TPD.Duct

    ' This layout tests PreHeatCoil.Enabled, while the per-member layout tests ReferenceEnabled.
    If m.PreHeatCoil.Enabled Then
        tpdprehcoil = CType(m.PreHeatCoil.Export(sys, True), TPD.HeatingCoil)
        tpdprehcoil.SetPosition(130, 100)
        sys.AddDuct(j1, 1, tpdprehcoil, 1)
        ' tpdprehductArg is always the duct entering exchanger port 1, whether it comes from the
        ' pre-heat coil or straight from j1.
        tpdprehductArg = sys.AddDuct(tpdprehcoil, 1, tpdhrc, 1)
    Else
        tpdprehductArg = sys.AddDuct(j1, 1, tpdhrc, 1)
    End If

    sys.AddDuct(tpdhrc, 1, tpdsuppfan, 1)
    sys.AddDuct(tpdsuppfan, 1, tpdzone, 1)
    Dim supptoextractduct As TPD.Duct = sys.AddDuct(tpdzone, 1, tpdextractfan, 1)
    Dim exToHRCDuct As TPD.Duct = sys.AddDuct(tpdextractfan, 1, tpdhrc, 2)
    sys.AddDuct(tpdhrc, 2, j2, 1)

    supptoextractduct.AddNode(470, 110)
    supptoextractduct.AddNode(470, 210)

    ' Heat Recovery Bypass Damper Controller
    ctrl4.AddControlArc(tpdhrc)
    ' ctrl4 combines ctrl3 on port 0, ctrl on port 1 and ctrl2 on port 2 as a low limit with band.
    Dim ctrl4hrc As TPD.ControlArc = ctrl4.AddChainArc(ctrl3)
    Dim ctrl4aTE As TPD.ControlArc = ctrl4.AddChainArc(ctrl)
    Dim ctrl4aPH As TPD.ControlArc = ctrl4.AddChainArc(ctrl2)
    ctrl4.ControlType = TPD.tpdControlType.tpdControlTypeLowLimitWithBand
    ctrl4hrc.ControlPort = 0
    ctrl4aTE.ControlPort = 1
    ctrl4aPH.ControlPort = 2

    ' ctrl3 compares the fresh air entering the exchanger with the extract air entering it, as a
    ' temperature difference with 0.5 values.
    ctrl3.SensorArc1 = ctrl3.AddSensorArc(tpdprehductArg)
    ctrl3.SensorArc2 = ctrl3.AddSensorArc(exToHRCDuct)
    SetupASCtrl(ctrl3, tpdxEnums.CtrlSetup.TempDifference, 0.5, 0.5)


    ' PreHeat Controller
    ctrl.SensorArc1 = ctrl.AddSensorArcToComponent(tpdzone, 1)
    SetupASCtrl(ctrl, tpdxEnums.CtrlSetup.ThermUL, 0, 0.5)

    ctrl2.SensorArc1 = ctrl2.AddSensorArcToComponent(tpdzone, 1)
    SetupASCtrl(ctrl2, tpdxEnums.CtrlSetup.ThermLL, 0, 0.5)

    For d As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
        Dim dt As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(d)

        ctrl3.AddDayType(dt)
        ctrl.AddDayType(dt)
        ctrl2.AddDayType(dt)
        ctrl4.AddDayType(dt)
    Next

    ' Array order sets each component's slot inside the group, and the index arithmetic in the
    ' member loop depends on it.
    Dim tpdcez(5) As TPD.SystemComponent
    tpdcez(0) = j1
    tpdcez(1) = j2
    tpdcez(2) = tpdhrc
    tpdcez(3) = tpdsuppfan
    tpdcez(4) = tpdextractfan
    tpdcez(5) = tpdzone

    ' Pre-heat coil goes last, so the slots of the first six entries stay the same whichever count
    ' applies.
    Dim numCompsPerMember As Short = 6
    If m.PreHeatCoil.Enabled Then
        ReDim Preserve tpdcez(6)
        tpdcez(6) = tpdprehcoil
        numCompsPerMember = 7
    End If

    Dim tpdcez2(3) As TPD.Controller
    tpdcez2(0) = ctrl3
    tpdcez2(1) = ctrl
    tpdcez2(2) = ctrl2
    tpdcez2(3) = ctrl4

    ' Multiplicity equals the member count, so the group holds one copy of the template per
    ' member.
    Dim grp As TPD.ComponentGroup = sys.AddGroup(tpdcez, tpdcez2)
    grp.SetMultiplicity(Members.Count)

    Dim m2 As sysFancoilMember

    For Each member As sysFancoilMember In Members
        m2 = member

        m2.ExtractFan.FlowRate = m2.FreshAirFan.FlowRate

        ' Slots are member index × numCompsPerMember plus offsets 4, 5 and 6, matching entries 3,
        ' 4 and 5 counted from one. For example, the second member without pre-heat uses 10, 11
        ' and 12, and 11, 12 and 13 with it.
        Dim memberSuppFan As TPD.Fan = CType(m2.FreshAirFan.Export(grp.GetComponent(Members.IndexOf(m2) * numCompsPerMember + 4), False), TPD.Fan)
        Dim memberExtractFan As TPD.Fan = CType(m2.ExtractFan.Export(grp.GetComponent(Members.IndexOf(m2) * numCompsPerMember + 5), False), TPD.Fan)
        Dim memberZone As TPD.SystemZone = m2.Zone.Export(grp.GetComponent(Members.IndexOf(m2) * numCompsPerMember + 6), False, m2.FreshAirFan, m2.TerminalFan)

        ' A fan-coil unit made from the terminal fan and both coils is exported into the member's
        ' zone copy.
        Dim fcu As compFanCoilUnit = New compFanCoilUnit(m2, m2.TerminalFan, m2.HeatingCoil, m2.CoolingCoil, tpdxEnums.ZoneCompPositionType.Terminal, False)
        Dim tpdfcu As TPD.FanCoilUnit = CType(fcu.Export(memberZone, True), TPD.FanCoilUnit)
        If ECVAV Then
            tpdfcu.ControlMethod = TPD.tpdFancoilControlMethod.tpdModulated
        Else
            tpdfcu.ControlMethod = TPD.tpdFancoilControlMethod.tpdOffWhenImpractical
        End If

        ' Strips the null design condition from both duties before the flow types are set.
        tpdfcu.CoolingDuty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
        tpdfcu.HeatingDuty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
        tpdfcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeFlowRate
        tpdfcu.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeMaxFlow
        memberSuppFan.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeDefaultFlow
        memberExtractFan.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeDefaultFlow

    Next

    ' System-level multiplicity and description are applied once, after all members.
    sys.Multiplicity = Multiplicity
    sys.Description = Description

End Sub

''' <summary>
''' Cloned zones are looked up by each original zone's GUID, and a missing key raises a dictionary
''' KeyNotFoundException. Setting Zones creates default members, which are then overwritten from the
''' matching original members.
''' </summary>
Public Overrides Function Clone(ByVal model As Model, ByVal zones As Dictionary(Of String, Zone), ByVal grps As Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
    Dim clonedSystem As New sysFancoil(model)

    clonedSystem.Description = Description
    clonedSystem.Multiplicity = Multiplicity
    clonedSystem.Name = Name
    clonedSystem.GUID = GUID
    clonedSystem.ExcludeFromExport = ExcludeFromExport

    clonedSystem.ECVAV = ECVAV

    Dim obVal As New Collections.ObjectModel.Collection(Of Zone)
    For Each z As Zone In Me.Zones
        obVal.Add(zones(z.GUID))
    Next
    clonedSystem.Zones = obVal

    ' NOW do per-member things...

    For Each member As sysFancoilMember In clonedSystem.Members
        ' Each new member is matched to the original member through its zone's GUID, so the cloned
        ' zone must carry a GUID that FindMemberByGUID finds.
        Dim ref As sysFancoilMember = CType(FindMemberByGUID(member.Zone.GUID), sysFancoilMember)

        member.Description = ref.Description
        ' Unlike AddZone, the clone passes the design-condition and group maps so links are
        ' remapped into the new model.
        member.ExtractFan = CType(ref.ExtractFan.Clone(member, dcs, grps), compFan)
        member.FreshAirFan = CType(ref.FreshAirFan.Clone(member, dcs, grps), compFan)
        member.TerminalFan = CType(ref.TerminalFan.Clone(member, dcs, grps), compFan)
        member.HeatingCoil = CType(ref.HeatingCoil.Clone(member, dcs, grps), compHeatCoil)
        member.CoolingCoil = CType(ref.CoolingCoil.Clone(member, dcs, grps), compCoolCoil)
        member.Exchanger = CType(ref.Exchanger.Clone(member, dcs, grps), compExchanger)
        member.PreHeatCoil = CType(ref.PreHeatCoil.Clone(member, dcs, grps), compPreHeat)

        ref.CopyAdditionalExtractOptionsToArgObject(member, grps, dcs)

        ' Initialise only after all seven components and the extra extract options are copied,
        ' then point the zone at the clone.
        member.InitComponents()
        member.Zone.System = clonedSystem
    Next

    ' The regulations object is copied against the new model only when the source has one.
    If Not RegsObject Is Nothing Then
        clonedSystem.RegsObject = RegsObject.Clone(model)
    End If


    Return clonedSystem
End Function

''' <summary>
''' Snapshots the first member's fan and exchanger values; with no members the index fails and the
''' base method runs instead.
''' </summary>
Public Overrides Sub UpdatePropertyTransferStore()

    If Me.PropertyTransferStore Is Nothing Then
        Me.PropertyTransferStore = New PropertyTransferStore
    End If

    Try
        Dim m As sysFancoilMember = CType(Members.Item(0), sysFancoilMember)


        PropertyTransferStore.SupplyFanSet = True
        PropertyTransferStore.SupplyFanSFP = m.FreshAirFan.SFP
        PropertyTransferStore.SupplyFanHeatGain = m.FreshAirFan.HeatGainFactor

        PropertyTransferStore.ExtractFanSet = True
        PropertyTransferStore.ExtractFanSFP = m.ExtractFan.SFP
        PropertyTransferStore.ExtractFanHeatGain = m.ExtractFan.HeatGainFactor

        PropertyTransferStore.ExchangerSet = True
        PropertyTransferStore.ExchangerSensEff = m.Exchanger.SensibleEfficiency
        PropertyTransferStore.ExchangerLateEff = m.Exchanger.LatentEfficiency


        PropertyTransferStore.TerminalFanSet = True
        ' At most one terminal flow value is stored, chosen by fan type; a Sized fan stores none,
        ' and other types store the plain flow rate.
        If m.TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
            PropertyTransferStore.TerminalFanFlowRateACH = m.TerminalFan.FlowRateACH
        ElseIf m.TerminalFan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
            PropertyTransferStore.TerminalFanFlowPerArea = m.TerminalFan.FlowRatePerMetreSq
        ElseIf Not (m.TerminalFan.FanType = tpdxEnums.FanType.Sized) Then
            PropertyTransferStore.TerminalFanFlowRate = m.TerminalFan.FlowRate
        End If

        PropertyTransferStore.TerminalFanSFP = m.TerminalFan.SFP
        PropertyTransferStore.TerminalFanHeatGain = m.TerminalFan.HeatGainFactor
        PropertyTransferStore.TerminalFanFlowSizeType = m.TerminalFan.FanType


        ' Under LCUKBR the store is then amended before it is used.
        If LCUKBR() Then
            PropertyTransferStore.AmendForUKBR()
        End If


    Catch ex As Exception
        DBGMSG("Something went wrong")
        MyBase.UpdatePropertyTransferStore()

    End Try

End Sub

''' <summary>
''' Applies the stored values to every member, each group only when its Set flag is true.
''' </summary>
Public Overrides Sub ApplyPropertyTransferStore()
    Try

        With PropertyTransferStore

            If .SupplyFanSet Then
                For Each m As sysFancoilMember In Members
                    m.FreshAirFan.SFP = .SupplyFanSFP
                    m.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                Next
            End If

            If .ExtractFanSet Then
                For Each m As sysFancoilMember In Members
                    m.ExtractFan.SFP = .ExtractFanSFP
                    m.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                Next
            End If

            If .ExchangerSet Then
                For Each m As sysFancoilMember In Members
                    m.Exchanger.SensibleEfficiency = .ExchangerSensEff
                    m.Exchanger.LatentEfficiency = .ExchangerLateEff
                Next
            End If


            If .TerminalFanSet Then
                For Each m As sysFancoilMember In Members
                    m.TerminalFan.SFP = .TerminalFanSFP
                    ' A stored zero means the value was not captured, so it leaves the member's
                    ' existing flow unchanged. FanType is applied in every case.
                    If Not (.TerminalFanFlowRateACH = 0) Then
                        m.TerminalFan.FlowRateACH = .TerminalFanFlowRateACH
                    End If
                    If Not (.TerminalFanFlowRate = 0) Then
                        m.TerminalFan.FlowRate = .TerminalFanFlowRate
                    End If
                    If Not (.TerminalFanFlowPerArea = 0) Then
                        m.TerminalFan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                    End If
                    m.TerminalFan.HeatGainFactor = .TerminalFanHeatGain
                    m.TerminalFan.FanType = .TerminalFanFlowSizeType

                Next
            End If

        End With
    Catch ex As Exception
        ' On failure the base implementation runs; members already updated keep their new values.
        DBGMSG("Something went wrong")
        MyBase.ApplyPropertyTransferStore()
        Return
    End Try
End Sub

''' <summary>
''' The same call reads or writes, depending on node.Type. The base fields are handled before ECVAV,
''' and after a read the components are initialised from the loaded data.
''' </summary>
Public Overrides Sub Serialise(ByVal node As XmlWrapper)
    MyBase.Serialise(node)

    node.Serialise("ECVAV", ECVAVField)

    If node.Type = XmlWrapper.WRType.Read Then
        InitComponents()
    End If

End Sub

Public Overrides Sub RetreieveResults(ByVal tpdSystem As TPD.System)

    ' Results must come from the system this object exported, matched on GUID.
    If Not tpdSystem.GUID = GUID Then Throw New Exception("Retreiving Results for the incorrect air side system!")

    For Each m As sysFancoilMember In Members

        ' Each member's heating demand is read from the TPD component found by its heating coil's
        ' GUID.
        m.RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(m.HeatingCoil.GUID))

    Next

End Sub

End Class
