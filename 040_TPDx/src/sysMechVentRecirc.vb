Imports System.Collections.ObjectModel
Imports System.ComponentModel

Public Class sysMechVentRecirc : Inherits HVACSystem
    Public Sub New()
        MyBase.New()
        _OurExchanger = New compExchanger
        _OurFreshAirFan = New compFan(Me, False, True, False)
        _OurExtractFan = New compFan(Me, False, True, False)
        _OurOptimiser = New compOptimiser
        _OurHeatingCoil = New compHeatCoil

        'Name our main components
        _OurExchanger.Name = rm.GetString("LBL_Exchanger")
        _OurFreshAirFan.SFP = 1.2
        _OurFreshAirFan.Name = rm.GetString("LBL_FreshAirFan")
        _OurExtractFan.SFP = 0.9
        _OurExtractFan.Name = rm.GetString("LBL_ExtractFan")
        _OurOptimiser.Name = rm.GetString("LBL_MixingBox")
        _OurHeatingCoil.Name = rm.GetString("LBL_HeatingCoil")
        ' New systems start with sized fans, which Export checks before setting sized flow
        ' methods.
        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFan.FanType = tpdxEnums.FanType.Sized

        ' This runs after every component field is set, because InitComponents puts these
        ' instances into Components. The pre-heat coil is created on first access through its
        ' property.
        InitComponents()

    End Sub

    ''' <summary>
    ''' The category of the system type
    ''' </summary>
    <OurCategory("LBL_System"), Browsable(False)>
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysMechVentRecirc
        End Get
    End Property

    ''' <summary>
    ''' A string name for the HVAC system type
    ''' </summary>
    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return rm.GetString("LBL_MechanicalVentilationWithRecirc")
        End Get
    End Property

    ''' <summary>
    ''' Set up our default components
    ''' </summary>
    Public Overrides Sub InitComponents()
        ' Clearing first lets this run repeatedly, after loading, cloning or replacing a
        ' component, without duplicating entries.
        Components.Clear()
        ' Go through the property so a missing pre-heat coil is created rather than added as
        ' Nothing.
        Components.Add(PreHeatCoil)
        Components.Add(_OurExchanger)
        Components.Add(_OurFreshAirFan)
        Components.Add(_OurExtractFan)
        Components.Add(_OurOptimiser)
        Components.Add(_OurHeatingCoil)

        'Force a setpoint for the heating coil in this configuration
        _OurHeatingCoil.HasSetpoint = True

        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' The extract fan component
    ''' </summary>
    Public Property ExtractFan As compFan
        Get
            Return _OurExtractFan
        End Get
        Set(value As compFan)
            _OurExtractFan = value
        End Set
    End Property

    ''' <summary>
    ''' The fresh air supply fan component
    ''' </summary>
    Public Property FreshAirFan As compFan
        Get
            Return _OurFreshAirFan
        End Get
        Set(value As compFan)
            _OurFreshAirFan = value
        End Set
    End Property

    ''' <summary>
    ''' The optional pre-heat coil for frost prevention
    ''' </summary>
    Public Property PreHeatCoil As compPreHeat
        Get
            ' The getter never returns Nothing; assigning Nothing only makes the next read create
            ' a new coil.
            If _OurPreHeatCoil Is Nothing Then
                _OurPreHeatCoil = New compPreHeat
            End If
            Return _OurPreHeatCoil
        End Get
        Set(value As compPreHeat)
            _OurPreHeatCoil = value
        End Set
    End Property

    ''' <summary>
    ''' The heat recovery exchanger component
    ''' </summary>
    Public Property Exchanger As compExchanger
        Get
            Return _OurExchanger
        End Get
        Set(value As compExchanger)
            _OurExchanger = value
        End Set
    End Property

    ''' <summary>
    ''' The optimiser component
    ''' </summary>
    Public Property Optimiser As compOptimiser
        Get
            Return _OurOptimiser
        End Get
        Set(value As compOptimiser)
            _OurOptimiser = value
        End Set
    End Property

    ''' <summary>
    ''' The heating coil component
    ''' </summary>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return _OurHeatingCoil
        End Get
        Set(value As compHeatCoil)
            _OurHeatingCoil = value
        End Set
    End Property

    ''' <summary>
    ''' The list of zones (as a property for overriding)
    ''' </summary>
    <OurCategory("LBL_System"), Browsable(False)>
    Public Overrides Property Zones As Collection(Of Zone)
        Get
            Return MyBase.Zones
        End Get
        Set(value As Collection(Of Zone))
            ' Set the base collection first so that Zones below reads the new zones.
            MyBase.Zones = value

            'Remove any undesired system members
            For n As Integer = Members.Count - 1 To 0 Step -1
                ' Walk backwards so that removing a member does not shift members not yet checked.
                Dim mbr As sysMechVentRecircMember = Members(n)
                If Not Zones.Contains(mbr.Zone) Then
                    'Member not in collection - remove it
                    Members.Remove(mbr)
                End If
            Next

            'Set up for not installing any zone members which already exist
            For n As Integer = Zones.Count - 1 To 0 Step -1
                ' Every zone in the new collection is pointed at this system, including zones that
                ' already have a member.
                Dim z As Zone = Zones(n)
                z.System = Me

                'Create a list of zones already existing.
                Dim blnExisting As Boolean = False
                For m As Integer = 0 To Members.Count - 1
                    If Members(m).Zone Is z Then
                        blnExisting = True
                        Exit For
                    End If
                Next

                ' A zone listed twice gets only one member, because the second pass finds the
                ' member created by the first. Members created here keep their defaults; unlike
                ' AddZone, nothing is copied from the first member.
                If Not blnExisting Then
                    Dim mbr As New sysMechVentRecircMember(Me)
                    mbr.Zone = z
                    Members.Add(mbr)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Add a specific zone
    ''' </summary>
    ''' <param name="_zone"></param>
    Public Overrides Sub AddZone(_zone As Zone)
        'First check we don't already have it
        If Not Zones.Contains(_zone) Then
            ' A zone already in Zones is ignored entirely, so neither its System nor its member is
            ' touched.
            Zones.Add(_zone)
            _zone.System = Me

            'Create a list of zones already existing.
            Dim blnExisting As Boolean = False

            'Set up for not installing any zone members which already exist
            For m As Integer = 0 To Members.Count - 1
                If Members(m).Zone Is _zone Then
                    blnExisting = True
                    Exit For
                End If
            Next

            If Not blnExisting Then
                Dim mbr As New sysMechVentRecircMember(Me)
                mbr.Zone = _zone
                ' Later members take their description, zone heating and damper from the first
                ' member, cloned with this system as owner. The very first member keeps its
                ' defaults, and InitComponents is not called for it here.
                If Members.Count > 0 Then
                    'Set attributes referring to the first member in the collection
                    Dim mbr1 As sysMechVentRecircMember = (Members.First)
                    mbr.Description = mbr1.Description
                    mbr.ZoneHeating = mbr1.ZoneHeating.Clone(Me, Nothing, Nothing, Nothing)
                    mbr.Damper = mbr1.Damper.Clone(Me, Nothing, Nothing, Nothing)
                    mbr.Zone.System = Me
                    ' The heating group is assigned from the first member rather than cloned.
                    If Not mbr1.ZoneHeating.Group Is Nothing Then mbr.ZoneHeating.Group = mbr1.ZoneHeating.Group
                    ' Rebuild the member's components after its heating and damper were replaced.
                    mbr.InitComponents()
                End If
                Members.Add(mbr)
            End If

        End If
    End Sub

    Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        'Force the extract fan to the supply fan size
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        ' The optimiser's fresh-air limit and the extract fan both follow the supply fan, so the
        ' extract fan's own flow rate is overwritten on every export.
        Optimiser.MaxFreshAir = FreshAirFan.FlowRate

        ' Start outside any sensible range so the first zone always tightens both bounds. The
        ' upper bound ends at the smallest UpperLimit and the lower bound at the largest
        ' LowerLimit.
        Dim dblMaxLimit As Double = 150, dblMinLimit As Double = -50
        'Find the most restrictive zone limits
        For Each z As Zone In Zones
            If z.UpperLimit < dblMaxLimit Then dblMaxLimit = z.UpperLimit
            If z.LowerLimit > dblMinLimit Then dblMinLimit = z.LowerLimit
        Next

        'Export the appropriate items, controls etc
        Dim tpdSys As TPD.System = plant.AddSystem()
        ' The system GUID is replaced by the new plant system's GUID on every export.
        GUID = tpdSys.GUID
        Dim tpdController As TPD.Controller = Nothing

        tpdSys.Name = TypeStr & " - " & Name

        'Add the junctions and components
        Dim tpdinJunc As TPD.Junction = tpdSys.AddJunction()
        Dim tpdoutJunc As TPD.Junction = tpdSys.AddJunction()
        Dim tpdExchanger As TPD.Exchanger = Exchanger.Export(tpdSys, True)
        Dim tpdSupplyFan As TPD.Fan = FreshAirFan.Export(tpdSys, True)
        Dim tpdExtractFan As TPD.Fan = ExtractFan.Export(tpdSys, True)
        Dim tpdSupplyDamp As TPD.Damper = tpdSys.AddDamper()
        Dim tpdSystemZone As TPD.SystemZone = tpdSys.AddSystemZone()
        Dim tpdOptimiser As TPD.Optimiser = Optimiser.Export(tpdSys, True)
        Dim tpdMerge As TPD.Junction = tpdSys.AddJunction()
        Dim tpdHeatingCoil As TPD.HeatingCoil = HeatingCoil.Export(tpdSys, True)

        'Ducts
        Dim tpdDuctSupplyDamp As TPD.Duct

        'Now sort out positions
        'First row
        tpdinJunc.SetPosition(100, 110)
        tpdoutJunc.SetPosition(100, 190)
        tpdExchanger.SetPosition(160, 100)
        tpdOptimiser.SetPosition(240, 100)
        tpdHeatingCoil.SetPosition(320, 100)
        tpdSupplyFan.SetPosition(360, 100)
        'Second row
        tpdExtractFan.SetPosition(340, 210)
        'Recirc Row
        tpdSupplyDamp.SetPosition(480, 90)
        tpdSystemZone.SetPosition(540, 80)
        tpdMerge.SetPosition(240, 200)

        'Set up appropriate orientations
        tpdExtractFan.SetDirection(TPD.tpdDirection.tpdDirLeft)
        tpdoutJunc.SetDirection(TPD.tpdDirection.tpdDirLeft)
        tpdMerge.SetDirection(TPD.tpdDirection.tpdDirUp)

        'If we have a pre-heat coil, the inlet duct will go to the pre-heat coil, and we will then add a duct to the exchanger from it
        If PreHeatCoil.Enabled Then
            Dim tpdPreHeat As TPD.HeatingCoil = PreHeatCoil.Export(tpdSys, True)
            'Now sort out positions
            'First row
            tpdPreHeat.SetPosition(130, 100)
            ' With pre-heat enabled, inlet air passes through the coil before the exchanger;
            ' otherwise the inlet duct goes straight to the exchanger. Both paths must end at
            ' exchanger port 1.
            tpdSys.AddDuct(tpdinJunc, 1, tpdPreHeat, 1)
            tpdSys.AddDuct(tpdPreHeat, 1, tpdExchanger, 1)
        Else
            tpdSys.AddDuct(tpdinJunc, 1, tpdExchanger, 1)
        End If

        tpdSys.AddDuct(tpdExchanger, 1, tpdOptimiser, 1)
        tpdSys.AddDuct(tpdOptimiser, 1, tpdHeatingCoil, 1)
        ' This duct is kept because the exchanger controller and the pass-through controller both
        ' sense it.
        Dim tpdDuctHeatSupply As TPD.Duct = tpdSys.AddDuct(tpdHeatingCoil, 1, tpdSupplyFan, 1)
        ' Kept for tpdHeatSupplyCtrl1's sensor arc below.
        tpdDuctSupplyDamp = tpdSys.AddDuct(tpdSupplyFan, 1, tpdSupplyDamp, 1)
        tpdSys.AddDuct(tpdSupplyDamp, 1, tpdSystemZone, 1)
        Dim tpdDuctZonePort2 As TPD.Duct = tpdSys.AddDuct(tpdSystemZone, 1, tpdExtractFan, 1)
        tpdSys.AddDuct(tpdExtractFan, 1, tpdMerge, 1)
        ' Extract air splits at the merge. One branch passes the exchanger's second side to the
        ' outlet, and the other enters the optimiser's second port as recirculated air.
        tpdSys.AddDuct(tpdMerge, 1, tpdExchanger, 2)
        tpdSys.AddDuct(tpdMerge, 1, tpdOptimiser, 2)
        tpdSys.AddDuct(tpdExchanger, 2, tpdoutJunc, 1)

        'Enforce our coordinates on the duct coming from the zone to keep the layout readable
        tpdDuctZonePort2.AddNode(580, 110)
        tpdDuctZonePort2.AddNode(580, 230)

        'Then add the Exchanger Properties
        tpdExchanger.LatentEfficiency.Value = Exchanger.LatentEfficiency
        tpdExchanger.SensibleEfficiency.Value = Exchanger.SensibleEfficiency
        tpdExchanger.Setpoint.Value = Exchanger.Setpoint

        'And the fan properties
        tpdSupplyFan.DesignFlowRate.Value = FreshAirFan.FlowRate
        tpdSupplyFan.HeatGainFactor = FreshAirFan.HeatGainFactor
        tpdSupplyFan.OverallEfficiency.Value = FreshAirFan.Efficiency
        tpdSupplyFan.Pressure = FreshAirFan.Pressure

        ' The exported extract design flow is taken from the supply fan, matching the flow forced
        ' at the top of Export.
        tpdExtractFan.DesignFlowRate.Value = FreshAirFan.FlowRate
        tpdExtractFan.HeatGainFactor = ExtractFan.HeatGainFactor
        tpdExtractFan.OverallEfficiency.Value = ExtractFan.Efficiency
        tpdExtractFan.Pressure = ExtractFan.Pressure


        'Now sort out the controls
        Dim tpdHeatSupplyCtrl0 As TPD.Controller = tpdSys.AddController()
        Dim tpdHeatSupplyCtrl1 As TPD.Controller = tpdSys.AddController()
        Dim tpdHeatSupplyCtrl2 As TPD.Controller = tpdSys.AddController()
        Dim tpdDamperCtrl0 As TPD.Controller = tpdSys.AddController()
        Dim tpdExchangerCtrl As TPD.Controller = tpdSys.AddController()
        'Now sort out their positions and set up the controls
        tpdHeatSupplyCtrl0.SetPosition(360, 150)
        tpdHeatSupplyCtrl1.SetPosition(420, 150)
        tpdHeatSupplyCtrl2.SetPosition(400, 180)
        tpdDamperCtrl0.SetPosition(520, 180)
        tpdExchangerCtrl.SetPosition(300, 40)

        'Now pick up for the appropriate controls
        Dim tpdHeatSupplyCtrl0Arc0 As TPD.ControlArc = tpdHeatSupplyCtrl0.AddControlArc(tpdHeatingCoil)
        Dim tpdHeatSupplyCtrl0Arc1 As TPD.ControlArc = tpdHeatSupplyCtrl0.AddChainArc(tpdHeatSupplyCtrl1)
        Dim tpdHeatSupplyCtrl0Arc2 As TPD.ControlArc = tpdHeatSupplyCtrl0.AddChainArc(tpdHeatSupplyCtrl2)
        Dim tpdHeatSupplyCtrl2Arc1 As TPD.ControlArc = tpdHeatSupplyCtrl2.AddChainArc(tpdDamperCtrl0)
        Dim tpdExchangerCtrlArc0 As TPD.ControlArc = tpdExchangerCtrl.AddControlArc(tpdExchanger)
        Dim tpdDamperSensorArc As TPD.SensorArc = tpdDamperCtrl0.AddSensorArcToComponent(tpdSystemZone, 1)
        Dim tpdHeatSupplyCtrl0Sensor1 As TPD.SensorArc = tpdHeatSupplyCtrl1.AddSensorArc(tpdDuctSupplyDamp)
        Dim tpdExcCtrlSensorArc As TPD.SensorArc = tpdExchangerCtrl.AddSensorArc(tpdDuctHeatSupply)

        'Add in our node of duct coordinates for readability
        tpdExchangerCtrlArc0.AddNode(180, 50)
        tpdExcCtrlSensorArc.AddNode(350, 50)
        tpdHeatSupplyCtrl0Arc0.AddNode(330, 160)
        tpdHeatSupplyCtrl0Arc1.AddNode(370, 160)
        tpdHeatSupplyCtrl0Arc2.AddNode(370, 190)
        tpdHeatSupplyCtrl2Arc1.AddNode(410, 190)
        tpdHeatSupplyCtrl0Sensor1.AddNode(450, 160)
        tpdDamperSensorArc.AddNode(555, 190)

        'And finally define their controls
        '**************************************
        tpdHeatSupplyCtrl0.ControlType = TPD.tpdControlType.tpdControlChain
        tpdHeatSupplyCtrl2.ControlType = TPD.tpdControlType.tpdControlChain

        ' A gradient of -1 with output held between 0 and 1 makes the heating output fall as the
        ' sensed value rises past the setpoint.
        tpdHeatSupplyCtrl1.Band = 1
        tpdHeatSupplyCtrl1.ControlType = TPD.tpdControlType.tpdControlNormal
        tpdHeatSupplyCtrl1.Gradient = -1
        tpdHeatSupplyCtrl1.Max = 1
        tpdHeatSupplyCtrl1.Min = 0
        tpdHeatSupplyCtrl1.SensorArc1 = tpdHeatSupplyCtrl0Sensor1
        tpdHeatSupplyCtrl1.SensorType = TPD.tpdSensorType.tpdSensorTemp
        ' The supply setpoint sits DeltaT above the highest zone lower limit. For example, lower
        ' limits of 18 and 21 with a DeltaT of 5 give 26. With no zones the limit stays at -50, so
        ' the setpoint becomes -50 plus DeltaT.
        tpdHeatSupplyCtrl1.Setpoint = dblMinLimit + HeatingCoil.DeltaT

        tpdDamperCtrl0.Band = 1
        tpdDamperCtrl0.ControlType = TPD.tpdControlType.tpdControlNormal
        tpdDamperCtrl0.Gradient = -1
        tpdDamperCtrl0.Max = 1
        tpdDamperCtrl0.Min = 0
        tpdDamperCtrl0.SensorArc1 = tpdDamperSensorArc
        ' The damper controller senses the zone's damper airflow proportion against a setpoint of
        ' 0.
        tpdDamperCtrl0.SensorType = TPD.tpdSensorType.tpdSensorPresetDamper
        tpdDamperCtrl0.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetDamperAirflowProportion
        tpdDamperCtrl0.Setpoint = 0

        ' Pass-through control on the exchanger, sensing the duct from the heating coil to the
        ' supply fan.
        tpdExchangerCtrl.ControlType = TPD.tpdControlType.tpdControlPassThrough
        tpdExchangerCtrl.Setpoint = 0
        tpdExchangerCtrl.SensorArc1 = tpdExcCtrlSensorArc



        'We don't create a pass through controller for UKBR unless the mixing box is actually an optimiser
        'As this will mess up current results files
        If Not (LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
            'Now add our pass through controller for our various component datapoints
            tpdController = tpdSys.AddController()
            tpdController.SetPosition(300, 70)
            'Set up our component sensor arcs
            Dim tpdPTCSensor As TPD.SensorArc = tpdController.AddSensorArc(tpdDuctHeatSupply)
            tpdPTCSensor.AddNode(350, 80)
            Dim tpdPTCControl As TPD.ControlArc = tpdController.AddControlArc(tpdOptimiser)
            tpdPTCControl.AddNode(270, 80)
            ' An optimiser gets a pass-through controller. A plain mixing box gets a normal
            ' controller with Min and Max both 1, which fixes its output at 1.
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                tpdController.ControlType = TPD.tpdControlType.tpdControlPassThrough
                tpdController.Name = rm.GetString("LBL_PassThroughOp")
            Else
                tpdController.ControlType = TPD.tpdControlType.tpdControlNormal
                tpdController.Min = 1
                tpdController.Max = 1
            End If
            tpdController.Setpoint = 0
            tpdController.SensorArc1 = tpdPTCSensor
        End If

        'Loop through and add our controls to each daytype
        For m As Integer = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount
            'Now add our various day types to the controllers
            Dim DayType As TPD.PlantDayType = doc.EnergyCentre.GetCalendar.GetDayType(m)
            ' Plant day types are numbered from 1. Every controller created above must receive
            ' each day type, the pass-through one only when it exists.
            tpdHeatSupplyCtrl0.AddDayType(DayType)
            tpdHeatSupplyCtrl1.AddDayType(DayType)
            tpdHeatSupplyCtrl2.AddDayType(DayType)
            tpdExchangerCtrl.AddDayType(DayType)
            tpdDamperCtrl0.AddDayType(DayType)

            'Only add these to the appropriate controller
            If Not (LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
                ' This test must stay identical to the one that creates tpdController. When it is
                ' false, tpdController is still Nothing and AddDayType would throw.
                tpdController.AddDayType(DayType)
            End If
        Next

        'Add the appropriate groups etc
        Dim tpdGroupObjects(1) As TPD.SystemComponent
        tpdGroupObjects(0) = tpdSupplyDamp
        tpdGroupObjects(1) = tpdSystemZone
        Dim tpdGroupControls(0) As TPD.Controller
        tpdGroupControls(0) = tpdDamperCtrl0

        'Add the group to the system
        Dim tpdGroup As TPD.ComponentGroup = tpdSys.AddGroup(tpdGroupObjects, tpdGroupControls)
        ' There is one damper and zone copy per member, so with no members the multiplicity is 0.
        ' The member loop below reaches each copy by index: member 0 uses group components 3 and
        ' 4, member 1 uses 5 and 6.
        tpdGroup.SetMultiplicity(Members.Count)

        'Add the electrical group over our components
        If Not FreshAirFan.ElecGroup Is Nothing Then tpdSupplyFan.SetElectricalGroup1(FreshAirFan.ElecGroup.TPDObject)
        If Not ExtractFan.ElecGroup Is Nothing Then tpdExtractFan.SetElectricalGroup1(ExtractFan.ElecGroup.TPDObject)

        'Add the heating coil heatgroup over our object
        If Not HeatingCoil.HeatingGroup Is Nothing Then tpdHeatingCoil.SetHeatingGroup(HeatingCoil.HeatingGroup.TPDObject)

        'Now export the member definitions
        For Each _Member As sysMechVentRecircMember In Members
            'Export the components
            Dim tpdDamper As TPD.Damper = _Member.Damper.Export(tpdGroup.GetComponent(2 + (Members.IndexOf(_Member) * 2) + 1), False)
            'Export the zone
            Dim tpdZone As TPD.SystemZone = _Member.Zone.Export(tpdGroup.GetComponent(2 + (Members.IndexOf(_Member) * 2) + 2), False)

            'Add zone heating coil data
            _Member.ZoneHeating.Export(tpdZone, True) 'Export with versioning check to silence specific amendment messages on heating coil changes for a member only

            'Set our floor area to the damper capacity
            tpdDamper.Capacity = (CType(_Member.Zone.GetZoneLoad(tpdSys.GetPlantRoom().GetEnergyCentre()), TPD.IZoneLoad)).FloorArea

            'Add in our appropriate floor area multiplicity
            tpdSys.Multiplicity = _Member.Multiplicity

            ' This writes to the single shared system zone, so every member pass sets the same
            ' values.
            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio AndAlso FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                With tpdSystemZone.FlowRate
                    .SizeValue1 = HeatingCoil.DeltaT
                    .SizeValue2 = FreshAirFan.SizingDeltaT
                End With
            End If
        Next

        'If we're for UKBR set up our appropriate UKBR properties
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            'Set appropriate heat recovery aspects for UKBR Northern Ireland
            If Model.RegsCountry = tpdxEnums.RegsType.NI Then
                ' Or keeps any flags already set and only adds bit 0.
                tpdExchanger.Flags = tpdExchanger.Flags Or 1
            End If
        End If

        If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            ' Sized flow types are only set outside UKBR Studio; under UKBR Studio these flow
            ' types are left untouched.
            If Optimiser.FlowType = tpdxEnums.FanType.Sized Then tpdOptimiser.MinFreshAirType = TPD.tpdFlowRateType.tpdAllAttachedZonesFreshAir
            If FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                tpdSupplyFan.DesignFlowType = TPD.tpdFlowRateType.tpdSizedFlowMethod
                tpdExtractFan.DesignFlowType = TPD.tpdFlowRateType.tpdSizedFlowMethod
                tpdOptimiser.DesignFlowType = TPD.tpdFlowRateType.tpdSizedFlowMethod
            End If
        End If
    End Sub

    ''' <summary>
    ''' zoneMap must hold every zone's GUID, or the lookup below throws KeyNotFoundException. The
    ''' clone keeps this system's GUID.
    ''' </summary>
    Public Overrides Function Clone(zoneMap As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        'Also does the components
        Dim mySys As New sysMechVentRecirc
        'Copy our attributes in
        mySys.Description = Description
        mySys.Multiplicity = Multiplicity
        mySys.Name = Name
        mySys.GUID = GUID
        mySys.ExcludeFromExport = ExcludeFromExport
        mySys.ExtractFan = ExtractFan.Clone(mySys, Nothing, dcs, grps)
        mySys.FreshAirFan = FreshAirFan.Clone(mySys, Nothing, dcs, grps)
        mySys.Exchanger = Exchanger.Clone(mySys, Nothing, dcs, grps)
        mySys.Optimiser = Optimiser.Clone(mySys, Nothing, dcs, grps)
        mySys.HeatingCoil = HeatingCoil.Clone(mySys, Nothing, dcs, grps)
        mySys.PreHeatCoil = PreHeatCoil.Clone(mySys, Nothing, dcs, grps)
        ' This must follow the component assignments so that Components holds the clones rather
        ' than the instances the constructor made.
        mySys.InitComponents()
        Dim zns As Collection(Of Zone) = New Collection(Of Zone)
        For Each z As Zone In Zones
            zns.Add(zoneMap(z.GUID))
        Next
        ' Setting Zones creates one fresh member per zone. The loop below then fills each one from
        ' this system's member for the same zone GUID.
        mySys.Zones = zns

        'Set up the members appropriately
        For Each mbr As sysMechVentRecircMember In mySys.Members
            Dim oldMember As sysMechVentRecircMember = FindMemberByGUID(mbr.Zone.GUID)
            'Copy the same zone attribute in
            mbr.Description = oldMember.Description
            mbr.ZoneHeating = oldMember.ZoneHeating.Clone(mySys, Nothing, dcs, grps)
            mbr.Damper = oldMember.Damper.Clone(mySys, Nothing, dcs, grps)
            mbr.Zone.System = mySys
            mbr.InitComponents()
        Next

        ' RegsObject is cloned only when present; otherwise the clone keeps its own.
        If Not RegsObject Is Nothing Then mySys.RegsObject = RegsObject.Clone

        Return mySys
    End Function

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' Each component's TPDObject must be set before this runs.
        FreshAirFan.TPDObject.SetSchedule(sched)
        ExtractFan.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdScheduleActive

        ' Not binds only to the first comparison, so the schedule is removed only for a plain
        ' mixing box outside UKBR Studio. Under UKBR Studio every behaviour keeps its schedule.
        ' This is not the same test Export uses to decide on the pass-through controller.
        If Not (LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio) And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then
            Optimiser.TPDObject.RemoveSchedule()
        End If
    End Sub

    Public Overrides Sub UpdatePropertyTransferStore()
        ' Any exception falls back to the base method, and fields written before the failure stay
        ' written.
        Try
            'Fan data
            PropertyTransferStore.SupplyFanSet = True
            PropertyTransferStore.SupplyFanSFP = FreshAirFan.SFP
            PropertyTransferStore.SupplyFanHeatGain = FreshAirFan.HeatGainFactor

            PropertyTransferStore.ExtractFanSet = True
            PropertyTransferStore.ExtractFanSFP = ExtractFan.SFP
            PropertyTransferStore.ExtractFanHeatGain = ExtractFan.HeatGainFactor

            'Exchanger information
            PropertyTransferStore.ExchangerSet = True
            PropertyTransferStore.ExchangerSensEff = Exchanger.SensibleEfficiency
            PropertyTransferStore.ExchangerLateEff = Exchanger.LatentEfficiency

            'If in UKBRStudio process type amendments
            If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then PropertyTransferStore.AmendForUKBR()
        Catch ex As Exception
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        ' Each group is applied only when its Set flag is true, so unset groups keep their current
        ' values. On any exception the base method runs, after whatever was already assigned.
        Try
            With PropertyTransferStore
                If .SupplyFanSet Then
                    FreshAirFan.SFP = .SupplyFanSFP
                    FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                End If
                If .ExtractFanSet Then
                    ExtractFan.SFP = .ExtractFanSFP
                    ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                End If
                If .ExchangerSet Then
                    Exchanger.SensibleEfficiency = .ExchangerSensEff
                    Exchanger.LatentEfficiency = .ExchangerLateEff
                End If
            End With
        Catch ex As Exception
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        'If we're loading and we have a system without a pre-heat coil field - create one
        If _OurPreHeatCoil Is Nothing Then
            _OurPreHeatCoil = New compPreHeat
            InitComponents()
        End If

        MyBase.Serialise(node)
        node.Serialise("Exchanger", _OurExchanger)
        node.Serialise("FreshAirFan", _OurFreshAirFan)
        node.Serialise("ExtractFan", _OurExtractFan)
        node.Serialise("Optimiser", _OurOptimiser)
        node.Serialise("HeatingCoil", _OurHeatingCoil)
        node.Serialise("PreHeatCoil", _OurPreHeatCoil)

        ' After loading, rebuild Components from the fields as they now stand.
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub

    Private _OurExchanger As compExchanger = Nothing
    Private _OurFreshAirFan As compFan = Nothing
    Private _OurExtractFan As compFan = Nothing
    Private _OurOptimiser As compOptimiser = Nothing
    Private _OurHeatingCoil As compHeatCoil = Nothing
    Private _OurPreHeatCoil As compPreHeat = Nothing

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager
End Class
