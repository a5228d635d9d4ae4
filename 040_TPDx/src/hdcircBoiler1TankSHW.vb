' Combines a boiler heating circuit, a tank-based hot water circuit and a solar hot water circuit
' into one plant arrangement: the boiler's port is the tank's top port and the solar circuit's
' port is its bottom port. Both constructors run Init, which builds the three subcircuits, sets
' defaults and fills the component list. The three-argument constructor also links the groups and
' panel both ways and registers them with the project plantroom, and Clear undoes that. Export
' names, places and wires the subcircuits into a TPD plant room with controllers and sensors.
' RetrieveResults rebinds TPD objects by GUID and splits boiler consumption hour by hour into
' heating and hot water shares.
Imports System.ComponentModel
Imports System.Resources
Public Class hdcircBoiler1TankSHW
    Inherits BaseCircuit
    'Heating + DHW --> Tank --> Hot water
    Private hcircField As hcircBoilerPort = Nothing
    Private dcircField As dcircTank = Nothing
    Private shwCircField As shwcircPort = Nothing
    ''' <summary>
    ''' Supplies the localized names and format strings used by Init and Export.
    ''' </summary>
    Private rm As ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()
        ' Leaves HeatGroup, DHWGroup and SHWPanel unset. Export and RetrieveResults dereference
        ' them, so they must be assigned before either runs.
        Init()
    End Sub

    Public Sub New(heatgrp As HeatGroup, dhwgrp As DHWGroup, shwpnl As SHWPanel)
        MyBase.New()
        ' Init must run first, because the subcircuit properties used below are Nothing until it
        ' creates them.
        Init()
        ' Each group or panel gets a back-reference to its subcircuit and the subcircuit holds the
        ' group. The Contains checks below stop a repeated object from being listed twice in the
        ' plantroom.
        heatgrp.Circuit = Me.HeatingCircuit
        dhwgrp.Circuit = Me.DHWCircuit
        shwpnl.Circuit = Me.SHWCircuit
        Me.HeatingCircuit.HeatGroup = heatgrp
        Me.DHWCircuit.DHWGroup = dhwgrp
        Me.SHWCircuit.SHWPanel = shwpnl
        If Not TheProject.Plantroom.HeatGroups.Contains(heatgrp) Then TheProject.Plantroom.HeatGroups.Add(heatgrp)
        If Not TheProject.Plantroom.DHWGroups.Contains(dhwgrp) Then TheProject.Plantroom.DHWGroups.Add(dhwgrp)
        If Not TheProject.Plantroom.Renewables.Contains(shwpnl) Then TheProject.Plantroom.Renewables.Add(shwpnl)
    End Sub

    Private Sub Init()
        Me.Name = rm.GetString("LBL_NewHeatingAndDHWCircuit")
        dcircField = New dcircTank
        hcircField = New hcircBoilerPort
        shwCircField = New shwcircPort
        dcircField.Parent = Me
        hcircField.Parent = Me
        shwCircField.Parent = Me
        ' The boiler side uses the tank's top port, numbered 3, and the solar side uses the bottom
        ' port, numbered 2.
        Me.hcircField.Port = dcircField.Tank.TopPort
        Me.hcircField.Port.PortNumber = 3
        Me.shwCircField.Port = dcircField.Tank.BottomPort
        Me.shwCircField.Port.PortNumber = 2

        Me.hcircField.Boiler.MinTemp = 60.0
        Me.hcircField.Boiler.Setpoint = 71

        ' Only the UKBRStudio client sets the solar pump design flow rate to 1. Other clients keep
        ' the pump's own default.
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then Me.shwCircField.Pump.DesignFlowRate = 1

        Me.hcircField.Pump.Name = rm.GetString("LBL_HeatSidePump")
        Me.dcircField.Pump.Name = rm.GetString("LBL_DHWSidePump")
        Me.shwCircField.Pump.Name = rm.GetString("LBL_SHWPump")

        ' GroupType is a sum of flag values, so it is reset to 0 before adding. The boiler gets
        ' both Heating and DHW because it serves both sides, while each pump gets one flag.
        Me.dcircField.Pump.GroupType = 0
        Me.hcircField.Boiler.GroupType = 0
        Me.hcircField.Pump.GroupType = 0

        Me.dcircField.Pump.GroupType += tpdxEnums.GroupType.DHW
        Me.hcircField.Boiler.GroupType += tpdxEnums.GroupType.Heating
        Me.hcircField.Boiler.GroupType += tpdxEnums.GroupType.DHW
        Me.hcircField.Pump.GroupType += tpdxEnums.GroupType.Heating

        InitComponents()
    End Sub

    ''' <summary>
    ''' Clears the list first, so calling it again, as Clone does, does not duplicate entries. Only
    ''' the boiler, three pumps and tank are listed. It then re-points the group back-references at
    ''' the current subcircuits, which matters after the subcircuits are replaced.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Me.Components.Clear()
        Me.Components.Add(hcircField.Boiler)
        Me.Components.Add(hcircField.Pump)
        Me.Components.Add(dcircField.Pump)
        Me.Components.Add(shwCircField.Pump)
        Me.Components.Add(dcircField.Tank)
        If hcircField.HeatGroup IsNot Nothing AndAlso hcircField.HeatGroup IsNot Nothing Then hcircField.HeatGroup.Circuit = hcircField
        If dcircField.DHWGroup IsNot Nothing AndAlso dcircField.DHWGroup IsNot Nothing Then dcircField.DHWGroup.Circuit = dcircField
    End Sub

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.HD_BoilerTankSHW
        End Get
    End Property

    ''' <summary>
    ''' For each of the DHW group, heat group and solar panel, breaks the back-link, removes it from
    ''' its plantroom list and nulls the subcircuit's reference. If a reference is already Nothing,
    ''' only the final assignment runs.
    ''' </summary>
    Public Overrides Sub Clear()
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


        If shwCircField.SHWPanel IsNot Nothing Then
            shwCircField.SHWPanel.Circuit = Nothing
            If TheProject.Plantroom.Renewables.Contains(shwCircField.SHWPanel) Then TheProject.Plantroom.Renewables.Remove(shwCircField.SHWPanel)
        End If
        shwCircField.SHWPanel = Nothing
    End Sub

    ''' <summary>
    ''' Heating plus DHW flags, matching the sum given to the boiler in Init. Browsable(False) hides
    ''' it from property grids.
    ''' </summary>
    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return tpdxEnums.GroupType.Heating + 0 + tpdxEnums.GroupType.DHW
        End Get
    End Property

    ''' <summary>
    ''' The setters replace the subcircuit without setting its Parent or rebuilding Components.
    ''' Clone does both after using them.
    ''' </summary>
    Public Property HeatingCircuit() As hcircBoilerPort
        Get
            Return hcircField
        End Get
        Set(value As hcircBoilerPort)
            hcircField = value
        End Set
    End Property

    Public Property DHWCircuit() As dcircTank
        Get
            Return dcircField
        End Get
        Set(value As dcircTank)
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


    ''' <summary>
    ''' Names are built from the circuit Name before the subcircuits export. Everything after the
    ''' exports reads each component's TPDObject. The DHW subcircuit exports 30 left and 160 down
    ''' from offset, so offset (100,50) gives (70,210).
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        Me.HeatingCircuit.Boiler.Name = String.Format(rm.GetString("FMT_NameHeatingCircuitBoiler"), Me.Name)
        Me.HeatingCircuit.Pump.Name = String.Format(rm.GetString("FMT_NameHeatingCircuitPump"), Me.Name)
        Me.HeatingCircuit.HeatGroup.Name = String.Format(rm.GetString("FMT_NameHeatingCollection"), Me.Name)

        Me.SHWCircuit.Pump.Name = String.Format(rm.GetString("FMT_NameSHWPump"), Me.Name)
        Me.SHWCircuit.SHWPanel.Name = String.Format(rm.GetString("FMT_NameSHWPanel"), Me.Name)

        Me.DHWCircuit.Tank.Name = String.Format(rm.GetString("FMT_NameDHWTank"), Me.Name)
        Me.DHWCircuit.Pump.Name = String.Format(rm.GetString("FMT_NameDHWPump"), Me.Name)
        Me.DHWCircuit.DHWGroup.Name = String.Format(rm.GetString("FMT_NameDHWCollection"), Me.Name)

        DHWCircuit.Export(plnt, New Point(offset.X - 30, offset.Y + 160))
        HeatingCircuit.Export(plnt, offset)

        SHWCircuit.Export(plnt, offset)



        ' Layout relative to offset: heating parts along the top row, solar pump and panel at
        ' y+220 and y+280, and the tank, DHW pump and DHW group stepping right from x+170.
        HeatingCircuit.Boiler.TPDObject.SetPosition(offset.X + 0, offset.Y + 20)
        Me.HeatingCircuit.Pump.TPDObject.SetPosition(offset.X + 90, offset.Y + 10)
        Me.HeatingCircuit.HeatGroup.TPDObject.SetPosition(offset.X + 170, offset.Y + 0)

        Me.SHWCircuit.Pump.TPDObject.SetPosition(offset.X + 50, offset.Y + 220)
        Me.SHWCircuit.SHWPanel.TPDObject.SetPosition(offset.X + 50, offset.Y + 280)

        Me.DHWCircuit.Tank.TPDObject.SetPosition(offset.X + 170, offset.Y + 160)
        Me.DHWCircuit.Pump.TPDObject.SetPosition(offset.X + 270, offset.Y + 130)
        Me.DHWCircuit.DHWGroup.TPDObject.SetPosition(offset.X + 390, offset.Y + 120)

        HeatingCircuit.Boiler.TPDObject.SetDirection(TPD.tpdDirection.dirNorth)
        Me.HeatingCircuit.Pump.TPDObject.SetDirection(TPD.tpdDirection.dirNorth)
        Me.HeatingCircuit.HeatGroup.TPDObject.SetDirection(TPD.tpdDirection.dirNorth)

        Me.SHWCircuit.Pump.TPDObject.SetDirection(TPD.tpdDirection.dirNorth)
        Me.SHWCircuit.SHWPanel.TPDObject.SetDirection(TPD.tpdDirection.dirEast)

        Me.DHWCircuit.Tank.TPDObject.SetDirection(TPD.tpdDirection.dirNorth)
        Me.DHWCircuit.Pump.TPDObject.SetDirection(TPD.tpdDirection.dirNorth)
        Me.DHWCircuit.DHWGroup.TPDObject.SetDirection(TPD.tpdDirection.dirNorth)


        'Wire things up...
        Dim shwpump = CType(Me.DHWCircuit.Pump.TPDObject, TPD.Pump)
        Dim dhwgrp = CType(Me.DHWCircuit.DHWGroup.TPDObject, TPD.DHWGroup)
        Dim htgpump = CType(Me.HeatingCircuit.Pump.TPDObject, TPD.Pump)
        Dim htggrp = CType(Me.HeatingCircuit.HeatGroup.TPDObject, TPD.HeatingGroup)
        Dim newPump = CType(Me.SHWCircuit.Pump.TPDObject, TPD.Pump)
        Dim mytank = CType(Me.DHWCircuit.Tank.TPDObject, TPD.Tank)

        ' Six controllers are always added, plus ctrlSHW for UKBRStudio only. ctrlhtgpump controls
        ' the heating pump and chains to both integrated-flow controllers. ctrlFlowDHWgrp controls
        ' the DHW pump and chains to ctrstFLTank1 and ctrlBoolControl.
        Dim ctrlhtgpump = plnt.AddController
        Dim ctrstFLtank2 = plnt.AddController
        Dim ctrstFLTank1 = plnt.AddController
        Dim ctrlFlowDHWgrp = plnt.AddController
        Dim ctrlBoolControl As TPD.PlantController = plnt.AddController
        Dim ctrlschw As TPD.PlantController = plnt.AddController
        Dim ctrlSHW As TPD.PlantController = Nothing


        ctrlhtgpump.AddControlArc(htgpump)
        ctrlFlowDHWgrp.AddChainArc(ctrstFLTank1)
        ctrlhtgpump.AddChainArc(ctrstFLTank1)
        ctrlhtgpump.AddChainArc(ctrstFLtank2)
        ctrlFlowDHWgrp.AddControlArc(shwpump)
        ctrlFlowDHWgrp.AddChainArc(ctrlBoolControl)
        ' For UKBRStudio, an extra NNULL controller drives the solar pump and chains ctrlschw and
        ' ctrstFLTank1. Otherwise ctrlschw controls the solar pump directly. ctrlSHW stays Nothing
        ' in that case, which is why the day-type loop repeats the same client test.
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            ctrlSHW = plnt.AddController
            ctrlSHW.AddChainArc(ctrlschw)
            ctrlSHW.AddControlArc(newPump)
            ctrlSHW.AddChainArc(ctrstFLTank1)
            ctrlSHW.SetPosition(offset.X + 180, offset.Y + 300)
            ctrlSHW.ControlType = TPD.tpdControlType.ctNNULL

        Else
            ctrlschw.AddControlArc(newPump)
        End If

        'Add the sensors
        Dim dhwflowsensor = ctrstFLTank1.AddSensorArcToComponent(dhwgrp, 1)
        Dim htgflowsensor = ctrstFLtank2.AddSensorArcToComponent(htggrp, 1)
        Dim shwFLSensor = ctrlschw.AddSensorArc(newPump.GetOutputPipe(1, 1))
        Dim htgTankFLSensor = ctrlschw.AddSensorArc(mytank.GetOutputPipe(1, 1))
        Dim tank2DHW = ctrlBoolControl.AddSensorArc(dhwgrp.GetOutputPipe(1, 1))


        ctrlhtgpump.SetPosition(offset.X + 120, offset.Y + 70)
        ctrstFLTank1.SetPosition(offset.X + 340, offset.Y + 260)
        ctrstFLtank2.SetPosition(offset.X + 140, offset.Y + 120)
        ctrlFlowDHWgrp.SetPosition(offset.X + 310, offset.Y + 180)
        ctrlBoolControl.SetPosition(offset.X + 340, offset.Y + 200)
        ctrlschw.SetPosition(offset.X + 210, offset.Y + 330)


        ctrlhtgpump.ControlType = TPD.tpdControlType.ctNONE
        ctrlFlowDHWgrp.ControlType = TPD.tpdControlType.ctNNULL
        ' Both integrated-flow controllers use identical absolute settings: setpoint 0.2, band
        ' 0.1, output limited to 0 to 1.
        ctrstFLTank1.Band = 0.1
        ctrstFLTank1.ControlType = TPD.tpdControlType.ctABS
        ctrstFLTank1.Gradient = 1
        ctrstFLTank1.Max = 1
        ctrstFLTank1.Min = 0
        ctrstFLTank1.SensorArc1 = dhwflowsensor
        ctrstFLTank1.SensorType = TPD.tpdSensorType.stIntegratedFlow
        ctrstFLTank1.Setpoint = 0.2

        ctrstFLtank2.Band = 0.1
        ctrstFLtank2.ControlType = TPD.tpdControlType.ctABS
        ctrstFLtank2.Gradient = 1
        ctrstFLtank2.Max = 1
        ctrstFLtank2.Min = 0
        ctrstFLtank2.SensorArc1 = htgflowsensor
        ctrstFLtank2.SensorType = TPD.tpdSensorType.stIntegratedFlow
        ctrstFLtank2.Setpoint = 0.2

        ' A simple temperature control reading both of its sensor arcs, with setpoint 1, band 1
        ' and output 0 to 1.
        ctrlschw.ControlType = TPD.tpdControlType.ctSIMPLE
        ctrlschw.SensorArc1 = shwFLSensor
        ctrlschw.SensorArc2 = htgTankFLSensor
        ctrlschw.SensorType = TPD.tpdSensorType.stTemp
        ctrlschw.Setpoint = 1
        ctrlschw.Band = 1
        ctrlschw.Gradient = 1
        ctrlschw.Max = 1
        ctrlschw.Min = 0

        ' An absolute temperature control on the DHW group outlet with setpoint 10 and a band of
        ' 0.
        ctrlBoolControl.Band = 0
        ctrlBoolControl.ControlType = TPD.tpdControlType.ctABS
        ctrlBoolControl.Gradient = 1
        ctrlBoolControl.Max = 1
        ctrlBoolControl.Min = 0
        ctrlBoolControl.SensorArc1 = tank2DHW
        ctrlBoolControl.SensorType = TPD.tpdSensorType.stTemp
        ctrlBoolControl.Setpoint = 10

        ' Every controller created above gets each calendar day type, indexed from 1. A calendar
        ' with no day types adds none.
        Dim daytype As TPD.PlantDayType
        For i = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount
            daytype = plnt.GetEnergyCentre.GetCalendar.GetDayType(i)
            ctrlhtgpump.AddDayType(daytype)
            ctrstFLtank2.AddDayType(daytype)
            ctrstFLTank1.AddDayType(daytype)
            ctrlFlowDHWgrp.AddDayType(daytype)
            ctrlBoolControl.AddDayType(daytype)
            ctrlschw.AddDayType(daytype)
            If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then ctrlSHW.AddDayType(daytype)
        Next
    End Sub

    ''' <summary>
    ''' The parameterless constructor builds fresh subcircuits, which are then replaced by clones.
    ''' The clones receive the source, renewable and group dictionaries. Parents, Components, group
    ''' back-references and the two port parents are then re-pointed at the new objects.
    ''' </summary>
    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        'Should be overriden for all lower level circuits.
        Dim newCirc As New hdcircBoiler1TankSHW
        newCirc.Name = Name

        newCirc.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring

        newCirc.HeatingCircuit = CType(Me.HeatingCircuit.Clone(srcs, renews, grps), hcircBoilerPort)
        newCirc.DHWCircuit = CType(Me.DHWCircuit.Clone(srcs, renews, grps), dcircTank)
        newCirc.SHWCircuit = CType(Me.SHWCircuit.Clone(srcs, renews, grps), shwcircPort)

        newCirc.HeatingCircuit.Parent = newCirc
        newCirc.DHWCircuit.Parent = newCirc
        newCirc.SHWCircuit.Parent = newCirc

        newCirc.InitComponents()

        newCirc.CircuitLength = Me.CircuitLength

        ' Both ports are re-parented to the cloned tank so they match the relationship Init
        ' creates.
        newCirc.HeatingCircuit.Port.Parent = newCirc.DHWCircuit.Tank
        newCirc.SHWCircuit.Port.Parent = newCirc.DHWCircuit.Tank

        Return newCirc
    End Function

    ''' <summary>
    ''' First rebinds TPDObject on the boiler, pumps, groups and tank by matching GUIDs in plant
    ''' room 1; the solar panel is not rebound. It then computes 8760 hourly heating and DHW shares
    ''' of boiler demand and uses them to tag the boiler's consumption results.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As Collections.ObjectModel.Collection(Of ResultContainer)
        'This should have a list of results for the circuit over the year.
        'This info will get populated as each circuit will set it up a little differently
        'The hierarchy is:
        'Circuit
        '   Heating Circuit, DHW Circuit
        '       Heating pump, heating pipe, Heating pipe
        Dim myCentre = doc.EnergyCentre.GetPlantRoom(1)
        For i = 1 To myCentre.GetComponentCount
            Dim comp = myCentre.GetComponent(i)
            Dim guid = Me.GetComponentGUID(comp)
            If guid = hcircField.Boiler.GUID Then hcircField.Boiler.TPDObject = comp
            If guid = hcircField.Pump.GUID Then hcircField.Pump.TPDObject = comp
            If guid = dcircField.Pump.GUID Then dcircField.Pump.TPDObject = comp
            If guid = shwCircField.Pump.GUID Then shwCircField.Pump.TPDObject = comp
            If guid = hcircField.HeatGroup.GUID Then hcircField.HeatGroup.TPDObject = comp
            If guid = dcircField.DHWGroup.GUID Then dcircField.DHWGroup.TPDObject = comp
            If guid = dcircField.Tank.GUID Then dcircField.Tank.TPDObject = comp
        Next
        Dim heatrslt = CType(hcircField.HeatGroup.GetResults, ResultContainer)
        Dim reqBoilerData As Collections.ObjectModel.Collection(Of ResultContainer) = Me.HeatingCircuit.Boiler.GetDemand
        ' DistributionEfficiency is a percentage, so 80 becomes 0.8.
        Dim hdistEff As Single = Me.HeatingCircuit.HeatGroup.DistributionEfficiency / 100
        Dim dhwdistEff As Single = Me.DHWCircuit.DHWGroup.DistributionEfficiency / 100 'Currently unused.
        Dim dhwDemandPercent(8759) As Single
        Dim htgDemandPercent(8759) As Single
        ' Heating share equals the heat group's hourly value divided by the efficiency and the
        ' total boiler demand, capped at 1; DHW takes the rest. For example, 8 at 0.8 needs 10: a
        ' total of 20 gives 0.5 and 0.5, while a total of 9 caps heating at 1 and gives DHW 0.
        For i = 0 To 8759
            Dim reqHtg = heatrslt.Values(i)
            Dim totalDemand As Double = 0
            For Each bclr In reqBoilerData
                totalDemand += bclr.Values(i)
            Next
            ' Summed in Double, then narrowed to Single. A zero total sets both shares to 0
            ' instead of dividing.
            Dim sip As Single = totalDemand
            'Club this by equipment type / by equipment. Whatever.
            If sip = 0 Then
                dhwDemandPercent(i) = 0
                htgDemandPercent(i) = 0
            Else
                Dim possibleHtgPercent = reqHtg / hdistEff / sip
                If possibleHtgPercent > 1 Then possibleHtgPercent = 1
                htgDemandPercent(i) = possibleHtgPercent
                dhwDemandPercent(i) = 1 - htgDemandPercent(i)
            End If
        Next
        'The boiler yields the proper data.
        Dim thcoll As New Collections.ObjectModel.Collection(Of ResultContainer)
        ' Each boiler result is copied into two separate arrays, so the DHW and heating containers
        ' do not share value arrays. The two percentage arrays are shared by every container built
        ' from them.
        Dim boilerInput As Collections.ObjectModel.Collection(Of ResultContainer) = CType(hcircField.Boiler.GetResults, Collections.ObjectModel.Collection(Of ResultContainer))

        For Each rc In boilerInput
            Dim tmp1 As Single() = New Single(8759) {}
            Dim tmp2 As Single() = New Single(8759) {}

            rc.Values.CopyTo(tmp1, 0)
            rc.Values.CopyTo(tmp2, 0)

            Dim newrc As New ResultContainer(rc.Obj, ResultCategoryType.BoilerDHWConsumption, rc.FuelSource, tmp1, dhwDemandPercent)
            Dim boilerHeatingContainer As New ResultContainer(rc.Obj, ResultCategoryType.BoilerHeatingConsumption, rc.FuelSource, tmp2, htgDemandPercent)
            thcoll.Add(newrc)
            thcoll.Add(boilerHeatingContainer)
        Next

        'Add heating boiler demand to the mix.
        Dim totalHeatingBoilerDemand As Double = 0
        Dim htgBoilerEnergyDict As New Dictionary(Of compBoilerProfile, Double)
        For Each rc In reqBoilerData
            totalHeatingBoilerDemand += rc.GetAnnualValue
            htgBoilerEnergyDict.Add(rc.Obj, rc.GetAnnualValue)
            Dim tmp As Single() = New Single(8759) {}
            rc.Values.CopyTo(tmp, 0)
            Dim newRC2 As New ResultContainer(rc.Obj, ResultCategoryType.HeatingDemand, Nothing, tmp, htgDemandPercent)
            thcoll.Add(newRC2)
        Next
        'We now have an input heating demand from the boiler, as well as a capping off boiler.
        'Now, allocate demand to the boilers based on capacity.  The shortfall will be the leftovers.
        'i.e. - The heating allocates based on capacity, and EVERYONE gets a share.
        'We can allocate a percentage based upon the fraction of the capacity of this boiler vs. the total.
        'OK.  That won't work so well for the primary boiler.  Apply the following formula:
        '   priority demand / total available capacity = % of heating load.
        '   The rest will fall to the remaining boilers.
        '   capacity given to boiler / total demand = % that boiler supplies.
        '   A little complicated, but OK.
        Me.HeatingCircuit.Boiler.CustomBoilerProfiles.Clear()
        For Each bc As compBoilerProfile In Me.HeatingCircuit.Boiler.BoilerProfiles
            Dim PercentageOfHeating As Double = 0
            If totalHeatingBoilerDemand <> 0 Then
                PercentageOfHeating = htgBoilerEnergyDict(bc) / totalHeatingBoilerDemand * 100
            End If
            Dim tmp = bc.FuelSource.Type
            Dim newBoiler As compBoilerProfile
            newBoiler = bc.Copy
            newBoiler.Capacity = PercentageOfHeating
            Me.HeatingCircuit.Boiler.CustomBoilerProfiles.Add(newBoiler)
            'Still have not considered the secondary heating or DHW pick-up yet.
            'Apply a slave capacity = (total heating capacity - PercentageOfHeating) * % heat supplied.
        Next

        ' The pump and group results are added as single containers, after the boiler-derived
        ' ones.
        thcoll.Add(hcircField.Pump.GetResults)
        thcoll.Add(dcircField.Pump.GetResults)
        thcoll.Add(Me.shwCircField.Pump.GetResults)
        thcoll.Add(hcircField.HeatGroup.GetResults)
        thcoll.Add(dcircField.DHWGroup.GetResults)
        Return thcoll
    End Function

    ''' <summary>
    ''' Bounding box for the Export layout. The furthest placements, at offset+390 in x and
    ''' offset+330 in y, fall inside it.
    ''' </summary>
    Public Overrides ReadOnly Property Size As Point
        Get
            Return New Point(470, 370)
        End Get
    End Property

    ''' <summary>
    ''' Writes the base data, then the three subcircuits under the keys hcirc, dcirc and shwCirc.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of hcircBoilerPort)("hcirc", Me.hcircField)
        node.Serialise(Of dcircTank)("dcirc", Me.dcircField)
        node.Serialise(Of shwcircPort)("shwCirc", Me.shwCircField)
    End Sub
End Class
