' Models a plant circuit in which one CHP unit feeds three sub-circuits: heating (with a backup
' boiler), DHW (with a boiler and exchanger) and cooling (with an absorption chiller and a backup
' chiller). Init builds the three sub-circuits and links the heating circuit's two ports to the
' DHW exchanger and the chiller. Export writes the circuit into a TPD plant room, with layout,
' names, controllers and sensors. RetrieveResults runs after simulation. It re-attaches the TPD
' objects by GUID, splits the CHP's hourly consumption and demand across the three uses by their
' temperature drops, and rebuilds both boilers' custom profiles from annual shares. Property
' transfer goes to Parent when one is set, and otherwise acts on this circuit's groups and heating
' boiler.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports TPDx2021.tpdxEnums

''' <summary>
''' Reports itself as CircuitType.HDC_CHP and owns three sub-circuit fields. Each sub-circuit is
''' built with Me as its owner.
''' </summary>
Public Class trigenCHPAbs
    Inherits BaseCircuit

    ''' <summary>
    ''' Leaves the three groups unset. Export and RetrieveResults dereference every group, so the
    ''' groups must be assigned before either of those runs.
    ''' </summary>
    Public Sub New(pl As Plantroom)
        MyBase.New(pl)

        Init()
    End Sub

    ''' <summary>
    ''' Init must run before the group assignments below, because the HeatingCircuit, DHWCircuit and
    ''' CoolingCircuit properties return the fields that Init creates.
    ''' </summary>
    Public Sub New(pl As Plantroom, heatgrp As HeatGroup, dhwgrp As DHWGroup, coolgrp As CoolGroup)
        MyBase.New(pl)

        Init()
        HeatingCircuit.HeatGroup = heatgrp
        DHWCircuit.DHWGroup = dhwgrp
        CoolingCircuit.CoolGroup = coolgrp
        ' Links each group back to its sub-circuit, so each link is two-way. InitComponents
        ' repeats this step whenever the sub-circuits are replaced.
        heatgrp.Circuit = HeatingCircuit
        dhwgrp.Circuit = DHWCircuit
        coolgrp.Circuit = CoolingCircuit

        ' The Contains checks stop a group from being listed twice when the plant room already
        ' holds it.
        If PlantRoom.HeatGroups.Contains(heatgrp) = False Then
            PlantRoom.HeatGroups.Add(heatgrp)
        End If
        If PlantRoom.DHWGroups.Contains(dhwgrp) = False Then
            PlantRoom.DHWGroups.Add(dhwgrp)
        End If
        If PlantRoom.CoolGroups.Contains(coolgrp) = False Then
            PlantRoom.CoolGroups.Add(coolgrp)
        End If
    End Sub

    ''' <summary>
    ''' Builds fresh sub-circuits and applies the default settings. Any sub-circuits held before the
    ''' call are replaced.
    ''' </summary>
    Private Sub Init()
        Name = RM.GetString("LBL_NewTriGenCircuit")
        dcircField = New dcircBoilerExch(Me)
        hcircField = New hcircBoilerCHP2Port(Me)
        ccircField = New ccircAbs(Me)

        ' The heating circuit's first port is the DHW exchanger's left port and its second port is
        ' the chiller's left port. These links are how the CHP side reaches the DHW and cooling
        ' circuits. Clone re-points both ports after copying.
        hcircField.Port = dcircField.Exchanger.LeftPort
        hcircField.Port.PortNumber = 1
        hcircField.Port2 = ccircField.Chiller.LeftPort
        hcircField.Port2.PortNumber = 1
        hcircField.BoilerPump.Name = RM.GetString("LBL_HeatSideBoilerPump")
        hcircField.CHPPump.Name = RM.GetString("LBL_HeatSideCHPPump")
        dcircField.Pump.Name = RM.GetString("LBL_DHWSidePump")
        ccircField.Pump.Name = RM.GetString("LBL_CoolSidePump")
        ' Sets the heating circuit's priority order to cooling, then DHW, then heating.
        hcircField.Priority = TrigenPriorityType.CoolingDHWHeating
        ' Each GroupType is reset to 0 and then built by adding enum values. The CHP ends with the
        ' sum of DHW, Heating and Cooling, which is the same total that GroupTypes reports.
        hcircField.CHP.GroupType = 0
        hcircField.CHP.GroupType += GroupType.DHW
        hcircField.CHP.GroupType += GroupType.Heating
        hcircField.CHP.GroupType += GroupType.Cooling
        ' The CHP is sized from the cooling load at a fraction of 1.
        hcircField.CHP.SizeMethod = CHPSizeMethod.Cooling
        hcircField.CHP.SizeFraction = 1
        ' This default of 125 is the same value that Export raises the older default of 100 to.
        hcircField.CHPPump.PeakPressure = 125.0
        hcircField.Boiler.GroupType = 0
        hcircField.Boiler.GroupType += GroupType.Heating
        ' The heating boiler setpoint of 71 matches the heating exchanger setpoint below. The DHW
        ' boiler minimum of 60 matches the DHW exchanger setpoint.
        hcircField.Boiler.Setpoint = 71.0
        dcircField.Boiler.GroupType = 0
        dcircField.Boiler.GroupType += GroupType.DHW
        dcircField.Boiler.MinTemp = 60.0
        ' The heating exchanger takes its bypass and setpoint on the left side, and the DHW
        ' exchanger takes both on the right.
        hcircField.HeatExchanger.Bypass = HeatExchangerBypassType.Left
        hcircField.HeatExchanger.Setpoint = 71
        hcircField.HeatExchanger.SetpointPosition = HeatExchangerBypassType.Left
        dcircField.Exchanger.Bypass = HeatExchangerBypassType.Right
        dcircField.Exchanger.Setpoint = 60
        dcircField.Exchanger.SetpointPosition = HeatExchangerBypassType.Right
        ' Both chillers are reset so that they serve cooling only.
        ccircField.Chiller.GroupType = 0
        ccircField.Chiller.GroupType += GroupType.Cooling
        ccircField.BackupChiller.GroupType = 0
        ccircField.BackupChiller.GroupType += GroupType.Cooling


        ' Runs last so that the component list refers to the sub-circuits just created.
        InitComponents()
    End Sub

    ''' <summary>
    ''' Rebuilds the list of nine components in a fixed order. The exchangers and groups are not
    ''' part of this list. Init and Clone both call this method after swapping in sub-circuits.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(hcircField.CHP)
        Components.Add(hcircField.Boiler)
        Components.Add(hcircField.CHPPump)
        Components.Add(hcircField.BoilerPump)
        Components.Add(dcircField.Pump)
        Components.Add(dcircField.Boiler)
        Components.Add(ccircField.Chiller)
        Components.Add(ccircField.BackupChiller)
        Components.Add(ccircField.Pump)
        ' Points each group that is present at the current sub-circuit object. After Clone, this
        ' makes the groups refer to the new sub-circuits.
        If (hcircField.HeatGroup IsNot Nothing) AndAlso (hcircField.HeatGroup IsNot Nothing) Then
            hcircField.HeatGroup.Circuit = hcircField
        End If
        If (dcircField.DHWGroup IsNot Nothing) AndAlso (dcircField.DHWGroup IsNot Nothing) Then
            dcircField.DHWGroup.Circuit = dcircField
        End If
        If (ccircField.CoolGroup IsNot Nothing) AndAlso (ccircField.CoolGroup IsNot Nothing) Then
            ccircField.CoolGroup.Circuit = ccircField
        End If
    End Sub

    Public Overrides ReadOnly Property Type() As CircuitType
        Get
            Return CircuitType.HDC_CHP
        End Get
    End Property

    ''' <summary>
    ''' Detaches each group from its sub-circuit and removes it from the plant room. DHW groups are
    ''' removed through RemoveDHWGroup, while heat and cool groups are removed from their lists
    ''' directly. Each field is set to Nothing even when it was already empty.
    ''' </summary>
    Public Overrides Sub Clear()
        If dcircField.DHWGroup IsNot Nothing Then
            dcircField.DHWGroup.Circuit = Nothing
            PlantRoom.RemoveDHWGroup(dcircField.DHWGroup)
        End If
        dcircField.DHWGroup = Nothing
        If hcircField.HeatGroup IsNot Nothing Then
            hcircField.HeatGroup.Circuit = Nothing
            If PlantRoom.HeatGroups.Contains(hcircField.HeatGroup) Then
                PlantRoom.HeatGroups.Remove(hcircField.HeatGroup)
            End If
        End If
        hcircField.HeatGroup = Nothing
        If ccircField.CoolGroup IsNot Nothing Then
            ccircField.CoolGroup.Circuit = Nothing
            If PlantRoom.CoolGroups.Contains(ccircField.CoolGroup) Then
                PlantRoom.CoolGroups.Remove(ccircField.CoolGroup)
            End If
        End If
        ccircField.CoolGroup = Nothing
    End Sub

    ''' <summary>
    ''' Returns the same summed value that Init gives the CHP's GroupType, and is hidden from the
    ''' property grid.
    ''' </summary>
    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return (0 + GroupType.Cooling + GroupType.DHW + GroupType.Heating)
        End Get
    End Property

    ''' <summary>
    ''' Backing field for HeatingCircuit. Init replaces it, and Clone sets it through the property.
    ''' </summary>
    Private hcircField As hcircBoilerCHP2Port = Nothing
    Property HeatingCircuit As hcircBoilerCHP2Port
        Get
            Return hcircField
        End Get
        Set(value As hcircBoilerCHP2Port)
            hcircField = value
        End Set
    End Property

    Private dcircField As dcircBoilerExch = Nothing
    Property DHWCircuit As dcircBoilerExch
        Get
            Return dcircField
        End Get
        Set(value As dcircBoilerExch)
            dcircField = value
        End Set
    End Property

    Private ccircField As ccircAbs = Nothing
    Property CoolingCircuit As ccircAbs
        Get
            Return ccircField
        End Get
        Set(value As ccircAbs)
            ccircField = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the circuit into the given TPD plant room. All layout coordinates are relative to
    ''' offset and fall inside the 700 by 540 area that Size reports.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        'Update CHP pump peak pressure from default of 100 to 125
        If HeatingCircuit.CHPPump.PeakPressure = 100.0 Then
            HeatingCircuit.CHPPump.PeakPressure = 125.0
        End If

        ' Each sub-circuit creates its own TPD objects, which every step below depends on. The
        ' heating circuit goes last because its ports belong to the DHW exchanger and the chiller.
        DHWCircuit.Export(plnt, offset)
        CoolingCircuit.Export(plnt, offset)
        HeatingCircuit.Export(plnt, offset)

        ' The DHW boiler's TPD object is held as a MultiBoiler so that its Flags and DesignDeltaT
        ' can be set further down.
        Dim dbh As TPD.MultiBoiler = DHWCircuit.Boiler.TPDObject
        ' Fixed layout, for example the CHP at (offset.X, offset.Y + 90) and the cooling group at
        ' (offset.X + 600, offset.Y + 70). The largest offsets used are 600 across and 490 down.
        HeatingCircuit.CHP.TPDObject.SetPosition(offset.X + 0, offset.Y + 90)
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
        dbh.SetPosition(offset.X + 140, offset.Y + 450)
        DHWCircuit.DHWGroup.TPDObject.SetPosition(offset.X + 30, offset.Y + 450)
        ' Each component gets an integer orientation code in addition to its position.
        HeatingCircuit.CHP.TPDObject.SetDirection(0)
        HeatingCircuit.CHPPump.TPDObject.SetDirection(0)
        CoolingCircuit.Chiller.TPDObject.SetDirection(0)
        CoolingCircuit.BackupChiller.TPDObject.SetDirection(2)
        CoolingCircuit.CoolGroup.TPDObject.SetDirection(0)
        CoolingCircuit.Pump.TPDObject.SetDirection(1)
        HeatingCircuit.HeatExchanger.TPDObject.SetDirection(3)
        HeatingCircuit.Boiler.TPDObject.SetDirection(2)
        HeatingCircuit.BoilerPump.TPDObject.SetDirection(1)
        HeatingCircuit.HeatGroup.TPDObject.SetDirection(2)
        DHWCircuit.Exchanger.TPDObject.SetDirection(2)
        DHWCircuit.Pump.TPDObject.SetDirection(0)
        dbh.SetDirection(3)
        DHWCircuit.DHWGroup.TPDObject.SetDirection(2)

        ' The Or keeps the existing flag bits and adds bit value 2, and only does so when LCUKBR()
        ' returns False.
        If Not LCUKBR() Then dbh.Flags = dbh.Flags Or 2
        dbh.DesignDeltaT = Nothing

        Dim pdwh As TPD.Pump = DHWCircuit.Pump.TPDObject
        Dim dwh As TPD.DHWGroup = DHWCircuit.DHWGroup.TPDObject
        Dim ph As TPD.Pump = HeatingCircuit.BoilerPump.TPDObject
        Dim hg As TPD.HeatingGroup = HeatingCircuit.HeatGroup.TPDObject
        Dim pchp As TPD.Pump = HeatingCircuit.CHPPump.TPDObject
        Dim cb As TPD.CoolingGroup = CoolingCircuit.CoolGroup.TPDObject
        Dim pcc As TPD.Pump = CoolingCircuit.Pump.TPDObject
        Dim hewh As TPD.HeatExchanger = DHWCircuit.Exchanger.TPDObject
        Dim hexh As TPD.HeatExchanger = HeatingCircuit.HeatExchanger.TPDObject
        Dim ac As TPD.AbsorptionChiller = CoolingCircuit.Chiller.TPDObject
        Dim chp As TPD.CHP = HeatingCircuit.CHP.TPDObject
        Dim bcool As TPD.MultiChiller = CoolingCircuit.BackupChiller.TPDObject
        Dim bb As TPD.MultiBoiler = HeatingCircuit.Boiler.TPDObject

        ' Names come from format resource keys combined with the name of the owning sub-circuit,
        ' so two instances of this circuit give different TPD names.
        chp.Name = FmtStr("FMT_NameCHP", HeatingCircuit.Name)
        pchp.Name = FmtStr("FMT_NameCHPPump", HeatingCircuit.Name)
        ac.Name = FmtStr("FMT_NameAbsorptionChiller", CoolingCircuit.Name)
        bcool.Name = FmtStr("FMT_NameBackupChiller", CoolingCircuit.Name)
        cb.Name = FmtStr("FMT_NameCoolingCollection", CoolingCircuit.Name)
        pcc.Name = FmtStr("FMT_NameCoolingPump", CoolingCircuit.Name)
        hexh.Name = FmtStr("FMT_NameHeatingCircuitExchanger", HeatingCircuit.Name)
        bb.Name = FmtStr("FMT_NameBackupHeatingBoiler", HeatingCircuit.Name)
        ph.Name = FmtStr("FMT_NameHeatingPump", HeatingCircuit.Name)
        hg.Name = FmtStr("FMT_NameHeatingCollection", HeatingCircuit.Name)
        hewh.Name = FmtStr("FMT_NameDHWCircuitExchanger", DHWCircuit.Name)
        pdwh.Name = FmtStr("FMT_NameDHWPump", DHWCircuit.Name)
        dbh.Name = FmtStr("FMT_NameBackupDHWBoiler", DHWCircuit.Name)
        dwh.Name = FmtStr("FMT_NameDHWCollection", DHWCircuit.Name)

        'Setup Controllers
        hewh.SetpointPosition = TPD.tpdExchangerPosition.SecondaryLeg
        ' The DHW exchanger is controlled on its secondary leg and the heating exchanger on its
        ' primary leg. Both take Setpoint2 value 189, which is also the value given to the
        ' chiller's MinOutTempSource.
        hewh.Setpoint2.Value = 189

        hexh.SetpointPosition = TPD.tpdExchangerPosition.PrimaryLeg
        hexh.Setpoint2.Value = 189

        ac.MinOutTempSource.Value = 189

        ' Six controllers. cntlrM switches the CHP pump and chains cntlrC, cntlrh and cntlrD.
        ' cntlrheat switches the DHW pump and chains cntlrC and cntlrs1. cntlrh and cntlrD switch
        ' the heating and cooling pumps. cntlrC has no control arc of its own and acts only
        ' through the chains that lead to it.
        Dim cntlrM As TPD.PlantController = plnt.AddController()
        Dim cntlrh As TPD.PlantController = plnt.AddController()
        Dim cntlrD As TPD.PlantController = plnt.AddController()
        Dim cntlrC As TPD.PlantController = plnt.AddController()
        Dim cntlrheat As TPD.PlantController = plnt.AddController()
        Dim cntlrs1 As TPD.PlantController = plnt.AddController() 'chained controller for PRV bypass

        'Create Arcs
        cntlrh.AddControlArc(ph) 'Start heating pump
        ' cntlrC is chained from both cntlrheat and cntlrM, so its DHW load sensor takes part in
        ' both paths.
        cntlrheat.AddChainArc(cntlrC)
        cntlrD.AddControlArc(pcc) 'Start Cooling pump if cooling being generated
        cntlrM.AddControlArc(pchp) 'Start CHP pump
        cntlrM.AddChainArc(cntlrC)
        cntlrM.AddChainArc(cntlrh)
        cntlrM.AddChainArc(cntlrD)
        cntlrheat.AddControlArc(pdwh) 'Start DHW pump
        cntlrheat.AddChainArc(cntlrs1) 'Start PRV bypass controller

        'Create Sensors
        Dim snsrCHWCWST As TPD.PlantSensorArc = cntlrC.AddSensorArcToComponent(dwh, 1)
        ' cntlrC senses the DHW group, cntlrh senses the heating group and cntlrD senses the
        ' cooling group, each on port 1. cntlrs1 senses the DHW group's first output pipe.
        Dim snsrHWST As TPD.PlantSensorArc = cntlrh.AddSensorArcToComponent(hg, 1) 'Sensor arc for collection heating pump
        Dim snsrCWST As TPD.PlantSensorArc = cntlrD.AddSensorArcToComponent(cb, 1)
        Dim snsrCHWInst As TPD.PlantSensorArc = cntlrs1.AddSensorArc(dwh.GetOutputPipe(1, 1)) 'sensor arc on compound collection output pipe


        'Set up Controllers components
        cntlrM.SetPosition(offset.X + 240, offset.Y + 140)
        ' Controller positions use the same offset as the components.
        cntlrC.SetPosition(offset.X + 120, offset.Y + 400)
        cntlrh.SetPosition(offset.X + 490, offset.Y + 490)
        cntlrD.SetPosition(offset.X + 580, offset.Y + 180)
        cntlrheat.SetPosition(offset.X + 100, offset.Y + 360)
        cntlrs1.SetPosition(offset.X + 80, offset.Y + 400)

        'Set control types
        cntlrM.ControlType = TPD.tpdControlType.tpdControlGreater
        ' Only cntlrM (greater) and cntlrheat (equal) get an explicit control type. The other four
        ' keep whatever TPD assigns by default.
        cntlrheat.ControlType = TPD.tpdControlType.tpdControlEqual

        'Set the WSC sensor arc
        cntlrC.SensorArc1 = snsrCHWCWST
        ' The three load controllers share a 0.1/0.1 setup. cntlrs1 uses TempLowZero with 10.0 and
        ' 0.0.
        SetupWSCtrl(cntlrC, WSCtrlSetup.Load, 0.1, 0.1)
        cntlrh.SensorArc1 = snsrHWST
        SetupWSCtrl(cntlrh, WSCtrlSetup.Load, 0.1, 0.1)
        cntlrD.SensorArc1 = snsrCWST
        SetupWSCtrl(cntlrD, WSCtrlSetup.Load, 0.1, 0.1)
        cntlrs1.SensorArc1 = snsrCHWInst
        SetupWSCtrl(cntlrs1, WSCtrlSetup.TempLowZero, 10.0, 0.0)


        'Set Controllers day type
        Dim dt As TPD.PlantDayType
        ' Calendar day types are indexed from 1 to the count inclusive. Every controller gets
        ' every day type, and a calendar with no day types leaves all six controllers without any.
        For j As Integer = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount()
            dt = plnt.GetEnergyCentre.GetCalendar.GetDayType(j)
            cntlrM.AddDayType(dt)
            cntlrh.AddDayType(dt)
            cntlrD.AddDayType(dt)
            cntlrC.AddDayType(dt)
            cntlrheat.AddDayType(dt)
            cntlrs1.AddDayType(dt)
        Next
    End Sub

    ''' <summary>
    ''' The constructor builds default sub-circuits, which are then replaced by clones. The
    ''' dictionaries that map originals to copies are passed on so that fuel sources, renewables and
    ''' groups are shared correctly.
    ''' </summary>
    Public Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim newci As New trigenCHPAbs(pl)
        newci.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        newci.Name = Name
        newci.HeatingCircuit = HeatingCircuit.Clone(newci, srcs, renews, grps)
        newci.DHWCircuit = DHWCircuit.Clone(newci, srcs, renews, grps)
        newci.CoolingCircuit = CoolingCircuit.Clone(newci, srcs, renews, grps)
        ' Re-points the cloned heating circuit's ports at the clone's own DHW exchanger and
        ' chiller, so the copy does not link to the original's components.
        newci.HeatingCircuit.Port.Parent = newci.DHWCircuit.Exchanger
        newci.HeatingCircuit.Port2.Parent = newci.CoolingCircuit.Chiller
        ' Must follow the three assignments above, so that the component list and the group
        ' back-links refer to the new sub-circuits.
        newci.InitComponents()
        newci.CircuitLength = CircuitLength
        Return newci
    End Function

    ''' <summary>
    ''' Assumes the plant room already holds this circuit's exported components and that simulation
    ''' has filled in the hourly pipe results.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As Collections.ObjectModel.Collection(Of ResultContainer)

        ' Get plantroom object from current TPD document
        Dim plntrm As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        'iterate though all components and attach TPD component object to mytpd components
        For j As Integer = 1 To plntrm.GetComponentCount
            ' Only plant room 1 is searched. Each of the fourteen GUID checks is independent, and
            ' a component that is not found keeps its earlier TPDObject.
            Dim comp As TPD.PlantComponent = plntrm.GetComponent(j)
            Dim CompID As String = GetComponentGUID(comp)

            If CompID = hcircField.Boiler.GUID Then
                hcircField.Boiler.TPDObject = comp
            End If

            If CompID = hcircField.BoilerPump.GUID Then
                hcircField.BoilerPump.TPDObject = comp
            End If

            If CompID = hcircField.CHP.GUID Then
                hcircField.CHP.TPDObject = comp
            End If

            If CompID = hcircField.CHPPump.GUID Then
                hcircField.CHPPump.TPDObject = comp
            End If

            If CompID = dcircField.Pump.GUID Then
                dcircField.Pump.TPDObject = comp
            End If

            If CompID = dcircField.Boiler.GUID Then
                dcircField.Boiler.TPDObject = comp
            End If

            If CompID = hcircField.HeatGroup.GUID Then
                hcircField.HeatGroup.TPDObject = comp
            End If

            If CompID = dcircField.DHWGroup.GUID Then
                dcircField.DHWGroup.TPDObject = comp
            End If

            If CompID = ccircField.CoolGroup.GUID Then
                ccircField.CoolGroup.TPDObject = comp
            End If

            If CompID = hcircField.HeatExchanger.GUID Then
                hcircField.HeatExchanger.TPDObject = comp
            End If

            If CompID = dcircField.Exchanger.GUID Then
                dcircField.Exchanger.TPDObject = comp
            End If

            If CompID = ccircField.Pump.GUID Then
                ccircField.Pump.TPDObject = comp
            End If

            If CompID = ccircField.BackupChiller.GUID Then
                ccircField.BackupChiller.TPDObject = comp
            End If

            If CompID = ccircField.Chiller.GUID Then
                ccircField.Chiller.TPDObject = comp
            End If
        Next

        Dim acHP As TPD.CHP = hcircField.CHP.TPDObject
        Dim acCh As TPD.AbsorptionChiller = ccircField.Chiller.TPDObject
        Dim hxh As TPD.HeatExchanger = hcircField.HeatExchanger.TPDObject
        Dim hxw As TPD.HeatExchanger = dcircField.Exchanger.TPDObject
        ' Hourly temperature arrays are read with index i + 1 below, so they are treated as
        ' 1-based over 8760 hours. The heating exchanger is read on pipe 2 and the other
        ' components on pipe 1.
        Dim tempCHPHeatingHot As Array = acHP.GetInputPipe(1, 1).GetTempHourly
        Dim tempCHPHeatingCold As Array = acHP.GetOutputPipe(1, 1).GetTempHourly
        Dim tempHXHeatingHot As Array = hxh.GetInputPipe(2, 1).GetTempHourly
        Dim tempHXHeatingCold As Array = hxh.GetOutputPipe(2, 1).GetTempHourly
        Dim tempCHWHeatingHot As Array = acCh.GetInputPipe(1, 1).GetTempHourly
        Dim tempCHWHeatingCold As Array = acCh.GetOutputPipe(1, 1).GetTempHourly
        Dim tempHXDHWHeatingHot As Array = hxw.GetInputPipe(1, 1).GetTempHourly
        Dim tempHXDHWHeatingCold As Array = hxw.GetOutputPipe(1, 1).GetTempHourly

        ' Retrieve demand of the backup chiller and the boilers
        Dim BackupChillerDemand = CType(ccircField.BackupChiller.GetDemand, Collection(Of ResultContainer))
        ' Each boiler returns a collection of demand containers, while the CHP's demand is a
        ' single container.
        Dim HeatingBoilerDemand = CType(HeatingCircuit.Boiler.GetDemand, Collection(Of ResultContainer))
        Dim DHWBoilerDemand = CType(DHWCircuit.Boiler.GetDemand, Collection(Of ResultContainer))

        'Retrieve demand on the CHP
        Dim CHPDemand As ResultContainer = HeatingCircuit.CHP.GetDemand()

        ' Retrieve CHP housekeeping results - to be split proportionately
        Dim CHPResults As Collection(Of ResultContainer) = CType(HeatingCircuit.CHP.GetResults, Collection(Of ResultContainer))
        ' Item(0) of the CHP results is the consumption profile that is split below. Item(1) is
        ' added to the output unchanged at the end.
        Dim HouseKeepingProf As ResultContainer = CHPResults.Item(0)

        ' Split CHP consumption between DHW, heating and cooling results
        Dim CHPDHWArray(8759) As Single
        ' An upper bound of 8759 gives 8760 hourly slots. Every slot starts at zero, so hours that
        ' are skipped below stay at zero.
        Dim CHPHeatingArray(8759) As Single
        Dim CHPCoolArray(8759) As Single

        Dim CHPDHWArrayDem(8759) As Single
        Dim CHPHeatingArrayDem(8759) As Single
        Dim CHPCoolArrayDem(8759) As Single

        For i As Integer = 0 To 8759

            'Split flow temps proportionately
            Dim tempSpltCHP As Double = tempCHPHeatingCold(i + 1) - tempCHPHeatingHot(i + 1)
            ' The CHP drop is output minus input, while each use's drop is its hot pipe minus its
            ' cold pipe.
            Dim tempSpltHeating As Double = tempHXHeatingHot(i + 1) - tempHXHeatingCold(i + 1)
            Dim tempSpltDHW As Double = tempHXDHWHeatingHot(i + 1) - tempHXDHWHeatingCold(i + 1)
            Dim tempSpltChill As Double = tempCHWHeatingHot(i + 1) - tempCHWHeatingCold(i + 1)

            ' Each use's share is its drop divided by the CHP drop. For example, a CHP drop of 20
            ' with heating 10, DHW 6 and chill 4 gives shares of 0.5, 0.3 and 0.2, so an hourly
            ' consumption of 100 splits into 50, 30 and 20. The shares need not add up to 1. Hours
            ' where the CHP drop is 0 or less give zero.
            If tempSpltCHP > 0 Then
                Dim prSpltHeating As Double = tempSpltHeating / tempSpltCHP
                Dim prSpltDHW As Double = tempSpltDHW / tempSpltCHP
                Dim prSpltChill As Double = tempSpltChill / tempSpltCHP

                'Get CHP consumption profiles
                CHPHeatingArray(i) = HouseKeepingProf.Values(i) * prSpltHeating
                CHPDHWArray(i) = HouseKeepingProf.Values(i) * prSpltDHW
                CHPCoolArray(i) = HouseKeepingProf.Values(i) * prSpltChill

                'Get demand proportionately
                CHPHeatingArrayDem(i) = CHPDemand.Values(i) * prSpltHeating
                CHPDHWArrayDem(i) = CHPDemand.Values(i) * prSpltDHW
                CHPCoolArrayDem(i) = CHPDemand.Values(i) * prSpltChill
            Else
                CHPHeatingArray(i) = 0
                CHPDHWArray(i) = 0
                CHPCoolArray(i) = 0
            End If

        Next


        ' Collects every container returned by this method, in the order added below.
        Dim results As New Collection(Of ResultContainer)

        ' Modify CHP housekeeping and set post processing to true
        Dim CHPDHWHouseKeepingProf As New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CHPDHWConsumption, HeatingCircuit.CHP.FuelSource, CHPDHWArray)
        ' The consumption containers carry the CHP fuel source, while the demand containers have
        ' none. No container is created for the DHW demand split, which is used only in the annual
        ' totals.
        Dim CHPHeatingHouseKeepingProf As New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CHPHeatingConsumption, HeatingCircuit.CHP.FuelSource, CHPHeatingArray)
        Dim CHPCoolingHouseKeepingProf As New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CHPCoolingConsumption, HeatingCircuit.CHP.FuelSource, CHPCoolArray)
        Dim CHPHeatingDemand As New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.HeatingDemand, Nothing, CHPHeatingArrayDem)
        Dim CHPCoolingDemand As New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CoolingDemand, Nothing, CHPCoolArrayDem)
        'Modify CHP results and add to collection
        results.Add(CHPDHWHouseKeepingProf)
        results.Add(CHPHeatingHouseKeepingProf)
        results.Add(CHPCoolingHouseKeepingProf)
        results.Add(CHPHeatingDemand)
        results.Add(CHPCoolingDemand)

        'Get and add Heating Boiler results to the collection
        Dim HeatingBoilerResults As Collection(Of ResultContainer) = hcircField.Boiler.GetResults
        ' Relabels the containers returned by each GetResults call before adding them, so that
        ' their results are categorised by use.
        For Each result As ResultContainer In HeatingBoilerResults
            'Set the results category type
            result.Type = ResultCategoryType.BoilerHeatingConsumption
            results.Add(result)
        Next

        'Get and add DHW Boiler results to the collection
        Dim DHWBoilerResults As Collection(Of ResultContainer) = dcircField.Boiler.GetResults
        For Each result As ResultContainer In DHWBoilerResults
            'Set the results category type
            result.Type = ResultCategoryType.BoilerDHWConsumption
            results.Add(result)
        Next

        'Get and add Backup Chiller results to collection
        Dim BackupChillerResults As Collection(Of ResultContainer) = ccircField.BackupChiller.GetResults
        For Each result As ResultContainer In BackupChillerResults
            'Set the results  type
            result.Type = ResultCategoryType.ChillerCoolingConsumption
            results.Add(result)
        Next

        'Get totals for annual CHP DHW/Heating/Cooling demand
        Dim DHWTotal As Double = 0
        ' Annual CHP demand per use, summed from the split hourly arrays.
        Dim HeatTotal As Double = 0
        Dim CoolTotal As Double = 0

        For i As Integer = 0 To 8759
            DHWTotal += CHPDHWArrayDem(i)
            HeatTotal += CHPHeatingArrayDem(i)
            CoolTotal += CHPCoolArrayDem(i)
        Next

        'Get totals for boilers
        Dim TotalBoilerDHW As Double = 0
        Dim TotalBoilerHeat As Double = 0

        ' Keyed by each container's Obj. Add throws if two containers share an Obj. The heating
        ' boiler demand containers are added to the results, but the DHW boiler demand containers
        ' are not.
        Dim BoilerDHWDemand As New Dictionary(Of compBoilerProfile, Double)
        For Each res As ResultContainer In DHWBoilerDemand
            TotalBoilerDHW += res.GetAnnualValue()
            BoilerDHWDemand.Add(res.Obj, res.GetAnnualValue())
        Next

        Dim BoilerHeatDemand As New Dictionary(Of compBoilerProfile, Double)
        For Each res As ResultContainer In HeatingBoilerDemand
            TotalBoilerHeat += res.GetAnnualValue()
            BoilerHeatDemand.Add(res.Obj, res.GetAnnualValue())
            results.Add(res)
        Next

        ' Add backup chiller demand
        Dim Tot As Double = 0
        ' The backup chiller demand containers are added to the results as they are.
        For Each res As ResultContainer In BackupChillerDemand
            Tot += res.GetAnnualValue()
            results.Add(res)
        Next

        Dim totDHWDem As Double = DHWTotal + TotalBoilerDHW
        Dim toTHeatDem As Double = HeatTotal + TotalBoilerHeat
        Dim papDHW As Double = 0
        Dim papHeat As Double = 0
        ' Gives the CHP's percentage of total demand. For example, CHP DHW of 300 with boiler DHW
        ' of 700 gives papDHW = 30. A total of zero leaves the percentage at 0.
        If totDHWDem <> 0 Then papDHW = (DHWTotal / totDHWDem) * 100.0
        If toTHeatDem <> 0 Then papHeat = (HeatTotal / toTHeatDem) * 100

        ' Rebuilds the custom profiles. The first entry is a CHP-originated profile whose capacity
        ' is the CHP percentage and whose fuel is the CHP fuel. Then each boiler profile follows
        ' with its own percentage.
        dcircField.Boiler.CustomBoilerProfiles.Clear()

        Dim cbpDHW As New compBoilerProfile(dcircField.Boiler)
        cbpDHW.Capacity = papDHW
        cbpDHW.FuelSource = HeatingCircuit.CHP.FuelSource
        cbpDHW.IsHeatPump = False
        cbpDHW.Name = RM.GetString("LBL_CHPOriginatedBoiler")
        dcircField.Boiler.CustomBoilerProfiles.Add(cbpDHW)

        hcircField.Boiler.CustomBoilerProfiles.Clear()

        Dim cbpHeat As New compBoilerProfile(hcircField.Boiler)
        cbpHeat.Capacity = papHeat
        cbpHeat.FuelSource = HeatingCircuit.CHP.FuelSource
        cbpHeat.IsHeatPump = False
        cbpHeat.Name = RM.GetString("LBL_CHPOriginatedBoiler")
        hcircField.Boiler.CustomBoilerProfiles.Add(cbpHeat)

        For Each cbp As compBoilerProfile In DHWCircuit.Boiler.BoilerProfiles
            Dim pap As Double = 0
            If TotalBoilerDHW <> 0 Then
                ' The divisor includes the CHP share, so in the example a profile with 700 gets
                ' 70, and the 30 for the CHP plus the profile percentages adds to 100. Every
                ' profile in BoilerProfiles must be a key in the demand dictionary, or the indexer
                ' throws.
                pap = BoilerDHWDemand(cbp) / totDHWDem * 100
            End If

            Dim bp1 As compBoilerProfile = cbp.Copy()
            bp1.Capacity = pap
            DHWCircuit.Boiler.CustomBoilerProfiles.Add(bp1)
        Next

        For Each cbp As compBoilerProfile In HeatingCircuit.Boiler.BoilerProfiles
            Dim pap As Double = 0
            If TotalBoilerHeat <> 0 Then
                pap = BoilerHeatDemand(cbp) / toTHeatDem * 100
            End If

            Dim bp1 As compBoilerProfile = cbp.Copy()
            bp1.Capacity = pap
            HeatingCircuit.Boiler.CustomBoilerProfiles.Add(bp1)
        Next


        ' Each pump and group GetResults call is added as a single container after all the
        ' relabelled and split results.
        results.Add(CHPResults.Item(1)) ' house keeping
        results.Add(HeatingCircuit.BoilerPump.GetResults)
        results.Add(HeatingCircuit.CHPPump.GetResults)
        results.Add(HeatingCircuit.HeatGroup.GetResults)
        results.Add(DHWCircuit.DHWGroup.GetResults)
        results.Add(DHWCircuit.Pump.GetResults)
        results.Add(CoolingCircuit.CoolGroup.GetResults)
        results.Add(CoolingCircuit.Pump.GetResults)
        Return results
    End Function

    ''' <summary>
    ''' Bounding area of the Export layout, covering every position offset used there.
    ''' </summary>
    Public Overrides ReadOnly Property Size() As Point
        Get
            Return New Point(700, 540)
        End Get
    End Property

    ''' <summary>
    ''' Base data is written first, then the three sub-circuits under the keys hcirc, dcirc and
    ''' ccirc.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("hcirc", hcircField, Me)
        node.Serialise("dcirc", dcircField, Me)
        node.Serialise("ccirc", ccircField, Me)
    End Sub

    ''' <summary>
    ''' Passes the whole store to Parent when one is set. Otherwise each section is applied only
    ''' when its Set flag is true, and only the heating boiler receives boiler settings. If an
    ''' exception occurs, the base version runs, and any values already applied stay in place.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
        ' Code that should be the same for all circuits
        If Parent IsNot Nothing Then

            Parent.ApplyPropertyTransferStorePlant(ptsp)
        Else
            Try
                If ptsp.HeatingGroupSet Then
                    HeatingCircuit.HeatGroup.DistributionEfficiency = ptsp.HeatingGroupDistributionEfficiency
                    HeatingCircuit.HeatGroup.DistributionHeatLoss = ptsp.HeatingGroupDistributionLoss
                    HeatingCircuit.HeatGroup.UseDistributionHeatLossProfile = ptsp.HeatingGroupUseDistributionHeatLossProfile
                End If

                If ptsp.DHWGroupSet Then
                    DHWCircuit.DHWGroup.DistributionEfficiency = ptsp.DHWGroupDistributionEfficiency
                    DHWCircuit.DHWGroup.DistributionHeatLoss = ptsp.DHWGroupDistributionLoss
                    DHWCircuit.DHWGroup.UseDistributionHeatLossProfile = ptsp.DHWGroupUseDistributionHeatLossProfile
                End If
                If ptsp.CoolGroupSet Then
                    CoolingCircuit.CoolGroup.DistributionEfficiency = ptsp.CoolGroupDistributionEfficiency
                    CoolingCircuit.CoolGroup.DistributionHeatGain = ptsp.CoolGroupDistributionGain
                    CoolingCircuit.CoolGroup.UseDistributionHeatGainProfile = ptsp.CoolGroupUseDistributionHeatGainProfile
                End If
                If ptsp.BoilerSet Then
                    ' Some common properties
                    HeatingCircuit.Boiler.ControlStrategy = ptsp.BoilerControlStrategy
                    HeatingCircuit.Boiler.NewDistrictHeating = ptsp.BoilerNewDistrictHeating
                    HeatingCircuit.Boiler.SetBoilerProfiles(ptsp.BoilerProfiles.profiles)
                    HeatingCircuit.Boiler.SetCustomBoilerProfiles(ptsp.BoilerCustomProfiles.profiles)
                    HeatingCircuit.Boiler.SupplyTempReset = ptsp.BoilerSupplyTempReset

                End If
            Catch ex As Exception
                DBGMSG("Something went wrong")
                MyBase.ApplyPropertyTransferStorePlant(ptsp)
            End Try


        End If
    End Sub

    ''' <summary>
    ''' When Parent is set, its store is returned instead. Otherwise this takes a snapshot of the
    ''' three groups and the heating boiler with all four Set flags true. The custom profiles reuse
    ''' the Project of the boiler profiles object just built, and any failure falls back to the base
    ''' store.
    ''' </summary>
    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant

        If Parent IsNot Nothing Then
            Return Parent.CreatePropertyTransferStorePlant()
        Else
            Try
                Dim ptsp As New PropertyTransferStorePlant With {
                    .HeatingGroupSet = True,
                    .HeatingGroupUseDistributionHeatLossProfile = HeatingCircuit.HeatGroup.UseDistributionHeatLossProfile,
                    .HeatingGroupDistributionLoss = HeatingCircuit.HeatGroup.DistributionHeatLoss,
                    .HeatingGroupDistributionEfficiency = HeatingCircuit.HeatGroup.DistributionEfficiency,
                    .DHWGroupSet = True,
                    .DHWGroupUseDistributionHeatLossProfile = DHWCircuit.DHWGroup.UseDistributionHeatLossProfile,
                    .DHWGroupDistributionLoss = DHWCircuit.DHWGroup.DistributionHeatLoss,
                    .DHWGroupDistributionEfficiency = DHWCircuit.DHWGroup.DistributionEfficiency,
                    .CoolGroupSet = True,
                    .CoolGroupUseDistributionHeatGainProfile = CoolingCircuit.CoolGroup.UseDistributionHeatGainProfile,
                    .CoolGroupDistributionGain = CoolingCircuit.CoolGroup.DistributionHeatGain,
                    .CoolGroupDistributionEfficiency = CoolingCircuit.CoolGroup.DistributionEfficiency,
                    .BoilerSet = True,
                    .BoilerControlStrategy = HeatingCircuit.Boiler.ControlStrategy,
                    .BoilerNewDistrictHeating = HeatingCircuit.Boiler.NewDistrictHeating,
                    .BoilerProfiles = New compBoiler.BoilerProfilesObject(HeatingCircuit.Boiler.Profiles)
                }
                ptsp.BoilerCustomProfiles = New compBoiler.BoilerProfilesObject(ptsp.BoilerProfiles.Project, HeatingCircuit.Boiler.CustomBoilerProfiles)
                ptsp.BoilerSupplyTempReset = HeatingCircuit.Boiler.SupplyTempReset
                Return ptsp
            Catch
                DBGMSG("Something went wrong")
                Return MyBase.CreatePropertyTransferStorePlant()
            End Try

        End If
    End Function
End Class
