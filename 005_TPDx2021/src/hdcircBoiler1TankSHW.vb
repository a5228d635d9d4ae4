' Models a plant circuit in which a boiler serves both a space-heating loop and a hot-water
' storage tank, while a solar hot-water panel loop also feeds that tank. Init builds the three
' sub-circuits. It wires the boiler loop to the tank's top port and the solar loop to its bottom
' port, and InitComponents then lists the parts the base circuit works with. Export writes
' components, positions and controllers into a TPD plant room. RetrieveResults later reattaches
' the simulated TPD components by GUID and splits boiler consumption into heating and hot-water
' shares. Clone, Serialise and the property-transfer methods carry the same three sub-circuits.
Imports System.Collections.ObjectModel

Public Class hdcircBoiler1TankSHW
    Inherits BaseCircuit
#Region "Public Properties"
    ''' <summary>
    ''' The three sub-circuits are created by Init and share the tank owned by DHWCircuit. Replacing
    ''' one after Init, as Clone does, means InitComponents and the port parents have to be redone.
    ''' </summary>
    Private _HeatingCircuit As hcircBoilerPort
    Public Property HeatingCircuit() As hcircBoilerPort
        Get
            Return _HeatingCircuit
        End Get
        Set(ByVal value As hcircBoilerPort)
            _HeatingCircuit = value
        End Set
    End Property

    Private _DHWCircuit As dcircTank
    Public Property DHWCircuit() As dcircTank
        Get
            Return _DHWCircuit
        End Get
        Set(ByVal value As dcircTank)
            _DHWCircuit = value
        End Set
    End Property

    Private _SHWCircuit As shwcircPort
    Public Property SHWCircuit() As shwcircPort
        Get
            Return _SHWCircuit
        End Get
        Set(ByVal value As shwcircPort)
            _SHWCircuit = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Builds a circuit with no heat group, DHW group or solar panel attached. Export,
    ''' RetrieveResults and the property-transfer methods dereference those, so they must be set
    ''' before any of these run.
    ''' </summary>
    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        Init()
    End Sub

    ''' <summary>
    ''' Links each supplied group and panel to its sub-circuit in both directions, then registers
    ''' them with the plant room.
    ''' </summary>
    Public Sub New(ByVal pl As Plantroom, ByVal heatgrp As HeatGroup, ByVal dhwgrp As DHWGroup, ByVal shwpnl As SHWPanel)
        MyBase.New(pl)
        Init()

        heatgrp.Circuit = HeatingCircuit
        dhwgrp.Circuit = DHWCircuit
        shwpnl.Circuit = SHWCircuit

        HeatingCircuit.HeatGroup = heatgrp
        DHWCircuit.DHWGroup = dhwgrp
        SHWCircuit.SHWPanel = shwpnl

        ' The Contains checks let a group or panel that the plant room already holds be passed in
        ' without being listed twice.
        If PlantRoom.HeatGroups.Contains(heatgrp) = False Then
            PlantRoom.HeatGroups.Add(heatgrp)
        End If
        If PlantRoom.DHWGroups.Contains(dhwgrp) = False Then
            PlantRoom.DHWGroups.Add(dhwgrp)
        End If
        If PlantRoom.Renewables.Contains(shwpnl) = False Then
            PlantRoom.Renewables.Add(shwpnl)
        End If
    End Sub

    Private Sub Init()
        Name = tpdxGlobals.RM.GetString("LBL_NewHeatingAndDHWCircuit")

        DHWCircuit = New dcircTank(Me)
        HeatingCircuit = New hcircBoilerPort(Me)
        SHWCircuit = New shwcircPort(Me)

        ' Heating and solar loops connect to the same tank object. Heating uses its top port,
        ' numbered 3, and solar uses its bottom port, numbered 2. The numbers are written onto the
        ' shared port objects themselves.
        HeatingCircuit.Port = DHWCircuit.Tank.TopPort
        HeatingCircuit.Port.PortNumber = 3

        SHWCircuit.Port = DHWCircuit.Tank.BottomPort
        SHWCircuit.Port.PortNumber = 2

        ' Default boiler minimum temperature of 60 and setpoint of 71 for a newly built circuit.
        HeatingCircuit.Boiler.MinTemp = 60
        HeatingCircuit.Boiler.Setpoint = 71

        HeatingCircuit.Pump.Name = tpdxGlobals.RM.GetString("LBL_HeatSidePump")
        DHWCircuit.GroupPump.Name = tpdxGlobals.RM.GetString("LBL_DHWSidePump")
        SHWCircuit.Pump.Name = tpdxGlobals.RM.GetString("LBL_SHWPump")

        ' Each GroupType is reset before flags are added with +=, so running this again cannot add
        ' a flag twice. The boiler carries both Heating and DHW because it serves both loops.
        DHWCircuit.GroupPump.GroupType = 0
        HeatingCircuit.Boiler.GroupType = 0
        HeatingCircuit.Pump.GroupType = 0
        DHWCircuit.GroupPump.GroupType += tpdxEnums.GroupType.DHW
        HeatingCircuit.Boiler.GroupType += tpdxEnums.GroupType.Heating
        HeatingCircuit.Boiler.GroupType += tpdxEnums.GroupType.DHW
        HeatingCircuit.Pump.GroupType += tpdxEnums.GroupType.Heating

        ' Components is rebuilt last, once every sub-circuit exists, because it reads their
        ' boiler, pumps and tank.
        InitComponents()
    End Sub

    ''' <summary>
    ''' Rebuilds the component list from the current sub-circuits. It is cleared first, so calling
    ''' it again after a sub-circuit is replaced leaves no stale entries. It also points any
    ''' attached heat and DHW group back at this circuit's sub-circuits, which Clone relies on.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(HeatingCircuit.Boiler)
        Components.Add(HeatingCircuit.Pump)
        Components.Add(DHWCircuit.GroupPump)
        Components.Add(SHWCircuit.Pump)
        Components.Add(DHWCircuit.Tank)

        If Not HeatingCircuit.HeatGroup Is Nothing Then
            If Not HeatingCircuit.HeatGroup Is Nothing Then
                HeatingCircuit.HeatGroup.Circuit = HeatingCircuit
            End If
        End If
        If Not DHWCircuit.DHWGroup Is Nothing Then
            If Not DHWCircuit.DHWGroup Is Nothing Then
                DHWCircuit.DHWGroup.Circuit = DHWCircuit
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.HD_BoilerTankSHW
        End Get
    End Property

    ''' <summary>
    ''' Detaches the DHW group, heat group and solar panel from this circuit and from the plant
    ''' room. Each step is skipped when the item is already Nothing, so a second call only
    ''' re-assigns Nothing. The DHW group goes through PlantRoom.RemoveDHWGroup, while the heat
    ''' group and panel are removed from their lists directly.
    ''' </summary>
    Public Overrides Sub Clear()
        If DHWCircuit.DHWGroup Is Nothing = False Then
            DHWCircuit.DHWGroup.Circuit = Nothing
            PlantRoom.RemoveDHWGroup(DHWCircuit.DHWGroup)
        End If
        DHWCircuit.DHWGroup = Nothing
        If HeatingCircuit.HeatGroup Is Nothing = False Then
            If PlantRoom.HeatGroups.Contains(HeatingCircuit.HeatGroup) Then
                PlantRoom.HeatGroups.Remove(HeatingCircuit.HeatGroup)
            End If
            HeatingCircuit.HeatGroup.Circuit = Nothing
        End If
        HeatingCircuit.HeatGroup = Nothing

        If SHWCircuit.SHWPanel Is Nothing = False Then
            SHWCircuit.SHWPanel.Circuit = Nothing
            If PlantRoom.Renewables.Contains(SHWCircuit.SHWPanel) = True Then
                PlantRoom.Renewables.Remove(SHWCircuit.SHWPanel)
            End If
            ' Any project surface still holding the panel as its renewable is cleared, so no
            ' surface keeps a panel the plant room no longer lists.
            For Each s As Surface In PlantRoom.Project.Surfaces
                If s.Renewable Is SHWCircuit.SHWPanel Then
                    s.Renewable = Nothing
                End If
            Next
        End If
        SHWCircuit.SHWPanel = Nothing
    End Sub

    ''' <summary>
    ''' Reports both the DHW and Heating flags, matching the combination given to the boiler's
    ''' GroupType in Init.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            Return 0 + tpdxEnums.GroupType.DHW + tpdxEnums.GroupType.Heating
        End Get
    End Property

    ''' <summary>
    ''' Writes this circuit into the TPD plant room at offset. Sub-circuits export first so their
    ''' TPDObject references exist before positioning. With offset (100, 50), for example, the DHW
    ''' sub-circuit is exported at (70, 210) and the tank placed at (270, 210). HeatGroup, DHWGroup
    ''' and SHWPanel must be set, because their TPDObject is used directly.
    ''' </summary>
    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As System.Drawing.Point)
        DHWCircuit.Export(plnt, New Point(offset.X - 30, offset.Y + 160))
        HeatingCircuit.Export(plnt, offset)
        SHWCircuit.Export(plnt, offset)

        HeatingCircuit.Boiler.TPDObject.SetPosition(offset.X + 0, offset.Y + 20)
        HeatingCircuit.Pump.TPDObject.SetPosition(offset.X + 90, offset.Y + 10)
        HeatingCircuit.HeatGroup.TPDObject.SetPosition(offset.X + 170, offset.Y + 0)

        SHWCircuit.Pump.TPDObject.SetPosition(offset.X + 50, offset.Y + 220)
        SHWCircuit.SHWPanel.TPDObject.SetPosition(offset.X + 50, offset.Y + 280)

        DHWCircuit.Tank.TPDObject.SetPosition(offset.X + 170, offset.Y + 160)
        DHWCircuit.GroupPump.TPDObject.SetPosition(offset.X + 270, offset.Y + 130)
        DHWCircuit.DHWGroup.TPDObject.SetPosition(offset.X + 390, offset.Y + 120)

        ' Every part gets direction 0 except the solar panel, which is set to tpdrEast.
        HeatingCircuit.Boiler.TPDObject.SetDirection(0)
        HeatingCircuit.Pump.TPDObject.SetDirection(0)
        HeatingCircuit.HeatGroup.TPDObject.SetDirection(0)

        SHWCircuit.Pump.TPDObject.SetDirection(0)
        SHWCircuit.SHWPanel.TPDObject.SetDirection(TPD.tpdDirection.tpdrEast)
        DHWCircuit.Tank.TPDObject.SetDirection(0)
        DHWCircuit.GroupPump.TPDObject.SetDirection(0)
        DHWCircuit.DHWGroup.TPDObject.SetDirection(0)

        ' Typed handles onto the exported TPD objects, used below for naming and for wiring
        ' controllers.
        Dim dpump As TPD.Pump = DHWCircuit.GroupPump.TPDObject
        Dim dgroup As TPD.DHWGroup = DHWCircuit.DHWGroup.TPDObject
        Dim hpump As TPD.Pump = HeatingCircuit.Pump.TPDObject
        Dim hgroup As TPD.HeatingGroup = HeatingCircuit.HeatGroup.TPDObject
        Dim shwpump As TPD.Pump = SHWCircuit.Pump.TPDObject
        Dim dtank As TPD.Tank = DHWCircuit.Tank.TPDObject
        ' The tank's first output pipe, sensed by the LCUKBR temperature controller.
        Dim dtankout As TPD.Pipe = dtank.GetOutputPipe(1, 1)
        Dim boil As TPD.MultiBoiler = HeatingCircuit.Boiler.TPDObject
        Dim shwpanel As TPD.SolarPanel = SHWCircuit.SHWPanel.TPDObject

        ' When LCUKBR is set, the boiler duty also gets the DHW design condition taken from the
        ' energy centre.
        If tpdxMisc.LCUKBR Then
            boil.Duty.AddDesignCondition(tpdxMisc.GetUKBRDHWDesignCondition(plnt.GetEnergyCentre))
        End If

        ' Each exported object is named from a format resource plus the name of the sub-circuit it
        ' belongs to.
        boil.Name = tpdxMisc.FmtStr("FMT_NameHeatingCircuitBoiler", HeatingCircuit.Name)
        hpump.Name = tpdxMisc.FmtStr("FMT_NameHeatingCircuitPump", HeatingCircuit.Name)
        hgroup.Name = tpdxMisc.FmtStr("FMT_NameHeatingCollection", HeatingCircuit.Name)

        shwpump.Name = tpdxMisc.FmtStr("FMT_NameSHWPump", SHWCircuit.Name)
        shwpanel.Name = tpdxMisc.FmtStr("FMT_NameSHWPanel", SHWCircuit.Name)

        dtank.Name = tpdxMisc.FmtStr("FMT_NameDHWTank", DHWCircuit.Name)
        dpump.Name = tpdxMisc.FmtStr("FMT_NameDHWPump", DHWCircuit.Name)
        dgroup.Name = tpdxMisc.FmtStr("FMT_NameDHWCollection", DHWCircuit.Name)

        ' Only one of these two is created, depending on LCUKBR, and the other stays Nothing. The
        ' later chain arcs and the day-type loop both test for that.
        Dim wsctrl As TPD.PlantController = Nothing
        Dim wsctrlbr As TPD.PlantController = Nothing

        If tpdxMisc.LCUKBR Then
            wsctrlbr = plnt.AddController
            Dim sa As TPD.PlantSensorArc = wsctrlbr.AddSensorArc(dtankout)
            wsctrlbr.SetPosition(offset.X + 400, offset.Y + 230)
            wsctrlbr.SensorArc1 = sa
            ' The DHW group's occupancy schedule is applied to this controller. When
            ' GLOBAL_UKBR_DHW_PUMPS_LOAD_DAYS_ONLY is set, it is also applied to the solar pump
            ' and the DHW group pump.
            Dim schOccupancy As TPD.PlantSchedule = dgroup.GenerateScheduleOccupancy(-1)
            wsctrlbr.SetSchedule(schOccupancy)
            ' Temperature mode TempHighZero with 57 and 2, followed by fixed setback values.
            tpdxMisc.SetupWSCtrl(wsctrlbr, tpdxEnums.WSCtrlSetup.TempHighZero, 57, 2)
            wsctrlbr.SetbackBand = 1
            wsctrlbr.SetbackGradient = 1
            wsctrlbr.SetbackMax = 1
            wsctrlbr.SetbackMin = 0
            wsctrlbr.SetbackSetpoint = 150
            If tpdxGlobals.GLOBAL_UKBR_DHW_PUMPS_LOAD_DAYS_ONLY Then
                SHWCircuit.Pump.TPDObject.SetSchedule(schOccupancy)
                DHWCircuit.GroupPump.TPDObject.SetSchedule(schOccupancy)
            End If
        Else
            ' Otherwise a temperature controller senses the DHW group's first output pipe in
            ' TempLowZero mode with 10 and 0. Later it either chains into dhwctrl or controls the
            ' DHW pump directly.
            wsctrl = plnt.AddController
            Dim sa As TPD.PlantSensorArc = wsctrl.AddSensorArc(dgroup.GetOutputPipe(1, 1))
            wsctrl.SetPosition(offset.X + 320, offset.Y + 260)
            wsctrl.SensorArc1 = sa
            tpdxMisc.SetupWSCtrl(wsctrl, tpdxEnums.WSCtrlSetup.TempLowZero, 10, 0)
        End If

        ' Solar pump controller. It compares the solar pump's output pipe with the tank's output
        ' pipe through two sensor arcs in TempDifference mode with 1 and 1, and has the solar pump
        ' as its control arc.
        Dim wsctrl2 As TPD.PlantController = plnt.AddController
        wsctrl2.AddControlArc(shwpump)
        Dim sa1 As TPD.PlantSensorArc = wsctrl2.AddSensorArc(shwpump.GetOutputPipe(1, 1))
        Dim sa2 As TPD.PlantSensorArc = wsctrl2.AddSensorArc(dtank.GetOutputPipe(1, 1))
        wsctrl2.SetPosition(offset.X + 140, offset.Y + 280)
        wsctrl2.SensorArc1 = sa1
        wsctrl2.SensorArc2 = sa2
        tpdxMisc.SetupWSCtrl(wsctrl2, tpdxEnums.WSCtrlSetup.TempDifference, 1, 1)

        'add load controllers
        Dim bwswscload As TPD.PlantController = Nothing
        Dim wswctrl As TPD.PlantController = Nothing
        Dim dhwctrl As TPD.PlantController = Nothing

        'dhw load controller
        bwswscload = plnt.AddController
        bwswscload.SetPosition(offset.X + 320, offset.Y + 230)
        Dim sa3 As TPD.PlantSensorArc = bwswscload.AddSensorArcToComponent(dgroup, 1)
        bwswscload.SensorArc1 = sa3
        tpdxMisc.SetupWSCtrl(bwswscload, tpdxEnums.WSCtrlSetup.Load, 0.1, 0.1)

        'heating load controller
        wswctrl = plnt.AddController
        wswctrl.SetPosition(offset.X + 160, offset.Y + 120)
        Dim sa5 As TPD.PlantSensorArc = wswctrl.AddSensorArcToComponent(hgroup, 1)
        wswctrl.SensorArc1 = sa5
        tpdxMisc.SetupWSCtrl(wswctrl, tpdxEnums.WSCtrlSetup.Load, 0.1, 0.1)

        'now heating pump controller
        Dim wscontrol As TPD.PlantController = plnt.AddController
        wscontrol.AddControlArc(hpump)
        wscontrol.AddChainArc(wswctrl)
        wscontrol.AddChainArc(bwswscload)
        If tpdxMisc.LCUKBR Then
            wscontrol.AddChainArc(wsctrlbr)
        End If
        wscontrol.SetPosition(offset.X + 120, offset.Y + 60)
        wscontrol.ControlType = TPD.tpdControlType.ctr_AND

        'dhw pump controller
        If Me.DHWCircuit.SecondaryCirculationTimerSwitch Then
            dhwctrl = plnt.AddController
            dhwctrl.AddChainArc(bwswscload)
            dhwctrl.AddControlArc(dpump)
            If Not tpdxMisc.LCUKBR Then
                dhwctrl.AddChainArc(wsctrl)
            End If
            dhwctrl.SetPosition(offset.X + 290, offset.Y + 200)
            dhwctrl.ControlType = TPD.tpdControlType.ctr_NTimeControl
        Else
            If Not tpdxMisc.LCUKBR Then
                wsctrl.AddControlArc(dpump)
            End If
        End If

        ' Calendar day types are numbered from 1, and every controller created above gets each of
        ' them. The Nothing checks skip whichever of wsctrl, wsctrlbr and dhwctrl were not made.
        For i As Integer = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount
            Dim dt As TPD.PlantDayType = plnt.GetEnergyCentre.GetCalendar.GetDayType(i)
            If wscontrol IsNot Nothing Then
                wscontrol.AddDayType(dt)
            End If
            If wswctrl IsNot Nothing Then
                wswctrl.AddDayType(dt)
            End If
            If bwswscload IsNot Nothing Then
                bwswscload.AddDayType(dt)
            End If
            If dhwctrl IsNot Nothing Then
                dhwctrl.AddDayType(dt)
            End If
            If wsctrl IsNot Nothing Then
                wsctrl.AddDayType(dt)
            End If
            If wsctrl2 IsNot Nothing Then
                wsctrl2.AddDayType(dt)
            End If
            If wsctrlbr IsNot Nothing Then
                wsctrlbr.AddDayType(dt)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes a copy attached to plant room pl. The new circuit's constructor runs Init, and its
    ''' sub-circuits are then replaced by clones mapped through srcs, renews and grps.
    ''' </summary>
    Public Overrides Function Clone(ByVal pl As Plantroom, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim c As New hdcircBoiler1TankSHW(pl)
        c.Name = Name
        c.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring

        c.HeatingCircuit = HeatingCircuit.Clone(c, srcs, renews, grps)
        c.DHWCircuit = DHWCircuit.Clone(c, srcs, renews, grps)
        c.SHWCircuit = SHWCircuit.Clone(c, srcs, renews, grps)

        ' InitComponents has to follow the sub-circuit clones so the component list and group
        ' links refer to the cloned parts. The two ports then get the clone's tank as their
        ' parent.
        c.InitComponents()

        c.CircuitLength = CircuitLength
        c.HeatingCircuit.Port.Parent = c.DHWCircuit.Tank
        c.SHWCircuit.Port.Parent = c.DHWCircuit.Tank

        Return c
    End Function

    ''' <summary>
    ''' Reconnects components to their simulated TPD counterparts by comparing GUIDs across plant
    ''' room 1, then builds result containers. A component whose GUID matches nothing keeps its
    ''' previous TPDObject. The heat group and DHW group must be set, because their GUIDs are read
    ''' on every pass.
    ''' </summary>
    Public Overrides Function RetrieveResults(ByVal doc As TPD.TPDDoc) As System.Collections.ObjectModel.Collection(Of ResultContainer)
        Dim plnt As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        For cnt As Integer = 1 To plnt.GetComponentCount
            Dim comp As TPD.PlantComponent = plnt.GetComponent(cnt)
            Dim guid As String = GetComponentGUID(comp)
            If guid = HeatingCircuit.Boiler.GUID Then
                HeatingCircuit.Boiler.TPDObject = comp
            End If

            If guid = HeatingCircuit.Pump.GUID Then
                HeatingCircuit.Pump.TPDObject = comp
            End If

            If guid = DHWCircuit.GroupPump.GUID Then
                DHWCircuit.GroupPump.TPDObject = comp
            End If

            If guid = SHWCircuit.Pump.GUID Then
                SHWCircuit.Pump.TPDObject = comp
            End If

            If guid = HeatingCircuit.HeatGroup.GUID Then
                HeatingCircuit.HeatGroup.TPDObject = comp
            End If

            If guid = DHWCircuit.DHWGroup.GUID Then
                DHWCircuit.DHWGroup.TPDObject = comp
            End If

            If guid = DHWCircuit.Tank.GUID Then
                DHWCircuit.Tank.TPDObject = comp
            End If
        Next

        'Some results only available after the simulation has been run
        Dim dhwresults As ResultContainer = HeatingCircuit.HeatGroup.GetResults
        Dim boilerresults As Collection(Of ResultContainer) = HeatingCircuit.Boiler.GetDemand
        ' DistributionEfficiency is treated as a percentage, so 80 becomes a factor of 0.8.
        Dim factor As Single = HeatingCircuit.HeatGroup.DistributionEfficiency / 100

        ' Both arrays hold 8760 hourly slots, indexes 0 to 8759.
        Dim boilerdhw(8759) As Single
        Dim boilerheating(8759) As Single

        ' For each hour, demand from every boiler result is summed, and a zero sum gives 0 to both
        ' arrays. Otherwise the HeatGroup result value is divided by the factor, then by the sum,
        ' and capped at 1. For example, 20 with factor 0.8 and sum 100 gives 25 / 100 = 0.25, so
        ' boilerheating gets 0.25 and boilerdhw 0.75. A factor of 0 with a positive value divides
        ' to infinity, which is capped at 1.
        For j As Integer = 0 To 8759
            Dim dhwdemand As Single = dhwresults.Values(j)
            Dim heatdemand As Double = 0
            For Each demandresult As ResultContainer In boilerresults
                heatdemand += demandresult.Values(j)
            Next

            Dim demand As Single = heatdemand

            If demand = 0 Then
                boilerdhw(j) = 0
                boilerheating(j) = 0
            Else
                Dim ratio As Single = (dhwdemand / factor) / demand
                If ratio > 1 Then ratio = 1
                boilerheating(j) = ratio
                boilerdhw(j) = 1 - boilerheating(j)
            End If
        Next
        'End calculating data

        Dim col As New Collection(Of ResultContainer)

        'Now create the results for the boiler
        Dim boilerResult As Collection(Of ResultContainer) = HeatingCircuit.Boiler.GetResults()

        ' Each boiler result yields two containers from separately copied hourly values. One is
        ' the DHW consumption category paired with boilerdhw, and the other is the heating
        ' consumption category paired with boilerheating. The copies keep the two containers from
        ' sharing an array.
        For Each br As ResultContainer In boilerResult 'This a collection per boiler
            Dim boilerdhwValues(8759) As Single
            Dim boilerheatingValues(8759) As Single
            br.Values.CopyTo(boilerdhwValues, 0)
            br.Values.CopyTo(boilerheatingValues, 0)

            Dim res1 As New ResultContainer(br.Obj, ResultCategoryType.BoilerDHWConsumption, br.FuelSource, boilerdhwValues, boilerdhw)
            Dim res2 As New ResultContainer(br.Obj, ResultCategoryType.BoilerHeatingConsumption, br.FuelSource, boilerheatingValues, boilerheating)

            col.Add(res1)
            col.Add(res2)
        Next

        ' Annual demand per boiler profile is totalled and kept keyed by profile. A profile
        ' appearing twice among the demand results would make Dictionary.Add throw.
        Dim totaldemand As Double = 0
        Dim profiles As New Dictionary(Of compBoilerProfile, Double)

        For Each r As ResultContainer In boilerresults
            totaldemand += r.GetAnnualValue
            profiles.Add(r.Obj, r.GetAnnualValue)

            Dim res3values(8759) As Single
            r.Values.CopyTo(res3values, 0)
            ' Each demand result is copied into a heating-demand container with no fuel source,
            ' paired with the boilerheating array.
            Dim res3 As New ResultContainer(r.Obj, ResultCategoryType.HeatingDemand, Nothing, res3values, boilerheating)
            col.Add(res3)
        Next

        ' CustomBoilerProfiles is rebuilt from copies of BoilerProfiles, each given its share of
        ' total annual demand as a percentage capacity, so annual demands of 300 and 100 give 75
        ' and 25. A zero total leaves every percentage at 0. A profile missing from the demand
        ' results makes the dictionary lookup throw.
        HeatingCircuit.Boiler.CustomBoilerProfiles.Clear()
        For Each p As compBoilerProfile In HeatingCircuit.Boiler.BoilerProfiles
            Dim percentage As Double = 0
            If totaldemand Then
                percentage = profiles(p) / totaldemand * 100
            End If
            Dim c As compBoilerProfile = p.Copy
            c.Capacity = percentage
            HeatingCircuit.Boiler.CustomBoilerProfiles.Add(c)
        Next

        ' Pump and group results follow the boiler entries in the returned collection.
        col.Add(HeatingCircuit.Pump.GetResults)
        col.Add(DHWCircuit.GroupPump.GetResults)
        col.Add(SHWCircuit.Pump.GetResults)
        col.Add(HeatingCircuit.HeatGroup.GetResults)
        col.Add(DHWCircuit.DHWGroup.GetResults)

        Return col
    End Function

    ''' <summary>
    ''' Layout area reserved for this circuit. The largest offsets Export uses are x + 400 and y +
    ''' 280, which fall inside it.
    ''' </summary>
    Public Overrides ReadOnly Property Size() As System.Drawing.Point
        Get
            Return New Point(470, 370)
        End Get
    End Property

    ''' <summary>
    ''' Writes the base data, then the three sub-circuits under the element names hcirc, dcirc and
    ''' shwCirc. Reading them back depends on those exact names.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("hcirc", HeatingCircuit, Me)
        node.Serialise("dcirc", DHWCircuit, Me)
        node.Serialise("shwCirc", SHWCircuit, Me)
    End Sub

    ''' <summary>
    ''' Applies copied settings only on a top-level circuit; a circuit with a Parent passes the
    ''' store up. Each block runs only when its Set flag is true. If an assignment throws, the base
    ''' implementation is applied, and any assignments made before the failure stay in place.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStorePlant(ByVal ptsp As PropertyTransferStorePlant)
        If Parent Is Nothing Then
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
                If ptsp.BoilerSet Then
                    HeatingCircuit.Boiler.ControlStrategy = ptsp.BoilerControlStrategy
                    HeatingCircuit.Boiler.NewDistrictHeating = ptsp.BoilerNewDistrictHeating
                    HeatingCircuit.Boiler.SetBoilerProfiles(ptsp.BoilerProfiles.profiles)
                    HeatingCircuit.Boiler.SetCustomBoilerProfiles(ptsp.BoilerCustomProfiles.profiles)
                    HeatingCircuit.Boiler.SupplyTempReset = ptsp.BoilerSupplyTempReset
                End If
                If ptsp.SHWSet Then
                    SHWCircuit.SHWPanel.Capacity = ptsp.SHWCapacity
                    SHWCircuit.SHWPanel.DesignFlowRatePerM2 = ptsp.SHWDesignFlowRatePerM2
                    SHWCircuit.SHWPanel.DesignPressureDrop = ptsp.SHWDesignPressureDrop
                    SHWCircuit.SHWPanel.AlphaOne = ptsp.SHWFirstOrder
                    SHWCircuit.SHWPanel.Inclination = ptsp.SHWInclination
                    SHWCircuit.SHWPanel.MaximumEfficiency = ptsp.SHWMaxEfficiency
                    SHWCircuit.SHWPanel.Multiplicity = ptsp.SHWMultiplicity
                    SHWCircuit.SHWPanel.Orientation = ptsp.SHWOrientation
                    SHWCircuit.SHWPanel.PanelCalcType = ptsp.SHWPanelCalcType
                    SHWCircuit.SHWPanel.AlphaTwo = ptsp.SHWSecondOrder
                    SHWCircuit.SHWPanel.SolarReflectance = ptsp.SHWSolarReflectance
                    SHWCircuit.SHWPanel.SurfaceArea = ptsp.SHWSurfaceArea
                End If
                If ptsp.TankSet Then
                    DHWCircuit.Tank.HeatLossForInsulationSizing = ptsp.TankDesignHeatLoss
                    DHWCircuit.Tank.InsulationSizeType = ptsp.TankHeatLossMethod
                    DHWCircuit.Tank.Height = ptsp.TankHeight
                    DHWCircuit.Tank.InsulationConductivity = ptsp.TankInsulationConductivity
                    DHWCircuit.Tank.InsulationThickness = ptsp.TankInsulationThickness
                    DHWCircuit.Tank.Volume = ptsp.TankVolume
                End If
                If ptsp.SecondarySet Then
                    DHWCircuit.BRUKLGroupPumpPeakPower = ptsp.SecondaryPumpPower
                    DHWCircuit.SecondaryCirculationTimerSwitch = ptsp.SecondaryTimerSwitch
                End If
            Catch ex As Exception
                tpdxMisc.DBGMSG("Something went wrong")
                MyBase.ApplyPropertyTransferStorePlant(ptsp)
            End Try
        Else
            Parent.ApplyPropertyTransferStorePlant(ptsp)
        End If
    End Sub

    ''' <summary>
    ''' Captures heating group, DHW group, boiler, solar panel, tank and secondary pump settings
    ''' with every Set flag true, so applying the store to a circuit of this type overwrites all of
    ''' them. A circuit with a Parent defers to it, and an exception falls back to the base store.
    ''' </summary>
    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        If Parent Is Nothing Then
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
                    .BoilerSet = True,
                    .BoilerControlStrategy = HeatingCircuit.Boiler.ControlStrategy,
                    .BoilerNewDistrictHeating = HeatingCircuit.Boiler.NewDistrictHeating,
                    .BoilerProfiles = New compBoiler.BoilerProfilesObject(HeatingCircuit.Boiler.Profiles)
                    }
                ' The custom profiles object reuses the Project of the profiles object built just
                ' above.
                ptsp.BoilerCustomProfiles = New compBoiler.BoilerProfilesObject(ptsp.BoilerProfiles.Project, HeatingCircuit.Boiler.CustomBoilerProfiles)
                ptsp.BoilerSupplyTempReset = HeatingCircuit.Boiler.SupplyTempReset
                ptsp.SHWSet = True
                ptsp.SHWCapacity = SHWCircuit.SHWPanel.Capacity
                ptsp.SHWDesignFlowRatePerM2 = SHWCircuit.SHWPanel.DesignFlowRatePerM2
                ptsp.SHWDesignPressureDrop = SHWCircuit.SHWPanel.DesignPressureDrop
                ptsp.SHWFirstOrder = SHWCircuit.SHWPanel.AlphaOne
                ptsp.SHWInclination = SHWCircuit.SHWPanel.Inclination
                ptsp.SHWMaxEfficiency = SHWCircuit.SHWPanel.MaximumEfficiency
                ptsp.SHWMultiplicity = SHWCircuit.SHWPanel.Multiplicity
                ptsp.SHWOrientation = SHWCircuit.SHWPanel.Orientation
                ptsp.SHWPanelCalcType = SHWCircuit.SHWPanel.PanelCalcType
                ptsp.SHWSecondOrder = SHWCircuit.SHWPanel.AlphaTwo
                ptsp.SHWSolarReflectance = SHWCircuit.SHWPanel.SolarReflectance
                ptsp.SHWSurfaceArea = SHWCircuit.SHWPanel.SurfaceArea
                ptsp.TankSet = True
                ptsp.TankDesignHeatLoss = DHWCircuit.Tank.HeatLossForInsulationSizing
                ptsp.TankHeatLossMethod = DHWCircuit.Tank.InsulationSizeType
                ptsp.TankHeight = DHWCircuit.Tank.Height
                ptsp.TankInsulationConductivity = DHWCircuit.Tank.InsulationConductivity
                ptsp.TankInsulationThickness = DHWCircuit.Tank.InsulationThickness
                ptsp.TankVolume = DHWCircuit.Tank.Volume
                ptsp.SecondarySet = True
                ptsp.SecondaryPumpPower = DHWCircuit.BRUKLGroupPumpPeakPower
                ptsp.SecondaryTimerSwitch = DHWCircuit.SecondaryCirculationTimerSwitch

                Return ptsp
            Catch ex As Exception
                tpdxMisc.DBGMSG("Something went wrong")
                Return MyBase.CreatePropertyTransferStorePlant
            End Try
        Else
            Return Parent.CreatePropertyTransferStorePlant
        End If
    End Function
End Class
