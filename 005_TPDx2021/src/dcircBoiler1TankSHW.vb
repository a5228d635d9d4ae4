''' <summary>
''' Models a secondary hot-water circuit with a boiler, a boiler pump, a storage tank, a group pump
''' feeding a DHW group and a solar hot-water loop that enters at the tank's bottom port. Init
''' builds the sub-objects and fills the Components list. Export draws the circuit into a TPD plant
''' room: components, pipes, then controllers and day types. RetrieveResults later finds those
''' exported objects again by GUID to collect results. Clone, Serialise and the property-transfer
''' pair copy the same set of members, and the tpdxMisc.LCUKBR flag chooses between two pipe and
''' controller layouts.
''' </summary>
Public Class dcircBoiler1TankSHW
Inherits BaseSecondaryCirculationCircuit

    Private _Boiler As compBoiler
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Boiler")> Public Property Boiler As compBoiler
        Get
            Return _Boiler
        End Get
        Set(value As compBoiler)
            _Boiler = value
        End Set
    End Property

    Private _BoilerPump As compPump
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_BoilerPump")> Public Property BoilerPump As compPump
        Get
            Return _BoilerPump
        End Get
        Set(value As compPump)
            _BoilerPump = value
        End Set
    End Property

    Private _Tank As compTank
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Tank")> Public Property Tank As compTank
        Get
            Return _Tank
        End Get
        Set(value As compTank)
            _Tank = value
        End Set
    End Property

    Private _SHWCircuit As shwcircPort
    ''' <summary>
    ''' Stays Nothing only until Init, which replaces it with a port on the tank. Every other member
    ''' dereferences it without a null check.
    ''' </summary>
    Public Property SHWCircuit As shwcircPort
        Get
            Return _SHWCircuit
        End Get
        Set(value As shwcircPort)
            _SHWCircuit = value
        End Set
    End Property

    ''' <summary>
    ''' Creates default components and names the circuit, with no DHW group or solar panel attached.
    ''' Clone starts from this constructor and then swaps in cloned parts.
    ''' </summary>
    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        Boiler = New compBoiler(Me)
        BoilerPump = New compPump(Me)
        Tank = New compTank(Me)
        SHWCircuit = Nothing
        Init()
    End Sub

    ''' <summary>
    ''' Init must run before the panel is linked, because SHWCircuit is only created inside Init.
    ''' </summary>
    Public Sub New(ByVal pl As Plantroom, ByVal dhwgrp As DHWGroup, ByVal shwpnl As SHWPanel)
        MyBase.New(pl, dhwgrp)
        Boiler = New compBoiler(Me)
        BoilerPump = New compPump(Me)
        Tank = New compTank(Me)
        SHWCircuit = Nothing
        Init()
        ' The panel and the port point at each other. Clear undoes both links.
        shwpnl.Circuit = SHWCircuit
        SHWCircuit.SHWPanel = shwpnl
        ' The Contains check keeps the panel from being listed twice in the plant room's
        ' renewables.
        If Not PlantRoom.Renewables.Contains(shwpnl) Then PlantRoom.Renewables.Add(shwpnl)
    End Sub

    Private Sub Init()
        If tpdxMisc.LCUKBR Then
            Name = tpdxGlobals.RM.GetString("LBL_NewHWSCircuit")
        Else
            Name = tpdxGlobals.RM.GetString("LBL_NewDHWCircuit")
        End If
        ' Group types are zeroed first so that the later additions leave each component with
        ' exactly the DHW value rather than adding to a stale one.
        Boiler.GroupType = 0
        BoilerPump.GroupType = 0
        Tank.GroupType = 0
        GroupPump.GroupType = 0
        ' The solar loop is attached at the tank's bottom port and numbered 2, so it shares the
        ' tank that the boiler loop heats.
        SHWCircuit = New shwcircPort(Me)
        SHWCircuit.Port = Tank.BottomPort
        SHWCircuit.Port.PortNumber = 2
        SHWCircuit.Pump.Name = tpdxGlobals.RM.GetString("LBL_SHWPump")
        ' These are the default boiler design values for a new circuit; Clone and the property
        ' transfer can overwrite them.
        Boiler.DesignDeltaT = 11
        Boiler.MinTemp = 60
        Boiler.Setpoint = 71
        ' Every component ends up with DHW, which matches the GroupTypes
        ' property.
        Boiler.GroupType += GroupType.DHW
        BoilerPump.GroupType += GroupType.DHW
        Tank.GroupType += GroupType.DHW
        GroupPump.GroupType += GroupType.DHW
        InitComponents()
    End Sub

    ''' <summary>
    ''' Rebuilds the component list from the current fields. Call it after any component field is
    ''' replaced, as Clone does; otherwise the list still holds the old objects.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(Boiler)
        Components.Add(BoilerPump)
        Components.Add(Tank)
        Components.Add(GroupPump)
        Components.Add(SHWCircuit.Pump)
        ' Points the DHW group back at this circuit so that the link runs both ways.
        If Not DHWGroup Is Nothing Then DHWGroup.Circuit = Me
    End Sub

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.D_BoilerTankSHW
        End Get
    End Property

    ''' <summary>
    ''' Detaches the DHW group and the solar panel from the plant room. Surfaces that still
    ''' reference the panel are reset, so no surface is left pointing at a panel that is no longer
    ''' in the renewables list.
    ''' </summary>
    Public Overrides Sub Clear()
        If Not DHWGroup Is Nothing Then
            DHWGroup.Circuit = Nothing
            If PlantRoom.DHWGroups.Contains(DHWGroup) Then PlantRoom.DHWGroups.Remove(DHWGroup)
        End If
        DHWGroup = Nothing
        If Not SHWCircuit.SHWPanel Is Nothing Then
            SHWCircuit.SHWPanel.Circuit = Nothing
            If PlantRoom.Renewables.Contains(SHWCircuit.SHWPanel) Then PlantRoom.Renewables.Remove(SHWCircuit.SHWPanel)
            For Each srf As Surface In PlantRoom.Project.Surfaces
                If srf.Renewable Is SHWCircuit.SHWPanel Then
                    srf.Renewable = Nothing
                End If
            Next
        End If
        SHWCircuit.SHWPanel = Nothing
    End Sub

    ''' <summary>
    ''' Adding to 0 turns the enum member into its integer value, which matches the single group
    ''' type given to every component in Init.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return 0 + GroupType.DHW
        End Get
    End Property

    ''' <summary>
    ''' Setting a length also recomputes the design pressures, so DHWGroup must already be assigned.
    ''' For a length of 40: the group drop is 17 + 40/4 = 27, the boiler pump peak is (25 +
    ''' 25)/0.712 ≈ 70.2, and the group pump peak is (25 + 27)/0.712 ≈ 73.0.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal value As Double)
            MyBase.CircuitLength = value
            DHWGroup.DesignPressureDrop = 17 + CircuitLength / 4
            Boiler.DesignPressureDrop = 25
            BoilerPump.PeakPressure = (Boiler.DesignPressureDrop + 25) / 0.712
            Tank.DesignPressureDropTank = 25
            GroupPump.PeakPressure = (Tank.DesignPressureDropTank + DHWGroup.DesignPressureDrop) / 0.712
        End Set
    End Property

    ''' <summary>
    ''' A display wrapper around CircuitLength that converts through the global unit converter.
    ''' Setting it goes through the CircuitLength setter, so the pressures are recomputed as well.
    ''' </summary>
    <OurCategory("LBL_Circuit")> <OurDisplayName("LBL_CircuitLength")> Public Property CircuitLengthConv As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(CircuitLength, TasConv.TasConvMeasurements.UnitsLength, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim iValue As Double = tpdxGlobals.Converter.GetValueByString(value, TasConv.TasConvMeasurements.UnitsLength, -1, 0)
            CircuitLength = iValue
        End Set
    End Property

    ''' <summary>
    ''' Exports components first, places them relative to offset, joins them with pipes, then adds
    ''' controllers and gives each controller that was created every calendar day type.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As System.Drawing.Point)
        Dim tpddgrp As TPD.DHWGroup = DHWGroup.TPDObject
        Dim tpdbp As TPD.Pump = BoilerPump.Export(plnt, True)
        Dim tpdp As TPD.Pump = GroupPump.Export(plnt, True)
        Dim tpdt As TPD.Tank = Tank.Export(plnt, True)
        Dim tpdb As TPD.MultiBoiler = Boiler.Export(plnt, True)
        ' The solar pump's exported object is read only after this call has run.
        SHWCircuit.Export(plnt, offset)
        ' Under LCUKBR the boiler gets a DHW design condition from the energy centre; otherwise
        ' the DHW-boiler flag bit is OR-ed in and the other flags are kept.
        If tpdxMisc.LCUKBR Then
            tpdb.Duty.AddDesignCondition(tpdxMisc.GetUKBRDHWDesignCondition(plnt.GetEnergyCentre))
        Else
            tpdb.Flags = tpdb.Flags Or TPD.tpdMultiBoilerFlags.tpdMultiBoilerFlagDHWBoiler
        End If
        tpddgrp.Name = tpdxMisc.FmtStr("FMT_NameDHWCollection", Name)
        tpdb.SetPosition(offset.X, offset.Y + 10)
        tpdbp.SetPosition(offset.X + 100, offset.Y + 10)
        tpdt.setposition(offset.X + 200, offset.Y)
        tpdp.setposition(offset.X + 300, offset.Y - 30)
        tpddgrp.SetPosition(offset.X + 400, offset.Y)
        ''circuit pump
        Dim tpdshwp As TPD.Pump = SHWCircuit.Pump.TPDObject
        tpdshwp.SetPosition(offset.X + 100, offset.Y + 90)
        ''panel
        SHWCircuit.SHWPanel.TPDObject.SetPosition(offset.X + 100, offset.Y + 150)
        ' The primary loop runs boiler, then boiler pump, then tank port 3, then back to the
        ' boiler.
        plnt.AddPipe(tpdb, 1, tpdbp, 1)
        plnt.AddPipe(tpdbp, 1, tpdt, 3)
        plnt.AddPipe(tpdt, 3, tpdb, 1)
        ' The pipe from tank port 1 to the group pump is kept as ptop1 because the LCUKBR
        ' controller senses it.
        Dim ptop1 As TPD.Pipe = plnt.AddPipe(tpdt, 1, tpdp, 1)
        plnt.AddPipe(tpdp, 1, tpddgrp, 1)
        Dim ptop2 As TPD.Pipe
        ' The return from the DHW group goes straight back to the tank under LCUKBR. Otherwise
        ' junctions are added, and ptop2 becomes the group-to-junction pipe that tpdc4 senses.
        If tpdxMisc.LCUKBR Then
            ptop2 = plnt.AddPipe(tpddgrp, 1, tpdt, 1)
        Else
            Dim jct1 As TPD.PlantJunction = plnt.AddJunction
            Dim jct2 As TPD.PlantJunction = plnt.AddJunction
            jct1.SetPosition(offset.X + 220, offset.Y + 120)
            jct2.SetPosition(offset.X + 360, offset.Y + 70)
            jct1.SetDirection(TPD.tpdDirection.tpdDirectionLeft)
            jct2.SetDirection(TPD.tpdDirection.tpdDirectionUp)
            plnt.AddPipe(jct1, 1, tpdt, 1)
            ptop2 = plnt.AddPipe(tpddgrp, 1, jct2, 1)
        End If
        ' These controllers stay Nothing on the paths that skip them. The day-type loop at the end
        ' relies on that to know which ones to update.
        Dim tpdc3 As TPD.PlantController = Nothing
        Dim tpdc4 As TPD.PlantController = Nothing
        Dim tpdc6 As TPD.PlantController = Nothing
        Dim tpdc7 As TPD.PlantController = Nothing
        ' Only one of tpdc7 and tpdc4 is created, depending on the flag, and each senses a
        ' different pipe.
        If tpdxMisc.LCUKBR Then
            ''bodge work - need a new ctrl
            tpdc7 = plnt.AddController
            Dim tpdsa As TPD.PlantSensorArc = tpdc7.AddSensorArc(ptop1)
            tpdc7.SetPosition(offset.X + 400, offset.Y + 230)
            tpdc7.SensorArc1 = tpdsa
            ''edit 27/10/2020 unified profile (dhwgrp now has a schedule) common to controllers and pumps.
            Dim sch As TPD.PlantSchedule = tpddgrp.GenerateScheduleOccupancy(-1)
            tpdc7.SetSchedule(sch)
            tpdxMisc.SetupWSCtrl(tpdc7, tpdxEnums.WSCtrlSetup.TempHighZero, 57, 2)
            tpdc7.SetbackBand = 1.0#                  'from the editor
            tpdc7.SetbackGradient = 1.0#
            tpdc7.SetbackMax = 1.0#
            tpdc7.SetbackMin = 0
            tpdc7.SetbackSetpoint = 150
            If tpdxGlobals.GLOBAL_UKBR_DHW_PUMPS_LOAD_DAYS_ONLY Then
                tpdshwp.SetSchedule(sch)
                tpdp.SetSchedule(sch)
            End If
        Else
            tpdc4 = plnt.AddController
            Dim tpdsa As TPD.PlantSensorArc = tpdc4.AddSensorArc(ptop2)
            tpdc4.SetPosition(offset.X + 370, offset.Y + 140)
            tpdc4.SensorArc1 = tpdsa
            tpdxMisc.SetupWSCtrl(tpdc4, tpdxEnums.WSCtrlSetup.TempLowZero, 10, 0)
        End If
        ' tpdc3 is created on both paths and watches the load at the DHW group. The pump
        ' controllers are chained to it.
        tpdc3 = plnt.AddController
        Dim tpds3 As TPD.PlantSensorArc = tpdc3.AddSensorArcToComponent(tpddgrp, 1)
        tpdc3.SetPosition(offset.X + 380, offset.Y + 110)
        tpdc3.SensorArc1 = tpds3
        tpdxMisc.SetupWSCtrl(tpdc3, tpdxEnums.WSCtrlSetup.Load, 0.1, 0.1)
        ' tpdc6D runs the boiler pump. It is chained to the load controller and, under LCUKBR,
        ' also to tpdc7.
        Dim tpdc6D As TPD.PlantController = plnt.AddController
        tpdc6D.AddControlArc(tpdbp)
        tpdc6D.AddChainArc(tpdc3)
        If tpdxMisc.LCUKBR Then
            tpdc6D.AddChainArc(tpdc7)
        End If
        tpdc6D.SetPosition(offset.X + 120, offset.Y + 60)
        tpdc6D.ControlType = TPD.tpdControlType.tpdControlType4
        ' With the timer switch on, a separate controller runs the group pump. Otherwise, outside
        ' LCUKBR, tpdc4 drives it directly; under LCUKBR with the switch off, no controller drives
        ' the group pump.
        If SecondaryCirculationTimerSwitch Then
            tpdc6 = plnt.AddController
            tpdc6.AddControlArc(tpdp)
            tpdc6.AddChainArc(tpdc3)
            If Not tpdxMisc.LCUKBR Then
                tpdc6.AddChainArc(tpdc4)
            End If
            tpdc6.SetPosition(offset.X + 320, offset.Y + 50)
            tpdc6.ControlType = TPD.tpdControlType.tpdControlType3
        Else
            If Not tpdxMisc.LCUKBR Then
                tpdc4.AddControlArc(tpdp)
            End If
        End If
        ' Runs the solar pump on the temperature difference between the solar pump outlet and the
        ' tank outlet.
        Dim tpdc4D As TPD.PlantController = plnt.AddController
        tpdc4D.AddControlArc(tpdshwp)
        Dim tpdsa1 As TPD.PlantSensorArc = tpdc4D.AddSensorArc(tpdshwp.GetOutputPipe(1, 1))
        Dim tpdsa2 As TPD.PlantSensorArc = tpdc4D.AddSensorArc(tpdt.GetOutputPipe(1, 1))
        tpdc4D.SetPosition(offset.X + 300, offset.Y + 150)
        tpdc4D.SensorArc1 = tpdsa1
        tpdc4D.SensorArc2 = tpdsa2
        tpdxMisc.SetupWSCtrl(tpdc4D, tpdxEnums.WSCtrlSetup.TempDifference, 1, 1)
        ''add daytypes sys only
        Dim dayTypeCount As Integer = plnt.GetEnergyCentre().GetCalendar.GetDayTypeCount
        ' Calendar day types are indexed from 1 up to the count.
        For x As Integer = 1 To dayTypeCount
            Dim dt As TPD.PlantDayType = plnt.GetEnergyCentre().GetCalendar.GetDayType(x)
            If Not tpdc6 Is Nothing Then
                tpdc6.AddDayType(dt)
            End If
            If Not tpdc3 Is Nothing Then
                tpdc3.AddDayType(dt)
            End If
            If Not tpdc4 Is Nothing Then
                tpdc4.AddDayType(dt)
            End If
            If Not tpdc4D Is Nothing Then
                tpdc4D.AddDayType(dt)
            End If
            If Not tpdc6D Is Nothing Then
                tpdc6D.AddDayType(dt)
            End If
            If Not tpdc7 Is Nothing Then
                tpdc7.AddDayType(dt)
            End If
        Next
    End Sub

    ''' <summary>
    ''' grps must contain the current DHWGroup, or the dictionary lookup throws. The new circuit
    ''' starts with default parts from the plain constructor, and each is replaced by a clone owned
    ''' by ret.
    ''' </summary>
    Public Overrides Function Clone(ByVal pl As Plantroom, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim ret As New dcircBoiler1TankSHW(pl)
        ret.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        ret.Name = Name
        ret.DHWGroup = grps(DHWGroup)
        ret.Boiler = Boiler.Clone(ret, srcs, Nothing)
        ret.BoilerPump = BoilerPump.Clone(ret, srcs, Nothing)
        ret.Tank = Tank.Clone(ret, srcs, Nothing)
        ret.GroupPump = GroupPump.Clone(ret, srcs, Nothing)
        ret.SHWCircuit = SHWCircuit.Clone(ret, srcs, renews, grps)

        ret.SecondaryCirculationTimerSwitch = SecondaryCirculationTimerSwitch
        ret.BRUKLGroupPumpPeakPower = BRUKLGroupPumpPeakPower
        ' Must follow the component replacements so that Components holds the clones and not the
        ' defaults the constructor made.
        ret.InitComponents()
        ' Comes after DHWGroup is assigned, because the CircuitLength setter writes the group's
        ' design pressure drop.
        ret.CircuitLength = CircuitLength
        ' The clone gets a fresh regulation object. Only the DHW type is carried over, rebuilt
        ' from its Type value.
        Dim d As BRUKL_DHWCirc = DHWGroup.RegsObject
        Dim nd As New BRUKL_DHWCirc
        nd.DHWType = New BRUKLDHWType(d.DHWType.Type)
        ret.DHWGroup.RegsObject = nd
        ' Reattaches the cloned solar port to the cloned tank rather than to the source circuit's
        ' tank.
        ret.SHWCircuit.Port.Parent = ret.Tank
        Return ret
    End Function

    ''' <summary>
    ''' First links each part to its exported object by matching GUIDs across the components of
    ''' plant room 1. It then gathers results and rewrites the boiler's custom profiles from the
    ''' simulated demand.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As System.Collections.ObjectModel.Collection(Of ResultContainer)
        ''set object in this call for the components
        Dim plnt As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        For i As Integer = 1 To plnt.GetComponentCount
            Dim comp As TPD.PlantComponent = plnt.GetComponent(i)
            Dim guid As String = GetComponentGUID(comp)
            If guid = Boiler.GUID Then Boiler.TPDObject = comp
            If guid = BoilerPump.GUID Then BoilerPump.TPDObject = comp
            If guid = Tank.GUID Then Tank.TPDObject = comp
            If guid = GroupPump.GUID Then GroupPump.TPDObject = comp
            If guid = DHWGroup.GUID Then DHWGroup.TPDObject = comp
            If guid = SHWCircuit.Pump.GUID Then SHWCircuit.Pump.TPDObject = comp
        Next
        ''now run
        Dim ret As New System.Collections.ObjectModel.Collection(Of ResultContainer)
        ''get obj
        Dim bc As System.Collections.ObjectModel.Collection(Of ResultContainer) = Boiler.GetResults
        Dim bd As System.Collections.ObjectModel.Collection(Of ResultContainer) = Boiler.GetDemand
        For Each res As ResultContainer In bc
            ' Boiler results are copied under the DHW-consumption category, keeping the object,
            ' fuel source and values.
            Dim nres As New ResultContainer(res.Obj, ResultCategoryType.BoilerDHWConsumption, res.FuelSource, res.Values)
            ret.Add(nres)
        Next
        Dim total As Double = 0
        Dim dict As New Dictionary(Of compBoilerProfile, Double)
        ' Each demand result must have a distinct profile, because dict.Add throws on a duplicate
        ' key. Every entry in BoilerProfiles must then appear in dict.
        For Each res As ResultContainer In bd
            ''get the total energy flow across the boiler
            total += res.GetAnnualValue
            dict.Add(res.Obj, res.GetAnnualValue)
        Next
        Boiler.CustomBoilerProfiles.Clear()
        For Each prf As compBoilerProfile In Boiler.BoilerProfiles
            Dim perc As Double = 0
            ' Each profile's capacity becomes its share of the annual demand: demands of 300 and
            ' 100 give 75 and 25. When the total is 0, every copy gets 0, which avoids dividing by
            ' zero.
            If total <> 0 Then
                perc = dict(prf) / total * 100.0
            End If
            Dim prf2 As compBoilerProfile = prf.Copy
            prf2.Capacity = perc
            Boiler.CustomBoilerProfiles.Add(prf2)
        Next
        ' The pump and DHW-group results are added as they come back, without being recategorised.
        ret.Add(BoilerPump.GetResults)
        ret.Add(GroupPump.GetResults)
        ret.Add(DHWGroup.GetResults)
        ret.Add(SHWCircuit.Pump.GetResults)
        Return ret
    End Function

    ''' <summary>
    ''' The fixed drawing extent; the Export offsets reach up to X + 400.
    ''' </summary>
    Public Overrides ReadOnly Property Size As System.Drawing.Point
        Get
            Return New System.Drawing.Point(470, 370)
        End Get
    End Property

    ''' <summary>
    ''' Writes the base data first, then the four owned parts under fixed node names.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Boiler", Boiler, Me)
        node.Serialise("BoilerPump", BoilerPump, Me)
        node.Serialise("Tank", Tank, Me)
        node.Serialise("shwCirc", SHWCircuit, Me)
    End Sub

    ''' <summary>
    ''' A circuit with a parent hands the whole transfer to the parent. Otherwise each section is
    ''' applied only when its Set flag is on.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
        If Me.Parent IsNot Nothing Then
            Me.Parent.ApplyPropertyTransferStorePlant(ptsp)
            Exit Sub
        End If
        Try
            If ptsp.DHWGroupSet Then
                DHWGroup.DistributionEfficiency = ptsp.DHWGroupDistributionEfficiency
                DHWGroup.DistributionHeatLoss = ptsp.DHWGroupDistributionLoss
                DHWGroup.UseDistributionHeatLossProfile = ptsp.DHWGroupUseDistributionHeatLossProfile
            End If
            If ptsp.BoilerSet Then
                Me.Boiler.ControlStrategy = ptsp.BoilerControlStrategy
                Me.Boiler.NewDistrictHeating = ptsp.BoilerNewDistrictHeating
                Me.Boiler.SetBoilerProfiles(ptsp.BoilerProfiles.profiles)
                Me.Boiler.SetCustomBoilerProfiles(ptsp.BoilerCustomProfiles.profiles)
                Me.Boiler.SupplyTempReset = ptsp.BoilerSupplyTempReset
            End If
            If ptsp.SHWSet Then
                Me.SHWCircuit.SHWPanel.Capacity = ptsp.SHWCapacity
                Me.SHWCircuit.SHWPanel.DesignFlowRatePerM2 = ptsp.SHWDesignFlowRatePerM2
                Me.SHWCircuit.SHWPanel.DesignPressureDrop = ptsp.SHWDesignPressureDrop
                Me.SHWCircuit.SHWPanel.AlphaOne = ptsp.SHWFirstOrder
                Me.SHWCircuit.SHWPanel.Inclination = ptsp.SHWInclination
                Me.SHWCircuit.SHWPanel.MaximumEfficiency = ptsp.SHWMaxEfficiency
                Me.SHWCircuit.SHWPanel.Multiplicity = ptsp.SHWMultiplicity
                Me.SHWCircuit.SHWPanel.Orientation = ptsp.SHWOrientation
                Me.SHWCircuit.SHWPanel.PanelCalcType = ptsp.SHWPanelCalcType
                Me.SHWCircuit.SHWPanel.AlphaTwo = ptsp.SHWSecondOrder
                Me.SHWCircuit.SHWPanel.SolarReflectance = ptsp.SHWSolarReflectance
                Me.SHWCircuit.SHWPanel.SurfaceArea = ptsp.SHWSurfaceArea
            End If
            If ptsp.TankSet Then
                Me.Tank.HeatLossForInsulationSizing = ptsp.TankDesignHeatLoss
                Me.Tank.InsulationSizeType = ptsp.TankHeatLossMethod
                Me.Tank.Height = ptsp.TankHeight
                Me.Tank.InsulationConductivity = ptsp.TankInsulationConductivity
                Me.Tank.InsulationThickness = ptsp.TankInsulationThickness
                Me.Tank.Volume = ptsp.TankVolume
            End If
            If ptsp.SecondarySet Then
                Me.BRUKLGroupPumpPeakPower = ptsp.SecondaryPumpPower
                Me.SecondaryCirculationTimerSwitch = ptsp.SecondaryTimerSwitch
            End If
        Catch ex As Exception
            ' On an exception the base implementation runs. Sections applied before the failure
            ' stay applied.
            tpdxMisc.DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStorePlant(ptsp)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the apply method: a circuit with a parent returns the parent's store, and otherwise
    ''' all four section flags are set to true.
    ''' </summary>
    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        If Me.Parent IsNot Nothing Then
            Return Me.Parent.CreatePropertyTransferStorePlant
        Else
            Try
                Dim ptsp As New PropertyTransferStorePlant With {
                        .DHWGroupSet = True,
                        .DHWGroupUseDistributionHeatLossProfile = Me.DHWGroup.UseDistributionHeatLossProfile,
                        .DHWGroupDistributionLoss = Me.DHWGroup.DistributionHeatLoss,
                        .DHWGroupDistributionEfficiency = Me.DHWGroup.DistributionEfficiency,
                        .BoilerSet = True,
                        .BoilerControlStrategy = Me.Boiler.ControlStrategy,
                        .BoilerNewDistrictHeating = Me.Boiler.NewDistrictHeating,
                        .BoilerProfiles = New compBoiler.BoilerProfilesObject(Me.Boiler.Profiles)
                    }
                ' The custom profiles reuse the project taken from the regular profiles object
                ' that was just built.
                ptsp.BoilerCustomProfiles = New compBoiler.BoilerProfilesObject(ptsp.BoilerProfiles.Project, Me.Boiler.CustomBoilerProfiles)
                ptsp.BoilerSupplyTempReset = Me.Boiler.SupplyTempReset
                ptsp.SHWSet = True
                ptsp.SHWCapacity = Me.SHWCircuit.SHWPanel.Capacity
                ptsp.SHWDesignFlowRatePerM2 = Me.SHWCircuit.SHWPanel.DesignFlowRatePerM2
                ptsp.SHWDesignPressureDrop = Me.SHWCircuit.SHWPanel.DesignPressureDrop
                ptsp.SHWFirstOrder = Me.SHWCircuit.SHWPanel.AlphaOne
                ptsp.SHWInclination = Me.SHWCircuit.SHWPanel.Inclination
                ptsp.SHWMaxEfficiency = Me.SHWCircuit.SHWPanel.MaximumEfficiency
                ptsp.SHWMultiplicity = Me.SHWCircuit.SHWPanel.Multiplicity
                ptsp.SHWOrientation = Me.SHWCircuit.SHWPanel.Orientation
                ptsp.SHWPanelCalcType = Me.SHWCircuit.SHWPanel.PanelCalcType
                ptsp.SHWSecondOrder = Me.SHWCircuit.SHWPanel.AlphaTwo
                ptsp.SHWSolarReflectance = Me.SHWCircuit.SHWPanel.SolarReflectance
                ptsp.SHWSurfaceArea = Me.SHWCircuit.SHWPanel.SurfaceArea
                ptsp.TankSet = True
                ptsp.TankDesignHeatLoss = Me.Tank.HeatLossForInsulationSizing
                ptsp.TankHeatLossMethod = Me.Tank.InsulationSizeType
                ptsp.TankHeight = Me.Tank.Height
                ptsp.TankInsulationConductivity = Me.Tank.InsulationConductivity
                ptsp.TankInsulationThickness = Me.Tank.InsulationThickness
                ptsp.TankVolume = Me.Tank.Volume
                ptsp.SecondarySet = True
                ptsp.SecondaryPumpPower = Me.BRUKLGroupPumpPeakPower
                ptsp.SecondaryTimerSwitch = Me.SecondaryCirculationTimerSwitch
                Return ptsp
            Catch ex As Exception
                tpdxMisc.DBGMSG("Something went wrong")
                Return MyBase.CreatePropertyTransferStorePlant
            End Try
        End If
    End Function

End Class
