' Models a combined plant circuit in which a boiler heating circuit, a two-tank hot-water circuit
' and a solar hot-water circuit share one set of components. Init builds the three nested circuits
' and wires the heating and solar ports onto the top ports of the primary and secondary tanks.
' InitComponents rebuilds the flat component list from them. Export writes the components and
' their controllers into a TPD plant room at a given offset. After a simulation, RetrieveResults
' re-binds each component to its TPD object by GUID and splits the boiler's hourly fuel use
' between heating and hot water. Clear unlinks the groups and panel from the project plant room.
Imports System.Drawing
Imports TPDx.My.Resources

Public Class hdcircBoiler2TankSHW
    Inherits BaseCircuit

    ''' <summary>
    ''' The three nested circuits that own all the real components; Init creates them, and Clone
    ''' replaces them through the property setters.
    ''' </summary>
    Private hcircField As hcircBoilerPort = Nothing,
            dcircField As dcirc2Tank = Nothing,
            shwCircField As shwcircPort = Nothing
    Private ReadOnly rm As System.Resources.ResourceManager = My.Resources.ResourceManager

#Region "Constructor"
    ''' <summary>
    ''' Builds a circuit with no heating group, hot-water group or solar panel attached.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call Init()
    End Sub

    ''' <summary>
    ''' Links each supplied group or panel to its nested circuit in both directions, then registers
    ''' it with the project plant room. The Contains checks keep a shared group from being added
    ''' twice.
    ''' </summary>
    Public Sub New(heatgrp As HeatGroup, dhwgrp As DHWGroup, shwpnl As SHWPanel)
        Call Init()
        heatgrp.Circuit = HeatingCircuit
        dhwgrp.Circuit = DHWCircuit
        shwpnl.Circuit = SHWCircuit
        HeatingCircuit.HeatGroup = heatgrp
        DHWCircuit.DHWGroup = dhwgrp
        SHWCircuit.SHWPanel = shwpnl

        If Not TheProject.Plantroom.HeatGroups.Contains(heatgrp) Then
            TheProject.Plantroom.HeatGroups.Add(heatgrp)
        End If

        If Not TheProject.Plantroom.DHWGroups.Contains(dhwgrp) Then
            TheProject.Plantroom.DHWGroups.Add(dhwgrp)
        End If

        If Not TheProject.Plantroom.Renewables.Contains(shwpnl) Then
            TheProject.Plantroom.Renewables.Add(shwpnl)
        End If
    End Sub

    ''' <summary>
    ''' Creates the nested circuits and points each one's Parent at this object. The heating circuit
    ''' and the solar circuit get no ports of their own: they reuse the top ports of the primary and
    ''' secondary tanks, so the three circuits stay physically joined.
    ''' </summary>
    Private Sub Init()
        Name = rm.GetString("LBL_NewHeatingAndDHWCircuit")
        dcircField = New dcirc2Tank
        hcircField = New hcircBoilerPort
        shwCircField = New shwcircPort
        dcircField.Parent = Me
        hcircField.Parent = Me
        shwCircField.Parent = Me
        hcircField.Port = dcircField.PrimaryTank.TopPort
        hcircField.Port.PortNumber = 3
        shwCircField.Port = dcircField.SecondaryTank.TopPort
        shwCircField.Port.PortNumber = 3

        ' Fixed boiler defaults for a new circuit: a minimum temperature of 60 and a setpoint of
        ' 71.
        hcircField.Boiler.MinTemp = 60
        hcircField.Boiler.Setpoint = 71

        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            shwCircField.Pump.DesignFlowRate = 1
        End If

        hcircField.Pump.Name = rm.GetString("LBL_HeatSidePump")
        dcircField.Pump.Name = rm.GetString("LBL_DHWSidePump")
        shwCircField.Pump.Name = rm.GetString("LBL_SHWPump")
        ' GroupType values are first reset to zero and then built up by adding flags. The boiler
        ' receives both Heating and DHW because it serves both sides, while each pump belongs to
        ' only one side.
        dcircField.Pump.GroupType = 0
        hcircField.Boiler.GroupType = 0
        hcircField.Pump.GroupType = 0
        dcircField.Pump.GroupType += tpdxEnums.GroupType.DHW
        hcircField.Boiler.GroupType += tpdxEnums.GroupType.Heating
        hcircField.Boiler.GroupType += tpdxEnums.GroupType.DHW
        hcircField.Pump.GroupType += tpdxEnums.GroupType.Heating
        InitComponents()
    End Sub

    ''' <summary>
    ''' Rebuilds Components from the nested circuits, so it must run again whenever a nested circuit
    ''' is replaced, as Clone does. It also points each attached group back at its own nested
    ''' circuit rather than at this outer circuit.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(hcircField.Boiler)
        Components.Add(hcircField.Pump)
        Components.Add(dcircField.Pump)
        Components.Add(shwCircField.Pump)
        Components.Add(dcircField.PrimaryTank)
        Components.Add(dcircField.SecondaryTank)

        If hcircField.HeatGroup IsNot Nothing AndAlso hcircField.HeatGroup IsNot Nothing Then
            hcircField.HeatGroup.Circuit = hcircField
        End If

        If dcircField.DHWGroup IsNot Nothing AndAlso dcircField.DHWGroup IsNot Nothing Then
            dcircField.DHWGroup.Circuit = dcircField
        End If
    End Sub

#End Region 'Constructor

#Region "Properties"
    ''' <summary>
    ''' Identifies this circuit type to code that switches on CircuitType.
    ''' </summary>
    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.HD_Boiler2TankSHW
        End Get
    End Property

    ''' <summary>
    ''' Reverses what the group-taking constructor set up. For each of the DHW group, the heat group
    ''' and the solar panel, it clears the item's back-reference, removes the item from the plant
    ''' room lists and then drops the nested circuit's reference. Any item that is already Nothing
    ''' is skipped.
    ''' </summary>
    Public Overrides Sub Clear()
        If dcircField.DHWGroup IsNot Nothing Then
            dcircField.DHWGroup.Circuit = Nothing
            If TheProject.Plantroom.DHWGroups.Contains(dcircField.DHWGroup) Then
                TheProject.Plantroom.DHWGroups.Remove(dcircField.DHWGroup)
            End If
        End If
        dcircField.DHWGroup = Nothing

        If hcircField.HeatGroup IsNot Nothing Then
            hcircField.HeatGroup.Circuit = Nothing
            If TheProject.Plantroom.HeatGroups.Contains(hcircField.HeatGroup) Then
                TheProject.Plantroom.HeatGroups.Remove(hcircField.HeatGroup)
            End If
        End If
        hcircField.HeatGroup = Nothing

        If shwCircField.SHWPanel IsNot Nothing Then
            shwCircField.SHWPanel.Circuit = Nothing
            If TheProject.Plantroom.Renewables.Contains(shwCircField.SHWPanel) Then
                TheProject.Plantroom.Renewables.Remove(shwCircField.SHWPanel)
            End If
        End If
        shwCircField.SHWPanel = Nothing
    End Sub

    ''' <summary>
    ''' Hidden from property grids; returns a fixed flag sum that includes Heating.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return 0 + 4 + tpdxEnums.GroupType.Heating
        End Get
    End Property

    ''' <summary>
    ''' The setter replaces the nested circuit without touching Parent or Components; callers such
    ''' as Clone must fix both afterwards.
    ''' </summary>
    Public Property HeatingCircuit() As hcircBoilerPort
        Get
            Return hcircField
        End Get
        Set(value As hcircBoilerPort)
            hcircField = value
        End Set
    End Property

    Public Property DHWCircuit() As dcirc2Tank
        Get
            Return dcircField
        End Get
        Set(value As dcirc2Tank)
            dcircField = value
        End Set
    End Property

    Public Property SHWCircuit() As shwcircPort
        Get
            Return shwCircField
        End Get
        Set(value As shwcircPort)
            shwCircField = value
        End Set
    End Property
#End Region 'Properties

#Region "Methods"
    ''' <summary>
    ''' Names every component by inserting this circuit's Name into a resource format string, so the
    ''' exported objects can be traced back to the circuit. HeatGroup, DHWGroup and SHWPanel must
    ''' all be set, because they are dereferenced with no null check.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        HeatingCircuit.Boiler.Name = String.Format(rm.GetString("FMT_NameHeatingCircuitBoiler"), Name)
        HeatingCircuit.Pump.Name = String.Format(rm.GetString("FMT_NameHeatingCircuitPump"), Name)
        HeatingCircuit.HeatGroup.Name = String.Format(rm.GetString("FMT_NameHeatingCollection"), Name)
        SHWCircuit.Pump.Name = String.Format(rm.GetString("FMT_NameSHWPump"), Name)
        SHWCircuit.SHWPanel.Name = String.Format(rm.GetString("FMT_NameSHWPanel"), Name)
        DHWCircuit.PrimaryTank.Name = String.Format(rm.GetString("FMT_NameDHWPrimaryTank"), Name)
        DHWCircuit.SecondaryTank.Name = String.Format(rm.GetString("FMT_NameDHWSecondaryTank"), Name)
        DHWCircuit.Pump.Name = String.Format(rm.GetString("FMT_NameDHWPump"), Name)
        DHWCircuit.DHWGroup.Name = String.Format(rm.GetString("FMT_NameDHWCollection"), Name)

        ' The sub-circuit exports run first because the positioning and controller code below
        ' reads the TPDObject of each component. The DHW circuit is shifted 10 left and 220 down
        ' from the offset.
        DHWCircuit.Export(plnt, New Point(offset.X - 10, offset.Y + 220))
        HeatingCircuit.Export(plnt, offset)
        SHWCircuit.Export(plnt, offset)
        ' Layout offsets relative to the circuit origin. The largest are X+370 for the DHW group
        ' and Y+390 for the solar panel, which sit inside the 450 by 500 Size. Only the solar
        ' panel faces left.
        HeatingCircuit.Boiler.TPDObject.SetPosition(offset.X + 0, offset.Y + 20)
        HeatingCircuit.Pump.TPDObject.SetPosition(offset.X + 90, offset.Y + 10)
        HeatingCircuit.HeatGroup.TPDObject.SetPosition(offset.X + 190, offset.Y + 0)
        DHWCircuit.PrimaryTank.TPDObject.SetPosition(offset.X + 190, offset.Y + 180)
        DHWCircuit.Pump.TPDObject.SetPosition(offset.X + 260, offset.Y + 150)
        DHWCircuit.DHWGroup.TPDObject.SetPosition(offset.X + 370, offset.Y + 140)
        DHWCircuit.SecondaryTank.TPDObject.SetPosition(offset.X + 190, offset.Y + 300)
        SHWCircuit.Pump.TPDObject.SetPosition(offset.X + 60, offset.Y + 320)
        SHWCircuit.SHWPanel.TPDObject.SetPosition(offset.X + 60, offset.Y + 390)
        HeatingCircuit.Boiler.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
        HeatingCircuit.Pump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
        HeatingCircuit.HeatGroup.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
        DHWCircuit.PrimaryTank.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
        DHWCircuit.Pump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
        DHWCircuit.DHWGroup.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
        DHWCircuit.SecondaryTank.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
        SHWCircuit.Pump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
        SHWCircuit.SHWPanel.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionLeft)

        Dim dpump As TPD.Pump = DHWCircuit.Pump.TPDObject
        Dim dt As TPD.DHWGroup = DHWCircuit.DHWGroup.TPDObject
        Dim hpump As TPD.Pump = HeatingCircuit.Pump.TPDObject
        Dim ht As TPD.HeatingGroup = HeatingCircuit.HeatGroup.TPDObject
        Dim shwpump As TPD.Pump = SHWCircuit.Pump.TPDObject
        Dim secTank As TPD.Tank = DHWCircuit.SecondaryTank.TPDObject
        ' Six controllers are always created. cbpump controls the heat-side pump and chains to
        ' both demand controllers, and cbpumpHtg controls the DHW-side pump and chains to cbdmdDHW
        ' and cbpumpDHW.
        Dim cbpump As TPD.PlantController = plnt.AddController
        Dim cbdmdHtg As TPD.PlantController = plnt.AddController
        Dim cbdmdDHW As TPD.PlantController = plnt.AddController
        Dim cbpumpHtg As TPD.PlantController = plnt.AddController
        Dim cbpumpDHW As TPD.PlantController = plnt.AddController
        Dim cbpumpSHW As TPD.PlantController = plnt.AddController

        Dim cbpumpChw As TPD.PlantController = Nothing

        cbpump.AddControlArc(hpump)
        cbpumpHtg.AddChainArc(cbdmdDHW)
        cbpump.AddChainArc(cbdmdDHW)
        cbpump.AddChainArc(cbdmdHtg)
        cbpumpHtg.AddControlArc(dpump)
        cbpumpHtg.AddChainArc(cbpumpDHW)

        ' Under UKBRStudio, an extra controller drives the solar pump and chains to cbpumpSHW and
        ' cbdmdDHW, with on/off-boost control. Otherwise cbpumpSHW controls the solar pump
        ' directly.
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            cbpumpChw = plnt.AddController
            cbpumpChw.AddChainArc(cbpumpSHW)
            cbpumpChw.AddControlArc(shwpump)
            cbpumpChw.AddChainArc(cbdmdDHW)
            cbpumpChw.SetPosition(offset.X + 110, offset.Y + 250)
            cbpumpChw.ControlType = TPD.tpdControlType.tpdControlTypeOnOffBoostOrDefault
        Else
            cbpumpSHW.AddControlArc(shwpump)
        End If

        Dim cbdmdDHWSensorArc As TPD.PlantSensorArc = cbdmdDHW.AddSensorArcToComponent(dt, TPD.tpdSensorPosition.tpdSensorPositionInlet)
        Dim cbdmdHtgSensorArc As TPD.PlantSensorArc = cbdmdHtg.AddSensorArcToComponent(ht, TPD.tpdSensorPosition.tpdSensorPositionInlet)
        ' The solar pump controller senses two pipes, the solar pump's output and the secondary
        ' tank's output, and assigns them to SensorArc1 and SensorArc2 below. CObj makes these
        ' calls late-bound.
        Dim cbpumpSHWSensorArc As TPD.PlantSensorArc = cbpumpSHW.AddSensorArc(CObj(shwpump).GetOutputPipe(1, 1))
        Dim cbpumpSHWSensorArc2 As TPD.PlantSensorArc = cbpumpSHW.AddSensorArc(CObj(secTank).GetOutputPipe(1, 1))
        Dim cbpumpDHWSensorArc As TPD.PlantSensorArc = cbpumpDHW.AddSensorArc(CObj(dt).GetOutputPipe(1, 1))
        cbpump.SetPosition(offset.X + 120, offset.Y + 60)
        cbdmdDHW.SetPosition(offset.X + 320, offset.Y + 230)
        cbdmdHtg.SetPosition(offset.X + 160, offset.Y + 120)
        cbpumpHtg.SetPosition(offset.X + 290, offset.Y + 200)
        cbpumpDHW.SetPosition(offset.X + 320, offset.Y + 260)
        cbpumpSHW.SetPosition(offset.X + 140, offset.Y + 280)

        cbpump.ControlType = CType(4, TPD.tpdControlType)
        cbpumpHtg.ControlType = TPD.tpdControlType.tpdControlTypeOnOffBoostOrDefault

        ' Both demand controllers use the same settings: a temperature-difference sensor on the
        ' group inlet, a setpoint of 0.2 and a band of 0.1, with output limited to the 0 to 1
        ' range.
        cbdmdDHW.Band = 0.1
        cbdmdDHW.ControlType = CType(0, TPD.tpdControlType)
        cbdmdDHW.Gradient = 1
        cbdmdDHW.Max = 1
        cbdmdDHW.Min = 0
        cbdmdDHW.SensorArc1 = cbdmdDHWSensorArc
        cbdmdDHW.SensorType = TPD.tpdSensorType.tpdSensorTypeTemperatureDifference
        cbdmdDHW.Setpoint = 0.2

        cbdmdHtg.Band = 0.1
        cbdmdHtg.ControlType = CType(0, TPD.tpdControlType)
        cbdmdHtg.Gradient = 1
        cbdmdHtg.Max = 1
        cbdmdHtg.Min = 0
        cbdmdHtg.SensorArc1 = cbdmdHtgSensorArc
        cbdmdHtg.SensorType = TPD.tpdSensorType.tpdSensorTypeTemperatureDifference
        cbdmdHtg.Setpoint = 0.2

        cbpumpSHW.ControlType = TPD.tpdControlType.tpdControlTypeOnOff
        cbpumpSHW.SensorArc1 = cbpumpSHWSensorArc
        cbpumpSHW.SensorArc2 = cbpumpSHWSensorArc2
        cbpumpSHW.SensorType = TPD.tpdSensorType.tpdSensorTypeTemperature
        cbpumpSHW.Setpoint = 1
        cbpumpSHW.Band = 1
        cbpumpSHW.Gradient = 1
        cbpumpSHW.Max = 1
        cbpumpSHW.Min = 0

        ' The DHW pump controller senses the DHW group's output pipe temperature against a
        ' setpoint of 10 with no band.
        cbpumpDHW.Band = 0
        cbpumpDHW.ControlType = CType(0, TPD.tpdControlType)
        cbpumpDHW.Gradient = 1
        cbpumpDHW.Max = 1
        cbpumpDHW.Min = 0
        cbpumpDHW.SensorArc1 = cbpumpDHWSensorArc
        cbpumpDHW.SensorType = TPD.tpdSensorType.tpdSensorTypeTemperature
        cbpumpDHW.Setpoint = 10

        ' Day types are indexed from 1. Every controller created above must be given each day
        ' type, including the optional UKBRStudio controller, which exists only in that branch and
        ' is otherwise Nothing.
        For i As Integer = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount

            Dim dayType As TPD.PlantDayType = plnt.GetEnergyCentre.GetCalendar.GetDayType(i)
            cbpump.AddDayType(dayType)
            cbdmdHtg.AddDayType(dayType)
            cbdmdDHW.AddDayType(dayType)
            cbpumpHtg.AddDayType(dayType)
            cbpumpDHW.AddDayType(dayType)
            cbpumpSHW.AddDayType(dayType)

            If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                cbpumpChw.AddDayType(dayType)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The dictionaries map original fuel sources, renewables and groups to their copies, so the
    ''' nested clones can share copies instead of creating duplicates.
    ''' </summary>
    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim newcirc As New hdcircBoiler2TankSHW

        newcirc.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        newcirc.Name = Name
        newcirc.HeatingCircuit = HeatingCircuit.Clone(srcs, renews, grps)
        newcirc.DHWCircuit = DHWCircuit.Clone(srcs, renews, grps)
        newcirc.SHWCircuit = SHWCircuit.Clone(srcs, renews, grps)
        ' The cloned sub-circuits still point at the old parent until these lines run.
        ' InitComponents then rebuilds Components from the new circuits.
        newcirc.HeatingCircuit.Parent = newcirc
        newcirc.DHWCircuit.Parent = newcirc
        newcirc.SHWCircuit.Parent = newcirc
        newcirc.InitComponents()
        newcirc.CircuitLength = CircuitLength

        ' The tank ports are reparented to the cloned tanks so that the heating and solar ports
        ' hang off this copy's tanks.
        With newcirc
            .HeatingCircuit.Port.Parent = .DHWCircuit.PrimaryTank
            .SHWCircuit.Port.Parent = .DHWCircuit.SecondaryTank
        End With

        Return newcirc
    End Function

    ''' <summary>
    ''' Reads only plant room 1 of the document. Before it reads any results, it scans every
    ''' component and rebinds each model component whose GUID matches to that TPD object. HeatGroup
    ''' and DHWGroup must be set, because their GUIDs are read with no null check.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ObjectModel.Collection(Of ResultContainer)
        Dim plant As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)

        For i As Integer = 1 To plant.GetComponentCount
            Dim comp As TPD.PlantComponent = plant.GetComponent(i)
            Dim id As String = GetComponentGUID(comp)

            If id = hcircField.Boiler.GUID Then
                hcircField.Boiler.TPDObject = comp
            End If

            If id = hcircField.Pump.GUID Then
                hcircField.Pump.TPDObject = comp
            End If

            If id = dcircField.Pump.GUID Then
                dcircField.Pump.TPDObject = comp
            End If

            If id = shwCircField.Pump.GUID Then
                shwCircField.Pump.TPDObject = comp
            End If

            If id = hcircField.HeatGroup.GUID Then
                hcircField.HeatGroup.TPDObject = comp
            End If

            If id = dcircField.DHWGroup.GUID Then
                dcircField.DHWGroup.TPDObject = comp
            End If

            If id = dcircField.PrimaryTank.GUID Then
                dcircField.PrimaryTank.TPDObject = comp
            End If

            If id = dcircField.SecondaryTank.GUID Then
                dcircField.SecondaryTank.TPDObject = comp
            End If
        Next

        Dim htgDemand As ResultContainer = hcircField.HeatGroup.GetResults
        Dim boilerDemand As ObjectModel.Collection(Of ResultContainer) = HeatingCircuit.Boiler.GetDemand

        ' Distribution efficiencies are stored as percentages and converted to fractions here; an
        ' efficiency of 80 becomes 0.8.
        Dim hdeff As Single = HeatingCircuit.HeatGroup.DistributionEfficiency / 100
        Dim dwhdeff As Single = DHWCircuit.DHWGroup.DistributionEfficiency / 100

        ' One value per hour of a 365-day year, indices 0 to 8759.
        Dim DHWPropn As Single() = New Single(8759) {}
        Dim HeatingPropn As Single() = New Single(8759) {}

        For i As Integer = 0 To 8759
            Dim htgdmd As Single = htgDemand.Values(i)
            Dim boilerDemandTotal_dbl As Double = 0

            'Sums the fuel sum totals contributing to heating demand. Where there is one fuel source, boilerDemandTotal will not normally included below compensate for the distribution efficiency factor used to arrived at the htgDemand value.
            For Each demand As ResultContainer In boilerDemand
                boilerDemandTotal_dbl += demand.Values(i)
            Next

            ' When the summed boiler demand for the hour is zero, the comparison with Nothing is
            ' true (Nothing is zero for a Single), and both proportions are set to 0 so that no
            ' division by zero occurs.
            Dim boilerDemandTotal_sng As Single = boilerDemandTotal_dbl

            If boilerDemandTotal_sng = Nothing Then
                DHWPropn(i) = 0
                HeatingPropn(i) = 0
            Else
                ' The heating demand is grossed up by the distribution efficiency and then divided
                ' by the total boiler output. For example, htgdmd 8, hdeff 0.8 and total 20 give
                ' 10 / 20 = 0.5, so heating and hot water get 0.5 each. With a total of 8, the
                ' result is 1.25, which is clamped to 1, leaving 0 for hot water.
                Dim propn As Single = htgdmd / hdeff / boilerDemandTotal_sng

                If propn > 1 Then
                    propn = 1
                End If

                HeatingPropn(i) = propn
                DHWPropn(i) = (1 - HeatingPropn(i))
            End If
        Next

        Dim boilerEnergyDemand As New ObjectModel.Collection(Of ResultContainer)
        Dim boilerFuelResult As ObjectModel.Collection(Of ResultContainer) = hcircField.Boiler.GetResults

        ' Each fuel result is split into two results: one with DHW consumption and the DHW
        ' proportions, and one with heating consumption and the heating proportions. Each gets its
        ' own copied array so that neither container shares the original values.
        For Each fuelUseResult As ResultContainer In boilerFuelResult
            Dim fuelValsDmnd As Single() = New Single(8759) {}
            Dim fuelValsDwh As Single() = New Single(8759) {}
            fuelUseResult.Values.CopyTo(fuelValsDmnd, 0)
            fuelUseResult.Values.CopyTo(fuelValsDwh, 0)
            Dim boilerDwh_result As New ResultContainer(fuelUseResult.Obj, ResultCategoryType.BoilerDHWConsumption, fuelUseResult.FuelSource, fuelValsDmnd, DHWPropn)
            Dim boilerHtg_result As New ResultContainer(fuelUseResult.Obj, ResultCategoryType.BoilerHeatingConsumption, fuelUseResult.FuelSource, fuelValsDwh, HeatingPropn)
            boilerEnergyDemand.Add(boilerDwh_result)
            boilerEnergyDemand.Add(boilerHtg_result)
        Next

        Dim sum_boilerProfiles As Double = 0
        Dim boilprofiles As New Dictionary(Of compBoilerProfile, Double)
        ' Sums the annual demand of the boiler profiles and records each profile's share. Add
        ' throws if the same profile object appears twice in the demand results.
        For Each boilerDemandByProfile As ResultContainer In boilerDemand
            sum_boilerProfiles = sum_boilerProfiles + boilerDemandByProfile.GetAnnualValue
            boilprofiles.Add(boilerDemandByProfile.Obj, boilerDemandByProfile.GetAnnualValue)

            Dim fuelVals As Single() = New Single(8759) {}
            boilerDemandByProfile.Values.CopyTo(fuelVals, 0)
            Dim boilerDemandResult As New ResultContainer(boilerDemandByProfile.Obj, ResultCategoryType.HeatingDemand, Nothing, fuelVals, HeatingPropn)
            boilerEnergyDemand.Add(boilerDemandResult)
        Next

        ' Rebuilds CustomBoilerProfiles as copies of each profile, with Capacity set to that
        ' profile's percentage of the annual total. For example, annual demands of 300 and 100
        ' give 75 and 25. Each profile in BoilerProfiles must have an entry from the loop above,
        ' or Item throws. If the total is zero, every capacity is left at 0.
        HeatingCircuit.Boiler.CustomBoilerProfiles.Clear()
        For Each boilprofile As compBoilerProfile In HeatingCircuit.Boiler.BoilerProfiles
            Dim proportion As Double = 0
            If sum_boilerProfiles <> Nothing Then
                proportion = (boilprofiles.Item(boilprofile) / sum_boilerProfiles) * 100
            End If
            Select Case boilprofile.FuelSource.Type
                Case Else
                    Dim bp As compBoilerProfile = boilprofile.Copy
                    bp.Capacity = proportion
                    HeatingCircuit.Boiler.CustomBoilerProfiles.Add(bp)
            End Select
        Next

        ' Pump and group results are appended unchanged after the split boiler results.
        boilerEnergyDemand.Add(hcircField.Pump.GetResults)
        boilerEnergyDemand.Add(dcircField.Pump.GetResults)
        boilerEnergyDemand.Add(shwCircField.Pump.GetResults)
        boilerEnergyDemand.Add(hcircField.HeatGroup.GetResults)
        boilerEnergyDemand.Add(DHWCircuit.DHWGroup.GetResults)
        Return boilerEnergyDemand
    End Function

    ''' <summary>
    ''' The fixed layout footprint, which covers the position offsets used in Export.
    ''' </summary>
    Public Overrides ReadOnly Property Size As Point
        Get
            Return New Point(450, 500)
        End Get
    End Property

    ''' <summary>
    ''' Writes the base data and then each nested circuit under its own key; any reader has to use
    ''' the same three keys.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("hcirc", hcircField)
        node.Serialise("dcirc", dcircField)
        node.Serialise("shwCirc", shwCircField)
    End Sub

#End Region 'Methods

End Class
