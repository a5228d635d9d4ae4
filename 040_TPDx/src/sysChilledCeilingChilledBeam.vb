' Models a system type in which each zone gets its own member holding a fresh-air fan, an extract
' fan, a heat exchanger, and heating, cooling and preheat coils, and turns those members into
' plant-room systems through the TPD library. The zone list and the member list are kept in step:
' setting Zones or calling AddZone creates a member for each new zone, and the setter also drops
' members whose zone has gone. Export picks one of two builders by client and regulations country.
' Each builder adds one TPD system per member, exports the member's components into it, joins them
' with ducts, and wires up controllers, sensor arcs and day types. Clone rebuilds the zone list
' first, so the setter creates members before component settings are copied across; the property
' transfer store methods read from the first member and write to every member.
Imports System.ComponentModel
Imports CYDAFEN.TPDInterfaces
Imports TPDx.tpdxEnums

Public Class sysChilledCeilingChilledBeam
    Inherits HVACSystem

    ''' <summary>
    ''' Supplies the localised label that TypeStr returns.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Sub New()
    End Sub

    ''' <summary>
    ''' Browsable(False) hides this from the property grid; the value is a constant for this class.
    ''' </summary>
    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides ReadOnly Property Type As SystemType
        Get
            Return SystemType.sysChilledCeilingChilledBeam
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            ' Both export builders put this text before each system name, so changing the resource
            ' text changes every exported name.
            Return rm.GetString("LBL_ActiveChilledBeam")
        End Get
    End Property

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides Property Zones As ObjectModel.Collection(Of Zone)
        Get
            ' Reads the base field directly. The setter below assigns through the base property
            ' and then reads the list back through this getter.
            Return MyBase.ZonesField
        End Get
        Set(ByVal value As ObjectModel.Collection(Of Zone))
            MyBase.Zones = value

            ' Walks backwards so that removing a member does not shift items not yet visited.
            ' Example: with members for zones A, B and C and a new list of B and D, this loop
            ' removes C, then A, and keeps B.
            For zn As Integer = Members.Count - 1 To 0 Step -1
                Dim m As sysChilledCeilingChilledBeamMember = Members.Item(zn)
                If Zones.Contains(m.Zone) = False Then Members.Remove(m)
            Next

            ' Any listed zone still without a member gets a blank one, so in the example D gets a
            ' new member. Unlike AddZone, no settings are copied from an existing member here.
            For zn As Integer = Zones.Count - 1 To 0 Step -1
                Dim _zone As Zone = Zones.Item(zn)
                ' Each zone is pointed back at this system even when its member already exists.
                _zone.System = Me

                ' Check if member already exists for this zone 
                Dim bFound As Boolean = False

                For m As Integer = 0 To Members.Count - 1
                    ' The test compares references, so a different Zone instance holding equal
                    ' data still counts as a new zone.
                    If Members.Item(m).Zone Is _zone Then
                        bFound = True
                        Exit For
                    End If
                Next

                If bFound = False Then
                    Dim mem As New sysChilledCeilingChilledBeamMember(Me, False)
                    mem.Zone = _zone
                    Members.Add(mem)
                End If

            Next zn

        End Set
    End Property
    Public Overrides Sub AddZone(ByVal _zone As Zone)
        ' Does nothing for a zone that is already listed, so calling this twice with one zone adds
        ' no duplicate zone or member.
        If Zones.Contains(_zone) = False Then
            Zones.Add(_zone)
            _zone.System = Me

            ' Check if member already exists for this zone  
            Dim bFound As Boolean = False

            For m As Integer = 0 To Members.Count - 1
                If Members.Item(m).Zone Is _zone Then
                    bFound = True
                    Exit For
                End If
            Next

            If bFound = False Then
                Dim mem As New sysChilledCeilingChilledBeamMember(Me, False)

                mem.Zone = _zone
                ' The first member acts as a template. Components are cloned from it, with Nothing
                ' for the maps, while groups are assigned by reference, so the new member shares
                ' the template's groups. With no members yet, the new member keeps the defaults
                ' from its constructor.
                If Members.Count > 0 Then
                    Dim om As sysChilledCeilingChilledBeamMember = Members.First
                    mem.Description = om.Description
                    mem.ExtractFan = om.ExtractFan.Clone(Me, Nothing, Nothing, Nothing)
                    mem.FreshAirFan = om.FreshAirFan.Clone(Me, Nothing, Nothing, Nothing)
                    mem.HeatingCoil = om.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing)
                    mem.CoolingCoil = om.CoolingCoil.Clone(Me, Nothing, Nothing, Nothing)
                    mem.Exchanger = om.Exchanger.Clone(Me, Nothing, Nothing, Nothing)
                    mem.PreHeatCoil = om.PreHeatCoil.Clone(Me, Nothing, Nothing, Nothing)
                    ' Each group is copied only when the template has one set; otherwise the
                    ' cloned component keeps whatever it already holds.
                    If Not om.ExtractFan.ElecGroup Is Nothing Then mem.ExtractFan.ElecGroup = om.ExtractFan.ElecGroup
                    If Not om.FreshAirFan.ElecGroup Is Nothing Then mem.FreshAirFan.ElecGroup = om.FreshAirFan.ElecGroup
                    If Not om.HeatingCoil.HeatingGroup Is Nothing Then mem.HeatingCoil.HeatingGroup = om.HeatingCoil.HeatingGroup
                    If Not om.CoolingCoil.CoolGroup Is Nothing Then mem.CoolingCoil.CoolGroup = om.CoolingCoil.CoolGroup
                    If Not om.PreHeatCoil.HeatingGroup Is Nothing Then mem.PreHeatCoil.HeatingGroup = om.PreHeatCoil.HeatingGroup
                    ' Called once every component has been replaced, the same sequence Clone
                    ' follows before it sets the parent objects.
                    mem.InitComponents()
                    '' Assign parent object to components
                    mem.HeatingCoil.ParentObject = Me
                    mem.CoolingCoil.ParentObject = Me

                    mem.Zone.System = Me

                End If

                Members.Add(mem)
            End If
        End If
    End Sub


    Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        ' The NI builder is used only when both conditions hold. A UKBRStudio launch with any
        ' other country, or any other client, goes to ExportOther.
        If tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio AndAlso Model.RegsCountry = RegsType.NI Then
            ExportNIBR(doc, plant)
        Else
            ExportOther(doc, plant)
        End If

    End Sub
    Public Sub ExportNIBR(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        ' Builds one TPD system per member, so a system with three zones produces three plant
        ' systems. Each is named from TypeStr and the zone name and carries the member's
        ' multiplicity.
        For Each mem As sysChilledCeilingChilledBeamMember In Members
            ' Balances the air: the extract fan takes the fresh-air flow before either fan is
            ' exported, replacing any extract flow held on the member.
            mem.ExtractFan.FlowRate = mem.FreshAirFan.FlowRate

            Dim pSys As TPD.System = CType(plant, TPD.IPlantRoom).AddSystem

            mem.GUID = pSys.GUID
            pSys.Multiplicity = mem.Multiplicity
            pSys.Name = Me.TypeStr & " - " & mem.Zone.Name

            Dim junA1 As TPD.Junction = pSys.AddJunction
            Dim junA2 As TPD.Junction = pSys.AddJunction
            Dim junB1 As TPD.Junction = pSys.AddJunction
            Dim junB2 As TPD.Junction = pSys.AddJunction

            ' Each member component exports itself into pSys; the casts expect Export to return
            ' the matching TPD type.
            Dim pH As TPD.HeatingCoil = CType(mem.HeatingCoil.Export(pSys, True), TPD.HeatingCoil)
            Dim pC As TPD.CoolingCoil = CType(mem.CoolingCoil.Export(pSys, True), TPD.CoolingCoil)
            Dim pHX As TPD.Exchanger = CType(mem.Exchanger.Export(pSys, True), TPD.Exchanger)
            Dim pFan1 As TPD.Fan = CType(mem.FreshAirFan.Export(pSys, True), TPD.Fan)
            Dim pFan2 As TPD.Fan = CType(mem.ExtractFan.Export(pSys, True), TPD.Fan)

            ' The terminal fan has no counterpart on the member; it is set up from the member's
            ' TerminalFlowRate further down.
            Dim pFanTerminal As TPD.Fan = pSys.AddFan

            Dim pSysZone As TPD.SystemZone = mem.Zone.Export(pSys, True)

            junA1.SetPosition(100, 110)
            junA2.SetPosition(100, 190)
            junB1.SetPosition(360, 100)
            junB2.SetPosition(360, 200)
            pH.SetPosition(480, 90)
            pC.SetPosition(440, 90)
            pHX.SetPosition(160, 100)
            pFan1.SetPosition(240, 100)
            pFan2.SetPosition(240, 190)
            pFanTerminal.SetPosition(520, 90)
            pSysZone.SetPosition(630, 70)
            pFan2.SetDirection(CType(1, TPD.tpdDirection))
            junA2.SetDirection(CType(1, TPD.tpdDirection))
            junB2.SetDirection(CType(1, TPD.tpdDirection))

            Dim cH As TPD.Controller = pSys.AddController
            Dim cC As TPD.Controller = pSys.AddController
            Dim cF1 As TPD.Controller = pSys.AddController
            Dim cF2 As TPD.Controller = pSys.AddController
            Dim cHx As TPD.Controller = pSys.AddController
            Dim cCHWV As TPD.Controller = pSys.AddController
            cH.SetPosition(590, 130)
            cC.SetPosition(560, 150)
            cF1.SetPosition(150, 280)
            cF2.SetPosition(380, 280)
            cHx.SetPosition(265, 250)
            cCHWV.SetPosition(400, 160)
            'Add Preheat coil
            Dim pHeatCool As TPD.HeatingCoil = Nothing
            ' In this layout a new heating coil is always added between the exchanger and the
            ' fresh-air fan. Its 16.49 setpoint equals the threshold given to cF2 below.
            pHeatCool = pSys.AddHeatingCoil
            pHeatCool.SetPosition(210, 100)
            pHeatCool.Setpoint.Value = 16.49

            ' The three checks run in this order, so when several groups are set, the HeatingGroup
            ' call is made last.
            If mem.HeatingCoil.ElecGroup IsNot Nothing Then
                pHeatCool.SetHeatingGroup(mem.HeatingCoil.ElecGroup.TPDObject)
            End If
            If mem.HeatingCoil.FuelGroup IsNot Nothing Then
                pHeatCool.SetHeatingGroup(mem.HeatingCoil.FuelGroup.TPDObject)
            End If
            If mem.HeatingCoil.HeatingGroup IsNot Nothing Then
                pHeatCool.SetHeatingGroup(mem.HeatingCoil.HeatingGroup.TPDObject)
            End If
            pHeatCool.Duty.Type = 0
            'Export all the component interconnections
            '1. Export all the component interconnections
            '--------------------------------------------
            'Export main zonal supply/return
            pSys.AddDuct(junA1, 1, pHX, 1)
            ' Together with the line above, this forms the supply path: junA1, exchanger port 1,
            ' preheat coil, fresh-air fan, junB1, cooling coil, heating coil, terminal fan, zone,
            ' junB2. On the return side, junB2 loops back to junB1 and also feeds the extract fan,
            ' which passes through exchanger port 2 to junA2.
            pSys.AddDuct(pHX, 1, pHeatCool, 1)
            ' pDT1 and pDT3 are kept as the ducts that the fan controllers sense; pDT2 is kept
            ' only so that nodes can be added to it.
            Dim pDT1 As TPD.Duct = pSys.AddDuct(pHeatCool, 1, pFan1, 1)
            pSys.AddDuct(pFan1, 1, junB1, 1)
            pSys.AddDuct(junB1, 1, pC, 1)
            pSys.AddDuct(pC, 1, pH, 1)
            pSys.AddDuct(pH, 1, pFanTerminal, 1)
            pSys.AddDuct(pFanTerminal, 1, pSysZone, 1)
            Dim pDT2 As TPD.Duct = pSys.AddDuct(pSysZone, 1, junB2, 1)

            pSys.AddDuct(junB2, 1, junB1, 1)
            pSys.AddDuct(junB2, 1, pFan2, 1)

            Dim pDT3 As TPD.Duct = pSys.AddDuct(pFan2, 1, pHX, 2)
            pSys.AddDuct(pHX, 2, junA2, 1)

            pDT2.AddNode(730, 100)
            pDT2.AddNode(730, 210)

            pFanTerminal.Pressure = 1000
            pFanTerminal.DesignFlowRate.Value = mem.TerminalFlowRate
            pFanTerminal.HeatGainFactor = 0
            pFanTerminal.OverallEfficiency.Value = 1


            '2. Export all the controls, sensing arcs
            '-----------------------------------------
            Dim caH As TPD.ControlArc = cH.AddControlArc(pH)
            caH.AddNode(490, 140)
            Dim caC As TPD.ControlArc = cC.AddControlArc(pC)
            caC.AddNode(450, 160)


            ' Chain arcs link controllers rather than components: cCHWV chains to cC, and cHx
            ' chains to cCHWV, cF1 and cF2.
            Dim ccCHWV As TPD.ControlArc = cCHWV.AddChainArc(cC)
            cCHWV.ControlType = 7 'Chilled Ceiling primary control
            cCHWV.Setpoint = 0.001 'Primary chilled energy (W) to zero
            cCHWV.Band = 0.001
            ccCHWV.ControlPort = 0

            'Controller for the heat exchanger
            Dim caHX As TPD.ControlArc = cHx.AddControlArc(pHX)
            Dim ccHX As TPD.ControlArc = cHx.AddChainArc(cCHWV)

            Dim ccF1 As TPD.ControlArc = cHx.AddChainArc(cF1)

            Dim ccF2 As TPD.ControlArc = cHx.AddChainArc(cF2)

            cHx.ControlType = 5
            ' Ports 0, 1 and 2 are given to the chains toward cCHWV, cF2 and cF1 respectively.
            ccHX.ControlPort = 0
            ccF2.ControlPort = 1
            ccF1.ControlPort = 2

            ' cF1 senses the extract duct entering exchanger port 2. cF2 senses the duct leaving
            ' the preheat coil, with a threshold of 16.49, the same value as the preheat setpoint.
            Dim saF1 As TPD.SensorArc = cF1.AddSensorArc(pDT3)
            cF1.SensorArc1 = saF1
            tpdxMisc.SetupASCtrl(cF1, tpdxEnums.CtrlSetup.AlwaysReturnOne, 0, 0)
            Dim saF2 As TPD.SensorArc = cF2.AddSensorArc(pDT1)
            cF2.SensorArc1 = saF2
            tpdxMisc.SetupASCtrl(cF2, tpdxEnums.CtrlSetup.TempHighZero, 16.49, 1)

            'If pro:CorrectExchangerBypassFraction is True then the value set in pHX.ByPass DayProfile should be used.      

            pHX.Flags = pHX.Flags Or 1
            ' Both zone controllers sense port 1 of the system zone, each through its own arc.
            Dim ccEx1 As TPD.SensorArc = cC.AddSensorArcToComponent(pSysZone, 1)
            ccEx1.AddNode(645, 160)
            cC.SensorArc1 = ccEx1
            tpdxMisc.SetupASCtrl(cC, tpdxEnums.CtrlSetup.ThermUL, 0, 1)
            Dim ccEx2 As TPD.SensorArc = cH.AddSensorArcToComponent(pSysZone, 1)
            ccEx2.AddNode(645, 140)
            cH.SensorArc1 = ccEx2
            tpdxMisc.SetupASCtrl(cH, tpdxEnums.CtrlSetup.ThermLL, 0, 1)


            Dim iC As Integer
            ' Day types are numbered from 1 up to the count, and all six controllers get every one
            ' of them; an empty calendar leaves the controllers with none.
            For iC = 1 To plant.GetEnergyCentre().GetCalendar().GetDayTypeCount()
                Dim dayType As TPD.PlantDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(iC)
                cC.AddDayType(dayType)
                cH.AddDayType(dayType)
                cF1.AddDayType(dayType)
                cF2.AddDayType(dayType)
                cHx.AddDayType(dayType)
                cCHWV.AddDayType(dayType)
            Next

        Next
    End Sub
    Public Sub ExportOther(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        For Each mem As sysChilledCeilingChilledBeamMember In Me.Members
            ' Same balanced-flow rule as in the NI builder.
            mem.ExtractFan.FlowRate = mem.FreshAirFan.FlowRate

            Dim pSys As TPD.System = CType(plant, TPD.IPlantRoom).AddSystem

            mem.GUID = pSys.GUID
            pSys.Multiplicity = mem.Multiplicity
            pSys.Name = Me.TypeStr & " - " & mem.Zone.Name

            Dim junA1 As TPD.Junction = pSys.AddJunction
            Dim junA2 As TPD.Junction = pSys.AddJunction
            Dim junB1 As TPD.Junction = pSys.AddJunction
            Dim junB2 As TPD.Junction = pSys.AddJunction

            Dim pH As TPD.HeatingCoil = CType(mem.HeatingCoil.Export(pSys, True), TPD.HeatingCoil)
            Dim pC As TPD.CoolingCoil = CType(mem.CoolingCoil.Export(pSys, True), TPD.CoolingCoil)
            Dim pHX As TPD.Exchanger = CType(mem.Exchanger.Export(pSys, True), TPD.Exchanger)
            Dim pFan1 As TPD.Fan = CType(mem.FreshAirFan.Export(pSys, True), TPD.Fan)
            Dim pFan2 As TPD.Fan = CType(mem.ExtractFan.Export(pSys, True), TPD.Fan)

            Dim pFanTerminal As TPD.Fan = pSys.AddFan

            Dim pSysZone As TPD.SystemZone = mem.Zone.Export(pSys, True)

            ' Assigned only when the member's preheat coil is enabled.
            Dim pHeatCool As TPD.HeatingCoil

            Dim cH As TPD.Controller = pSys.AddController
            Dim cC As TPD.Controller = pSys.AddController
            Dim cF1 As TPD.Controller = pSys.AddController
            Dim cF2 As TPD.Controller = pSys.AddController
            Dim cHx As TPD.Controller = pSys.AddController

            junA1.SetPosition(100, 110)
            junA2.SetPosition(100, 190)
            junB1.SetPosition(360, 100)
            junB2.SetPosition(360, 200)
            pH.SetPosition(480, 90)
            pC.SetPosition(440, 90)
            pHX.SetPosition(160, 100)
            pFan1.SetPosition(240, 100)
            pFan2.SetPosition(240, 190)
            pFanTerminal.SetPosition(520, 90)
            pSysZone.SetPosition(630, 70)

            cH.SetPosition(590, 130)
            cC.SetPosition(560, 150)
            cF1.SetPosition(150, 280)
            cF2.SetPosition(380, 280)
            cHx.SetPosition(265, 250)

            pFan2.SetDirection(CType(1, TPD.tpdDirection))
            junA2.SetDirection(CType(1, TPD.tpdDirection))
            junB2.SetDirection(CType(1, TPD.tpdDirection))

            'Add Preheat coil
            'Export all the component interconnections
            '1. Export all the component interconnections
            '--------------------------------------------
            'Export main zonal supply/return
            Dim pDT1 As TPD.Duct
            ' pDT1 always ends up as the duct entering exchanger port 1: from the preheat coil
            ' when it is enabled, otherwise straight from junA1. cF1's first sensor arc therefore
            ' reads the same point in both cases.
            If mem.PreHeatCoil.Enabled = True Then
                pHeatCool = CType(mem.PreHeatCoil.Export(pSys, True), TPD.HeatingCoil)
                pHeatCool.SetPosition(130, 100)
                pSys.AddDuct(junA1, 1, pHeatCool, 1)
                pDT1 = pSys.AddDuct(pHeatCool, 1, pHX, 1)
            Else
                pDT1 = pSys.AddDuct(junA1, 1, pHX, 1)
            End If
            pSys.AddDuct(pHX, 1, pFan1, 1)
            pSys.AddDuct(pFan1, 1, junB1, 1)
            Dim pDT3 As TPD.Duct, pDT4 As TPD.Duct
            ' pDT2 (junB1 to the cooling coil) and pDT4 (cooling coil to heating coil) become
            ' cF2's two sensor arcs. pDT5 (extract fan to exchanger port 2) becomes cF1's second
            ' arc.
            Dim pDT2 As TPD.Duct = pSys.AddDuct(junB1, 1, pC, 1)
            pDT4 = pSys.AddDuct(pC, 1, pH, 1)
            pSys.AddDuct(pH, 1, pFanTerminal, 1)
            pSys.AddDuct(pFanTerminal, 1, pSysZone, 1)
            pDT3 = pSys.AddDuct(pSysZone, 1, junB2, 1)

            pSys.AddDuct(junB2, 1, junB1, 1)
            pSys.AddDuct(junB2, 1, pFan2, 1)

            Dim pDT5 As TPD.Duct = pSys.AddDuct(pFan2, 1, pHX, 2)
            pSys.AddDuct(pHX, 2, junA2, 1)

            ' The nodes go on pDT3, the zone-to-junB2 duct, at the same points used on pDT2 in the
            ' NI builder.
            pDT3.AddNode(730, 100)
            pDT3.AddNode(730, 210)

            pFanTerminal.Pressure = 1000
            pFanTerminal.DesignFlowRate.Value = mem.TerminalFlowRate
            pFanTerminal.HeatGainFactor = 0
            pFanTerminal.OverallEfficiency.Value = 1


            '2. Export all the controls, sensing arcs
            '-----------------------------------------
            Dim caH As TPD.ControlArc = cH.AddControlArc(pH)
            Dim caC As TPD.ControlArc = cC.AddControlArc(pC)
            Dim caHx As TPD.ControlArc = cHx.AddControlArc(pHX)
            ' Unlike the NI layout, cHx chains only to cF1 and cF2, and there is no fifth
            ' controller between the cooling controller and the exchanger.
            Dim ccHX As TPD.ControlArc = cHx.AddChainArc(cF1)
            Dim ccF1 As TPD.ControlArc = cHx.AddChainArc(cF2)

            Dim saH As TPD.SensorArc = cH.AddSensorArcToComponent(pSysZone, 1)
            Dim saC As TPD.SensorArc = cC.AddSensorArcToComponent(pSysZone, 1)
            ' cF1 reads the air entering the exchanger on each side, and cF2 reads the air before
            ' and after the cooling coil. Each takes two sensor arcs, where the NI layout gives
            ' its fan controllers one each.
            Dim saCF1 As TPD.SensorArc = cF1.AddSensorArc(pDT1)
            Dim saCF2 As TPD.SensorArc = cF1.AddSensorArc(pDT5)
            Dim saCF4 As TPD.SensorArc = cF2.AddSensorArc(pDT4)
            Dim saCF3 As TPD.SensorArc = cF2.AddSensorArc(pDT2)
            caH.AddNode(490, 140)
            caC.AddNode(450, 160)
            'SensorArc
            saC.AddNode(645, 160)
            saH.AddNode(645, 140)
            ' Cool Valve Arc
            cC.Band = 1
            cC.ControlType = 0
            cC.Gradient = 1
            cC.Max = 1
            cC.Min = 0
            cC.SensorArc1 = saC
            cC.SensorType = 8
            cC.SensorPresetType = 2
            'Heat Valve arc
            cH.Band = 1
            cH.ControlType = 0
            cH.Gradient = -1
            cH.Max = 1
            cH.Min = 0
            cH.SensorArc1 = saH
            cH.SensorType = 8
            cH.SensorPresetType = 1
            '  controller for the heat exchanger
            cHx.ControlType = 4
            ' cF1 and cF2 share every setting except their setpoints, 1 and 0, and their sensor
            ' arcs.
            cF1.ControlType = 1
            cF1.Setpoint = 1
            cF1.Band = 1
            cF1.Gradient = 1
            cF1.Max = 1
            cF1.Min = 0
            cF1.SensorArc1 = saCF1
            cF1.SensorArc2 = saCF2
            cF1.SensorType = 1
            cF2.ControlType = 1
            cF2.Setpoint = 0
            cF2.Band = 1
            cF2.Gradient = 1
            cF2.Max = 1
            cF2.Min = 0
            cF2.SensorArc1 = saCF4
            cF2.SensorArc2 = saCF3
            cF2.SensorType = 1

            Dim iC As Integer
            ' Day types here come from doc.EnergyCentre, whereas the NI builder reads them through
            ' plant.GetEnergyCentre().
            For iC = 1 To doc.EnergyCentre.GetCalendar().GetDayTypeCount()
                Dim dayType As TPD.PlantDayType = doc.EnergyCentre.GetCalendar().GetDayType(iC)
                cC.AddDayType(dayType)
                cH.AddDayType(dayType)
                cF1.AddDayType(dayType)
                cF2.AddDayType(dayType)
                cHx.AddDayType(dayType)


            Next
            ' These sizing and design-flow values are applied for every client except UKBRStudio;
            ' UKBRStudio exports keep whatever the component exports set.
            If tpdxGlobals.LaunchClient <> LaunchClientType.UKBRStudio Then
                pSysZone.FlowRate.SizeValue1 = 8
                pSysZone.FlowRate.SizeValue2 = 8
                pFanTerminal.DesignFlowType = 2
                pFan1.DesignFlowType = 3
                pFan2.DesignFlowType = 3
            End If

        Next
    End Sub
    ''' <summary>
    ''' The maps link source objects to their copies: zones by GUID, and groups and design
    ''' conditions by original instance. zones.Item throws KeyNotFoundException when a zone's GUID
    ''' is not in the map.
    ''' </summary>
    Public Overrides Function Clone(ByVal zones As Dictionary(Of String, Zone), ByVal grps As Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim o As New sysChilledCeilingChilledBeam
        o.Description = Description
        o.Multiplicity = Multiplicity
        o.Name = Name
        o.GUID = GUID
        o.ExcludeFromExport = ExcludeFromExport
        Dim _zones As New ObjectModel.Collection(Of Zone)
        For Each zn As Zone In Me.Zones
            _zones.Add(zones.Item(zn.GUID))
        Next

        ' Assigning the collection runs the Zones setter, which gives the new system one blank
        ' member per zone; the loop below then fills each one from its source member.
        o.Zones = _zones

        For Each mem As sysChilledCeilingChilledBeamMember In o.Members
            ' The source member is found through the cloned zone's GUID, so this step depends on
            ' FindMemberByGUID matching on that GUID.
            Dim om As sysChilledCeilingChilledBeamMember = Me.FindMemberByGUID(mem.Zone.GUID)
            mem.Description = om.Description
            ' Components are cloned with o as owner and with both maps passed in, unlike AddZone,
            ' which passes Nothing for them.
            mem.ExtractFan = om.ExtractFan.Clone(o, Nothing, dcs, grps)
            mem.FreshAirFan = om.FreshAirFan.Clone(o, Nothing, dcs, grps)
            mem.HeatingCoil = om.HeatingCoil.Clone(o, Nothing, dcs, grps)
            mem.CoolingCoil = om.CoolingCoil.Clone(o, Nothing, dcs, grps)
            mem.Exchanger = om.Exchanger.Clone(o, Nothing, dcs, grps)
            mem.PreHeatCoil = om.PreHeatCoil.Clone(o, Nothing, dcs, grps)

            mem.InitComponents()
            '' Assign parent object to components
            mem.HeatingCoil.ParentObject = o
            mem.CoolingCoil.ParentObject = o
            mem.Zone.System = o

        Next

        ' The regulations object is cloned only when present; otherwise o keeps its default.
        If Not RegsObject Is Nothing Then
            o.RegsObject = Me.RegsObject.Clone
        End If
        Return o
    End Function
    Public Overrides Sub UpdatePropertyTransferStore()
        Try
            ' On an empty member list, Members(0) throws and the Catch falls back to the base
            ' behaviour. Only the first member is read, so members with differing fans or
            ' exchangers report the first one's values.
            Dim om As sysChilledCeilingChilledBeamMember = CType(Members(0), sysChilledCeilingChilledBeamMember)
            Me.PropertyTransferStore.SupplyFanSet = True
            Me.PropertyTransferStore.SupplyFanSFP = om.FreshAirFan.SFP
            Me.PropertyTransferStore.SupplyFanHeatGain = om.FreshAirFan.HeatGainFactor
            Me.PropertyTransferStore.ExtractFanSet = True
            Me.PropertyTransferStore.ExtractFanSFP = om.ExtractFan.SFP
            Me.PropertyTransferStore.ExtractFanHeatGain = om.ExtractFan.HeatGainFactor
            Me.PropertyTransferStore.ExchangerSet = True
            Me.PropertyTransferStore.ExchangerSensEff = om.Exchanger.SensibleEfficiency
            Me.PropertyTransferStore.ExchangerLateEff = om.Exchanger.LatentEfficiency
            ' The UKBR amendment runs only after every field has been filled.
            If tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio Then Me.PropertyTransferStore.AmendForUKBR()
        Catch
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub


    ''' <summary>
    ''' Writes the stored values to every member, each group only when its Set flag is true. If an
    ''' exception occurs part-way, members already updated keep the new values and the base method
    ''' then runs.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            With Me.PropertyTransferStore
                If .SupplyFanSet Then
                    For Each mem As sysChilledCeilingChilledBeamMember In Members
                        mem.FreshAirFan.SFP = .SupplyFanSFP
                        mem.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                    Next
                End If
                If .ExtractFanSet Then
                    For Each mem As sysChilledCeilingChilledBeamMember In Members
                        mem.ExtractFan.SFP = .ExtractFanSFP
                        mem.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                    Next
                End If
                If .ExchangerSet Then
                    For Each mem As sysChilledCeilingChilledBeamMember In Members
                        mem.Exchanger.SensibleEfficiency = .ExchangerSensEff
                        mem.Exchanger.LatentEfficiency = .ExchangerLateEff
                    Next
                End If
            End With
        Catch ex As Exception
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub


    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        ' After a read, the components are rebuilt with InitComponents; a write needs no extra
        ' step.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub

End Class
