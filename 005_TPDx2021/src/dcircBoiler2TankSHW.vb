' Models a domestic hot water circuit with a boiler, a boiler pump, a primary tank, an SHW tank
' fed by an SHW port, and a group pump serving a DHW group. The constructors create the
' components. Init then sets their defaults, attaches the SHW port to the SHW tank and calls
' InitComponents to rebuild the component list. Export writes these components into a TPD plant
' room with pipes, controllers and day types, and RetrieveResults later matches them back by GUID
' to gather results. Clone, Serialise and the property-transfer pair copy the same state, and
' LCUKBR() switches names, piping and controls.
Imports System.ComponentModel

Public Class dcircBoiler2TankSHW
    Inherits BaseSecondaryCirculationCircuit
    Private _Boiler As compBoiler
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Boiler")>
    Public Property Boiler() As compBoiler
        Get
            Return _Boiler
        End Get
        Set(value As compBoiler)
            _Boiler = value
        End Set
    End Property
    Private _BoilerPump As compPump
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_BoilerPump")>
    Public Property BoilerPump() As compPump
        Get
            Return _BoilerPump
        End Get
        Set(value As compPump)
            _BoilerPump = value
        End Set
    End Property
    Private _BoilerTank As compTank
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PrimaryTank")>
    Public Property BoilerTank() As compTank
        Get
            Return _BoilerTank
        End Get
        Set(value As compTank)
            _BoilerTank = value
        End Set
    End Property
    Private _shwTank As compTank
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SecondaryTank")>
    Public Property shwTank() As compTank
        Get
            Return _shwTank
        End Get
        Set(value As compTank)
            _shwTank = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the port that links the SHW tank to an SHW panel. It is Nothing until Init creates it,
    ''' so InitComponents, Clear and Export rely on Init having run.
    ''' </summary>
    Private _SHWCircuit As shwcircPort
    Public Property SHWCircuit As shwcircPort
        Get
            Return _SHWCircuit
        End Get
        Set(value As shwcircPort)
            _SHWCircuit = value
        End Set
    End Property


    ''' <summary>
    ''' Builds a circuit without a group or panel. Clone uses this form and then overwrites every
    ''' component it creates here.
    ''' </summary>
    Public Sub New(pl As Plantroom)
        MyBase.New(pl)

        Boiler = New compBoiler(Me)
        BoilerPump = New compPump(Me)
        BoilerTank = New compTank(Me)
        shwTank = New compTank(Me)
        SHWCircuit = Nothing

        Init()
    End Sub

    ''' <summary>
    ''' shwpnl must not be Nothing. SHWCircuit only exists once Init has run, so the panel is linked
    ''' after Init, in both directions.
    ''' </summary>
    Public Sub New(pl As Plantroom, dhwgrp As DHWGroup, shwpnl As SHWPanel)

        MyBase.New(pl, dhwgrp)

        Boiler = New compBoiler(Me)
        BoilerPump = New compPump(Me)
        BoilerTank = New compTank(Me)
        shwTank = New compTank(Me)
        SHWCircuit = Nothing

        Init()

        shwpnl.Circuit = SHWCircuit
        SHWCircuit.SHWPanel = shwpnl
        ' The Contains check stops the panel being listed twice when it already belongs to the
        ' plant room.
        If Not PlantRoom.Renewables.Contains(shwpnl) Then
            PlantRoom.Renewables.Add(shwpnl)
        End If
    End Sub

    ''' <summary>
    ''' The order matters. GroupType is zeroed and then DHW is added, so earlier flags are dropped.
    ''' The port is created before InitComponents, which reads its pump.
    ''' </summary>
    Private Sub Init()
        If LCUKBR() Then
            Name = RM.GetString("LBL_NewHWSCircuit")
        Else
            Name = RM.GetString("LBL_NewDHWCircuit")
        End If

        Boiler.GroupType = 0
        BoilerPump.GroupType = 0
        BoilerTank.GroupType = 0
        shwTank.GroupType = 0
        GroupPump.GroupType = 0

        ' Replaces any existing port. The new port sits on the SHW tank's bottom port, renumbered
        ' 2.
        SHWCircuit = New shwcircPort(Me)
        SHWCircuit.Port = shwTank.BottomPort
        SHWCircuit.Port.PortNumber = 2
        SHWCircuit.Pump.Name = RM.GetString("LBL_SHWPump")


        Boiler.DesignDeltaT = 11
        Boiler.MinTemp = 60
        Boiler.Setpoint = 71

        ' Adds the DHW flag to the 0 set above, to match
        ' GroupTypes.
        Boiler.GroupType += GroupType.DHW
        BoilerPump.GroupType += GroupType.DHW
        BoilerTank.GroupType += GroupType.DHW
        shwTank.GroupType += GroupType.DHW
        GroupPump.GroupType += GroupType.DHW


        InitComponents()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch, so calling it again after components are swapped, as Clone
    ''' does, leaves six entries and no stale ones. It also restores the group's back-reference to
    ''' this circuit.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(Boiler)
        Components.Add(BoilerPump)
        Components.Add(BoilerTank)
        Components.Add(shwTank)
        Components.Add(GroupPump)
        Components.Add(SHWCircuit.Pump)

        If DHWGroup IsNot Nothing Then
            DHWGroup.Circuit = Me
        End If
    End Sub

    Public Overrides ReadOnly Property Type As CircuitType
        Get
            Return CircuitType.D_Boiler2TankSHW
        End Get
    End Property

    ''' <summary>
    ''' Detaches the DHW group and the SHW panel from the plant room and clears any project surface
    ''' that still points at the panel. SHWCircuit must exist, because it is dereferenced without a
    ''' check.
    ''' </summary>
    Public Overrides Sub Clear()
        If DHWGroup IsNot Nothing Then
            DHWGroup.Circuit = Nothing
            If PlantRoom.DHWGroups.Contains(DHWGroup) Then
                PlantRoom.DHWGroups.Remove(DHWGroup)
            End If
        End If
        DHWGroup = Nothing

        If SHWCircuit.SHWPanel IsNot Nothing Then
            SHWCircuit.SHWPanel.Circuit = Nothing
            If PlantRoom.Renewables.Contains(SHWCircuit.SHWPanel) Then
                PlantRoom.Renewables.Remove(SHWCircuit.SHWPanel)
            End If

            Dim s As Surface
            For Each s In PlantRoom.Project.Surfaces
                If s.Renewable Is SHWCircuit.SHWPanel Then
                    s.Renewable = Nothing
                End If
            Next
        End If
        SHWCircuit.SHWPanel = Nothing


    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            ' A flag value: only the DHW bit is set.
            Return 0 + GroupType.DHW
        End Get
    End Property

    <Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            MyBase.CircuitLength = value
            DHWGroup.DesignPressureDrop = 17.0R + CircuitLength / 4.0R
            Boiler.DesignPressureDrop = 25.0R
            BoilerPump.PeakPressure = (Boiler.DesignPressureDrop + 25) / 0.712
            BoilerTank.DesignPressureDropTank = 25.0R
            shwTank.DesignPressureDropTank = 25.0R
            GroupPump.PeakPressure = (BoilerTank.DesignPressureDropTank + shwTank.DesignPressureDropTank + DHWGroup.DesignPressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv() As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = d
        End Set
    End Property

    ''' <summary>
    ''' Uses the DHW group's existing TPDObject rather than exporting the group here. Components are
    ''' exported first, then positioned relative to offset, piped, given controllers, and finally
    ''' given every day type.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        Dim TPDGroup As TPD.DHWGroup = DHWGroup.TPDObject

        Dim bp As TPD.Pump = BoilerPump.Export(plnt, True)
        Dim gp As TPD.Pump = GroupPump.Export(plnt, True)

        Dim bt As TPD.Tank = BoilerTank.Export(plnt, True)
        Dim st As TPD.Tank = shwTank.Export(plnt, True)

        Dim b As TPD.MultiBoiler = Boiler.Export(plnt, True)

        ' Runs before the SHW pump's and panel's TPD objects are read further down, so they exist
        ' by then.
        SHWCircuit.Export(plnt, offset)

        ' Under LCUKBR() the boiler gets an extra design condition; otherwise bit 2 is set on its
        ' flags.
        If LCUKBR() Then
            b.Duty.AddDesignCondition(GetUKBRDHWDesignCondition(plnt.GetEnergyCentre))
        Else
            b.Flags = b.Flags Or 2
        End If

        TPDGroup.Name = FmtStr("FMT_NameDHWCollection", Name)

        b.SetPosition(offset.X, offset.Y + 10)
        bp.SetPosition(offset.X + 100, offset.Y + 10)
        bt.setposition(offset.X + 200, offset.Y)
        st.setposition(offset.X + 200, offset.Y + 120)

        gp.setposition(offset.X + 300, offset.Y - 30)
        TPDGroup.SetPosition(offset.X + 400, offset.Y)

        Dim sp As TPD.Pump = SHWCircuit.Pump.TPDObject
        sp.SetPosition(offset.X + 100, offset.Y + 90)
        SHWCircuit.SHWPanel.TPDObject.SetPosition(offset.X + 100, offset.Y + 150)

        With plnt
            'boiler flow into primary pump
            .AddPipe(b, 1, bp, 1)
            'primary pump flow into thw tank
            .AddPipe(bp, 1, bt, 3)
            'thw tank flow back to boiler return
            .AddPipe(bt, 3, b, 1)
            'shw tank flow back to boiler return
            .AddPipe(st, 1, bt, 1)

            'thw tank flow to group pump
            Dim cwheader As TPD.Pipe = .AddPipe(bt, 1, gp, 1)

            'secondary pump flow into group
            .AddPipe(gp, 1, TPDGroup, 1)
            ' Under LCUKBR() the group returns straight to the SHW tank. Otherwise two positioned
            ' junctions are added, the group outlet is piped to jn2 and jn1 is piped to the SHW
            ' tank.
            Dim shwheader As TPD.Pipe
            If LCUKBR() Then
                'group flow back to shw tank
                shwheader = .AddPipe(TPDGroup, 1, st, 1)

            Else
                Dim jn1 As TPD.PlantJunction = .AddJunction()
                Dim jn2 As TPD.PlantJunction = .AddJunction()
                jn1.SetPosition(offset.X + 220, offset.Y + 240)
                jn2.SetPosition(offset.X + 360, offset.Y + 70)
                jn1.SetDirection(CType(3, TPD.tpdDirection))
                jn2.SetDirection(CType(1, TPD.tpdDirection))

                shwheader = .AddPipe(TPDGroup, 1, jn2, 1)
                .AddPipe(jn1, 1, st, 1)
            End If

            ' All start as Nothing so the day-type loop can skip controllers that the chosen
            ' branch did not create.
            Dim c1 As TPD.PlantController = Nothing
            Dim ccw As TPD.PlantController = Nothing
            Dim cshw As TPD.PlantController = Nothing
            Dim cg As TPD.PlantController = Nothing
            Dim sc As TPD.PlantController = Nothing

            ' Under LCUKBR(), cg drives the boiler pump. sc senses the primary tank outlet pipe on
            ' the group's occupancy schedule, with setback values applied, and is chained into cg.
            If LCUKBR() Then
                cg = .AddController
                cg.AddControlArc(bp)
                cg.SetPosition(offset.X + 100, offset.Y + 70)
                cg.ControlType = CType(4, TPD.tpdControlType)
                sc = .AddController
                Dim SA3 As TPD.PlantSensorArc = sc.AddSensorArc(cwheader)
                sc.SetPosition(offset.X + 400, offset.Y + 230)
                sc.SensorArc1 = SA3
                Dim k As TPD.PlantSchedule = TPDGroup.GenerateScheduleOccupancy(-1)
                sc.SetSchedule(k)
                SetupWSCtrl(sc, WSCtrlSetup.TempHighZero, 57.0R, 2.0R)
                sc.SetbackBand = 1
                sc.SetbackGradient = 1
                sc.SetbackMax = 1
                sc.SetbackMin = 0
                sc.SetbackSetpoint = 150
                cg.AddChainArc(sc)

                ' When this global is set, the SHW pump and the group pump also follow the
                ' occupancy schedule.
                If GLOBAL_UKBR_DHW_PUMPS_LOAD_DAYS_ONLY Then
                    sp.SetSchedule(k)
                    gp.SetSchedule(k)
                End If
            Else
                ' Otherwise cshw senses the group return pipe. Without a timer switch it is the
                ' controller that drives the group pump.
                cshw = .AddController
                Dim SA4 As TPD.PlantSensorArc = cshw.AddSensorArc(shwheader)
                cshw.SetPosition(offset.X + 370, offset.Y + 140)
                cshw.SensorArc1 = SA4
                SetupWSCtrl(cshw, WSCtrlSetup.TempLowZero, 10.0R, 0.0R)
            End If

            'control chain
            ccw = .AddController
            Dim SA1 As TPD.PlantSensorArc = ccw.AddSensorArcToComponent(TPDGroup, 1)
            ccw.SetPosition(offset.X + 380, offset.Y + 110)
            ccw.SensorArc1 = SA1
            SetupWSCtrl(ccw, WSCtrlSetup.Load, 0.1R, 0.1R)
            If cg IsNot Nothing Then
                cg.AddChainArc(ccw)
            Else
                ccw.AddControlArc(bp)
            End If

            ' With the timer switch, c1 drives the group pump and chains ccw, plus cshw when it
            ' exists.
            If SecondaryCirculationTimerSwitch Then
                c1 = .AddController
                c1.AddControlArc(gp)
                c1.AddChainArc(ccw)
                If Not LCUKBR() Then
                    c1.AddChainArc(cshw)
                End If
                c1.SetPosition(offset.X + 320, offset.Y + 50)
                c1.ControlType = CType(3, TPD.tpdControlType)
            Else
                If Not LCUKBR() Then
                    cshw.AddControlArc(gp)
                End If
            End If

            ' Drives the SHW pump from the temperature difference between the SHW pump's outlet
            ' pipe and the SHW tank's outlet pipe.
            Dim ctrlsp As TPD.PlantController = .AddController
            ctrlsp.AddControlArc(sp)
            Dim Sa1sp As TPD.PlantSensorArc = ctrlsp.AddSensorArc(sp.GetOutputPipe(1, 1))
            Dim sa2sp As TPD.PlantSensorArc = ctrlsp.AddSensorArc(st.GetOutputPipe(1, 1))
            ctrlsp.SetPosition(offset.X + 300, offset.Y + 150)
            ctrlsp.SensorArc1 = Sa1sp
            ctrlsp.SensorArc2 = sa2sp
            SetupWSCtrl(ctrlsp, WSCtrlSetup.TempDifference, 1, 1)


            ' Day types are indexed from 1. Every controller created above gets every day type,
            ' and ccw and ctrlsp are always among them.
            For i As Integer = 1 To .GetEnergyCentre().GetCalendar().GetDayTypeCount()
                Dim dt As TPD.PlantDayType = .GetEnergyCentre().GetCalendar().GetDayType(i)
                If c1 IsNot Nothing Then
                    c1.AddDayType(dt)
                End If
                If ccw IsNot Nothing Then
                    ccw.AddDayType(dt)
                End If
                If cshw IsNot Nothing Then
                    cshw.AddDayType(dt)
                End If
                If ctrlsp IsNot Nothing Then
                    ctrlsp.AddDayType(dt)
                End If
                If cg IsNot Nothing Then
                    cg.AddDayType(dt)
                End If
                If sc IsNot Nothing Then
                    sc.AddDayType(dt)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' grps must contain DHWGroup, or the dictionary lookup throws. Each component is cloned with
    ''' dc as its parent, so the clones replace those the constructor made.
    ''' </summary>
    Public Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim dc As New dcircBoiler2TankSHW(pl)
        dc.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring
        dc.Name = Name
        dc.DHWGroup = grps(DHWGroup)
        dc.Boiler = Boiler.Clone(dc, srcs, Nothing)
        dc.BoilerPump = BoilerPump.Clone(dc, srcs, Nothing)
        dc.BoilerTank = BoilerTank.Clone(dc, srcs, Nothing)
        dc.shwTank = shwTank.Clone(dc, srcs, Nothing)
        dc.GroupPump = GroupPump.Clone(dc, srcs, Nothing)

        dc.SHWCircuit = SHWCircuit.Clone(dc, srcs, renews, grps)

        dc.SecondaryCirculationTimerSwitch = SecondaryCirculationTimerSwitch
        dc.BRUKLGroupPumpPeakPower = BRUKLGroupPumpPeakPower
        ' Runs after the components are replaced, so the list holds the clones rather than the
        ' constructor's defaults.
        dc.InitComponents()

        ' Needs dc.DHWGroup, which is set above. Setting the length recomputes the cloned pressure
        ' drops and pump peaks from the formula in CircuitLength.
        dc.CircuitLength = CircuitLength
        ' The clone gets a fresh regulations object that carries over only the DHW type.
        Dim os As BRUKL_DHWCirc = DHWGroup.RegsObject
        Dim ns As New BRUKL_DHWCirc
        ns.DHWType = New BRUKLDHWType(os.DHWType.Type)
        dc.DHWGroup.RegsObject = ns

        ' Repoints the cloned port at the cloned SHW tank instead of the tank the constructor
        ' created.
        dc.SHWCircuit.Port.Parent = dc.shwTank

        Return dc
    End Function

    ''' <summary>
    ''' Reads plant room 1 and binds each component whose GUID matches. The checks are independent,
    ''' so a GUID matching several components binds all of them.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ObjectModel.Collection(Of ResultContainer)
        Dim pl As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        For i As Integer = 1 To pl.GetComponentCount
            Dim tpdc As TPD.PlantComponent = pl.GetComponent(i)
            Dim guid As String = GetComponentGUID(tpdc)
            If guid = Boiler.GUID Then
                Boiler.TPDObject = tpdc
            End If
            If guid = BoilerPump.GUID Then
                BoilerPump.TPDObject = tpdc
            End If
            If guid = BoilerTank.GUID Then
                BoilerTank.TPDObject = tpdc
            End If
            If guid = shwTank.GUID Then
                shwTank.TPDObject = tpdc
            End If
            If guid = GroupPump.GUID Then
                GroupPump.TPDObject = tpdc
            End If
            If guid = DHWGroup.GUID Then
                DHWGroup.TPDObject = tpdc
            End If
            If guid = SHWCircuit.Pump.GUID Then
                SHWCircuit.Pump.TPDObject = tpdc
            End If
        Next
        Dim rc As New ObjectModel.Collection(Of ResultContainer)
        Dim bcr As ObjectModel.Collection(Of ResultContainer) = Boiler.GetResults()
        Dim dr As ObjectModel.Collection(Of ResultContainer) = Boiler.GetDemand()

        ' Boiler results are re-labelled as DHW consumption and keep their object, fuel source and
        ' values.
        For Each rcontainer As ResultContainer In bcr
            Dim na As New ResultContainer(rcontainer.Obj, ResultCategoryType.BoilerDHWConsumption, rcontainer.FuelSource, rcontainer.Values)
            rc.Add(na)
        Next


        Dim tfcons As Double = 0.0R
        Dim hash As New Dictionary(Of compBoilerProfile, Double)
        ' Sums the annual demand per boiler profile. A profile appearing twice makes Add throw.
        For Each rcontainer As ResultContainer In dr
            tfcons += rcontainer.GetAnnualValue
            hash.Add(rcontainer.Obj, rcontainer.GetAnnualValue)
        Next

        ' Rebuilds the custom profiles with each one's share of total demand as a percentage.
        ' Demands of 30 and 70 give capacities of 30 and 70; a total of zero gives 0 for every
        ' profile. A profile with no demand entry makes the lookup throw.
        Boiler.CustomBoilerProfiles.Clear()
        For Each cp As compBoilerProfile In Boiler.BoilerProfiles
            Dim p As Double = 0.0R
            If tfcons <> 0.0R Then
                p = hash(cp) / tfcons * 100.0R
            End If
            Dim newprofile As compBoilerProfile = cp.Copy
            newprofile.Capacity = p
            Boiler.CustomBoilerProfiles.Add(newprofile)
        Next

        rc.Add(BoilerPump.GetResults())
        rc.Add(GroupPump.GetResults())
        rc.Add(DHWGroup.GetResults())
        rc.Add(SHWCircuit.Pump.GetResults)
        Return rc
    End Function

    Public Overrides ReadOnly Property Size As System.Drawing.Point
        Get
            ' 9 by 10 units of 50, giving 450 by 500.
            Return New Point(50 * 9, 50 * 10)
        End Get
    End Property

    ''' <summary>
    ''' The same calls read or write, depending on node.Type, so the element names and their order
    ''' must stay fixed.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compBoiler)("Boiler", Boiler, Me)
        node.Serialise(Of compPump)("BoilerPump", BoilerPump, Me)
        node.Serialise(Of compTank)("BoilerTank", BoilerTank, Me)
        node.Serialise(Of compTank)("SHWTank", shwTank, Me)

        node.Serialise(Of shwcircPort)("shwCirc", SHWCircuit, Me)

        ' After loading, a group's back-reference is restored to this circuit.
        If node.Type = XmlWrapper.WRType.Read AndAlso DHWGroup IsNot Nothing Then
            DHWGroup.Circuit = Me
        End If
    End Sub

    ''' <summary>
    ''' Only the top circuit applies values; a child hands the store to its parent and stops. Each
    ''' section runs only when its flag is set, and the SHW section also needs a panel.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
        'Pass the values up the chain
        If Parent IsNot Nothing Then
            Parent.ApplyPropertyTransferStorePlant(ptsp)
            Exit Sub
        End If

        Try


            If ptsp.DHWGroupSet Then
                DHWGroup.DistributionEfficiency = ptsp.DHWGroupDistributionEfficiency
                DHWGroup.DistributionHeatLoss = ptsp.DHWGroupDistributionLoss
                DHWGroup.UseDistributionHeatLossProfile = ptsp.DHWGroupUseDistributionHeatLossProfile
            End If

            If ptsp.BoilerSet Then
                Boiler.ControlStrategy = ptsp.BoilerControlStrategy
                Boiler.NewDistrictHeating = ptsp.BoilerNewDistrictHeating
                Boiler.SetBoilerProfiles(ptsp.BoilerProfiles.profiles)
                Boiler.SetCustomBoilerProfiles(ptsp.BoilerCustomProfiles.profiles)
                Boiler.SupplyTempReset = ptsp.BoilerSupplyTempReset
            End If

            If ptsp.SHWSet AndAlso SHWCircuit IsNot Nothing AndAlso SHWCircuit.SHWPanel IsNot Nothing Then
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
                BoilerTank.HeatLossForInsulationSizing = ptsp.TankDesignHeatLoss
                BoilerTank.InsulationSizeType = ptsp.TankHeatLossMethod
                BoilerTank.Height = ptsp.TankHeight
                BoilerTank.InsulationConductivity = ptsp.TankInsulationConductivity
                BoilerTank.InsulationThickness = ptsp.TankInsulationThickness
                BoilerTank.Volume = ptsp.TankVolume
            End If

            If ptsp.SecondarySet Then
                Me.BRUKLGroupPumpPeakPower = ptsp.SecondaryPumpPower
                Me.SecondaryCirculationTimerSwitch = ptsp.SecondaryTimerSwitch
            End If

        Catch ex As Exception
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStorePlant(ptsp)
        End Try
    End Sub

    ''' <summary>
    ''' Every section is marked as set. If the group, the SHW port or its panel is Nothing, the read
    ''' throws and the base implementation's store is returned instead.
    ''' </summary>
    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        'Pass the Request up the chain
        If Parent IsNot Nothing Then
            Return Parent.CreatePropertyTransferStorePlant()
        End If

        Try
            Dim ptsp As New PropertyTransferStorePlant With
                {
                    .DHWGroupSet = True,
                    .DHWGroupUseDistributionHeatLossProfile = DHWGroup.UseDistributionHeatLossProfile,
                    .DHWGroupDistributionLoss = DHWGroup.DistributionHeatLoss,
                    .DHWGroupDistributionEfficiency = DHWGroup.DistributionEfficiency,
                    .BoilerSet = True,
                    .BoilerControlStrategy = Boiler.ControlStrategy,
                    .BoilerNewDistrictHeating = Boiler.NewDistrictHeating,
                    .BoilerProfiles = New compBoiler.BoilerProfilesObject(Boiler.Profiles)
                    }
            ' The custom profiles reuse the project taken from the standard profiles object built
            ' just above.
            ptsp.BoilerCustomProfiles = New compBoiler.BoilerProfilesObject(ptsp.BoilerProfiles.Project, Boiler.CustomBoilerProfiles)
            ptsp.BoilerSupplyTempReset = Boiler.SupplyTempReset

            'get the partials
            ptsp.SHWSet = True
            ptsp.SHWCapacity = SHWCircuit.SHWPanel.Capacity
            ptsp.SHWDesignFlowRatePerM2 = SHWCircuit.SHWPanel.DesignFlowRatePerM2
            ptsp.SHWDesignPressureDrop = SHWCircuit.SHWPanel.DesignPressureDrop
            ptsp.SHWFirstOrder = SHWCircuit.SHWPanel.AlphaOne
            ptsp.SHWInclination = SHWCircuit.SHWPanel.Inclination
            ptsp.SHWMaxEfficiency = SHWCircuit.SHWPanel.MaximumEfficiency
            ptsp.SHWMultiplicity = SHWCircuit.SHWPanel.Multiplicity
            ptsp.SHWOrientation = SHWCircuit.SHWPanel.Orientation
            ptsp.SHWPanelCalcType = CInt(SHWCircuit.SHWPanel.PanelCalcType)
            ptsp.SHWSecondOrder = SHWCircuit.SHWPanel.AlphaTwo
            ptsp.SHWSolarReflectance = SHWCircuit.SHWPanel.SolarReflectance
            ptsp.SHWSurfaceArea = SHWCircuit.SHWPanel.SurfaceArea

            ptsp.TankSet = True
            ptsp.TankDesignHeatLoss = BoilerTank.HeatLossForInsulationSizing
            ptsp.TankHeatLossMethod = CInt(BoilerTank.InsulationSizeType)
            ptsp.TankHeight = BoilerTank.Height
            ptsp.TankInsulationConductivity = BoilerTank.InsulationConductivity
            ptsp.TankInsulationThickness = BoilerTank.InsulationThickness
            ptsp.TankVolume = BoilerTank.Volume
            ptsp.SecondarySet = True
            ptsp.SecondaryPumpPower = Me.BRUKLGroupPumpPeakPower
            ptsp.SecondaryTimerSwitch = Me.SecondaryCirculationTimerSwitch

            Return ptsp
        Catch ex As Exception
            DBGMSG("Something went wrong")
            Return MyBase.CreatePropertyTransferStorePlant
        End Try
    End Function
End Class
