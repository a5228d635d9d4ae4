' Models a trigeneration circuit in which one CHP unit serves heating, DHW and cooling, with a
' heating boiler, a DHW boiler and a backup chiller alongside it. Init builds the three
' sub-circuits and joins the heating sub-circuit's two ports to the DHW exchanger and the
' absorption chiller. InitComponents rebuilds the shared Components list from whichever
' sub-circuits are current. Export names the parts after the circuit, has each sub-circuit create
' its TPD objects, then lays them out and wires six plant controllers. RetrieveResults rebinds TPD
' objects by GUID, splits the hourly CHP output by temperature drop and rewrites the boilers'
' custom profiles with CHP and boiler shares.
Imports System.ComponentModel
Imports TPD

Public Class trigenCHPAbs
    Inherits BaseCircuit

    'Context
    Private hcircField As hcircBoilerCHP2Port = Nothing
    Private dcircField As dcircBoilerExch = Nothing
    Private ccircField As ccircAbs = Nothing

    'Constructors
    '------------
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        ' Init must run first so the sub-circuits exist before any group is attached to them.
        Call Init()
    End Sub

    ''' <summary>
    ''' Links each group and its sub-circuit in both directions. A group is added to the project
    ''' plant room only if it is not already listed, so passing a group that is already registered
    ''' does not duplicate it.
    ''' </summary>
    Public Sub New(heatgrp As HeatGroup, dhwgrp As DHWGroup, coolgrp As CoolGroup)
        Call Init()

        With Me
            .HeatingCircuit.HeatGroup = heatgrp
            .DHWCircuit.DHWGroup = dhwgrp
            .CoolingCircuit.CoolGroup = coolgrp
            heatgrp.Circuit = .HeatingCircuit
            dhwgrp.Circuit = .DHWCircuit
            coolgrp.Circuit = .CoolingCircuit
            If Not (TheProject.Plantroom.HeatGroups.Contains(heatgrp)) Then TheProject.Plantroom.HeatGroups.Add(heatgrp)
            If Not (TheProject.Plantroom.DHWGroups.Contains(dhwgrp)) Then TheProject.Plantroom.DHWGroups.Add(dhwgrp)
            If Not (TheProject.Plantroom.CoolGroups.Contains(coolgrp)) Then TheProject.Plantroom.CoolGroups.Add(coolgrp)
        End With

    End Sub

    ''' <summary>
    ''' Creates fresh sub-circuits and sets their defaults. The overloaded constructors and Clone
    ''' all rely on it, and Clone then swaps in cloned sub-circuits.
    ''' </summary>
    Private Sub Init()
        'Initialise the Circuit Objects

        Me.Name = rm.GetString("LBL_NewTriGenCircuit")

        dcircField = New dcircBoilerExch
        hcircField = New hcircBoilerCHP2Port
        ccircField = New ccircAbs
        dcircField.Parent = Me
        hcircField.Parent = Me
        ccircField.Parent = Me

        ' The heating sub-circuit's first port is the DHW exchanger's left port and its second
        ' port is the chiller's left port. These links are what join the three sub-circuits into
        ' one hydraulic circuit.
        Me.hcircField.Port = dcircField.Exchanger.LeftPort
        hcircField.Port.PortNumber = 1
        Me.hcircField.Port2 = ccircField.Chiller.LeftPort
        hcircField.Port2.PortNumber = 1
        Me.hcircField.BoilerPump.Name = rm.GetString("LBL_HeatSideBoilerPump")
        Me.hcircField.CHPPump.Name = rm.GetString("LBL_HeatSideCHPPump")
        Me.dcircField.Pump.Name = rm.GetString("LBL_DHWSidePump")
        Me.ccircField.Pump.Name = rm.GetString("LBL_CoolSidePump")

        ' The CHP priority order is fixed here and is not changed anywhere else in this class.
        hcircField.Priority = TrigenPriorityType.CoolingDHWHeating

        ' Starts from 0 and adds each group flag in turn, so the CHP serves all three groups.
        ' Because the value is built by addition and not by Or, adding the same flag twice would
        ' change it, so each flag is added once only.
        Me.hcircField.CHP.GroupType = 0
        Me.hcircField.CHP.GroupType += GroupType.DHW
        Me.hcircField.CHP.GroupType += GroupType.Heating
        Me.hcircField.CHP.GroupType += GroupType.Cooling
        ' The CHP is sized by the cooling method at a fraction of 1.0.
        hcircField.CHP.SizeMethod = CHPSizeMethod.Cooling
        hcircField.CHP.SizeFraction = 1.0

        ' The heating boiler serves only heating and the DHW boiler serves only DHW, while the CHP
        ' covers all three groups.
        hcircField.Boiler.GroupType = 0
        hcircField.Boiler.GroupType += GroupType.Heating
        hcircField.Boiler.Setpoint = 71
        dcircField.Boiler.GroupType = 0
        dcircField.Boiler.GroupType += GroupType.DHW
        dcircField.Boiler.MinTemp = 60

        ' On the heating-side exchanger, the bypass and the setpoint position share the same side.
        ' The DHW exchanger below mirrors this on the right side with its own setpoint.
        Me.hcircField.HeatExchanger.Bypass = HeatExchangerBypassType.Left
        hcircField.HeatExchanger.Setpoint = 71
        hcircField.HeatExchanger.SetpointPosition = HeatExchangerBypassType.Left
        Me.dcircField.Exchanger.Bypass = HeatExchangerBypassType.Right
        dcircField.Exchanger.Setpoint = 60
        dcircField.Exchanger.SetpointPosition = HeatExchangerBypassType.Right

        ' Both chillers are tagged for cooling only.
        Me.ccircField.Chiller.GroupType = 0
        Me.ccircField.Chiller.GroupType += GroupType.Cooling

        Me.ccircField.BackupChiller.GroupType = 0
        Me.ccircField.BackupChiller.GroupType += GroupType.Cooling

        ' Fills Components now, so a newly built circuit lists its parts before any groups are
        ' attached.
        Call InitComponents()

    End Sub

    ''' <summary>
    ''' Rebuilds Components from the current sub-circuits, with nine parts in a fixed order. It also
    ''' re-points each group that is attached at its sub-circuit. Clone calls it after replacing the
    ''' sub-circuits, so that the list and the back-links never refer to the originals.
    ''' </summary>
    Public Overrides Sub InitComponents()

        ' Clearing first makes repeated calls idempotent, with no duplicated entries.
        Me.Components.Clear()
        Me.Components.Add(hcircField.CHP)
        Me.Components.Add(hcircField.Boiler)
        Me.Components.Add(hcircField.CHPPump)
        Me.Components.Add(hcircField.BoilerPump)
        Me.Components.Add(dcircField.Pump)
        Me.Components.Add(dcircField.Boiler)
        Me.Components.Add(ccircField.Chiller)
        Me.Components.Add(ccircField.BackupChiller)
        Me.Components.Add(ccircField.Pump)

        ' An unattached group is skipped, so this is also safe on a newly built circuit that has
        ' no groups yet.
        If hcircField.HeatGroup IsNot Nothing Then
            If hcircField.HeatGroup IsNot Nothing Then hcircField.HeatGroup.Circuit = Me.hcircField
        End If
        If dcircField.DHWGroup IsNot Nothing Then
            If dcircField.DHWGroup IsNot Nothing Then dcircField.DHWGroup.Circuit = Me.dcircField
        End If
        If ccircField.CoolGroup IsNot Nothing Then
            If ccircField.CoolGroup IsNot Nothing Then ccircField.CoolGroup.Circuit = Me.ccircField
        End If

    End Sub

    'Type
    '----
    Public Overrides ReadOnly Property Type As CircuitType
        Get
            Return CircuitType.HDC_CHP
        End Get
    End Property

    ''' <summary>
    ''' Detaches each group from its sub-circuit and removes it from the matching plant-room list,
    ''' but only where the list contains it. Each group field ends up Nothing whether or not a group
    ''' was attached.
    ''' </summary>
    Public Overrides Sub Clear()
        'Clears the circuit of all Assigned Resources

        If dcircField.DHWGroup IsNot Nothing Then
            dcircField.DHWGroup.Circuit = Nothing
            If TheProject.Plantroom.DHWGroups.Contains(dcircField.DHWGroup) Then TheProject.Plantroom.DHWGroups.Remove(dcircField.DHWGroup)
        End If
        dcircField.DHWGroup = Nothing

        If hcircField.HeatGroup IsNot Nothing Then
            hcircField.HeatGroup.Circuit = Nothing
            If TheProject.Plantroom.HeatGroups.Contains(hcircField.HeatGroup) Then TheProject.Plantroom.HeatGroups.Remove(hcircField.HeatGroup)
        End If
        hcircField.HeatGroup = Nothing

        If ccircField.CoolGroup IsNot Nothing Then
            ccircField.CoolGroup.Circuit = Nothing
            If TheProject.Plantroom.CoolGroups.Contains(ccircField.CoolGroup) Then TheProject.Plantroom.CoolGroups.Remove(ccircField.CoolGroup)
        End If
        ccircField.CoolGroup = Nothing

    End Sub

    ''' <summary>
    ''' Hidden from property grids. The returned value matches the combination that Init gives the
    ''' CHP.
    ''' </summary>
    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            ' Starting from 0 turns the sum of enum values into an Integer.
            Return (0 + GroupType.Cooling + GroupType.DHW + GroupType.Heating)
        End Get
    End Property

    ''' <summary>
    ''' The setter only swaps the field. Callers must then call InitComponents and restore the port
    ''' parents, as Clone does.
    ''' </summary>
    Public Property HeatingCircuit As hcircBoilerCHP2Port
        Get
            Return hcircField
        End Get
        Set(value As hcircBoilerCHP2Port)
            hcircField = value
        End Set
    End Property

    Public Property DHWCircuit As dcircBoilerExch
        Get
            Return dcircField
        End Get
        Set(value As dcircBoilerExch)
            dcircField = value
        End Set
    End Property

    Public Property CoolingCircuit As ccircAbs
        Get
            Return ccircField
        End Get
        Set(value As ccircAbs)
            ccircField = value
        End Set
    End Property

    ''' <summary>
    ''' Export needs all three groups to be attached, because each group's Name and TPDObject are
    ''' dereferenced without a check.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Drawing.Point)

        'Assign names to circuit components
        HeatingCircuit.CHP.Name = String.Format(rm.GetString("FMT_NameCHP"), Me.Name)
        ' Each name is built from a localised format string filled with the circuit's own Name, so
        ' renaming the circuit renames every exported part.
        HeatingCircuit.CHPPump.Name = String.Format(rm.GetString("FMT_NameCHPPump"), Me.Name)

        CoolingCircuit.Chiller.Name = String.Format(rm.GetString("FMT_NameAbsorptionChiller"), Me.Name)
        CoolingCircuit.BackupChiller.Name = String.Format(rm.GetString("FMT_NameBackupChiller"), Me.Name)
        CoolingCircuit.CoolGroup.Name = String.Format(rm.GetString("FMT_NameCoolingCollection"), Me.Name)
        CoolingCircuit.Pump.Name = String.Format(rm.GetString("FMT_NameCoolingPump"), Me.Name)

        HeatingCircuit.HeatExchanger.Name = String.Format(rm.GetString("FMT_NameHeatingCircuitExchanger"), Me.Name)
        HeatingCircuit.Boiler.Name = String.Format(rm.GetString("FMT_NameBackupHeatingBoiler"), Me.Name)
        HeatingCircuit.BoilerPump.Name = String.Format(rm.GetString("FMT_NameHeatingPump"), Me.Name)
        HeatingCircuit.HeatGroup.Name = String.Format(rm.GetString("FMT_NameHeatingCollection"), Me.Name)

        DHWCircuit.Exchanger.Name = String.Format(rm.GetString("FMT_NameDHWCircuitExchanger"), Me.Name)
        DHWCircuit.Pump.Name = String.Format(rm.GetString("FMT_NameDHWPump"), Me.Name)
        DHWCircuit.Boiler.Name = String.Format(rm.GetString("FMT_NameBackupDHWBoiler"), Me.Name)
        DHWCircuit.DHWGroup.Name = String.Format(rm.GetString("FMT_NameDHWCollection"), Me.Name)

        'First ask the components to export the TPD objects
        DHWCircuit.Export(plnt, offset)
        ' The sub-circuits must export before the code below runs, because the positioning,
        ' direction and controller steps all read the TPDObject that each export creates.
        CoolingCircuit.Export(plnt, offset)
        HeatingCircuit.Export(plnt, offset)

        'This bit is specific to this type of circuit 
        HeatingCircuit.CHP.TPDObject.SetPosition(offset.X + 0, offset.Y + 90)
        ' Positions are offsets from the circuit's origin. They stay within 0 to 600 across and 0
        ' to 490 down, inside the 700 by 540 extent that Size reports.
        HeatingCircuit.CHPPump.TPDObject.SetPosition(offset.X + 200, offset.Y + 80)

        CoolingCircuit.Chiller.TPDObject.SetPosition(offset.X + 420, offset.Y + 70)
        CoolingCircuit.BackupChiller.TPDObject.SetPosition(offset.X + 490, offset.Y + 0)
        CoolingCircuit.CoolGroup.TPDObject.SetPosition(offset.X + 600, offset.Y + 70)
        CoolingCircuit.Pump.TPDObject.SetPosition(offset.X + 510, offset.Y + 130)

        HeatingCircuit.HeatExchanger.TPDObject.SetPosition(offset.X + 340, offset.Y + 270)
        HeatingCircuit.Boiler.TPDObject.SetPosition(offset.X + 480, offset.Y + 260)
        HeatingCircuit.BoilerPump.TPDObject.SetPosition(offset.X + 500, offset.Y + 440)
        HeatingCircuit.HeatGroup.TPDObject.SetPosition(offset.X + 340, offset.Y + 450)

        DHWCircuit.Exchanger.TPDObject.SetPosition(offset.X + 140, offset.Y + 270)
        DHWCircuit.Pump.TPDObject.SetPosition(offset.X + 60, offset.Y + 310)
        DHWCircuit.Boiler.TPDObject.SetPosition(offset.X + 140, offset.Y + 450)
        DHWCircuit.DHWGroup.TPDObject.SetPosition(offset.X + 30, offset.Y + 450)

        'Set the direction of the components 
        HeatingCircuit.CHP.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Down)
        HeatingCircuit.CHPPump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Down)
        CoolingCircuit.Chiller.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Down)
        CoolingCircuit.BackupChiller.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Up)
        CoolingCircuit.CoolGroup.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Down)
        CoolingCircuit.Pump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Right)
        HeatingCircuit.HeatExchanger.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Left)
        HeatingCircuit.Boiler.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Up)
        HeatingCircuit.BoilerPump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Right)
        HeatingCircuit.HeatGroup.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Up)
        DHWCircuit.Exchanger.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Up)
        DHWCircuit.Pump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Down)
        DHWCircuit.Boiler.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Left)
        DHWCircuit.DHWGroup.TPDObject.SetDirection(TPD.tpdDirection.tpdDirection_Up)
        ' The cast requires the exported DHW boiler object to be a TPD.MultiBoiler. Any other type
        ' would throw InvalidCastException.
        CType(DHWCircuit.Boiler.TPDObject, TPD.MultiBoiler).DesignDeltaT = 0

        'Set up the controllers
        'Set dhw circuit/chiller pump controller
        Dim dhwbp As TPD.Pump = DHWCircuit.Pump.TPDObject
        ' The TPD objects are pulled into typed locals so the controller arcs below can target
        ' them directly.
        Dim dhwgrp As TPD.DHWGroup = DHWCircuit.DHWGroup.TPDObject
        Dim cirbp As TPD.Pump = HeatingCircuit.BoilerPump.TPDObject
        Dim cirgrp As TPD.HeatingGroup = HeatingCircuit.HeatGroup.TPDObject
        Dim chpp As TPD.Pump = HeatingCircuit.CHPPump.TPDObject
        Dim coolgroup As TPD.CoolingGroup = CoolingCircuit.CoolGroup.TPDObject
        Dim coolpump As TPD.Pump = CoolingCircuit.Pump.TPDObject
        ' Six controllers are created here and positioned further down.
        Dim chpctrl As TPD.PlantController = plnt.AddController()
        Dim cirbpctrl As TPD.PlantController = plnt.AddController()
        Dim coolPumpctrl As TPD.PlantController = plnt.AddController()
        Dim dhwgrpctrl As TPD.PlantController = plnt.AddController()
        Dim cirgrpctrl As TPD.PlantController = plnt.AddController()
        Dim dhwbpctrl As TPD.PlantController = plnt.AddController()
        ' Wiring: the CHP controller drives the CHP pump and chains to the DHW group, heating pump
        ' and cooling pump controllers. The other chained controller drives the DHW pump and
        ' chains to the DHW group controller and to the controller that senses the DHW group's
        ' output pipe.
        cirbpctrl.AddControlArc(cirbp)
        cirgrpctrl.AddChainArc(dhwgrpctrl)
        coolPumpctrl.AddControlArc(coolpump)
        chpctrl.AddControlArc(chpp)
        chpctrl.AddChainArc(dhwgrpctrl)
        chpctrl.AddChainArc(cirbpctrl)
        chpctrl.AddChainArc(coolPumpctrl)
        cirgrpctrl.AddControlArc(dhwbp)
        cirgrpctrl.AddChainArc(dhwbpctrl)
        ' Sensor arcs read the DHW group, the heating group and the cooling group through their
        ' first sensor point. The last arc reads the DHW group's first output pipe and serves the
        ' delta-T controller.
        Dim dhwgrpsnsr As PlantSensorArc = dhwgrpctrl.AddSensorArcToComponent(dhwgrp, 1)
        Dim cirbpsnsr As PlantSensorArc = cirbpctrl.AddSensorArcToComponent(cirgrp, 1)
        Dim coolgrpsnsr As PlantSensorArc = coolPumpctrl.AddSensorArcToComponent(coolgroup, 1)
        Dim cirgrpsnsr As PlantSensorArc = dhwbpctrl.AddSensorArc(dhwgrp.GetOutputPipe(1, 1))

        chpctrl.SetPosition(offset.X + 240, offset.Y + 140)
        dhwgrpctrl.SetPosition(offset.X + 120, offset.Y + 400)
        cirbpctrl.SetPosition(offset.X + 490, offset.Y + 490)
        coolPumpctrl.SetPosition(offset.X + 580, offset.Y + 180)
        cirgrpctrl.SetPosition(offset.X + 100, offset.Y + 360)
        dhwbpctrl.SetPosition(offset.X + 80, offset.Y + 400)

        ' Enabled CHP pump control
        chpctrl.ControlType = 4  'Enabled
        ' Chained DHW pump controller.
        cirgrpctrl.ControlType = 3

        'Setup the high temp heat source capacity controller
        dhwgrpctrl.Band = 0.1
        ' The three capacity controllers share one pattern: band 0.1, gradient 1, output between 0
        ' and 1, and setpoint 0.20 on their sensor arc.
        dhwgrpctrl.ControlType = 0
        dhwgrpctrl.Gradient = 1
        dhwgrpctrl.Max = 1.0
        dhwgrpctrl.Min = 0.0
        dhwgrpctrl.SensorArc1 = dhwgrpsnsr
        dhwgrpctrl.SensorType = TPD.tpdSensorType.tpdSensor_Control
        dhwgrpctrl.Setpoint = 0.20
        ' Set up heat source component control
        cirbpctrl.Band = 0.1
        cirbpctrl.ControlType = TPD.tpdControlType.tpdControl_Arc_E0
        cirbpctrl.Gradient = 1
        cirbpctrl.Max = 1.0
        cirbpctrl.Min = 0.0
        cirbpctrl.SensorArc1 = cirbpsnsr
        cirbpctrl.SensorType = TPD.tpdSensorType.tpdSensor_Control
        cirbpctrl.Setpoint = 0.20

        ' Set up cooling pump control
        coolPumpctrl.Band = 0.1
        coolPumpctrl.ControlType = TPD.tpdControlType.tpdControl_Arc_E0
        coolPumpctrl.Gradient = 1
        coolPumpctrl.Max = 1.0
        coolPumpctrl.Min = 0.0
        coolPumpctrl.SensorArc1 = coolgrpsnsr
        coolPumpctrl.SensorType = TPD.tpdSensorType.tpdSensor_Control
        coolPumpctrl.Setpoint = 0.20

        'cir Pump Control Block
        dhwbpctrl.Band = 0.0
        dhwbpctrl.ControlType = TPD.tpdControlType.tpdControl_Arc_E0
        dhwbpctrl.Gradient = 1
        dhwbpctrl.Max = 1.0
        dhwbpctrl.Min = 0.0
        dhwbpctrl.SensorArc1 = cirgrpsnsr
        dhwbpctrl.SensorType = TPD.tpdSensorType.tpdSensor_DeltaT
        dhwbpctrl.Setpoint = 10

        'Set up the controller day types
        Dim daytype As TPD.PlantDayType
        ' Calendar day types are indexed from 1. Every controller receives every day type, so each
        ' controller is active on the same days.
        For i As Integer = 1 To plnt.GetEnergyCentre().GetCalendar().GetDayTypeCount()
            daytype = plnt.GetEnergyCentre().GetCalendar().GetDayType(i)
            chpctrl.AddDayType(daytype)
            cirbpctrl.AddDayType(daytype)
            coolPumpctrl.AddDayType(daytype)
            dhwgrpctrl.AddDayType(daytype)
            cirgrpctrl.AddDayType(daytype)
            dhwbpctrl.AddDayType(daytype)
        Next

    End Sub
    ''' <summary>
    ''' Builds a new circuit whose default sub-circuits are replaced by clones that are mapped
    ''' through the supplied dictionaries. The port parents are then re-pointed at the clone's own
    ''' exchanger and chiller, so the copy never references the source's components.
    ''' </summary>
    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit

        ' The parameterless constructor is used so that no groups are registered in the plant room
        ' while cloning.
        Dim cc As trigenCHPAbs = New trigenCHPAbs
        cc.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring
        cc.Name = Me.Name
        cc.HeatingCircuit = CType(Me.HeatingCircuit.Clone(srcs, renews, grps), hcircBoilerCHP2Port)
        cc.DHWCircuit = CType(Me.DHWCircuit.Clone(srcs, renews, grps), dcircBoilerExch)
        cc.CoolingCircuit = CType(Me.CoolingCircuit.Clone(srcs, renews, grps), ccircAbs)

        ' Without these two lines, the cloned heating ports would still belong to the source
        ' circuit's DHW exchanger and chiller.
        cc.HeatingCircuit.Port.Parent = cc.DHWCircuit.Exchanger
        cc.HeatingCircuit.Port2.Parent = cc.CoolingCircuit.Chiller
        cc.HeatingCircuit.Parent = cc
        cc.DHWCircuit.Parent = cc
        cc.CoolingCircuit.Parent = cc
        ' Runs after the parents are fixed, so Components and the group back-links refer to the
        ' cloned sub-circuits.
        cc.InitComponents()
        cc.CircuitLength = CircuitLength

        Return cc

    End Function

    ''' <summary>
    ''' Reads results from the first plant room of a simulated document. It first rebinds every
    ''' component's TPDObject by matching GUIDs, then builds hourly CHP splits, boiler and chiller
    ''' results and profile percentages. The returned collection combines derived and component
    ''' results.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPDDoc) As ObjectModel.Collection(Of ResultContainer)


        Dim plntrm As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)

        Dim i As Integer

        ' Components are indexed from 1. A component whose GUID matches none of the fourteen parts
        ' keeps its earlier TPDObject, and when a GUID matches, the later plant component wins.
        For i = 1 To plntrm.GetComponentCount()
            Dim comp As PlantComponent = plntrm.GetComponent(i)
            Dim compGUID As String = GetComponentGUID(comp)

            If compGUID = hcircField.Boiler.GUID Then hcircField.Boiler.TPDObject = comp
            If compGUID = hcircField.BoilerPump.GUID Then hcircField.BoilerPump.TPDObject = comp
            If compGUID = hcircField.CHP.GUID Then hcircField.CHP.TPDObject = comp
            If compGUID = hcircField.CHPPump.GUID Then hcircField.CHPPump.TPDObject = comp
            If compGUID = dcircField.Pump.GUID Then dcircField.Pump.TPDObject = comp
            If compGUID = dcircField.Boiler.GUID Then dcircField.Boiler.TPDObject = comp
            If compGUID = hcircField.HeatGroup.GUID Then hcircField.HeatGroup.TPDObject = comp
            If compGUID = dcircField.DHWGroup.GUID Then dcircField.DHWGroup.TPDObject = comp
            If compGUID = ccircField.CoolGroup.GUID Then ccircField.CoolGroup.TPDObject = comp
            If compGUID = hcircField.HeatExchanger.GUID Then hcircField.HeatExchanger.TPDObject = comp
            If compGUID = dcircField.Exchanger.GUID Then dcircField.Exchanger.TPDObject = comp
            If compGUID = ccircField.Pump.GUID Then ccircField.Pump.TPDObject = comp
            If compGUID = ccircField.BackupChiller.GUID Then ccircField.BackupChiller.TPDObject = comp
            If compGUID = ccircField.Chiller.GUID Then ccircField.Chiller.TPDObject = comp

        Next

        Dim chp As TPD.CHP = hcircField.CHP.TPDObject
        Dim achiller As TPD.AbsorptionChiller = ccircField.Chiller.TPDObject
        Dim whex As TPD.HeatExchanger = hcircField.HeatExchanger.TPDObject
        Dim bhex As TPD.HeatExchanger = dcircField.Exchanger.TPDObject

        ' Hourly temperature arrays are read with index j + 1 below, so each is taken as 1-based
        ' with 8760 entries. The heating exchanger is read on its second side, while the DHW
        ' exchanger and the chiller are read on their first side.
        Dim plntinptemps As Array = chp.GetInputPipe(1, 1).GetTempHourly
        Dim plntoutptemps As Array = chp.GetOutputPipe(1, 1).GetTempHourly
        Dim hexinptemps As Array = whex.GetInputPipe(2, 1).GetTempHourly
        Dim hexoutptemps As Array = whex.GetOutputPipe(2, 1).GetTempHourly
        Dim chilinptemps As Array = achiller.GetInputPipe(1, 1).GetTempHourly
        Dim chiloutptemps As Array = achiller.GetOutputPipe(1, 1).GetTempHourly
        Dim bhexinptemps As Array = bhex.GetInputPipe(1, 1).GetTempHourly
        Dim bhexoutptemps As Array = bhex.GetOutputPipe(1, 1).GetTempHourly

        Dim chprslt As ResultContainer = hcircField.HeatGroup.GetResults()
        Dim bhprslt As ResultContainer = dcircField.DHWGroup.GetResults()
        Dim achillerslt As ResultContainer = ccircField.CoolGroup.GetResults()
        Dim achillerdmd As System.Collections.ObjectModel.Collection(Of ResultContainer) = ccircField.BackupChiller.GetDemand
        Dim boilerdmd As System.Collections.ObjectModel.Collection(Of ResultContainer) = HeatingCircuit.Boiler.GetDemand
        Dim dhwboilerdmd As System.Collections.ObjectModel.Collection(Of ResultContainer) = DHWCircuit.Boiler.GetDemand
        Dim chpdmd As TPDx.ResultContainer = HeatingCircuit.CHP.GetDemand
        Dim chpslt As System.Collections.ObjectModel.Collection(Of ResultContainer) = HeatingCircuit.CHP.GetResults
        ' The first CHP result supplies the hourly values that are split; the second is appended
        ' unchanged near the end. GetResults must therefore return at least two entries.
        Dim chpcrslt As ResultContainer = chpslt(0)
        Dim chphvfrac As Single = HeatingCircuit.HeatGroup.DistributionEfficiency / 100.0
        Dim chpdhwvfrac As Single = DHWCircuit.DHWGroup.DistributionEfficiency / 100.0
        Dim chpcvfrac As Single = CoolingCircuit.CoolGroup.DistributionEfficiency / 100.0
        ' One slot per hour of a 365-day year, indexed 0 to 8759.
        Dim htpowerresults(8759) As Single
        Dim chpheatpowerresult(8759) As Single
        Dim chpcoolpowerresult(8759) As Single
        Dim htdhwdemand(8759) As Single
        Dim htheatdemand(8759) As Single
        Dim htcooldemand(8759) As Single

        ' Each hour's CHP output is shared out in proportion to the temperature drop that each
        ' consumer sees, relative to the CHP's temperature rise. For example, with a CHP rise of
        ' 20, a heating exchanger drop of 10, a DHW exchanger drop of 5 and a chiller drop of 5,
        ' the fractions are 0.5, 0.25 and 0.25, so an output of 100 splits into 50, 25 and 25.
        For j As Integer = 0 To 8759
            Dim chpdeltat As Double = CDbl(plntoutptemps(j + 1) - plntinptemps(j + 1))
            Dim hexdeltat As Double = CDbl(hexinptemps(j + 1) - hexoutptemps(j + 1))
            Dim bhexdeltat As Double = CDbl(bhexinptemps(j + 1) - bhexoutptemps(j + 1))
            Dim childeltat As Double = CDbl(chilinptemps(j + 1) - chiloutptemps(j + 1))

            ' When the CHP has no positive rise, all shares are zeroed, and this also avoids
            ' dividing by zero. The demand arrays are left untouched, so they keep the zero that
            ' VB gives new arrays.
            If chpdeltat > 0 Then
                Dim heatfrac As Double = hexdeltat / chpdeltat
                Dim dhwfrac As Double = bhexdeltat / chpdeltat
                Dim colfrac As Double = childeltat / chpdeltat
                ' The fractions are not clamped or normalised, so consumer drops that together
                ' exceed the CHP rise give shares that sum to more than the CHP value.
                chpheatpowerresult(j) = CSng(chpcrslt.Values(j) * heatfrac)
                htpowerresults(j) = CSng(chpcrslt.Values(j) * dhwfrac)
                chpcoolpowerresult(j) = CSng(chpcrslt.Values(j) * colfrac)
                htheatdemand(j) = CSng(chpdmd.Values(j) * heatfrac)
                htdhwdemand(j) = CSng(chpdmd.Values(j) * dhwfrac)
                htcooldemand(j) = CSng(chpdmd.Values(j) * colfrac)
            Else
                chpheatpowerresult(j) = 0
                htpowerresults(j) = 0
                chpcoolpowerresult(j) = 0
            End If
        Next

        Dim allchpresults As New ObjectModel.Collection(Of ResultContainer)
        ' The DHW share array is stored under the CHP DHW consumption category.
        Dim chpheatresult As New TPDx.ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CHPDHWConsumption, HeatingCircuit.CHP.FuelSource, htpowerresults)
        Dim chpcoolresult As New TPDx.ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CHPHeatingConsumption, HeatingCircuit.CHP.FuelSource, chpheatpowerresult)
        Dim chphwresult As New TPDx.ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CHPCoolingConsumption, HeatingCircuit.CHP.FuelSource, chpcoolpowerresult)
        Dim chpheatdemand As New TPDx.ResultContainer(HeatingCircuit.CHP, ResultCategoryType.HeatingDemand, Nothing, htheatdemand)
        Dim chpcooldemand As New TPDx.ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CoolingDemand, Nothing, htcooldemand)
        allchpresults.Add(chpheatresult)
        allchpresults.Add(chpcoolresult)
        allchpresults.Add(chphwresult)
        allchpresults.Add(chpheatdemand)
        allchpresults.Add(chpcooldemand)

        Dim heatboilerdemand As ObjectModel.Collection(Of ResultContainer) = hcircField.Boiler.GetResults
        ' Each result's Type is reassigned in place, so the objects returned by the boiler are
        ' relabelled as heating-boiler consumption.
        For Each rslt As ResultContainer In heatboilerdemand
            rslt.Type = ResultCategoryType.BoilerHeatingConsumption
            allchpresults.Add(rslt)
        Next

        Dim dhwboilerdemand As ObjectModel.Collection(Of ResultContainer) = dcircField.Boiler.GetResults
        For Each rslt As ResultContainer In dhwboilerdemand
            rslt.Type = ResultCategoryType.BoilerDHWConsumption
            allchpresults.Add(rslt)
        Next

        Dim chillerdemand As ObjectModel.Collection(Of ResultContainer) = ccircField.BackupChiller.GetResults
        For Each rslt As ResultContainer In chillerdemand
            rslt.Type = ResultCategoryType.ChillerCoolingConsumption
            allchpresults.Add(rslt)
        Next
        ' These annual sums cover only the CHP share of demand, and are combined with the boiler
        ' and chiller totals further down.
        Dim totchpdhwpower As Double = 0.0
        Dim totchphtwpower As Double = 0.0
        Dim totchpchwpower As Double = 0.0

        For k As Integer = 0 To 8759
            totchpdhwpower = totchpdhwpower + htdhwdemand(k)
            totchphtwpower = totchphtwpower + htheatdemand(k)
            totchpchwpower = totchpchwpower + htcooldemand(k)
        Next

        Dim totalboilerresults As Double = 0.0
        ' Keys are the result's Obj. Dictionary.Add throws if two demand results carry the same
        ' object.
        Dim totalboilerresultsbycomp As New Dictionary(Of compBoilerProfile, Double)
        For Each rslt As ResultContainer In dhwboilerdmd
            totalboilerresults += rslt.GetAnnualValue()
            totalboilerresultsbycomp.Add(rslt.Obj, rslt.GetAnnualValue)
        Next
        Dim totalhtboilerresults As Double = 0.0
        Dim totalhtboilerresultsbycomp As New Dictionary(Of compBoilerProfile, Double)
        For Each rslt As ResultContainer In boilerdmd
            totalhtboilerresults += rslt.GetAnnualValue()
            totalhtboilerresultsbycomp.Add(rslt.Obj, rslt.GetAnnualValue)
            allchpresults.Add(rslt)
        Next

        Dim totalchwdemand As Double = 0
        For Each rslt As ResultContainer In achillerdmd
            totalchwdemand += rslt.GetAnnualValue()
            allchpresults.Add(rslt)
        Next

        ' Each CHP share is expressed as a percentage of CHP plus boiler output for that service.
        ' For example, a CHP DHW total of 300 with a DHW boiler total of 100 gives 75 percent. A
        ' zero total leaves the share at 0.
        Dim totalheatresult As Double = totchpdhwpower + totalboilerresults
        Dim totalhtresult As Double = totchphtwpower + totalhtboilerresults
        Dim totalcoolresult As Double = totchpchwpower + totalchwdemand
        Dim dhwpercheat As Double = 0.0
        Dim htpercheat As Double = 0.0
        Dim coolpercheat As Double = 0.0

        If totalheatresult <> 0 Then dhwpercheat = (totchpdhwpower / totalheatresult) * 100.0
        If totalhtresult <> 0 Then htpercheat = (totchphtwpower / totalhtresult) * 100.0
        ' Unlike the two lines above, the cooling share is left as a plain fraction and not
        ' multiplied by 100.
        If totalcoolresult <> 0 Then coolpercheat = (totchpchwpower / totalcoolresult)

        ' Clearing first means repeated retrieval replaces the custom profiles instead of adding
        ' to them. The first entry is a pseudo-profile on the CHP's fuel source that carries the
        ' CHP percentage.
        DHWCircuit.Boiler.CustomBoilerProfiles.Clear()
        Dim dhwchpprofile As TPDx.compBoilerProfile = New TPDx.compBoilerProfile(DHWCircuit.Boiler)
        dhwchpprofile.Capacity = dhwpercheat
        dhwchpprofile.FuelSource = HeatingCircuit.CHP.FuelSource
        dhwchpprofile.IsHeatPump = False
        dhwchpprofile.Name = rm.GetString("LBL_CHPOriginatedBoiler")
        DHWCircuit.Boiler.CustomBoilerProfiles.Add(dhwchpprofile)

        HeatingCircuit.Boiler.CustomBoilerProfiles.Clear()
        Dim htwchpprofile As TPDx.compBoilerProfile = New TPDx.compBoilerProfile(HeatingCircuit.Boiler)
        htwchpprofile.Capacity = htpercheat
        htwchpprofile.FuelSource = HeatingCircuit.CHP.FuelSource
        htwchpprofile.IsHeatPump = False
        htwchpprofile.Name = rm.GetString("LBL_CHPOriginatedBoiler")
        HeatingCircuit.Boiler.CustomBoilerProfiles.Add(htwchpprofile)

        ' Each real boiler profile is copied with its share of the combined total. Continuing the
        ' example, a boiler total of 100 out of 400 gives 25, which with the CHP's 75 sums to 100.
        ' When boiler output is nonzero, every profile must be a key in the demand dictionary, or
        ' Item throws.
        For Each boilerprof As compBoilerProfile In DHWCircuit.Boiler.BoilerProfiles
            Dim boilerprofpercent As Double = 0.0
            If (totalboilerresults <> 0) Then
                boilerprofpercent = (totalboilerresultsbycomp.Item(boilerprof) / totalheatresult) * 100
            End If
            Dim boilerprofile As compBoilerProfile = boilerprof.Copy
            boilerprofile.Capacity = boilerprofpercent
            DHWCircuit.Boiler.CustomBoilerProfiles.Add(boilerprofile)
        Next

        For Each boilerprof As compBoilerProfile In HeatingCircuit.Boiler.BoilerProfiles
            Dim boilerprofpercent As Double = 0.0
            If (totalhtboilerresults <> 0) Then
                boilerprofpercent = (totalhtboilerresultsbycomp.Item(boilerprof) / totalhtresult) * 100
            End If
            Dim boilerprofile As compBoilerProfile = boilerprof.Copy
            boilerprofile.Capacity = boilerprofpercent
            HeatingCircuit.Boiler.CustomBoilerProfiles.Add(boilerprofile)
        Next


        ' These results are appended as they are returned, after all the derived and relabelled
        ' entries.
        allchpresults.Add(chpslt(1))
        allchpresults.Add(hcircField.BoilerPump.GetResults())
        allchpresults.Add(hcircField.CHPPump.GetResults())
        allchpresults.Add(hcircField.HeatGroup.GetResults())
        allchpresults.Add(dcircField.DHWGroup.GetResults())
        allchpresults.Add(dcircField.Pump.GetResults())
        allchpresults.Add(ccircField.CoolGroup.GetResults())
        allchpresults.Add(ccircField.Pump.GetResults())

        Return allchpresults

    End Function

    ''' <summary>
    ''' The fixed drawing extent of this circuit type, which covers the positions used in Export.
    ''' </summary>
    Public Overrides ReadOnly Property Size() As Point
        Get
            Return New Point(700, 540)
        End Get
    End Property

    ''' <summary>
    ''' The base state is written first, followed by the three sub-circuits under fixed keys. The
    ''' ports and the Components list are not written here.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        Call MyBase.Serialise(node)
        node.Serialise("hcirc", hcircField)
        node.Serialise("dcirc", dcircField)
        node.Serialise("ccirc", ccircField)
    End Sub

End Class
