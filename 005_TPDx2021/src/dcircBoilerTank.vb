Imports System.ComponentModel
Imports System.Collections.ObjectModel

''' <summary>
''' The boiler and boiler pump heat the tank on a primary loop, and the tank feeds the DHW group
''' through the group pump. All components carry group type 4, and the UK branch of Export uses
''' different pipework and controls.
''' </summary>
Public Class dcircBoilerTank
    Inherits BaseSecondaryCirculationCircuit

#Region "Properties"

#Region "Components"

    Private _Boiler As compBoiler

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Boiler")>
    Public Property Boiler() As compBoiler
        Get
            Return Me._Boiler
        End Get
        Set(ByVal value As compBoiler)
            Me._Boiler = value
        End Set
    End Property

    Private _BoilerPump As compPump

    <OurCategory("LBL_Components"), OurDisplayName("LBL_BoilerPump")>
    Public Property BoilerPump() As compPump
        Get
            Return Me._BoilerPump
        End Get
        Set(ByVal value As compPump)
            Me._BoilerPump = value
        End Set
    End Property

    Private _Tank As compTank

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Tank")>
    Public Property Tank() As compTank
        Get
            Return Me._Tank
        End Get
        Set(ByVal value As compTank)
            Me._Tank = value
        End Set
    End Property

#End Region

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Initialises the circuit and populates a new instance of a <see cref="dcircBoilerTank">Boiler Tank Circuit</see>.
    ''' </summary>
    ''' <param name="pl"> The plant room to which the circuit belongs </param>
    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)

        'First create the new circuit
        Me.Boiler = New TPDx2021.compBoiler(Me)
        Me.BoilerPump = New TPDx2021.compPump(Me)
        Me.Tank = New TPDx2021.compTank(Me)

        ' Init must run after the components exist, because it sets their defaults and
        ' GroupPump's.
        Call Init()
    End Sub

    ''' <summary>
    ''' Initialises the circuit and populates a new instance of a <see cref="dcircBoilerTank">Boiler Tank Circuit</see>.
    ''' </summary>
    ''' <param name="pl"> The plant room to which the circuit belongs </param>
    ''' <param name="dhwgrp"> The DHW group to add to the circuit </param>
    Public Sub New(ByVal pl As Plantroom, ByVal dhwgrp As DHWGroup)
        MyBase.New(pl, dhwgrp)

        'First create the new circuit
        Me.Boiler = New TPDx2021.compBoiler(Me)
        Me.BoilerPump = New TPDx2021.compPump(Me)
        Me.Tank = New TPDx2021.compTank(Me)

        Call Init()
    End Sub

    Private Sub Init()

        'First name the circuit
        If tpdxMisc.LCUKBR() Then
            Name = tpdxGlobals.RM.GetString("LBL_NewHWSCircuit")
        Else
            Name = tpdxGlobals.RM.GetString("LBL_NewDHWCircuit")
        End If

        'Initialise the components grouptypes as primary circuit types by default
        'Any defaults lost added back in after 
        'New circuit
        Boiler.GroupType = 0 'Primary
        BoilerPump.GroupType = 0 'Primary
        Tank.GroupType = 0 'Primary
        GroupPump.GroupType = 0 'Primary

        'New, give Boiler some defaults
        'Same as compBoiler
        Boiler.DesignDeltaT = 11
        Boiler.MinTemp = 60
        Boiler.Setpoint = 71
        ' Each component was first set to 0, so += GroupType.DHW leaves it at 4, the same value GroupTypes
        ' returns.
        Boiler.GroupType += GroupType.DHW

        'New, add tank defaults
        '0100, Secondary, less confusing
        BoilerPump.GroupType += GroupType.DHW
        Tank.GroupType += GroupType.DHW
        GroupPump.GroupType += GroupType.DHW

        'Initialise the circuit components
        Call InitComponents()
    End Sub

    ''' <summary>
    ''' Clearing first lets this be called again, as Clone does, without duplicating entries. It
    ''' also restores the group's link back to this circuit.
    ''' </summary>
    Public Overrides Sub InitComponents()
        'Initialise the circuit components

        'Clear the list of components
        Me.Components.Clear()

        'Add the generic circuit components
        'Add the specific circuit components
        With Me
            .Components.Add(Me.Boiler)
            .Components.Add(Me.BoilerPump)
            .Components.Add(Me.Tank)
            .Components.Add(Me.GroupPump)

            'Sets the circuit in the group
            If Not Me.DHWGroup Is Nothing Then Me.DHWGroup.Circuit = Me
        End With
    End Sub

#End Region

#Region "System Agnostic"

    ''' <summary>
    ''' Returns the circuit type.
    ''' </summary>
    ''' <value>
    ''' <see cref="CircuitType">CircuitType</see>.D_BoilerTank
    ''' </value>
    ''' <remarks>
    ''' </remarks>
    Public Overrides ReadOnly Property Type() As TPDx2021.tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.D_BoilerTank
        End Get
    End Property

    ''' <summary>
    ''' Clears all defaults
    ''' </summary>
    Public Overrides Sub Clear()
        ' After this DHWGroup is Nothing, while the CircuitLength setter, Export, RetrieveResults
        ' and Clone all dereference it.
        If DHWGroup IsNot Nothing Then
            'Removes the circuit
            DHWGroup.Circuit = Nothing

            'Removes the group from the list of DLGs
            If PlantRoom.DHWGroups.Contains(DHWGroup) Then
                PlantRoom.DHWGroups.Remove(DHWGroup)
            End If
        End If

        'Make group nothing
        DHWGroup = Nothing


    End Sub

    ''' <summary>
    ''' Get the grouptype for new components added to this circuit
    ''' </summary>
    ''' <value>
    ''' Secondary
    ''' </value>
    ''' <remarks>
    ''' </remarks>
    <Browsable(False)> Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            ' Matches the 4 given to each component in Init, so components added later share their
            ' group type.
            Return 0 + 4
        End Get
    End Property

    ''' <summary>
    ''' Distributes the circuit length
    ''' </summary>
    <Browsable(False)> Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal Value As Double)
            MyBase.CircuitLength = Value
            ' Only the group drop depends on length. A length of 40 gives 17 + 40 / 4 = 27, so the
            ' group pump below gets (25 + 27) / 0.712 ≈ 73.0. DHWGroup must already be set when
            ' this setter runs, and every call resets the boiler and tank drops to 25.
            DHWGroup.DesignPressureDrop = 17 + CircuitLength / 4
            Boiler.DesignPressureDrop = 25
            ' With the fixed boiler drop of 25 this gives (25 + 25) / 0.712 ≈ 70.2 for the boiler
            ' pump, whatever the circuit length.
            BoilerPump.PeakPressure = (Boiler.DesignPressureDrop + 25) / 0.712
            Tank.DesignPressureDropTank = 25
            GroupPump.PeakPressure = (Tank.DesignPressureDropTank + DHWGroup.DesignPressureDrop) / 0.712
        End Set
    End Property

    ''' <summary>
    ''' Gets / sets the circuit length as a string with units
    ''' </summary>
    ''' <remarks>Long is a length so use short</remarks>
    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(Me.CircuitLength, 12, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim newCircuitLength As Double = tpdxGlobals.Converter.GetValueByString(Value, 12, -1, 0)
            ' Goes through CircuitLength so that the pressure drops are recalculated.
            Me.CircuitLength = newCircuitLength
        End Set
    End Property

    ''' <summary>
    ''' Exports the circuit to TPDx.
    ''' </summary>
    ''' <param name="plnt">The plant room to which the circuit will be exported</param>
    ''' <param name="offset">A TPD_Point representing the upper left corner of the circuit</param>
    ''' <remarks>
    ''' Converting from units specified in units choice dialog to TPD.<BR></BR>
    ''' </remarks>
    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As System.Drawing.Point)

        ' The group is not exported here. Its TPDObject must already hold a TPD.DHWGroup or the
        ' cast fails.
        Dim tpdDHWGroup As TPD.DHWGroup = CType(DHWGroup.TPDObject, TPD.DHWGroup)


        ' Components are exported before any pipe or controller is added, because both refer to
        ' the exported objects.
        Dim pump As TPD.Pump = CType(BoilerPump.Export(plnt, True), TPD.Pump)
        Dim grpPump As TPD.Pump = CType(GroupPump.Export(plnt, True), TPD.Pump)
        Dim tpdTank As TPD.Tank = CType(Tank.Export(plnt, True), TPD.Tank)
        Dim tpdBoiler As TPD.MultiBoiler = CType(Boiler.Export(plnt, True), TPD.MultiBoiler)

        'Define the pipe
        Dim pljuncpipe As TPD.Pipe = Nothing

        '' The design condition
        If tpdxMisc.LCUKBR() Then
            tpdBoiler.Duty.AddDesignCondition(tpdxMisc.GetUKBRDHWDesignCondition(plnt.GetEnergyCentre))
        Else
            ' Or keeps the existing flags and adds the no-autosize flag.
            tpdBoiler.Flags = tpdBoiler.Flags Or TPD.tpdMultiBoilerFlags.tpdMultiBoilerFlagNoAutosize
        End If

        tpdDHWGroup.Name = tpdxMisc.FmtStr("FMT_NameDHWCollection", Name)

        'Then add the components
        'Add the components
        'Add with calculated positions
        tpdBoiler.SetPosition(offset.X, offset.Y + 10)
        pump.SetPosition(offset.X + 100, offset.Y + 10)
        tpdTank.setposition(offset.X + 200, offset.Y)
        grpPump.setposition(offset.X + 300, offset.Y - 30)
        tpdDHWGroup.SetPosition(offset.X + 400, offset.Y)

        'Add the pipes here
        plnt.AddPipe(tpdBoiler, 1, pump, 1)                  'boiler - pump
        plnt.AddPipe(pump, 1, tpdTank, 2)                    'pump - tank
        ' Closes the primary loop through tank port 2; tank port 1 is left for the secondary side.
        plnt.AddPipe(tpdTank, 2, tpdBoiler, 1)               'tank - boiler

        ' Kept so that the UK-branch boiler sensor controller can sense the tank flow out.
        Dim pFlowOut As TPD.Pipe = plnt.AddPipe(tpdTank, 1, grpPump, 1)  'tank - grp pump
        plnt.AddPipe(grpPump, 1, tpdDHWGroup, 1)          'grp pump - group

        If tpdxMisc.LCUKBR() Then
            pljuncpipe = plnt.AddPipe(tpdDHWGroup, 1, tpdTank, 1)          'grp - tank
            pljuncpipe.AddNode(offset.X + 370, offset.Y + 120)
            pljuncpipe.AddNode(offset.X + 230, offset.Y + 120)
        Else
            Dim pljunc1 As TPD.PlantJunction = plnt.AddJunction
            Dim pljunc2 As TPD.PlantJunction = plnt.AddJunction
            pljunc1.SetPosition(offset.X + 220, offset.Y + 120)
            pljunc2.SetPosition(offset.X + 360, offset.Y + 70)
            pljunc1.SetDirection(TPD.tpdDirection.tpdNorth)
            pljunc2.SetDirection(TPD.tpdDirection.tpdWest)
            plnt.AddPipe(pljunc1, 1, tpdTank, 1)           'jun1 - tank
            ' In this branch pljuncpipe is the group-to-junction pipe, and the temperature
            ' controller below senses it.
            pljuncpipe = plnt.AddPipe(tpdDHWGroup, 1, pljunc2, 1)       'grp - jun2
        End If

        'Define controllers, need temperature sensors on plant components and schedules.

        'Define the controllers
        'Initialised to nothing
        Dim boilertstatctrl As TPD.PlantController = Nothing
        Dim boilertsensorctrl As TPD.PlantController = Nothing
        Dim primarypumpstatctrl As TPD.PlantController = Nothing
        Dim primarypumpsensorctrl As TPD.PlantController = Nothing      'Can be called the secondaryandtertiarylubumpcontroller
        Dim junct2Tempctrl As TPD.PlantController = Nothing

        ' boilertsensorctrl is only created in this branch and junct2Tempctrl only in the other.
        ' Later code therefore checks the branch or tests for Nothing before using either.
        If tpdxMisc.LCUKBR() Then 'new ctrl logic only
            boilertsensorctrl = plnt.AddController()
            Dim arc As TPD.PlantSensorArc = boilertsensorctrl.AddSensorArc(pFlowOut)
            boilertsensorctrl.SetPosition(offset.X + 400, offset.Y + 230)
            boilertsensorctrl.SensorArc1 = arc
            'Also rather than temp high with 0 deadband use heating load logic. This requires schedules however
            Dim Calendar = tpdDHWGroup.GenerateScheduleOccupancy(-1)
            boilertsensorctrl.SetSchedule(Calendar)
            'Add ctrl lgic
            tpdxMisc.SetupWSCtrl(boilertsensorctrl, tpdxEnums.WSCtrlSetup.TempHighZero, 57, 2)
            ' These are assigned after SetupWSCtrl, so they take precedence over anything it sets
            ' for the setback.
            boilertsensorctrl.SetbackBand = 1
            boilertsensorctrl.SetbackGradient = 1
            boilertsensorctrl.SetbackMax = 1
            boilertsensorctrl.SetbackMin = 0
            boilertsensorctrl.SetbackSetpoint = 150

            'Add calendar to the group pump if set to load days only.
            If tpdxGlobals.GLOBAL_UKBR_DHW_PUMPS_LOAD_DAYS_ONLY Then
                grpPump.SetSchedule(Calendar)
            End If

        Else
            '%%% OLD %%%
            'Need to define a controller to determine the oversupply temp of the outgoing water into tank for newPHWDischargeTemp definition.
            junct2Tempctrl = plnt.AddController
            Dim junct2Arc As TPD.PlantSensorArc = junct2Tempctrl.AddSensorArc(pljuncpipe)
            junct2Tempctrl.SetPosition(offset.X + 370, offset.Y + 140)
            junct2Tempctrl.SensorArc1 = junct2Arc
            tpdxMisc.SetupWSCtrl(junct2Tempctrl, tpdxEnums.WSCtrlSetup.TempLowZero, 10, 0)
            '%%% OLD %%%
        End If

        'Demand always on
        primarypumpstatctrl = plnt.AddController()

        ' This controller is created in every branch, and both pump controllers chain to it.
        Dim groupArc As TPD.PlantSensorArc = primarypumpstatctrl.AddSensorArcToComponent(tpdDHWGroup, 1)
        primarypumpstatctrl.SetPosition(offset.X + 380, offset.Y + 110)
        primarypumpstatctrl.SensorArc1 = groupArc
        tpdxMisc.SetupWSCtrl(primarypumpstatctrl, tpdxEnums.WSCtrlSetup.Load, 0.1, 0.1)

        'Controller to turn on the boiler pump.
        'Demand control
        boilertstatctrl = plnt.AddController 'indexed variable: boilertstatctrl
        boilertstatctrl.AddControlArc(pump)
        boilertstatctrl.AddChainArc(primarypumpstatctrl) 'requires demand 
        If tpdxMisc.LCUKBR() Then
            boilertstatctrl.AddChainArc(boilertsensorctrl) 'Need to wait until load is less than 0
        End If
        boilertstatctrl.SetPosition(offset.X + 120, offset.Y + 60)
        boilertstatctrl.ControlType = TPD.tpdControlType.tpdControlArcBoiler

        'Controller to turn on secondary pump. If timer and temp controlled
        If SecondaryCirculationTimerSwitch Then
            primarypumpsensorctrl = plnt.AddController 'indexed variable: primarypumpsensorctrl
            primarypumpsensorctrl.AddControlArc(grpPump)  'can be primary or secondary depending on type.
            primarypumpsensorctrl.AddChainArc(primarypumpstatctrl)  'requires demand

            If Not tpdxMisc.LCUKBR() Then
                primarypumpsensorctrl.AddChainArc(junct2Tempctrl)   'Which will always be 0.
            End If

            primarypumpsensorctrl.SetPosition(offset.X + 320, offset.Y + 50)
            primarypumpsensorctrl.ControlType = TPD.tpdControlType.tpdControlArcPump
        Else 'Otherwise connect it just to the jucnt2ctrl, this also defines it as a tempctrl for the control of the HWSctrl it is on to it as an off control (by 0)
            ' When the switch is off in the UK branch, no controller is attached to the group pump
            ' here; only the optional calendar applies.
            If Not tpdxMisc.LCUKBR() Then
                junct2Tempctrl.AddControlArc(grpPump)
            End If
        End If
        'Add the day types to the control arcs
        For d = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount
            ' Day types are 1-based. Every controller created above gets every day type, with
            ' Nothing checks for those created in only one branch.
            Dim DayType As TPD.PlantDayType = plnt.GetEnergyCentre.GetCalendar.GetDayType(d)

            With DayType
                If primarypumpsensorctrl IsNot Nothing Then primarypumpsensorctrl.AddDayType(DayType)
                If primarypumpstatctrl IsNot Nothing Then primarypumpstatctrl.AddDayType(DayType)
                If junct2Tempctrl IsNot Nothing Then junct2Tempctrl.AddDayType(DayType)
                If boilertstatctrl IsNot Nothing Then boilertstatctrl.AddDayType(DayType)
                If boilertsensorctrl IsNot Nothing Then boilertsensorctrl.AddDayType(DayType)
            End With
        Next d
    End Sub

    ''' <summary>
    ''' Clones the circuit.
    ''' </summary>
    ''' <param name="pl">The plant room to add the cloned group.</param>
    ''' <returns>
    '''Clone of the circuit (<see cref="dcircBoilerTank">Boiler Tank Circuit</see>).
    ''' </returns>
    Public Overrides Function Clone(ByVal pl As Plantroom, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource),
                                    ByVal renews As Dictionary(Of Renewable, Renewable),
                                    ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit

        ' The constructor builds default components, which are replaced below. InitComponents is
        ' then called again so Components holds the clones rather than the defaults.
        Dim nc As New dcircBoilerTank(pl) 'Pass necessary parameters to the constructor

        'Set the properties of the new circuit to the properties of the original circuit
        nc.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring
        nc.Name = Me.Name
        ' Throws if grps has no entry for the original group. This must stay before CircuitLength
        ' is copied further down, because that setter writes to DHWGroup.
        nc.DHWGroup = grps(Me.DHWGroup)
        nc.Boiler = Me.Boiler.Clone(nc, srcs, Nothing)
        nc.BoilerPump = Me.BoilerPump.Clone(nc, srcs, Nothing)
        nc.Tank = Me.Tank.Clone(nc, srcs, Nothing)
        nc.GroupPump = Me.GroupPump.Clone(nc, srcs, Nothing)

        nc.SecondaryCirculationTimerSwitch = SecondaryCirculationTimerSwitch
        nc.BRUKLGroupPumpPeakPower = Me.BRUKLGroupPumpPeakPower

        'Initialise components
        nc.InitComponents()


        'Set certain properties manually. For example properties representing a value from a collection.
        'Should use methods in the classes to select the appropriate values.
        'Tell circuit, plant boiler etc and DHWgroup that they have been cloned.
        nc.CircuitLength = Me.CircuitLength
        ' The original group's RegsObject must be a BRUKL_DHWCirc or the cast fails. The clone's
        ' group gets a new object that carries only the DHW type.
        Dim brCDHWc = CType(DHWGroup.RegsObject, BRUKL_DHWCirc)  'Me.DLGroup.regsobject IS A brcilcDHW type.
        Dim bdc = New BRUKL_DHWCirc()
        bdc.DHWType = New BRUKLDHWType(brCDHWc.DHWType.Type)
        nc.DHWGroup.RegsObject = bdc

        'Return the new circuit
        Return nc
    End Function

    Public Overrides Function RetrieveResults(ByVal doc As TPD.TPDDoc) As System.Collections.ObjectModel.Collection(Of ResultContainer)

        'Needs some explanation
        'This circuit is user defined, and can be safely assumed to have TPDComponents created for it
        'We then need to redistribute these components to the TPDObject property
        'This is achieved by using the GUID stored in the component, matching it to the stored GUID and redefining the link.
        Dim rmDoc As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        ' Only the first plant room is scanned, using 1-based indexes. Components whose GUID
        ' matches nothing are ignored, and circuit parts with no match keep their previous
        ' TPDObject.
        For i As Integer = 1 To rmDoc.GetComponentCount()
            Dim comp As TPD.PlantComponent = rmDoc.GetComponent(i)
            Dim strGUID As String = GetComponentGUID(comp)

            'This circuit type has distinct components. We can distribute them here
            If strGUID = Me.Boiler.GUID Then Me.Boiler.TPDObject = comp
            If strGUID = Me.BoilerPump.GUID Then Me.BoilerPump.TPDObject = comp
            If strGUID = Me.Tank.GUID Then Me.Tank.TPDObject = comp
            If strGUID = Me.GroupPump.GUID Then Me.GroupPump.TPDObject = comp
            If strGUID = Me.DHWGroup.GUID Then Me.DHWGroup.TPDObject = comp
        Next

        Dim cc As New Collection(Of ResultContainer)
        Dim collBoilerCon As Collection(Of ResultContainer) = Me.Boiler.GetResults
        Dim collBoilerDem As Collection(Of ResultContainer) = Me.Boiler.GetDemand

        'Get the results and demands, and add them up into the category
        'Return results for outputs
        For Each vvv As ResultContainer In collBoilerCon
            ' Boiler consumption is relabelled as DHW consumption; the object, fuel source and
            ' values are kept.
            Dim vvvNew As New ResultContainer(vvv.Obj, ResultCategoryType.BoilerDHWConsumption, vvv.FuelSource, vvv.Values)
            cc.Add(vvvNew)
        Next

        Dim tot As Double = 0
        Dim distributionprofiles As New Dictionary(Of compBoilerProfile, Double)

        'BOILER PROFILES
        For Each vvv As ResultContainer In collBoilerDem
            tot += vvv.GetAnnualValue
            ' Add throws if two demand results refer to the same profile.
            distributionprofiles.Add(vvv.Obj, vvv.GetAnnualValue)
        Next

        'The restore profiles
        Me.Boiler.CustomBoilerProfiles.Clear()
        ' Custom profiles are rebuilt on every retrieval from copies of BoilerProfiles, replacing
        ' any earlier custom values.
        For Each profile As compBoilerProfile In Me.Boiler.BoilerProfiles
            Dim pct As Double = 0
            ' Each custom profile's capacity becomes its percentage of total boiler demand, e.g.
            ' demands of 300 and 100 give 75 and 25. With a zero total every capacity is 0. Every
            ' profile in BoilerProfiles needs a demand entry, or the lookup throws.
            If tot <> 0 Then pct = (distributionprofiles(profile) / tot) * 100
            Dim profileNew = profile.Copy
            profileNew.Capacity = pct
            Me.Boiler.CustomBoilerProfiles.Add(profileNew)
        Next

        cc.Add(Me.BoilerPump.GetResults)
        cc.Add(Me.GroupPump.GetResults)

        'Return some results
        cc.Add(Me.DHWGroup.GetResults)
        Return cc
    End Function

    <System.ComponentModel.Browsable(False)> Public Overrides ReadOnly Property Size() As Drawing.Point
        Get
            Return New Drawing.Point(600, 170)
        End Get
    End Property

#End Region

#Region "TPDx Specific"

    ''' <summary>
    ''' Serialises and de-serialises the circuit.
    ''' </summary>
    ''' <param name="node">Instance of an <see cref="XmlWrapper">XmlWrapper</see> Class. Controls whether the circuit is serialised or de-serialised.</param>
    ''' <remarks>Distinguishes serialisation from de-serialisation using <see cref="XmlWrapper.Serialising">XmlWrapper.Serialising</see>.</remarks>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        'Serialise common group
        MyBase.Serialise(node)
        'Serialise self
        node.Serialise("Boiler", Boiler, Me)
        ' These keys must match those in saved files for loading to find the components.
        node.Serialise("BoilerPump", BoilerPump, Me)
        node.Serialise("Tank", Tank, Me)
    End Sub

#End Region

#Region "BRUKL Property Transfer"

    ''' <summary>
    ''' Applies the property transfer options stored in parameter <paramref name="ptsp"/> to the circuit (mainly interested in tank/pipework sizing/insulation,
    ''' distribution options etc)
    ''' </summary>
    ''' <param name="ptsp">The property transfer object to apply</param>
    Public Overrides Sub ApplyPropertyTransferStorePlant(ByVal ptsp As PropertyTransferStorePlant)
        ' With a parent, the whole transfer goes to the parent and nothing is applied here.
        If Parent IsNot Nothing Then
            Parent.ApplyPropertyTransferStorePlant(ptsp)
        Else
            Try
                'The distribution heat gains
                If ptsp.DHWGroupSet Then
                    Me.DHWGroup.DistributionEfficiency = ptsp.DHWGroupDistributionEfficiency
                    Me.DHWGroup.DistributionHeatLoss = ptsp.DHWGroupDistributionLoss
                    Me.DHWGroup.UseDistributionHeatLossProfile = ptsp.DHWGroupUseDistributionHeatLossProfile
                End If

                If ptsp.BoilerSet Then
                    Me.Boiler.ControlStrategy = ptsp.BoilerControlStrategy
                    Me.Boiler.NewDistrictHeating = ptsp.BoilerNewDistrictHeating
                    Me.Boiler.SetBoilerProfiles(ptsp.BoilerProfiles.profiles)
                    Me.Boiler.SetCustomBoilerProfiles(ptsp.BoilerCustomProfiles.profiles)
                    Me.Boiler.SupplyTempReset = ptsp.BoilerSupplyTempReset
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
                ' Assignments made before the exception stay applied, and the base version then
                ' runs on the same store.
                tpdxMisc.DBGMSG("Something went wrong")
                MyBase.ApplyPropertyTransferStorePlant(ptsp)
            End Try
        End If
    End Sub

    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        If Parent IsNot Nothing Then
            Return Parent.CreatePropertyTransferStorePlant
        Else
            Try
                ' Every section flag is set to True, so applying this store later overwrites all
                ' four groups of settings.
                Dim ptsp As New PropertyTransferStorePlant

                'Basically everything to do with this circuit
                ptsp.DHWGroupSet = True

                'The distribution heat gains
                ptsp.DHWGroupUseDistributionHeatLossProfile = Me.DHWGroup.UseDistributionHeatLossProfile
                ptsp.DHWGroupDistributionLoss = Me.DHWGroup.DistributionHeatLoss
                ptsp.DHWGroupDistributionEfficiency = Me.DHWGroup.DistributionEfficiency

                ptsp.BoilerSet = True
                ptsp.BoilerControlStrategy = Me.Boiler.ControlStrategy
                ptsp.BoilerNewDistrictHeating = Me.Boiler.NewDistrictHeating
                ptsp.BoilerProfiles = New compBoiler.BoilerProfilesObject(Me.Boiler.Profiles)
                ' Uses the Project of the object built on the previous line, so it must stay after
                ' that line.
                ptsp.BoilerCustomProfiles = New compBoiler.BoilerProfilesObject(ptsp.BoilerProfiles.Project, Me.Boiler.CustomBoilerProfiles)
                ptsp.BoilerSupplyTempReset = Me.Boiler.SupplyTempReset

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

#End Region
End Class
