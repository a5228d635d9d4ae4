''' <summary>
''' Models a VRF system with mechanical ventilation as one member per served zone, where each member
''' holds supply and extract fans, heating, cooling and pre-heat coils, an exchanger and a terminal
''' fan. The Zones setter and AddZone keep the member list in step with the zone list, and Clone
''' rebuilds members through the Zones setter before copying component data into them. Export picks
''' one of two layouts: ExportUKBR writes one TPD system per member, while ExportOther writes a
''' single system whose component group is repeated once per member and then fills in each copy from
''' that member. The property transfer methods read settings from the first member and write them
''' back to every member.
''' </summary>
Public Class sysVRFMechVent
    Inherits HVACSystem

    Public Sub New(ByVal model As Model)
        MyBase.New(model)
    End Sub

    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysVRFMechVent
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return RM.GetString("LBL_VRFWithMechanicalVentilation")
        End Get
    End Property


    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides Property Zones As ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As ObjectModel.Collection(Of Zone))
            ' The base setter runs first, so the Zones reads below already see the new collection.
            MyBase.Zones = value

            ' Scrub out any members with lost zones
            For i As Integer = Members.Count - 1 To 0 Step -1
                With CType(Members(i), sysVRFMechVentMember)
                    If Not Zones.Contains(.Zone) Then
                        Members.Remove(Members(i))
                    End If
                End With
            Next

            ' Then, add members for any new zones, this will edit the zone itself (ie add the member property to the zones)
            For i As Integer = Zones.Count - 1 To 0 Step -1
                With Zones.Item(i)
                    ' Every zone in the new list is pointed at this system, including zones that
                    ' already had a member.
                    .System = Me
                    Dim matchFound As Boolean = False
                    For idx As Integer = 0 To Members.Count - 1
                        If Members.Item(idx).Zone Is Zones.Item(i) Then
                            matchFound = True
                            Exit For
                        End If
                    Next
                    If Not matchFound Then
                        Dim member As New sysVRFMechVentMember(Me)
                        member.Zone = Zones.Item(i)
                        Members.Add(member)
                    End If
                End With
            Next
        End Set
    End Property

    ''' <summary>
    ''' A zone that is already listed is ignored, so calling this twice adds no duplicate zone or
    ''' member.
    ''' </summary>
    Public Overrides Sub AddZone(ByVal _zone As Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            Dim matchFound As Boolean = False
            For idx As Integer = 0 To Members.Count - 1
                If Members.Item(idx).Zone Is _zone Then
                    matchFound = True
                    Exit For
                End If
            Next
            ' If a member for this zone already exists, the zone is added but the existing member
            ' is kept unchanged.
            If Not matchFound Then
                Dim zci As New sysVRFMechVentMember(Me)
                zci.Zone = _zone
                ' With no members yet, the new member keeps its defaults and InitComponents is not
                ' called here. Otherwise the first member is the template for the new one.
                If Members.Count > 0 Then
                    Dim firstMember = CType(Members.First(), sysVRFMechVentMember)
                    zci.Description = firstMember.Description
                    ' Components are cloned with the new member as owner and no remapping tables,
                    ' so design conditions and groups inside them are not remapped.
                    zci.ExtractFan = firstMember.ExtractFan.Clone(zci, Nothing, Nothing)
                    zci.FreshAirFan = firstMember.FreshAirFan.Clone(zci, Nothing, Nothing)
                    zci.HeatingCoil = firstMember.HeatingCoil.Clone(zci, Nothing, Nothing)
                    zci.CoolingCoil = firstMember.CoolingCoil.Clone(zci, Nothing, Nothing)
                    zci.Exchanger = firstMember.Exchanger.Clone(zci, Nothing, Nothing)
                    zci.TerminalFlowRate = firstMember.TerminalFlowRate
                    zci.PreHeatCoil = firstMember.PreHeatCoil.Clone(zci, Nothing, Nothing)
                    zci.Fan = firstMember.Fan.Clone(zci, Nothing, Nothing)
                    ' Electrical, heating and cooling groups are assigned by reference, not
                    ' cloned, so every member copied this way shares the first member's group
                    ' objects. Null groups are skipped and the clone's value is left as it is.
                    If firstMember.ExtractFan.ElecGroup IsNot Nothing Then
                        zci.ExtractFan.ElecGroup = firstMember.ExtractFan.ElecGroup
                    End If
                    If firstMember.FreshAirFan.ElecGroup IsNot Nothing Then
                        zci.FreshAirFan.ElecGroup = firstMember.FreshAirFan.ElecGroup
                    End If
                    If firstMember.Fan.ElecGroup IsNot Nothing Then
                        zci.Fan.ElecGroup = firstMember.Fan.ElecGroup
                    End If
                    If firstMember.HeatingCoil.HeatingGroup IsNot Nothing Then
                        zci.HeatingCoil.HeatingGroup = firstMember.HeatingCoil.HeatingGroup
                    End If
                    If firstMember.CoolingCoil.CoolGroup IsNot Nothing Then
                        zci.CoolingCoil.CoolGroup = firstMember.CoolingCoil.CoolGroup
                    End If
                    If firstMember.PreHeatCoil.HeatingGroup IsNot Nothing Then
                        zci.PreHeatCoil.HeatingGroup = firstMember.PreHeatCoil.HeatingGroup
                    End If
                    ' Runs only after all cloned parts and group links are in place.
                    zci.InitComponents()
                    zci.Zone.System = Me
                End If
                Members.Add(zci)
            End If
        End If
    End Sub

    Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)
        ' When LCUKBR() returns True, each member becomes its own TPD system; otherwise one system
        ' plus a repeated component group covers all members.
        If LCUKBR() Then ExportUKBR(plant) Else ExportOther(plant)
    End Sub


    Public Sub ExportUKBR(ByVal plant As TPD.PlantRoom)

        For Each member As sysVRFMechVentMember In Members

            ' Extract flow is forced to match the fresh air flow for each member before export,
            ' which also changes the member's stored value.
            member.ExtractFan.FlowRate = member.FreshAirFan.FlowRate

            'Generate the simple System
            Dim s As TPD.System = plant.AddSystem
            ' Only this path writes GUIDs onto the members; the system-level GUID that
            ' RetreieveResults compares against is left untouched here.
            member.GUID = s.GUID
            s.Multiplicity = member.Multiplicity
            s.Name = TypeStr & " - " & member.Zone.Name
            Dim jct1 As TPD.Junction = s.AddJunction
            Dim jct2 As TPD.Junction = s.AddJunction
            Dim tFan As TPD.Fan = member.FreshAirFan.Export(s, True)
            Dim xFan As TPD.Fan = member.ExtractFan.Export(s, True)
            Dim zone As TPD.SystemZone = member.Zone.Export(s, True, Nothing, Nothing)
            Dim exch As TPD.Exchanger = member.Exchanger.Export(s, True)
            Dim iDiv2 As TPD.Junction = s.AddJunction
            Dim jct4 As TPD.Junction = s.AddJunction
            Dim hc As TPD.HeatingCoil = member.HeatingCoil.Export(s, True)
            Dim cc As TPD.CoolingCoil = member.CoolingCoil.Export(s, True)
            ' This extra fan sits between the coils and the zone and stands for the terminal unit.
            ' It gets its pressure, flow and efficiency below rather than from a member's
            ' component.
            Dim fdb As TPD.Fan = s.AddFan
            iDiv2.SetPosition(360, 100)
            jct4.SetPosition(360, 200)
            hc.SetPosition(480, 90)
            cc.SetPosition(440, 90)
            fdb.SetPosition(520, 90)
            jct1.SetPosition(100, 110)
            jct2.SetPosition(100, 190)
            exch.SetPosition(160, 100)
            tFan.SetPosition(240, 100)
            xFan.SetPosition(240, 190)
            zone.SetPosition(630, 70)
            ' The extract side runs right to left on the schematic, so the fan and the junctions
            ' on that return run are turned to face left.
            xFan.SetDirection(TPD.tpdDirection.Left)
            jct2.SetDirection(TPD.tpdDirection.Left)
            jct4.SetDirection(TPD.tpdDirection.Left)

            'Now create the controllers

            Dim suppCtrlMain As TPD.Controller = s.AddController
            Dim dqgCtrl As TPD.Controller = s.AddController
            Dim suAsCtrl As TPD.Controller = s.AddController
            Dim xuAsCtrl As TPD.Controller = s.AddController
            Dim extAsCtrl As TPD.Controller = s.AddController
            Dim ldbHeating As TPD.Controller = s.AddController

            suppCtrlMain.SetPosition(590, 130)
            dqgCtrl.SetPosition(610, 150)
            suAsCtrl.SetPosition(150, 280)
            xuAsCtrl.SetPosition(380, 280)
            extAsCtrl.SetPosition(265, 250)
            ldbHeating.SetPosition(400, 160)

            ' Insert a Heating coil after the exchanger.
            Dim hHeat As TPD.HeatingCoil = s.AddHeatingCoil
            hHeat.SetPosition(210, 100)

            ' Same temperature as the xuAsCtrl setpoint further down, which senses the duct
            ' straight after this coil.
            hHeat.Setpoint.Value = 16.49

            ' apply the heating coil heating groups of properties data table 
            ' The Heating Coil group can contain either Elec. or Gas heaters and can be used for pre-heat 
            ' or terminal heaters.....
            If member.HeatingCoil.ElecGroup IsNot Nothing Then hHeat.SetHeatingGroup(member.HeatingCoil.ElecGroup.TPDObject)
            If member.HeatingCoil.FuelGroup IsNot Nothing Then hHeat.SetHeatingGroup(member.HeatingCoil.FuelGroup.TPDObject)
            If member.HeatingCoil.HeatingGroup IsNot Nothing Then hHeat.SetHeatingGroup(member.HeatingCoil.HeatingGroup.TPDObject)
            hHeat.Duty.Type = TPD.tpdSizedVariable.tpdVarAutosize

            ' Add ductwork
            s.AddDuct(jct1, 1, exch, 1)
            s.AddDuct(exch, 1, hHeat, 1)
            ' Kept because xuAsCtrl senses this duct, just after the added heater.
            Dim ductDi1a As TPD.Duct = s.AddDuct(hHeat, 1, tFan, 1)
            s.AddDuct(tFan, 1, iDiv2, 1)
            s.AddDuct(iDiv2, 1, cc, 1)
            s.AddDuct(cc, 1, hc, 1)
            s.AddDuct(hc, 1, fdb, 1)
            s.AddDuct(fdb, 1, zone, 1)
            ' Kept so that routing nodes can be added to the return duct from the zone.
            Dim ductDi1b As TPD.Duct = s.AddDuct(zone, 1, jct4, 1)
            s.AddDuct(jct4, 1, iDiv2, 1)
            s.AddDuct(jct4, 1, xFan, 1)
            Dim ductDi2 As TPD.Duct = s.AddDuct(xFan, 1, exch, 2)    ' DuctDI between extract fan and exch(pos = 2)
            s.AddDuct(exch, 2, jct2, 1)

            'Add Nodes to ductwork from zone to junction
            ductDi1b.AddNode(730, 100)
            ductDi1b.AddNode(730, 210)

            fdb.Pressure = 1000     'pascals
            fdb.DesignFlowRate.Value = member.TerminalFlowRate

            fdb.HeatGainFactor = 0 'no heat gain
            ' A heat gain factor of 0 and an efficiency of 1 stop this fan from adding heat to the
            ' air stream.
            fdb.OverallEfficiency.Value = 1

            'Create the controls
            '--------------------
            suppCtrlMain.AddControlArc(hc).AddNode(490, 140)
            dqgCtrl.AddControlArc(cc).AddNode(450, 160)

            Dim controlArc1 As TPD.ControlArc
            ' ldbHeating is chained into dqgCtrl on port 0 and is reverse acting, with a very
            ' small setpoint and band.
            controlArc1 = ldbHeating.AddChainArc(dqgCtrl)

            With ldbHeating
                .ControlType = TPD.tpdControlType.tpdCtrlReverseActing
                .Setpoint = 0.001
                .Band = 0.001
            End With
            controlArc1.ControlPort = 0

            ' extAsCtrl drives the exchanger and chains to ldbHeating on port 0, xuAsCtrl on port
            ' 1 and suAsCtrl on port 2. The arc variables are numbered out of order, so go by the
            ' ControlPort values when changing them.
            extAsCtrl.AddControlArc(exch)
            Dim controlArc2 As TPD.ControlArc
            controlArc2 = extAsCtrl.AddChainArc(ldbHeating)
            Dim controlArc3 As TPD.ControlArc
            controlArc3 = extAsCtrl.AddChainArc(suAsCtrl)
            Dim controlArc4 As TPD.ControlArc
            controlArc4 = extAsCtrl.AddChainArc(xuAsCtrl)
            extAsCtrl.ControlType = TPD.tpdControlType.tpdCtrlDirectActing
            controlArc2.ControlPort = 0
            controlArc4.ControlPort = 1
            controlArc3.ControlPort = 2

            ' Add sensor Arcs to the AS Controllers
            suAsCtrl.SensorArc1 = suAsCtrl.AddSensorArc(ductDi2)
            SetupASCtrl(suAsCtrl, tpdxEnums.CtrlSetup.AlwaysReturnOne, 0, 0)
            xuAsCtrl.SensorArc1 = xuAsCtrl.AddSensorArc(ductDi1a)
            SetupASCtrl(xuAsCtrl, tpdxEnums.CtrlSetup.TempHighZero, 16.49, 0.5)

            ' Bitwise Or sets only the lowest flag bit and leaves every other exchanger flag as it
            ' was.
            exch.Flags = exch.Flags Or 1

            ' Both zone sensors use port 1 of the zone. The dqg side uses ThermUL at +0.25 and the
            ' supp side uses ThermLL at -0.25, each with a 0.5 band.
            Dim dqgSensor As TPD.SensorArc = dqgCtrl.AddSensorArcToComponent(zone, 1)
            dqgSensor.AddNode(645, 160)
            dqgCtrl.SensorArc1 = dqgSensor
            SetupASCtrl(dqgCtrl, tpdxEnums.CtrlSetup.ThermUL, 0.25, 0.5)
            Dim suppSensor As TPD.SensorArc = suppCtrlMain.AddSensorArcToComponent(zone, 1)
            suppSensor.AddNode(645, 140)
            suppCtrlMain.SensorArc1 = suppSensor
            SetupASCtrl(suppCtrlMain, tpdxEnums.CtrlSetup.ThermLL, -0.25, 0.5)

            ' Day types are numbered from 1, and every controller is registered for every day type
            ' in the plant calendar.
            For dayIdx As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
                Dim dayType As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(dayIdx)
                dqgCtrl.AddDayType(dayType)
                suppCtrlMain.AddDayType(dayType)
                suAsCtrl.AddDayType(dayType)
                xuAsCtrl.AddDayType(dayType)
                extAsCtrl.AddDayType(dayType)
                ldbHeating.AddDayType(dayType)
            Next

        Next

    End Sub

    ''' <summary>
    ''' Builds a single system from Members(0), so at least one member is needed. The first member
    ''' alone supplies the exchanger and pre-heat coil used for the shared layout.
    ''' </summary>
    Public Sub ExportOther(ByVal plant As TPD.PlantRoom)

        'Generate the empty Simple System
        '--------------------------------
        Dim s As TPD.System = plant.AddSystem
        ' Stores the TPD system GUID on this system, which RetreieveResults later checks.
        GUID = s.GUID
        s.Name = TypeStr & " - " & Name
        Dim member As sysVRFMechVentMember = Members(0)

        Dim jct1 As TPD.Junction = s.AddJunction
        Dim jct2 As TPD.Junction = s.AddJunction
        ' Placeholder fans and a placeholder zone. Each member's own data is written onto the
        ' group's copies of them at the end of this method.
        Dim xFan As TPD.Fan = s.AddFan
        Dim tFan As TPD.Fan = s.AddFan
        Dim zone As TPD.SystemZone = s.AddSystemZone
        Dim exch As TPD.Exchanger = member.Exchanger.Export(s, True)

        jct1.SetPosition(100, 110)
        jct2.SetPosition(100, 190)
        exch.SetPosition(160, 100)
        xFan.SetPosition(240, 100)
        tFan.SetPosition(240, 190)
        zone.SetPosition(360, 80)
        tFan.SetDirection(TPD.tpdDirection.Left)
        jct2.SetDirection(TPD.tpdDirection.Left)

        'Heating Coil
        Dim hc As TPD.HeatingCoil = Nothing
        Dim ductDi1a As TPD.Duct
        ' ductDi1a is always the duct that enters exchanger port 1, whether or not a pre-heat coil
        ' sits in front of it. This keeps the suAsCtrl sensor at the same point in both cases.
        If member.PreHeatCoil.Enabled Then
            hc = member.PreHeatCoil.Export(s, True)
            hc.SetPosition(130, 100)
            s.AddDuct(jct1, 1, hc, 1)
            ductDi1a = s.AddDuct(hc, 1, exch, 1)
        Else
            ductDi1a = s.AddDuct(jct1, 1, exch, 1)
        End If

        'DuctDI between Exch and Fan 1
        s.AddDuct(exch, 1, xFan, 1)
        s.AddDuct(xFan, 1, zone, 1)
        Dim ductZone As TPD.Duct = s.AddDuct(zone, 1, tFan, 1)       'DuctDI between Zone and extract fan
        Dim ductDi1b As TPD.Duct
        ' Duct from the second placeholder fan to exchanger port 2. suAsCtrl compares its
        ' temperature with ductDi1a.
        ductDi1b = s.AddDuct(tFan, 1, exch, 2)    'DuctDI between extract coming back and main
        s.AddDuct(exch, 2, jct2, 1)       'DuctDI between Exch and extract dct (connecting back to the main)
        ductZone.AddNode(440, 110)
        ductZone.AddNode(440, 210)

        'Now create the controllers
        Dim tFanCtrlMain As TPD.Controller = s.AddController
        Dim dqgCtrl As TPD.Controller = s.AddController

        Dim suAsCtrl As TPD.Controller = s.AddController
        Dim xuAsCtrl As TPD.Controller = s.AddController

        suAsCtrl.SetPosition(150, 280)
        xuAsCtrl.SetPosition(265, 250)
        tFanCtrlMain.SetPosition(380, 280)
        dqgCtrl.SetPosition(350, 250)

        'Create the controls
        xuAsCtrl.AddControlArc(exch)
        Dim controlArc2 As TPD.ControlArc
        controlArc2 = xuAsCtrl.AddChainArc(suAsCtrl)
        Dim controlArc3 As TPD.ControlArc
        controlArc3 = xuAsCtrl.AddChainArc(tFanCtrlMain)
        Dim controlArc4 As TPD.ControlArc
        controlArc4 = xuAsCtrl.AddChainArc(dqgCtrl)
        With xuAsCtrl
            .ControlType = TPD.tpdControlType.tpdCtrlDirectActing
        End With

        controlArc2.ControlPort = 0
        controlArc3.ControlPort = 1
        controlArc4.ControlPort = 2

        suAsCtrl.SensorArc1 = suAsCtrl.AddSensorArc(ductDi1a)
        suAsCtrl.SensorArc2 = suAsCtrl.AddSensorArc(ductDi1b)

        ' TempDifference uses both sensor arcs set just above, with 0.5 passed as both setpoint
        ' and band.
        SetupASCtrl(suAsCtrl, tpdxEnums.CtrlSetup.TempDifference, 0.5, 0.5)

        tFanCtrlMain.SensorArc1 = tFanCtrlMain.AddSensorArcToComponent(zone, 1)

        SetupASCtrl(tFanCtrlMain, tpdxEnums.CtrlSetup.ThermUL, 0, 0.5)

        dqgCtrl.SensorArc1 = dqgCtrl.AddSensorArcToComponent(zone, 1)

        SetupASCtrl(dqgCtrl, tpdxEnums.CtrlSetup.ThermLL, 0, 0.5)


        For n As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
            Dim dayType As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(n)
            suAsCtrl.AddDayType(dayType)
            dqgCtrl.AddDayType(dayType)
            tFanCtrlMain.AddDayType(dayType)
            xuAsCtrl.AddDayType(dayType)
        Next

        ' The component list for the group must match what was created above. The count is 6, or 7
        ' with the pre-heat coil appended at the end, and it also sets the stride used to find
        ' each member's copies.
        Dim comps(5) As TPD.SystemComponent
        comps(0) = jct1
        comps(1) = jct2
        comps(2) = exch
        comps(3) = xFan
        comps(4) = tFan
        comps(5) = zone
        Dim compCount As Short = 6
        If member.PreHeatCoil.Enabled Then
            ' ReDim Preserve keeps the six entries already set and adds one slot.
            ReDim Preserve comps(6)
            comps(6) = hc
            compCount = 7
        End If


        Dim ctrls(3) As TPD.Controller

        ctrls(0) = suAsCtrl
        ctrls(1) = tFanCtrlMain
        ctrls(2) = dqgCtrl
        ctrls(3) = xuAsCtrl

        Dim grp As TPD.ComponentGroup = s.AddGroup(comps, ctrls)
        ' The group is repeated once per member, so 3 members give 3 copies of every listed
        ' component and controller.
        grp.SetMultiplicity(Members.Count)

        For Each ZCI As sysVRFMechVentMember In Members
            ZCI.ExtractFan.FlowRate = ZCI.FreshAirFan.FlowRate
            ' Each member's copy of the group takes compCount consecutive component slots. For
            ' example, the member at index 1 with compCount 6 uses slots 10, 11 and 12; with the
            ' pre-heat coil, compCount 7 moves them to 11, 12 and 13.
            Dim exf As TPD.Fan = ZCI.FreshAirFan.Export(grp.GetComponent(Members.IndexOf(ZCI) * compCount + 4), False)
            Dim exx As TPD.Fan = ZCI.ExtractFan.Export(grp.GetComponent(Members.IndexOf(ZCI) * compCount + 5), False)

            ' The zone export is given the fresh air fan and the terminal fan so that they are
            ' part of the zone export.
            Dim ZnCommon As TPD.SystemZone = ZCI.Zone.Export(grp.GetComponent(Members.IndexOf(ZCI) * compCount + 6), False, ZCI.FreshAirFan, ZCI.Fan)

            Dim fcu As TPD.DXCoilUnit = (New compFanCoilUnit(ZCI, ZCI.Fan, ZCI.HeatingCoil, ZCI.CoolingCoil, tpdxEnums.ZoneCompPositionType.Terminal, True)).Export(ZnCommon, True)
            ' For a sized terminal fan, both flow sizing values take the fan's SizingDeltaT, and
            ' each coil's design condition is added only if it exists.
            If ZCI.Fan.FanType = tpdxEnums.FanType.Sized Then
                ZnCommon.FlowRate.SizeValue1 = ZCI.Fan.SizingDeltaT
                ZnCommon.FlowRate.SizeValue2 = ZCI.Fan.SizingDeltaT
                If ZCI.HeatingCoil.DesignCondition IsNot Nothing Then ZnCommon.FlowRate.AddDesignCondition(ZCI.HeatingCoil.DesignCondition.TPDObject)
                If ZCI.CoolingCoil.DesignCondition IsNot Nothing Then ZnCommon.FlowRate.AddDesignCondition(ZCI.CoolingCoil.DesignCondition.TPDObject)
            End If
            fcu.DesignFlowType = TPD.tpdFlowRateType.tpdFRTInvalid 'This is because my DesignZonePotentialFlowRate will size the Terminal Fan for both the terminal Fan and the DX Coil Units
            exf.DesignFlowType = TPD.tpdFlowRateType.tpdFRTNullDemand 'As I only want to USE the fans design flow (extract) for the units' min flow rate and nothing else.
            exx.DesignFlowType = TPD.tpdFlowRateType.tpdFRTNullDemand 'As I only want to USE the fans design flow (extract) for the units' min flow rate and nothing else.
            ' This is set on every pass, so the system ends with the last member's multiplicity.
            s.Multiplicity = ZCI.Multiplicity
            fcu.ZonePosition = TPD.tpdZoneComponentPosition.tpdZoneCompTerminal
            ' Dump all demanded ducts that result from the DX Coil Unit as they automatically connect to TPD's standard terminal heating/cooling vents
            fcu.CoolingDuty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
            fcu.HeatingDuty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
        Next

    End Sub

    ''' <summary>
    ''' Setting cln.Zones below runs the Zones setter, which creates one bare member per zone. The
    ''' loop after it fills each member from this system's matching member.
    ''' </summary>
    Public Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim cln As New sysVRFMechVent(model)
        cln.Description = Description
        cln.Multiplicity = Multiplicity
        cln.Name = Name
        cln.GUID = GUID
        cln.ExcludeFromExport = ExcludeFromExport

        Dim newZones As New ObjectModel.Collection(Of Zone)

        For Each zone As Zone In Me.Zones
            ' Looks up each zone by GUID in the supplied map of cloned zones. Dictionary.Item
            ' throws KeyNotFoundException if a zone is missing from it.
            newZones.Add(zones.Item(zone.GUID))
        Next

        cln.Zones = newZones


        For Each member As sysVRFMechVentMember In cln.Members
            ' Pairs the cloned member with its source member by the zone GUID, which the zone
            ' clone keeps.
            Dim deMember As sysVRFMechVentMember = FindMemberByGUID(member.Zone.GUID)
            With member
                .Description = deMember.Description
                ' Unlike AddZone, the dcs and grps maps are passed, so design conditions and
                ' groups are remapped to their cloned counterparts.
                .ExtractFan = deMember.ExtractFan.Clone(member, dcs, grps)
                .FreshAirFan = deMember.FreshAirFan.Clone(member, dcs, grps)
                .HeatingCoil = deMember.HeatingCoil.Clone(member, dcs, grps)
                .CoolingCoil = deMember.CoolingCoil.Clone(member, dcs, grps)
                .Exchanger = deMember.Exchanger.Clone(member, dcs, grps)
                .TerminalFlowRate = deMember.TerminalFlowRate
                .PreHeatCoil = deMember.PreHeatCoil.Clone(member, dcs, grps)
                .Fan = deMember.Fan.Clone(member, dcs, grps)
                Dim member2 As HVACSystemMember = CType(member, HVACSystemMember)
                ' Copies extra extract options onto the cloned member before its components are
                ' initialised.
                deMember.CopyAdditionalExtractOptionsToArgObject(member2, grps, dcs)
                member = CType(member2, sysVRFMechVentMember)
                member.InitComponents()
                member.Zone.System = cln
            End With
        Next

        ' A null RegsObject stays null on the clone.
        If RegsObject IsNot Nothing Then
            cln.RegsObject = RegsObject.Clone(model)
        End If

        Return cln
    End Function

    Public Overrides Sub UpdatePropertyTransferStore()
        ' The store is created on first use and then reused, so values from an earlier call stay
        ' unless overwritten here.
        If Me.PropertyTransferStore Is Nothing Then Me.PropertyTransferStore = New PropertyTransferStore
        Try
            ' Only the first member is read; other members may hold different values that are not
            ' captured.
            Dim member As sysVRFMechVentMember = Members(0)
            PropertyTransferStore.SupplyFanSet = True
            PropertyTransferStore.SupplyFanSFP = member.FreshAirFan.SFP
            PropertyTransferStore.SupplyFanHeatGain = member.FreshAirFan.HeatGainFactor
            PropertyTransferStore.ExtractFanSet = True
            PropertyTransferStore.ExtractFanSFP = member.ExtractFan.SFP
            PropertyTransferStore.ExtractFanHeatGain = member.ExtractFan.HeatGainFactor
            PropertyTransferStore.ExchangerSet = True
            PropertyTransferStore.ExchangerSensEff = member.Exchanger.SensibleEfficiency
            PropertyTransferStore.ExchangerLateEff = member.Exchanger.LatentEfficiency
            PropertyTransferStore.TerminalFanSet = True
            ' Exactly one flow field is written, chosen by fan type, and a Sized fan writes none.
            ' The size type is always stored, so ApplyPropertyTransferStore can restore it.
            If member.Fan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                PropertyTransferStore.TerminalFanFlowRateACH = member.Fan.FlowRateACH
            ElseIf member.Fan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                PropertyTransferStore.TerminalFanFlowPerArea = member.Fan.FlowRatePerMetreSq
            ElseIf member.Fan.FanType <> tpdxEnums.FanType.Sized Then
                PropertyTransferStore.TerminalFanFlowRate = member.Fan.FlowRate
            End If
            PropertyTransferStore.TerminalFanSFP = member.Fan.SFP
            PropertyTransferStore.TerminalFanHeatGain = member.Fan.HeatGainFactor
            PropertyTransferStore.TerminalFanFlowSizeType = member.Fan.FanType

            If LCUKBR() Then  'Amend the PropertyTransfer object
                PropertyTransferStore.AmendForUKBR()
            End If
        Catch
            DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            With PropertyTransferStore
                ' Each group of settings applies only if its Set flag is true, and then it goes to
                ' every member, not only the first.
                If .SupplyFanSet Then
                    For Each member As sysVRFMechVentMember In Members
                        member.FreshAirFan.SFP = .SupplyFanSFP
                        member.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                    Next
                End If

                If .ExtractFanSet Then
                    For Each member As sysVRFMechVentMember In Members
                        member.ExtractFan.SFP = .ExtractFanSFP
                        member.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                    Next
                End If
                If .ExchangerSet Then
                    For Each member As sysVRFMechVentMember In Members
                        member.Exchanger.SensibleEfficiency = .ExchangerSensEff
                        member.Exchanger.LatentEfficiency = .ExchangerLateEff
                    Next
                End If
                If .TerminalFanSet Then
                    For Each member As sysVRFMechVentMember In Members
                        member.Fan.SFP = .TerminalFanSFP
                        ' A zero value means that flow was not captured, so the member's current
                        ' value is left alone. For example, an ACH-based store has only
                        ' TerminalFanFlowRateACH nonzero, so only that field is written.
                        If .TerminalFanFlowRateACH <> 0 Then member.Fan.FlowRateACH = .TerminalFanFlowRateACH
                        If .TerminalFanFlowRate <> 0 Then member.Fan.FlowRate = .TerminalFanFlowRate
                        If .TerminalFanFlowPerArea <> 0 Then member.Fan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                        member.Fan.HeatGainFactor = .TerminalFanHeatGain
                        'sets the size type last because some setting of flow rates changes the fan type
                        member.Fan.FanType = .TerminalFanFlowSizeType
                    Next
                End If
            End With
        Catch
            ' On any failure the base implementation runs, after any members already updated have
            ' kept their new values.
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' InitComponents runs only after a read, once the base has loaded the node; writing needs
        ' no extra step.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub


    Public Overrides Sub RetreieveResults(ByVal tpdSystem As TPD.System)

        ' Checking for the correct system comes here...
        If tpdSystem.GUID <> GUID Then Throw New Exception("Retreiving Results for the incorrect air side system!")

        For Each member As sysVRFMechVentMember In Members
            ' Each member's heating coil GUID is used to find the matching component in the TPD
            ' system, and that member's heating demand results are read from it.
            member.RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(member.HeatingCoil.GUID))

        Next
    End Sub

End Class
