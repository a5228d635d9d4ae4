' Models a variable-air-volume air system and writes it into a TPD plant room. The system is made
' of an exchanger, supply and extract fans, a mixing box or optimiser, heating and cooling coils
' and an optional pre-heat coil, with one member per served zone. The constructor builds the
' components and InitComponents registers them; InitComponents must run again whenever component
' objects are replaced, as Clone and Serialise do. The Zones setter and AddZone keep Members in
' step with Zones. Export relies on that, because it sizes a component group by Members.Count and
' fills each copy from the member at the same index. Export picks ExportUKBR or ExportTraditional
' by launch client, and each lays out ducts, controllers, day types and the zone group in that
' order.
Imports System.ComponentModel
Imports TPDx.tpdxEnums

Public Class sysVAV
    Inherits HVACSystem

    ''' <summary>
    ''' Builds every component before naming any, and calls InitComponents last so Components is
    ''' filled with these objects rather than Nothing. The supply fan starts at SFP 1.2 and the
    ''' extract fan at 0.9.
    ''' </summary>
    Public Sub New()
        ExchangerField = New compExchanger()
        ' Supply and extract fans are built with identical constructor arguments and differ only
        ' in the SFP and name set below.
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)
        OptimiserField = New compOptimiser()
        HeatingCoilField = New compHeatCoil(Me)
        CoolingCoilField = New compCoolCoil(Me)

        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        FreshAirFanField.SFP = 1.2
        FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFanField.SFP = 0.9
        ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
        OptimiserField.Name = rm.GetString("LBL_MixingBox")
        HeatingCoilField.Name = rm.GetString("LBL_HeatingCoil")
        CoolingCoilField.Name = rm.GetString("LBL_CoolingCoil")
        ' Both fans start as Sized, so for a new system the FanType checks in the export methods
        ' choose sized-percent design flows until the type is changed.
        FreshAirFanField.FanType = FanType.Sized
        ExtractFanField.FanType = FanType.Sized
        InitComponents()

    End Sub

    ''' <summary>
    ''' Type is fixed at sysVAV here, so the sysBaseline5 branches in the Zones setter and both
    ''' export methods are taken only when a derived class returns that value instead.
    ''' </summary>
    <OurCategory("LBL_System"), Browsable(False)>
    Public Overrides ReadOnly Property Type() As SystemType
        Get
            Return SystemType.sysVAV
        End Get
    End Property
    ''' <summary>
    ''' The localised label doubles as a key: both export methods put it into the TPD system name
    ''' and compare it with the ASHRAE full-name labels to decide whether to store an ASHRAE system
    ''' number.
    ''' </summary>
    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return rm.GetString("LBL_VAV")
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds Components from scratch in a fixed order: pre-heat, exchanger, supply fan, extract
    ''' fan, optimiser, heating coil, cooling coil. The Clear keeps repeated calls from the
    ''' constructor, Clone and Serialise from listing a component twice. Both coils are marked as
    ''' having a setpoint on every call, before the base class runs.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        ' Going through the PreHeatCoil property rather than the field creates a compPreHeat on
        ' first use, so this entry is never Nothing even when no pre-heat coil was set.
        Components.Add(PreHeatCoil)
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(OptimiserField)
        Components.Add(HeatingCoilField)
        Components.Add(CoolingCoilField)
        HeatingCoilField.HasSetpoint = True
        CoolingCoilField.HasSetpoint = True

        MyBase.InitComponents()

    End Sub
    ''' <summary>
    ''' Passes the init type to the exchanger, both fans, the optimiser and both coils in that
    ''' order, then runs the base version last. It reads through the public properties, so a
    ''' component swapped in through a setter is the one initialised.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As InitType)
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        Optimiser.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        CoolingCoil.InitSpecial(type)
        MyBase.InitSpecial(type)

    End Sub


#Region "Properties"
    ''' <summary>
    ''' Backing fields for the components. The constructor fills all but PreHeatCoilField, which
    ''' stays Nothing until the PreHeatCoil getter or Serialise creates one.
    ''' </summary>
    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private OptimiserField As compOptimiser = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing

    Public Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property

    Public Property FreshAirFan() As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
        End Set
    End Property

    ''' <summary>
    ''' Creates a default compPreHeat on the first read, so InitComponents, Clone and the export
    ''' methods can read it without a null check. Assigning Nothing through the setter is undone on
    ''' the next read.
    ''' </summary>
    Public Property PreHeatCoil As compPreHeat
        Get
            If PreHeatCoilField Is Nothing Then PreHeatCoilField = New compPreHeat
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    Public Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(value As compExchanger)
            ExchangerField = value
        End Set
    End Property

    Public Property Optimiser() As compOptimiser
        Get
            Return OptimiserField
        End Get
        Set(value As compOptimiser)
            OptimiserField = value
        End Set
    End Property

    Public Property HeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property

    Public Property CoolingCoil() As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property

#End Region

#Region "Overrides"
    ''' <summary>
    ''' All labels, and the ASHRAE label comparison in the export methods, come from this one
    ''' resource manager, so TypeStr and the labels it is compared with use the same localised
    ''' resources.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Setting Zones hands the list to the base class, then reconciles Members with it. Members
    ''' whose zone is gone are dropped, every listed zone is pointed back at this system, and any
    ''' zone without a member gets a new default one. Example: with members for zones A, B and C and
    ''' a new list of B and D, the members for A and C are removed, B keeps its member and settings,
    ''' and D gets a fresh member.
    ''' </summary>
    <OurCategory("LBL_System"), Browsable(False)>
    Public Overrides Property Zones As Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As Collections.ObjectModel.Collection(Of Zone))
            MyBase.Zones = value
            ' Baseline 5 systems keep npoPackVAVReheatMember objects and every other type keeps
            ' sysVAVMember; apart from the member type the two branches do the same work.
            If Type = SystemType.sysBaseline5 Then
                ' Walking backwards lets Remove delete the current item without shifting the items
                ' still to be visited.
                For idx As Int32 = Members.Count - 1 To 0 Step -1
                    Dim h As npoPackVAVReheatMember = Members(idx)
                    If Not Zones.Contains(h.Zone) Then
                        Members.Remove(h)
                    End If
                Next
                ' Zones are visited last to first, so new members are appended in reverse zone
                ' order. The export methods map members to group copies by position in Members, so
                ' this order decides which group slot each zone's damper and zone copy land in.
                For idx As Int32 = Zones.Count - 1 To 0 Step -1
                    Dim zone As Zone = Zones(idx)
                    zone.System = Me
                    Dim b As Boolean = False
                    For midx As Int32 = 0 To Members.Count - 1

                        ' Uses reference identity, so only this exact Zone object counts as
                        ' already having a member.
                        If Members(midx).Zone Is zone Then

                            b = True
                            Exit For
                        End If
                    Next
                    If Not b Then
                        ' A member built here has only its zone set; all its other settings come
                        ' from its constructor.
                        Dim m As New npoPackVAVReheatMember(Me)
                        m.Zone = zone
                        Members.Add(m)
                    End If
                Next
            Else
                For idx As Int32 = Members.Count - 1 To 0 Step -1
                    Dim m As sysVAVMember = Members(idx)
                    If Not Zones.Contains(m.Zone) Then
                        Members.Remove(m)
                    End If
                Next
                For idx As Int32 = Zones.Count - 1 To 0 Step -1
                    Dim zone As Zone = Zones(idx)
                    zone.System = Me
                    Dim b As Boolean = False
                    For midx As Int32 = 0 To Members.Count - 1
                        If Members(midx).Zone Is zone Then
                            b = True
                            Exit For
                        End If
                    Next

                    If Not b Then
                        Dim m As New sysVAVMember(Me)
                        m.Zone = zone
                        Members.Add(m)
                    End If
                Next
            End If
        End Set
    End Property
    ''' <summary>
    ''' Adds one zone, if it is not already in Zones, and gives it a member. When other members
    ''' exist, the new member copies the first member's description and clones of its radiator and
    ''' damper, so a zone added later starts with the same terminal setup as the first zone rather
    ''' than with defaults.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Not Zones.Contains(_zone) Then

            Zones.Add(_zone)
            _zone.System = Me
            Dim b As Boolean = False
            ' If some member already refers to this exact zone object, that member is kept as it
            ' is and nothing is copied.
            For midx As Int32 = 0 To Members.Count - 1
                If Members(midx).Zone Is _zone Then
                    b = True
                    Exit For
                End If
            Next
            If Not b Then

                Dim m As New sysVAVMember(Me)
                m.Zone = _zone
                If Members.Count > 0 Then
                    Dim t1 As sysVAVMember = Members(0)
                    m.Description = t1.Description
                    ' The clones are tied to this system. Afterwards the radiator's group, when
                    ' the first member has one, is set to that same group object, so both
                    ' radiators share one group rather than holding separate copies.
                    m.Radiator = t1.Radiator.Clone(Me, Nothing, Nothing, Nothing)
                    m.Damper = t1.Damper.Clone(Me, Nothing, Nothing, Nothing)
                    If t1.Radiator.Group IsNot Nothing Then
                        m.Radiator.Group = t1.Radiator.Group
                    End If
                    ' InitComponents runs after the radiator and damper are replaced so the
                    ' member's own component list refers to the new objects.
                    m.InitComponents()

                    m.Zone.System = Me


                End If
                ' With no existing members the copying block is skipped, and the member is added
                ' with only its zone set.
                Members.Add(m)

            End If
        End If
    End Sub


    ''' <summary>
    ''' Chooses the layout by launch client: the UKBR layout for UKBRStudio, and the traditional
    ''' pressure-controlled layout otherwise. Both write into the given plant room and take GUID
    ''' from the new TPD system.
    ''' </summary>
    Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        If tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio Then
            ExportUKBR(doc, plant)
        Else
            ExportTraditional(doc, plant)
        End If
    End Sub
    ''' <summary>
    ''' Builds the UKBR variant. It has one supply damper and no extract damper. Coils are driven by
    ''' supply temperature and zone group controllers, and both fans are driven by one combined
    ''' signal from zone heating and cooling demand. An optional ASHRAE economiser or a mixing
    ''' controller drives the optimiser. Controllers are created and wired before day types are
    ''' added and before AddGroup, which takes the group controllers as arguments.
    ''' </summary>
    Sub ExportUKBR(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        ' These writes change the model's own extract fan and optimiser, not just the exported
        ' objects, so after any export the extract flow and the maximum fresh air both equal the
        ' supply fan flow.
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        Optimiser.MaxFreshAir = FreshAirFan.FlowRate

        Dim TSys As TPD.System
        Dim TExchanger As TPD.Exchanger
        Dim TFAF As TPD.Fan
        Dim TExtractFan As TPD.Fan
        Dim TOptimiser As TPD.Optimiser
        Dim THCoil As TPD.HeatingCoil
        Dim TCCoil As TPD.CoolingCoil
        Dim TDXCoolingCoil As TPD.DXCoil
        Dim TPHCoil As TPD.HeatingCoil

        Dim THeatMinController As TPD.Controller
        Dim THeatTempCont As TPD.Controller
        Dim THeatGroupCombiner As TPD.Controller
        Dim THeatGroupController As TPD.Controller

        Dim TCoolMinController As TPD.Controller
        Dim TCoolTempCont As TPD.Controller
        Dim TCoolGroupCombiner As TPD.Controller
        Dim TCoolGroupController As TPD.Controller

        Dim TFanCombiner As TPD.Controller
        Dim TFanHeatCombiner As TPD.Controller
        Dim TFanCoolCombiner As TPD.Controller
        Dim TFanHeatGroupController As TPD.Controller
        Dim TFanCoolGroupController As TPD.Controller
        Dim TPassThroughController As TPD.Controller

        Dim TOptimiserController As TPD.Controller
        Dim THighLimitController As TPD.Controller
        Dim TSupplyMonitorController As TPD.Controller
        Dim TReturnMonitorController As TPD.Controller
        Dim TMixingController As TPD.Controller

        Dim TJunction1 As TPD.Junction
        Dim TJunction2 As TPD.Junction
        Dim TJLastInSplit As TPD.Junction
        Dim TDamper As TPD.Damper
        Dim TSystemZone As TPD.SystemZone
        Dim TSensArcHeatTemp As TPD.SensorArc
        Dim TSensArcCoolTemp As TPD.SensorArc
        Dim TSensArcHeatGroup As TPD.SensorArc
        Dim TSensArcCoolGroup As TPD.SensorArc
        Dim TSensArcFanHeatGroup As TPD.SensorArc
        Dim TSensArcFanCoolGroup As TPD.SensorArc
        Dim TSensArcMixing As TPD.SensorArc
        Dim TSensArcMonitor As TPD.SensorArc
        Dim TCtrlArcHeatCoil As TPD.ControlArc
        Dim TDuctJ1ER As TPD.Duct
        Dim TDuctHCFan As TPD.Duct
        Dim TDuctFanDamp As TPD.Duct
        Dim TDuctToFresh As TPD.Duct
        Dim TDayType As TPD.PlantDayType

        ' Finds the tightest limits over all zones: ExportTHeatHigh ends as the lowest UpperLimit
        ' and ExportTCoolLow as the highest LowerLimit. Example: zones with limits 20 to 24 and 21
        ' to 26 give 24 and 21. With no zones the seeds 150 and -50 are kept and flow straight
        ' into the coil setpoints.
        Dim ExportTHeatHigh As Double = 150
        Dim ExportTCoolLow As Double = -50
        For Each Zn As Zone In Zones
            If Zn.UpperLimit < ExportTHeatHigh Then ExportTHeatHigh = Zn.UpperLimit
            If Zn.LowerLimit > ExportTCoolLow Then ExportTCoolLow = Zn.LowerLimit
        Next

        ' GUID is taken from the TPD system just created, tying this model object to its exported
        ' counterpart.
        TSys = plant.AddSystem
        GUID = TSys.GUID
        'This needs to be set before the system is added for other information
        Select Case TypeStr
            ' Stores ASHRAE system number 5 or 7 in the energy centre's additional data store,
            ' under a key built from the system GUID. If TypeStr matches neither label, nothing is
            ' stored. Each CType in the chain throws if the object does not support the target
            ' interface.
            Case rm.GetString("LBL_ASHRAESys5FullName")
                CType(CType(CType(TSys.GetPlantRoom(), TPD.IPlantRoom).GetEnergyCentre(), TPD.IEnergyCentre).DataStore, TPD.IAdditionalDataStore).SetInt("AshraeSystemType" & TSys.GUID, 5)
            Case rm.GetString("LBL_ASHRAESys7FullName")
                CType(CType(CType(TSys.GetPlantRoom(), TPD.IPlantRoom).GetEnergyCentre(), TPD.IEnergyCentre).DataStore, TPD.IAdditionalDataStore).SetInt("AshraeSystemType" & TSys.GUID, 7)
        End Select

        ' Only one of the two cooling coil references is filled, chosen by Type. Every later use
        ' repeats the same Type test, so the reference left as Nothing is never touched.
        TCCoil = Nothing
        TDXCoolingCoil = Nothing


        TSys.Name = TypeStr & " - " & Name
        ' The ducts below define the junction roles. TJunction1 feeds the supply path, TJunction2
        ' receives air from the exchanger's second side, and TJLastInSplit splits the extract air
        ' between the exchanger and the optimiser.
        TJunction1 = TSys.AddJunction
        TJunction2 = TSys.AddJunction
        TExchanger = Exchanger.Export(TSys, True)
        TFAF = FreshAirFan.Export(TSys, True)

        TExtractFan = ExtractFan.Export(TSys, True)


        TDamper = TSys.AddDamper

        TSystemZone = TSys.AddSystemZone
        TOptimiser = Optimiser.Export(TSys, True)
        TJLastInSplit = TSys.AddJunction
        THCoil = HeatingCoil.Export(TSys, True)
        ' Baseline 5 gets a DX coil from ExportDXCoolingCoil; every other type gets an ordinary
        ' TPD CoolingCoil.
        If Type = SystemType.sysBaseline5 Then
            TDXCoolingCoil = CoolingCoil.ExportDXCoolingCoil(TSys, True)
        Else
            TCCoil = CoolingCoil.Export(TSys, True)
        End If


        ' Fixed schematic coordinates: the supply run is drawn left to right in air order, and the
        ' extract run is drawn beneath it.
        TJunction1.SetPosition(100, 110)
        TJunction2.SetPosition(100, 190)
        TExchanger.SetPosition(160, 100)
        TOptimiser.SetPosition(240, 100)
        THCoil.SetPosition(350, 100)
        If Type = SystemType.sysBaseline5 Then
            TDXCoolingCoil.SetPosition(310, 100)

        Else
            TCCoil.SetPosition(310, 100)
        End If

        TFAF.SetPosition(390, 100)
        TExtractFan.SetPosition(380, 240)
        TDamper.SetPosition(530, 90)

        TSystemZone.SetPosition(630, 80)
        TJLastInSplit.SetPosition(240, 200)

        ' The extract fan and TJunction2 face south and the split junction faces north, to suit
        ' the return run drawn beneath the supply run.
        TExtractFan.SetDirection(TPD.tpdDirection.tpdSouth)
        TJunction2.SetDirection(TPD.tpdDirection.tpdSouth)
        TJLastInSplit.SetDirection(TPD.tpdDirection.tpdNorth)
        ' With pre-heat enabled, the coil sits between TJunction1 and the exchanger. In both cases
        ' TDuctJ1ER is the duct leaving TJunction1, which the ASHRAE high-limit controller senses
        ' later.
        If PreHeatCoil.Enabled Then

            TPHCoil = PreHeatCoil.Export(TSys, True)
            TPHCoil.SetPosition(130, 100)
            TDuctJ1ER = TSys.AddDuct(TJunction1, 1, TPHCoil, 1)
            TSys.AddDuct(TPHCoil, 1, TExchanger, 1)

        Else
            TDuctJ1ER = TSys.AddDuct(TJunction1, 1, TExchanger, 1)
        End If
        ' Supply air runs through the exchanger, optimiser, cooling coil, heating coil, fan,
        ' damper and zone in that order.
        TSys.AddDuct(TExchanger, 1, TOptimiser, 1)
        If Type = SystemType.sysBaseline5 Then
            TSys.AddDuct(TOptimiser, 1, TDXCoolingCoil, 1)
            TSys.AddDuct(TDXCoolingCoil, 1, THCoil, 1)
        Else
            TSys.AddDuct(TOptimiser, 1, TCCoil, 1)
            TSys.AddDuct(TCCoil, 1, THCoil, 1)

        End If

        ' These two duct references are kept for sensors. The duct after the heating coil feeds
        ' the pass-through, supply monitor and mixing controllers, and the duct after the fan
        ' feeds the heating and cooling temperature controllers.
        TDuctHCFan = TSys.AddDuct(THCoil, 1, TFAF, 1)
        TDuctFanDamp = TSys.AddDuct(TFAF, 1, TDamper, 1)
        TSys.AddDuct(TDamper, 1, TSystemZone, 1)

        ' In this layout the zone exhausts straight to the extract fan with no extract damper; the
        ' two nodes route the duct down the right-hand side.
        Dim TDuctExTF As TPD.Duct = TSys.AddDuct(TSystemZone, 1, TExtractFan, 1)
        TDuctExTF.AddNode(680, 110)
        TDuctExTF.AddNode(680, 260)


        ' Kept because the ASHRAE return monitor senses this duct.
        TDuctToFresh = TSys.AddDuct(TExtractFan, 1, TJLastInSplit, 1)
        TDuctToFresh.AddNode(250, 250)

        ' The split junction sends return air to the exchanger's second side and to the
        ' optimiser's second port, and the exchanger's second side then exhausts to TJunction2.
        TSys.AddDuct(TJLastInSplit, 1, TExchanger, 2)
        TSys.AddDuct(TJLastInSplit, 1, TOptimiser, 2)
        TSys.AddDuct(TExchanger, 2, TJunction2, 1)

        'Create the controllers

        THeatMinController = TSys.AddController()
        ' Fourteen controllers are always created here, each named from resources. The optional
        ' ASHRAE and mixing controllers come later and depend on IsAshrae and the optimiser
        ' behaviour.
        THeatMinController.Name = rm.GetString("LBL_HeatMin")
        THeatTempCont = TSys.AddController()
        THeatTempCont.Name = rm.GetString("LBL_HeatTemp")
        THeatGroupCombiner = TSys.AddController()
        THeatGroupCombiner.Name = rm.GetString("LBL_HeatGroupCombiner")
        THeatGroupController = TSys.AddController()
        THeatGroupController.Name = rm.GetString("LBL_HeatGroup")
        TCoolMinController = TSys.AddController()
        TCoolMinController.Name = rm.GetString("LBL_CoolMin")
        TCoolTempCont = TSys.AddController()
        TCoolTempCont.Name = rm.GetString("LBL_CoolTemp")
        TCoolGroupCombiner = TSys.AddController()
        TCoolGroupCombiner.Name = rm.GetString("LBL_CoolGroupCombiner")
        TCoolGroupController = TSys.AddController()
        TCoolGroupController.Name = rm.GetString("LBL_CoolGroup")
        TFanCombiner = TSys.AddController()
        TFanCombiner.Name = rm.GetString("LBL_FanCombiner")
        TFanHeatCombiner = TSys.AddController()
        TFanHeatCombiner.Name = rm.GetString("LBL_FanHeatCombiner")
        TFanCoolCombiner = TSys.AddController()
        TFanCoolCombiner.Name = rm.GetString("LBL_FanCoolCombiner")
        TFanHeatGroupController = TSys.AddController()
        TFanHeatGroupController.Name = rm.GetString("LBL_FanHeatGroup")
        TFanCoolGroupController = TSys.AddController()
        TFanCoolGroupController.Name = rm.GetString("LBL_FanCoolGroup")
        TPassThroughController = TSys.AddController()
        TPassThroughController.Name = rm.GetString("LBL_PassThrough")

        THeatMinController.SetPosition(350, 150)
        THeatTempCont.SetPosition(420, 150)
        THeatGroupCombiner.SetPosition(370, 180)
        THeatGroupController.SetPosition(540, 160)
        TCoolMinController.SetPosition(310, 150)
        TCoolTempCont.SetPosition(460, 150)
        TCoolGroupCombiner.SetPosition(330, 180)
        TCoolGroupController.SetPosition(570, 180)
        TFanCombiner.SetPosition(430, 200)
        TFanHeatCombiner.SetPosition(460, 200)
        TFanCoolCombiner.SetPosition(460, 220)
        TFanHeatGroupController.SetPosition(600, 200)
        TFanCoolGroupController.SetPosition(570, 220)
        TPassThroughController.SetPosition(320, 30)

        'Sort out the control arcs this can be delicate

        TCtrlArcHeatCoil = THeatMinController.AddControlArc(THCoil)
        ' Heating chain: the heat minimum controller drives the heating coil and chains to the
        ' heat temperature controller and the heat group combiner, which chains on to the heat
        ' group controller. TCtrlArcHeatCoil is reused as scratch for whichever arc needs nodes
        ' next, including cooling and fan arcs.
        TCtrlArcHeatCoil.AddNode(360, 160)
        THeatMinController.AddChainArc(THeatTempCont).AddNode(360, 160)
        TCtrlArcHeatCoil = THeatMinController.AddChainArc(THeatGroupCombiner)
        TCtrlArcHeatCoil.AddNode(360, 190)
        TCtrlArcHeatCoil.AddNode(360, 170)
        Dim TCtrlArcHeatGroup As TPD.ControlArc = THeatGroupCombiner.AddChainArc(THeatGroupController)
        TCtrlArcHeatGroup.AddNode(530, 170)
        TCtrlArcHeatGroup.AddNode(530, 190)
        TCtrlArcHeatGroup.AddNode(380, 190)

        If Type = SystemType.sysBaseline5 Then
            ' The cooling chain mirrors the heating chain and drives whichever cooling coil was
            ' exported.
            TCtrlArcHeatCoil = TCoolMinController.AddControlArc(TDXCoolingCoil)
        Else
            TCtrlArcHeatCoil = TCoolMinController.AddControlArc(TCCoil)
        End If
        TCtrlArcHeatCoil.AddNode(320, 160)
        TCoolMinController.AddChainArc(TCoolTempCont).AddNode(320, 160)
        TCtrlArcHeatCoil = TCoolMinController.AddChainArc(TCoolGroupCombiner)
        TCtrlArcHeatCoil.AddNode(320, 190)
        TCtrlArcHeatCoil.AddNode(320, 170)
        TCoolGroupCombiner.AddChainArc(TCoolGroupController).AddNode(340, 190)

        ' Fan chain: the fan combiner drives both fans from one signal. It chains to a heating and
        ' a cooling fan combiner, each fed by its own zone group controller, so the supply and
        ' extract fans get the same signal.
        TCtrlArcHeatCoil = TFanCombiner.AddControlArc(TFAF)
        TCtrlArcHeatCoil.AddNode(410, 210)
        TCtrlArcHeatCoil = TFanCombiner.AddControlArc(TExtractFan)
        TCtrlArcHeatCoil.AddNode(420, 210)
        TFanCombiner.AddChainArc(TFanHeatCombiner)
        TFanCombiner.AddChainArc(TFanCoolCombiner)
        TCtrlArcHeatCoil = TFanHeatCombiner.AddChainArc(TFanHeatGroupController)
        TCtrlArcHeatCoil.AddNode(470, 210)
        TCtrlArcHeatCoil = TFanCoolCombiner.AddChainArc(TFanCoolGroupController)
        TCtrlArcHeatCoil.AddNode(470, 230)

        ' The pass-through controller drives the exchanger; further down it is given the duct
        ' after the heating coil as its sensor.
        TPassThroughController.AddControlArc(TExchanger).AddNode(180, 40)

        ' Group controllers sense port 1 of the system zone. They are later passed to AddGroup
        ' together with the damper and zone they sense.
        TSensArcHeatGroup = THeatGroupController.AddSensorArcToComponent(TSystemZone, 1)
        TSensArcHeatGroup.AddNode(645, 170)

        ' The heating and cooling temperature controllers both read the duct after the supply fan,
        ' which carries the air just before the damper.
        TSensArcHeatTemp = THeatTempCont.AddSensorArc(TDuctFanDamp)
        TSensArcHeatTemp.AddNode(490, 160)

        TSensArcCoolGroup = TCoolGroupController.AddSensorArcToComponent(TSystemZone, 1)
        TSensArcCoolGroup.AddNode(645, 190)

        TSensArcCoolTemp = TCoolTempCont.AddSensorArc(TDuctFanDamp)
        TSensArcCoolTemp.AddNode(490, 160)

        TSensArcFanHeatGroup = TFanHeatGroupController.AddSensorArcToComponent(TSystemZone, 1)
        TSensArcFanCoolGroup = TFanCoolGroupController.AddSensorArcToComponent(TSystemZone, 1)
        TSensArcFanHeatGroup.AddNode(645, 210)
        TSensArcFanCoolGroup.AddNode(645, 230)
        TSensArcMonitor = TPassThroughController.AddSensorArc(TDuctHCFan)
        TSensArcMonitor.AddNode(380, 40)


        'Set up some defaults for the controllers

        THeatMinController.ControlType = TPD.tpdControlType.tpdSPlusMProp
        ' The heat minimum controller and the heat group combiner use tpdSPlusMProp, while the
        ' cool group combiner uses tpdMaxProp, so the two coil chains combine their inputs
        ' differently.
        THeatGroupCombiner.ControlType = TPD.tpdControlType.tpdSPlusMProp

        'Set up the heat Temp controller 
        THeatTempCont.Band = 1
        ' The proportional band is 1 around the setpoint, with output clamped to 0..1. The
        ' gradient is -1, where the cooling temperature controller uses +1.
        THeatTempCont.ControlType = TPD.tpdControlType.tpdSingleProportional
        THeatTempCont.Gradient = -1
        THeatTempCont.Max = 1
        THeatTempCont.Min = 0
        THeatTempCont.SensorArc1 = TSensArcHeatTemp
        THeatTempCont.SensorType = TPD.tpdSensorType.tpdAirInsertTemp
        ' The supply setpoint is the tightest lower zone limit plus the heating coil DeltaT.
        ' Example: a highest LowerLimit of 21 and a DeltaT of 10 give 31.
        THeatTempCont.Setpoint = ExportTCoolLow + HeatingCoil.DeltaT

        'Set up the heat group controller
        THeatGroupController.Band = 0.5
        ' Zone-proportional sensing with the minimum preset, setpoint 0.5 and band 0.5. The cool
        ' group controller mirrors this with the maximum preset, setpoint -0.5 and gradient +1.
        THeatGroupController.ControlType = TPD.tpdControlType.tpdSingleProportional
        THeatGroupController.Gradient = -1
        THeatGroupController.Max = 1
        THeatGroupController.Min = 0
        THeatGroupController.SensorArc1 = TSensArcHeatGroup
        THeatGroupController.SensorType = TPD.tpdSensorType.tpdZoneProportional
        THeatGroupController.SensorPresetType = TPD.tpdSensorPresetType.tpdMinimum
        THeatGroupController.Setpoint = 0.5

        TCoolMinController.ControlType = TPD.tpdControlType.tpdSPlusMProp
        TCoolGroupCombiner.ControlType = TPD.tpdControlType.tpdMaxProp

        'Set up the Cool temp controller 
        TCoolTempCont.Band = 1
        TCoolTempCont.ControlType = TPD.tpdControlType.tpdSingleProportional
        TCoolTempCont.Gradient = 1
        TCoolTempCont.Max = 1
        TCoolTempCont.Min = 0
        TCoolTempCont.SensorArc1 = TSensArcCoolTemp
        TCoolTempCont.SensorType = TPD.tpdSensorType.tpdAirInsertTemp
        ' The supply setpoint is the tightest upper zone limit minus the cooling coil DeltaT.
        ' Example: a lowest UpperLimit of 24 and a DeltaT of 8 give 16.
        TCoolTempCont.Setpoint = ExportTHeatHigh - CoolingCoil.DeltaT

        'Set up the cool group controller
        TCoolGroupController.Band = 0.5
        TCoolGroupController.ControlType = TPD.tpdControlType.tpdSingleProportional
        TCoolGroupController.Gradient = 1
        TCoolGroupController.Max = 1
        TCoolGroupController.Min = 0
        TCoolGroupController.SensorArc1 = TSensArcCoolGroup
        TCoolGroupController.SensorType = TPD.tpdSensorType.tpdZoneProportional
        TCoolGroupController.SensorPresetType = TPD.tpdSensorPresetType.tpdMaximum
        TCoolGroupController.Setpoint = -0.5

        ' The overall fan combiner and the cooling-side combiner use tpdMaxProp, while the
        ' heating-side combiner uses tpdSPlusMProp.
        TFanCombiner.ControlType = TPD.tpdControlType.tpdMaxProp
        TFanHeatCombiner.ControlType = TPD.tpdControlType.tpdSPlusMProp
        TFanCoolCombiner.ControlType = TPD.tpdControlType.tpdMaxProp

        'Set up the group controllers for the fans
        TFanHeatGroupController.Band = 0.5
        TFanHeatGroupController.Setpoint = 0
        TFanHeatGroupController.ControlType = TPD.tpdControlType.tpdSingleProportional
        TFanHeatGroupController.Gradient = -1
        TFanHeatGroupController.Max = 1

        TFanCoolGroupController.Band = 0.5
        TFanCoolGroupController.Setpoint = 0
        TFanCoolGroupController.ControlType = TPD.tpdControlType.tpdSingleProportional
        TFanCoolGroupController.Gradient = 1
        TFanCoolGroupController.Max = 1
        ' Export calls this method only for UKBRStudio, so through Export the Else branch runs.
        ' The first branch applies only when ExportUKBR is called directly under another client.
        If tpdxGlobals.LaunchClient <> LaunchClientType.UKBRStudio Then
            TFanHeatGroupController.Min = 0
            TFanCoolGroupController.Min = 0
            TFAF.MinimumFlowType = TPD.tpdFlowRateType.tpdMinimumPercent
            TExtractFan.MinimumFlowType = TPD.tpdFlowRateType.tpdMinimumPercent
        Else
            ' The fan group minimum is the square of the ratio of minimum fresh air to supply
            ' flow. Example: 0.3 and 1.2 give 0.25 squared, 0.0625. A zero FlowRate makes the
            ' Double division give Infinity, or NaN when MinFreshAir is also zero.
            TFanHeatGroupController.Min = (Optimiser.MinFreshAir / FreshAirFan.FlowRate) ^ 2
            TFanCoolGroupController.Min = (Optimiser.MinFreshAir / FreshAirFan.FlowRate) ^ 2
        End If
        TFanHeatGroupController.SensorArc1 = TSensArcFanHeatGroup
        TFanHeatGroupController.SensorType = TPD.tpdSensorType.tpdZoneProportional
        TFanHeatGroupController.SensorPresetType = TPD.tpdSensorPresetType.tpdMinimum
        TFanHeatGroupController.Setpoint = 0

        TFanCoolGroupController.SensorArc1 = TSensArcFanCoolGroup
        TFanCoolGroupController.SensorType = TPD.tpdSensorType.tpdZoneProportional
        TFanCoolGroupController.SensorPresetType = TPD.tpdSensorPresetType.tpdMaximum
        TFanCoolGroupController.Setpoint = 0

        'Setup the passthrough Controller
        TPassThroughController.ControlType = TPD.tpdControlType.tpdPassThrough
        ' The pass-through has setpoint 0 and reads the duct after the heating coil.
        TPassThroughController.Setpoint = 0
        TPassThroughController.SensorArc1 = TSensArcMonitor

        ' The optional controllers start as Nothing. Which ones are created depends on IsAshrae
        ' and the behaviour test below, and the day-type loop repeats exactly the same tests, so
        ' it touches only controllers that exist.
        TOptimiserController = Nothing
        THighLimitController = Nothing
        TSupplyMonitorController = Nothing
        TReturnMonitorController = Nothing
        TMixingController = Nothing
        ' ASHRAE economiser: an optimiser controller drives the optimiser from three chained
        ' inputs. The chain arcs are created in the order high limit, supply, return, but
        ' ControlPort numbers them 0 for high limit, 1 for return and 2 for supply. The port
        ' numbers, not the creation order, decide which input is which.
        If IsAshrae Then
            TOptimiserController = TSys.AddController()
            THighLimitController = TSys.AddController()
            TSupplyMonitorController = TSys.AddController()
            TReturnMonitorController = TSys.AddController()
            TOptimiserController.SetPosition(270, 60)
            THighLimitController.SetPosition(200, 60)
            TSupplyMonitorController.SetPosition(320, 60)
            TReturnMonitorController.SetPosition(280, 180)
            TOptimiserController.AddControlArc(TOptimiser)
            Dim TChainArcHighLimit As TPD.ControlArc = TOptimiserController.AddChainArc(THighLimitController)
            Dim TChainArcSupply As TPD.ControlArc = TOptimiserController.AddChainArc(TSupplyMonitorController)
            Dim TChainArcReturn As TPD.ControlArc = TOptimiserController.AddChainArc(TReturnMonitorController)
            TChainArcHighLimit.AddNode(270, 70)
            TChainArcSupply.AddNode(270, 70)
            TChainArcReturn.AddNode(300, 80)
            Dim TSensArcSupplyMonitor As TPD.SensorArc = TSupplyMonitorController.AddSensorArc(TDuctHCFan)
            Dim TSensArcHighLimit As TPD.SensorArc = THighLimitController.AddSensorArc(TDuctJ1ER)
            TSensArcSupplyMonitor.AddNode(380, 70)
            TSensArcHighLimit.AddNode(140, 70)
            TOptimiserController.ControlType = TPD.tpdControlType.tpdOptimiserControl
            TChainArcHighLimit.ControlPort = 0
            TChainArcReturn.ControlPort = 1
            TChainArcSupply.ControlPort = 2
            THighLimitController.ControlType = TPD.tpdControlType.tpdSingleProportional
            THighLimitController.SensorType = TPD.tpdSensorType.tpdAirInsertTemp
            ' The high limit uses the optimiser's own shutoff value with a band of 0.01, so its
            ' output swings almost at once around that temperature. It senses the duct leaving
            ' TJunction1.
            THighLimitController.Setpoint = Optimiser.HighLimitShutoff
            THighLimitController.Band = 0.01
            THighLimitController.Gradient = 1
            THighLimitController.SensorArc1 = TSensArcHighLimit
            ' With Behaviour MixingBox the high-limit output is held at no less than 1.
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then
                THighLimitController.Min = 1
            End If
            TReturnMonitorController.ControlType = TPD.tpdControlType.tpdPassThrough
            TReturnMonitorController.Setpoint = 0
            TReturnMonitorController.SensorType = TPD.tpdSensorType.tpdAirInsertTemp
            ' The return monitor's sensor arc is created and assigned in one step, on the duct
            ' running from the extract fan to the split junction.
            TReturnMonitorController.SensorArc1 = TReturnMonitorController.AddSensorArc(TDuctToFresh)
            TSupplyMonitorController.ControlType = TPD.tpdControlType.tpdPassThrough
            TSupplyMonitorController.Setpoint = 0
            TSupplyMonitorController.SensorType = TPD.tpdSensorType.tpdAirInsertTemp
            TSupplyMonitorController.SensorArc1 = TSensArcSupplyMonitor
        ElseIf Not (tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio And Optimiser.Behaviour = MixingBoxType.MixingBox) Then
            TMixingController = TSys.AddController()
            TMixingController.SetPosition(320, 70)
            TSensArcMixing = TMixingController.AddSensorArc(TDuctHCFan)
            TSensArcMixing.AddNode(380, 80)
            TMixingController.AddControlArc(TOptimiser).AddNode(270, 80)
            ' Optimiser behaviour gets a pass-through controller. Any other behaviour gets a
            ' proportional controller with Min and Max both 1, which pins its output at 1 whatever
            ' the sensor reads.
            If Optimiser.Behaviour = MixingBoxType.Optimiser Then
                TMixingController.ControlType = TPD.tpdControlType.tpdPassThrough
                TMixingController.Name = rm.GetString("LBL_PassThroughOp")
            Else
                TMixingController.ControlType = TPD.tpdControlType.tpdSingleProportional
                TMixingController.Min = 1
                TMixingController.Max = 1
            End If
            TMixingController.Setpoint = 0
            TMixingController.SensorArc1 = TSensArcMixing
        End If

        ' Calendar day types are numbered from 1. Every controller created above is given every
        ' day type, and the conditional ones get them only when they were created.
        For dayIdx As Integer = 1 To doc.EnergyCentre.GetCalendar().GetDayTypeCount()
            TDayType = doc.EnergyCentre.GetCalendar().GetDayType(dayIdx)
            THeatMinController.AddDayType(TDayType)
            THeatTempCont.AddDayType(TDayType)
            THeatGroupCombiner.AddDayType(TDayType)
            THeatGroupController.AddDayType(TDayType)
            TCoolMinController.AddDayType(TDayType)
            TCoolTempCont.AddDayType(TDayType)
            TCoolGroupCombiner.AddDayType(TDayType)
            TCoolGroupController.AddDayType(TDayType)
            TPassThroughController.AddDayType(TDayType)
            TFanCombiner.AddDayType(TDayType)
            TFanHeatCombiner.AddDayType(TDayType)
            TFanCoolCombiner.AddDayType(TDayType)
            TFanHeatGroupController.AddDayType(TDayType)
            TFanCoolGroupController.AddDayType(TDayType)
            If IsAshrae Then
                THighLimitController.AddDayType(TDayType)
                TOptimiserController.AddDayType(TDayType)
                TReturnMonitorController.AddDayType(TDayType)
                TSupplyMonitorController.AddDayType(TDayType)
            ElseIf Not (tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio And Optimiser.Behaviour = MixingBoxType.MixingBox) Then
                TMixingController.AddDayType(TDayType)
            End If
        Next

        'Now get the Group working
        Dim cGrpCompArray(1) As TPD.SystemComponent
        ' The group template is the supply damper, the system zone and the four zone group
        ' controllers; Dim x(1) and Dim x(3) give two and four elements.
        cGrpCompArray(0) = TDamper
        cGrpCompArray(1) = TSystemZone
        Dim cGrpCtrlArray(3) As TPD.Controller
        cGrpCtrlArray(0) = THeatGroupController
        cGrpCtrlArray(1) = TCoolGroupController
        cGrpCtrlArray(2) = TFanHeatGroupController
        cGrpCtrlArray(3) = TFanCoolGroupController

        Dim TCompGroup As TPD.ComponentGroup = TSys.AddGroup(cGrpCompArray, cGrpCtrlArray)
        ' Multiplicity is set to the member count, so each member has its own damper and zone copy
        ' to fill below.
        TCompGroup.SetMultiplicity(Members.Count)
        If Type = SystemType.sysBaseline5 Then
            For Each Mem As npoPackVAVReheatMember In Members
                Mem.Damper.Name = String.Format(rm.GetString("FMT_NameDamper"), Mem.Zone.Name)
                ' Copy positions come from the member's index: member 0 uses components 3 and 4,
                ' member 1 uses 5 and 6, and member 2 uses 7 and 8. Dampers sit at odd positions
                ' and zones at even ones, and the order of Members decides which copy each zone
                ' writes into.
                Dim TDamper1 As TPD.Damper = Mem.Damper.Export(TCompGroup.GetComponent(2 + Members.IndexOf(Mem) * 2 + 1), False)
                Dim TSysZone As TPD.SystemZone = Mem.Zone.Export(TCompGroup.GetComponent(2 + Members.IndexOf(Mem) * 2 + 2), False)
                Dim TRadiator As TPD.ZoneComponent = Mem.Radiator.Export(TSysZone, True)

                ' DirectCast requires the exported zone component to be a TPD.Radiator and throws
                ' otherwise. The system cooling coil's design condition is added to each member
                ' radiator's duty.
                If CoolingCoil.DesignCondition IsNot Nothing Then DirectCast(TRadiator, TPD.Radiator).Duty.AddDesignCondition(CoolingCoil.DesignCondition.TPDObject)
                ' Each member damper's capacity is set to its zone's floor area, read from the
                ' zone load in this system's energy centre.
                TDamper1.Capacity = Mem.Zone.GetZoneLoad(TSys.GetPlantRoom().GetEnergyCentre()).FloorArea
                ' Each pass overwrites TSys.Multiplicity, so after the loop it holds the last
                ' member's value.
                TSys.Multiplicity = Mem.Multiplicity
                ' Under UKBRStudio this block is skipped, so the zone flow sizing values keep what
                ' the zone export gave them.
                If tpdxGlobals.LaunchClient <> LaunchClientType.UKBRStudio Then
                    If Mem.FreshAirFan.FanType = FanType.Sized Then
                        ' Members with sized fans size the zone flow from their own heating and
                        ' cooling coil DeltaT values.
                        TSysZone.FlowRate.SizeValue1 = Mem.HeatingCoil.DeltaT
                        TSysZone.FlowRate.SizeValue2 = Mem.CoolingCoil.DeltaT
                    End If
                End If

            Next
        Else
            For Each Mem As sysVAVMember In Members
                Mem.Damper.Name = String.Format(rm.GetString("FMT_NameDamper"), Mem.Zone.Name)

                Dim TDamper1 As TPD.Damper = Mem.Damper.Export(TCompGroup.GetComponent(2 + Members.IndexOf(Mem) * 2 + 1), False)
                Dim TSysZone As TPD.SystemZone = Mem.Zone.Export(TCompGroup.GetComponent(2 + Members.IndexOf(Mem) * 2 + 2), False)
                Dim TRadiator As TPD.ZoneComponent = Mem.Radiator.Export(TSysZone, True)

                If CoolingCoil.DesignCondition IsNot Nothing Then DirectCast(TRadiator, TPD.Radiator).Duty.AddDesignCondition(CoolingCoil.DesignCondition.TPDObject)

                TDamper1.Capacity = Mem.Zone.GetZoneLoad(TSys.GetPlantRoom().GetEnergyCentre()).FloorArea
                TSys.Multiplicity = Mem.Multiplicity
                If tpdxGlobals.LaunchClient <> LaunchClientType.UKBRStudio Then
                    If Mem.FreshAirFan.FanType = FanType.Sized Then
                        TSysZone.FlowRate.SizeValue1 = Mem.HeatingCoil.DeltaT
                        TSysZone.FlowRate.SizeValue2 = Mem.CoolingCoil.DeltaT
                    End If
                End If

            Next
        End If

        ' The Or keeps the existing exchanger flags and adds the bypass damper flag, but only for
        ' UKBRStudio with RegsCountry NI.
        If tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio AndAlso Model.RegsCountry = RegsType.NI Then
            TExchanger.Flags = TExchanger.Flags Or TPD.tpdExchangerFlags.tpdExchangerHasBypassDamper
        End If

        ' This block is skipped when reached through Export, since Export calls this method only
        ' for UKBRStudio.
        If tpdxGlobals.LaunchClient <> LaunchClientType.UKBRStudio Then


            ' A sized optimiser flow switches the optimiser and fan minimums to percentages.
            ' Otherwise both fans copy the optimiser's absolute minimum fresh air rate as their
            ' minimum flow.
            If Optimiser.FlowType = FanType.Sized Then
                TOptimiser.MinFreshAirType = TPD.tpdFlowRateType.tpdMinimumPercent
                TFAF.MinimumFlowType = TPD.tpdFlowRateType.tpdMinimumPercent
                TExtractFan.MinimumFlowType = TPD.tpdFlowRateType.tpdMinimumPercent
            Else
                TFAF.MinimumFlowRate.Value = TOptimiser.MinFreshAirRate.Value
                TExtractFan.MinimumFlowRate.Value = TOptimiser.MinFreshAirRate.Value
            End If

            ' A sized supply fan makes both fans and the optimiser use sized-percent design flow.
            If FreshAirFan.FanType = tpdxEnums.FanType.Sized Then


                TFAF.DesignFlowType = TPD.tpdFlowRateType.tpdSizedPercent
                TExtractFan.DesignFlowType = TPD.tpdFlowRateType.tpdSizedPercent
                TOptimiser.DesignFlowType = TPD.tpdFlowRateType.tpdSizedPercent

            End If

        End If

    End Sub
    ''' <summary>
    ''' Builds the traditional variant. It adds an extract-side damper and drives each fan from its
    ''' own duct pressure controller. The supply damper follows zone heating, cooling and
    ''' supply-temperature signals, and coil off-coil limits are set directly. Pressure setpoints
    ''' are derived from the two fan pressures before any TPD object is made. ASHRAE systems also
    ''' get a minimum fresh air controller feeding a signal-driven supply fan, coil reset tables and
    ''' per-zone fresh air sizing.
    ''' </summary>
    Sub ExportTraditional(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        ' As in the UKBR layout, these lines overwrite the model's own extract fan flow and
        ' maximum fresh air with the supply fan flow.
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        Optimiser.MaxFreshAir = FreshAirFan.FlowRate

        Dim TSys As TPD.System

        Dim TExchanger As TPD.Exchanger
        Dim TFAF As TPD.Fan
        Dim TExtractFan As TPD.Fan
        Dim TOptimiser As TPD.Optimiser
        Dim THCoil As TPD.HeatingCoil
        Dim TCCoil As TPD.CoolingCoil
        Dim TDXCoolingCoil As TPD.DXCoil
        Dim TPHCoil As TPD.HeatingCoil

        Dim THeatMinController As TPD.Controller
        Dim THeatGroupController As TPD.Controller
        Dim TCoolMinController As TPD.Controller
        Dim TCoolGroupController As TPD.Controller
        Dim TFanPressureController As TPD.Controller
        Dim TExtractPressureController As TPD.Controller
        Dim TPassThroughController As TPD.Controller

        Dim TOptimiserController As TPD.Controller
        Dim THighLimitController As TPD.Controller
        Dim TSupplyMonitorController As TPD.Controller
        Dim TReturnMonitorController As TPD.Controller
        Dim TMixingController As TPD.Controller

        Dim TDamperFF As TPD.Damper
        Dim TDamperES As TPD.Damper
        Dim TJunction1 As TPD.Junction
        Dim TJunction2 As TPD.Junction
        Dim TJLastInSplit As TPD.Junction
        Dim TSystemZone As TPD.SystemZone
        Dim TSensArcMixing As TPD.SensorArc
        Dim TSensArcHeatGroup As TPD.SensorArc
        Dim TSensArcCoolGroup As TPD.SensorArc
        Dim TSensArcExtractPres As TPD.SensorArc
        Dim TSensArcCooling As TPD.SensorArc
        Dim TSensArcHeating As TPD.SensorArc
        Dim TSensArcNotCooling As TPD.SensorArc
        Dim SensArcSSR As TPD.SensorArc
        Dim TCtrlArcHeatCoil As TPD.ControlArc
        Dim TDuctJ1ER As TPD.Duct
        Dim TDuctHCFan As TPD.Duct
        Dim TDuctFanDamp As TPD.Duct
        Dim TDuctExTF As TPD.Duct
        Dim TDuctTOFresh As TPD.Duct
        Dim TDayType As TPD.PlantDayType

        Dim tControlLPRSystConHeating As TPD.Controller      'Heating
        Dim tControlLPRSystConCooling As TPD.Controller      'Cooling
        Dim tControlLPRSystConNotCooling As TPD.Controller      'Not Cooling
        Dim tControlLPRSystConHeatingMin As TPD.Controller      'Heating Min
        Dim tControlLPRSystConMax As TPD.Controller      'Signal Max
        Dim tControlLPRSystConCombiner As TPD.Controller      'Fan signal combiner
        Dim tControlLPRSystConMinFA As TPD.Controller      'Minimum Fresh Air


        ' The same tightest zone limits as the UKBR layout; here they feed the coil off-coil
        ' limits and the not-cooling setpoint.
        Dim ExportTHeatHigh As Double = 150
        Dim ExportTCoolLow As Double = -50
        For Each Zn As Zone In Zones
            If Zn.UpperLimit < ExportTHeatHigh Then ExportTHeatHigh = Zn.UpperLimit
            If Zn.LowerLimit > ExportTCoolLow Then ExportTCoolLow = Zn.LowerLimit
        Next
        Dim plusPressure As Double
        Dim minusPressure As Double
        ' Pf and Pe in the comments below are these supply and extract fan pressures.
        plusPressure = FreshAirFan.Pressure
        minusPressure = ExtractFan.Pressure

        Dim ESWBypassOpenPoint As Double
        Dim ESWBypassClosePoint As Double
        Dim ESWDeltaPressure As Double
        Dim varESWPressureArc As Double

        ' Worked example: Pf 600 and Pe 300 give an open point of 395, a close point of 205, a
        ' delta of 100 and a zero arc offset.
        If plusPressure > minusPressure Then
            '2/3 Pf - 5
            ESWBypassOpenPoint = plusPressure * 2 / 3 - 5
            '2/3 Pe + 5
            ESWBypassClosePoint = minusPressure * 2 / 3 + 5
            ' (Pf - Pe)/3
            ESWDeltaPressure = (plusPressure - minusPressure) / 3
            varESWPressureArc = 0
        ElseIf plusPressure = minusPressure Then
            ' With equal pressures the delta comes from the open point instead: Pf = Pe = 300
            ' gives open 195, close 205, delta (195 + 5) / 10 = 20 and an arc offset of 20.
            ESWBypassOpenPoint = plusPressure * 2 / 3 - 5
            ESWBypassClosePoint = minusPressure * 2 / 3 + 5
            ESWDeltaPressure = (ESWBypassOpenPoint + 5) / 10
            varESWPressureArc = ESWDeltaPressure
        Else
            ' When the extract pressure is higher, the offset grows by the difference: Pf 300 and
            ' Pe 450 give open 195, close 305, delta 20 and an arc offset of 20 + 450 - 300 = 170.
            ESWBypassOpenPoint = plusPressure * 2 / 3 - 5
            ESWBypassClosePoint = minusPressure * 2 / 3 + 5
            ESWDeltaPressure = (ESWBypassOpenPoint + 5) / 10
            varESWPressureArc = ESWDeltaPressure + minusPressure - plusPressure
        End If

        TSys = plant.AddSystem
        GUID = TSys.GUID
        'This needs to be set before the system is added for other information
        Select Case TypeStr
            Case rm.GetString("LBL_ASHRAESys5FullName")
                CType(CType(CType(TSys.GetPlantRoom(), TPD.IPlantRoom).GetEnergyCentre(), TPD.IEnergyCentre).DataStore, TPD.IAdditionalDataStore).SetInt("AshraeSystemType" & TSys.GUID, 5)
            Case rm.GetString("LBL_ASHRAESys7FullName")
                CType(CType(CType(TSys.GetPlantRoom(), TPD.IPlantRoom).GetEnergyCentre(), TPD.IEnergyCentre).DataStore, TPD.IAdditionalDataStore).SetInt("AshraeSystemType" & TSys.GUID, 7)
        End Select

        ' Both flags follow IsAshrae together, so every ASHRAE system here gets the sysAshraeSys7
        ' extras as well as the coil reset tables.
        Dim sysAshrae As Boolean = False
        Dim sysAshraeSys7 As Boolean = False
        If IsAshrae Then
            sysAshrae = True
            sysAshraeSys7 = True


        End If
        TCCoil = Nothing
        TDXCoolingCoil = Nothing


        TSys.Name = TypeStr & " - " & Name
        TJunction1 = TSys.AddJunction
        TJunction2 = TSys.AddJunction
        TExchanger = Exchanger.Export(TSys, True)
        TFAF = FreshAirFan.Export(TSys, True)

        TExtractFan = ExtractFan.Export(TSys, True)


        ' TDamperFF sits on the supply into the zone, and TDamperES sits on the extract run before
        ' the fan.
        TDamperFF = TSys.AddDamper
        TDamperES = TSys.AddDamper
        TSystemZone = TSys.AddSystemZone
        TOptimiser = Optimiser.Export(TSys, True)
        TJLastInSplit = TSys.AddJunction
        THCoil = HeatingCoil.Export(TSys, True)
        If Type = SystemType.sysBaseline5 Then
            TDXCoolingCoil = CoolingCoil.ExportDXCoolingCoil(TSys, True)
        Else
            TCCoil = CoolingCoil.Export(TSys, True)
        End If


        TJunction1.SetPosition(100, 110)
        TJunction2.SetPosition(100, 190)
        TExchanger.SetPosition(160, 100)
        TOptimiser.SetPosition(240, 100)
        THCoil.SetPosition(350, 100)
        If Type = SystemType.sysBaseline5 Then
            TDXCoolingCoil.SetPosition(310, 100)

        Else
            TCCoil.SetPosition(310, 100)
        End If

        TFAF.SetPosition(390, 100)
        TExtractFan.SetPosition(380, 240)
        TDamperFF.SetPosition(530, 90)
        TDamperES.SetPosition(530, 240)
        TSystemZone.SetPosition(630, 80)
        TJLastInSplit.SetPosition(240, 200)

        TExtractFan.SetDirection(TPD.tpdDirection.tpdSouth)
        TDamperES.SetDirection(TPD.tpdDirection.tpdSouth)
        TJunction2.SetDirection(TPD.tpdDirection.tpdSouth)
        TJLastInSplit.SetDirection(TPD.tpdDirection.tpdNorth)
        ' The open point sets the supply damper's drop, and later each member damper's. The close
        ' point sets the extract damper's drop and the delta the optimiser's. The arc offset is
        ' used only in the two pressure controller setpoints.
        TDamperFF.DesignPressureDrop = ESWBypassOpenPoint
        TDamperES.DesignPressureDrop = ESWBypassClosePoint
        TOptimiser.DesignPressureDrop = ESWDeltaPressure
        If Type = SystemType.sysBaseline5 Then
            ' The base cooling minimum off-coil is the lowest upper limit minus DeltaT. For
            ' ASHRAE, ClearModifiers drops any existing modifiers before one tpdAdd table is
            ' added, keyed on the fresh-air cool on/off variable. Its point at 0.5 is 5 °F (about
            ' 2.78 K) above base, and its point at 0.6 equals base. Example: base 24 - 8 = 16
            ' gives points 18.78 and 16.
            TDXCoolingCoil.MinimumOffcoil.Value = ExportTHeatHigh - CoolingCoil.DeltaT
            If sysAshrae Then
                TDXCoolingCoil.MinimumOffcoil.ClearModifiers()
                Dim mt As TPD.ProfileDataModifierTable = TDXCoolingCoil.MinimumOffcoil.AddModifierTable
                mt.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdAdd
                mt.Clear()
                mt.SetVariable(1, TPD.tpdProfileDataVariableType.tpdValueTypeFreshAirCoolOnOff)
                mt.AddPoint(0.5, ExportTHeatHigh - CoolingCoil.DeltaT + tpdxMisc.DeltaT_CfromF(5.0))
                mt.AddPoint(0.6, ExportTHeatHigh - CoolingCoil.DeltaT)

            End If

        Else
            ' Applies the same base value and ASHRAE reset table as the DX branch to the ordinary
            ' cooling coil.
            TCCoil.MinimumOffcoil.Value = ExportTHeatHigh - CoolingCoil.DeltaT
            If sysAshrae Then
                TCCoil.MinimumOffcoil.ClearModifiers()
                Dim mt As TPD.ProfileDataModifierTable = TCCoil.MinimumOffcoil.AddModifierTable
                mt.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdAdd
                mt.Clear()
                mt.SetVariable(1, TPD.tpdProfileDataVariableType.tpdValueTypeFreshAirCoolOnOff)
                mt.AddPoint(0.5, ExportTHeatHigh - CoolingCoil.DeltaT + tpdxMisc.DeltaT_CfromF(5.0))
                mt.AddPoint(0.6, ExportTHeatHigh - CoolingCoil.DeltaT)

            End If
        End If
        ' The heating maximum off-coil is the highest lower limit plus DeltaT, the same value the
        ' UKBR layout uses as its heat temperature setpoint.
        THCoil.MaximumOffcoil.Value = ExportTCoolLow + HeatingCoil.DeltaT
        If PreHeatCoil.Enabled Then
            TPHCoil = PreHeatCoil.Export(TSys, True)
            TPHCoil.SetPosition(130, 100)
            TDuctJ1ER = TSys.AddDuct(TJunction1, 1, TPHCoil, 1)
            TSys.AddDuct(TPHCoil, 1, TExchanger, 1)

        Else
            TDuctJ1ER = TSys.AddDuct(TJunction1, 1, TExchanger, 1)
        End If
        TSys.AddDuct(TExchanger, 1, TOptimiser, 1)
        If Type = SystemType.sysBaseline5 Then
            TSys.AddDuct(TOptimiser, 1, TDXCoolingCoil, 1)
            TSys.AddDuct(TDXCoolingCoil, 1, THCoil, 1)
        Else
            TSys.AddDuct(TOptimiser, 1, TCCoil, 1)
            TSys.AddDuct(TCCoil, 1, THCoil, 1)

        End If

        TDuctHCFan = TSys.AddDuct(THCoil, 1, TFAF, 1)
        TDuctFanDamp = TSys.AddDuct(TFAF, 1, TDamperFF, 1)
        TSys.AddDuct(TDamperFF, 1, TSystemZone, 1)
        ' Extract air passes TDamperES before the fan. TDuctExTF now ends at that damper, and the
        ' extract pressure controller senses it.
        TDuctExTF = TSys.AddDuct(TSystemZone, 1, TDamperES, 1)
        TDuctExTF.AddNode(680, 110)
        TDuctExTF.AddNode(680, 260)
        TSys.AddDuct(TDamperES, 1, TExtractFan, 1)

        TDuctTOFresh = TSys.AddDuct(TExtractFan, 1, TJLastInSplit, 1)
        TDuctTOFresh.AddNode(250, 250)
        TSys.AddDuct(TJLastInSplit, 1, TExchanger, 2)
        TSys.AddDuct(TJLastInSplit, 1, TOptimiser, 2)
        TSys.AddDuct(TExchanger, 2, TJunction2, 1)

        'Create the controllers

        THeatMinController = TSys.AddController()
        ' Twelve controllers are always created here; the combiner and minimum fresh air
        ' controllers are added later only for ASHRAE.
        THeatMinController.Name = rm.GetString("LBL_HeatMin")
        THeatGroupController = TSys.AddController()
        THeatGroupController.Name = rm.GetString("LBL_HeatGroup")
        TCoolMinController = TSys.AddController()
        TCoolMinController.Name = rm.GetString("LBL_CoolMin")
        TCoolGroupController = TSys.AddController()
        TCoolGroupController.Name = rm.GetString("LBL_CoolGroup")
        TFanPressureController = TSys.AddController()
        TFanPressureController.Name = rm.GetString("LBL_FanPresure")
        TExtractPressureController = TSys.AddController()
        TExtractPressureController.Name = rm.GetString("LBL_ExtractPresure")
        TPassThroughController = TSys.AddController()
        TPassThroughController.Name = rm.GetString("LBL_PassThrough")

        tControlLPRSystConHeating = TSys.AddController()
        tControlLPRSystConHeating.Name = rm.GetString("LBL_Heating")
        tControlLPRSystConCooling = TSys.AddController()
        tControlLPRSystConCooling.Name = rm.GetString("LBL_Cooling")
        tControlLPRSystConNotCooling = TSys.AddController()
        tControlLPRSystConNotCooling.Name = rm.GetString("LBL_NotCooling")
        tControlLPRSystConHeatingMin = TSys.AddController()
        tControlLPRSystConHeatingMin.Name = rm.GetString("LBL_HeatingMin")
        tControlLPRSystConMax = TSys.AddController()
        tControlLPRSystConMax.Name = rm.GetString("LBL_Max")

        THeatMinController.SetPosition(370, 180)
        THeatGroupController.SetPosition(540, 180)
        TCoolMinController.SetPosition(330, 200)
        TCoolGroupController.SetPosition(570, 200)
        TFanPressureController.SetPosition(440, 140)
        TExtractPressureController.SetPosition(460, 280)
        TPassThroughController.SetPosition(320, 30)
        tControlLPRSystConHeating.SetPosition(600, 140)
        tControlLPRSystConCooling.SetPosition(620, 160)
        tControlLPRSystConNotCooling.SetPosition(510, 160)
        tControlLPRSystConHeatingMin.SetPosition(570, 140)
        tControlLPRSystConMax.SetPosition(540, 140)

        'Sort out the control arcs this can be delicate

        TCtrlArcHeatCoil = THeatMinController.AddControlArc(THCoil)
        ' The coil chains are shorter than in the UKBR layout: each minimum controller drives its
        ' coil and chains straight to its zone group controller, with no temperature controller or
        ' combiner in between.
        TCtrlArcHeatCoil.AddNode(360, 190)
        TCtrlArcHeatCoil = THeatMinController.AddChainArc(THeatGroupController)
        TCtrlArcHeatCoil.AddNode(380, 190)
        If Type = SystemType.sysBaseline5 Then
            TCtrlArcHeatCoil = TCoolMinController.AddControlArc(TDXCoolingCoil)
        Else
            TCtrlArcHeatCoil = TCoolMinController.AddControlArc(TCCoil)
        End If
        TCtrlArcHeatCoil.AddNode(320, 210)
        TCtrlArcHeatCoil = TCoolMinController.AddChainArc(TCoolGroupController)
        TCtrlArcHeatCoil.AddNode(340, 210)
        ' Each fan gets its own pressure controller, rather than the shared fan signal of the UKBR
        ' layout.
        TCtrlArcHeatCoil = TFanPressureController.AddControlArc(TFAF)
        TCtrlArcHeatCoil.AddNode(410, 150)
        TCtrlArcHeatCoil = TExtractPressureController.AddControlArc(TExtractFan)
        TCtrlArcHeatCoil.AddNode(420, 290)
        TCtrlArcHeatCoil = TPassThroughController.AddControlArc(TExchanger)
        TCtrlArcHeatCoil.AddNode(180, 40)
        ' Damper chain: the max controller drives the supply damper and chains to the cooling
        ' controller and the heating-min combiner. The heating-min combiner chains to the heating
        ' and not-cooling controllers.
        TCtrlArcHeatCoil = tControlLPRSystConHeatingMin.AddChainArc(tControlLPRSystConHeating)
        TCtrlArcHeatCoil.AddNode(580, 150)
        TCtrlArcHeatCoil = tControlLPRSystConHeatingMin.AddChainArc(tControlLPRSystConNotCooling)
        TCtrlArcHeatCoil.AddNode(580, 170)
        TCtrlArcHeatCoil = tControlLPRSystConMax.AddChainArc(tControlLPRSystConCooling)
        TCtrlArcHeatCoil.AddNode(550, 170)
        TCtrlArcHeatCoil = tControlLPRSystConMax.AddChainArc(tControlLPRSystConHeatingMin)
        TCtrlArcHeatCoil.AddNode(550, 150)
        TCtrlArcHeatCoil = tControlLPRSystConMax.AddControlArc(TDamperFF)

        TSensArcHeatGroup = THeatGroupController.AddSensorArcToComponent(TSystemZone, 1)
        TSensArcHeatGroup.AddNode(645, 190)

        TSensArcCoolGroup = TCoolGroupController.AddSensorArcToComponent(TSystemZone, 1)
        TSensArcCoolGroup.AddNode(645, 210)

        ' The extract pressure controller reads TDuctExTF, the duct between the zone and the
        ' extract damper, on a set sensor port.
        TSensArcExtractPres = TExtractPressureController.AddSensorArc(TDuctExTF)
        TSensArcExtractPres.SensorPort = 728 + 50
        TSensArcExtractPres.AddNode(630, 290)

        TSensArcCooling = tControlLPRSystConCooling.AddSensorArcToComponent(TSystemZone, 1)
        TSensArcCooling.AddNode(645, 170)

        TSensArcHeating = tControlLPRSystConHeating.AddSensorArcToComponent(TSystemZone, 1)
        TSensArcHeating.AddNode(645, 150)
        ' The not-cooling controller reads the supply duct after the fan, not the zone.
        TSensArcNotCooling = tControlLPRSystConNotCooling.AddSensorArc(TDuctFanDamp)
        TSensArcNotCooling.SensorPort = 825 + 50

        SensArcSSR = TPassThroughController.AddSensorArc(TDuctHCFan)
        SensArcSSR.AddNode(380, 40)

        'Set up some defaults for the controllers

        'Set up the Heat Min Controller
        THeatMinController.ControlType = TPD.tpdControlType.tpdSPlusMProp

        'Set up the heat group controller 
        THeatGroupController.ControlType = TPD.tpdControlType.tpdSingleProportional
        ' Here the heat group setpoint is 0, where the UKBR layout uses 0.5, with the same band
        ' and minimum preset.
        THeatGroupController.Setpoint = 0
        THeatGroupController.Band = 0.5
        THeatGroupController.Gradient = -1
        THeatGroupController.Max = 1
        THeatGroupController.Min = 0
        THeatGroupController.SensorArc1 = TSensArcHeatGroup
        THeatGroupController.SensorType = TPD.tpdSensorType.tpdZoneProportional
        THeatGroupController.SensorPresetType = TPD.tpdSensorPresetType.tpdMinimum

        'Set up the Cool Min Controller
        TCoolMinController.ControlType = TPD.tpdControlType.tpdMaxProp

        'Set up the cool group controller 
        TCoolGroupController.ControlType = TPD.tpdControlType.tpdSingleProportional
        ' In this layout the cool minimum controller uses tpdMaxProp, and the cool group
        ' controller has setpoint 0 with the maximum preset.
        TCoolGroupController.Setpoint = 0
        TCoolGroupController.Band = 0.5
        TCoolGroupController.Gradient = 1
        TCoolGroupController.Max = 1
        TCoolGroupController.Min = 0
        TCoolGroupController.SensorArc1 = TSensArcCoolGroup
        TCoolGroupController.SensorType = TPD.tpdSensorType.tpdZoneProportional
        TCoolGroupController.SensorPresetType = TPD.tpdSensorPresetType.tpdMaximum

        'Set up the extract pressure controller
        TExtractPressureController.ControlType = TPD.tpdControlType.tpdSingleProportional
        TExtractPressureController.SensorType = TPD.tpdSensorType.tpdAirExtractTemp
        ' The setpoint sits 10 above the arc offset, with a band of 5: an offset of 0 gives 10,
        ' and an offset of 170 gives 180.
        TExtractPressureController.Setpoint = varESWPressureArc + 10
        TExtractPressureController.Band = 5
        TExtractPressureController.Gradient = 1
        TExtractPressureController.Min = 0
        TExtractPressureController.Max = 1
        TExtractPressureController.SensorArc1 = TSensArcExtractPres

        ' The damper max controller uses tpdMaxProp and the heating-min combiner uses
        ' tpdSPlusMProp, matching the chain wired above.
        tControlLPRSystConMax.ControlType = TPD.tpdControlType.tpdMaxProp
        tControlLPRSystConHeatingMin.ControlType = TPD.tpdControlType.tpdSPlusMProp

        'Set up the heating and cooling controllers
        tControlLPRSystConHeating.ControlType = TPD.tpdControlType.tpdSingleProportional
        ' The heating and cooling controllers both read the zone with setpoint 0 and band 0.5.
        ' They differ in preset (minimum or maximum) and gradient (-1 or +1), and both output
        ' 0..1.
        tControlLPRSystConHeating.SensorType = TPD.tpdSensorType.tpdZoneProportional
        tControlLPRSystConHeating.SensorPresetType = TPD.tpdSensorPresetType.tpdMinimum
        tControlLPRSystConHeating.Setpoint = CDbl(0)
        tControlLPRSystConHeating.Band = 0.5
        tControlLPRSystConHeating.Gradient = -1
        tControlLPRSystConHeating.Min = 0
        tControlLPRSystConHeating.Max = 1
        tControlLPRSystConHeating.SensorArc1 = TSensArcHeating


        tControlLPRSystConCooling.ControlType = TPD.tpdControlType.tpdSingleProportional
        tControlLPRSystConCooling.SensorType = TPD.tpdSensorType.tpdZoneProportional
        tControlLPRSystConCooling.SensorPresetType = TPD.tpdSensorPresetType.tpdMaximum
        tControlLPRSystConCooling.Setpoint = CDbl(0)
        tControlLPRSystConCooling.Band = 0.5
        tControlLPRSystConCooling.Gradient = 1
        tControlLPRSystConCooling.Min = 0
        tControlLPRSystConCooling.Max = 1
        tControlLPRSystConCooling.SensorArc1 = TSensArcCooling


        tControlLPRSystConNotCooling.ControlType = TPD.tpdControlType.tpdSingleProportional
        tControlLPRSystConNotCooling.SensorType = TPD.tpdSensorType.tpdAirInsertTemp
        ' The setpoint is one below the highest lower zone limit: 21 gives 20.
        tControlLPRSystConNotCooling.Setpoint = ExportTCoolLow - 1
        tControlLPRSystConNotCooling.Band = 0.5
        tControlLPRSystConNotCooling.Gradient = 1
        tControlLPRSystConNotCooling.Min = 0
        tControlLPRSystConNotCooling.Max = 1
        tControlLPRSystConNotCooling.SensorArc1 = TSensArcNotCooling

        'Setup the passthrough Controller
        TPassThroughController.ControlType = TPD.tpdControlType.tpdPassThrough
        TPassThroughController.Setpoint = 0
        TPassThroughController.SensorArc1 = SensArcSSR

        tControlLPRSystConCombiner = Nothing
        tControlLPRSystConMinFA = Nothing
        ' ASHRAE extras. The minimum fresh air controller senses zone fresh air and is chained
        ' under the damper max controller, so fresh air demand can also open the damper. A new max
        ' combiner chains to the damper max controller, and the supply fan controller becomes
        ' signal-proportional on that combiner, with setpoint 0.99, band 0.09 and a floor of 0.1.
        If sysAshraeSys7 Then
            tControlLPRSystConMinFA = TSys.AddController()
            tControlLPRSystConMinFA.Name = rm.GetString("LBL_MinFreshAir")
            tControlLPRSystConMinFA.SetPosition(570, 140)
            tControlLPRSystConMinFA.SensorArc1 = tControlLPRSystConMinFA.AddSensorArcToComponent(TSystemZone, 1)
            tControlLPRSystConMax.AddChainArc(tControlLPRSystConMinFA)
            tControlLPRSystConMinFA.SensorType = TPD.tpdSensorType.tpdZoneFreshAir
            tControlLPRSystConMinFA.Setpoint = 0
            tControlLPRSystConMinFA.Band = 1
            tControlLPRSystConMinFA.Gradient = -1
            tControlLPRSystConCombiner = TSys.AddController()
            tControlLPRSystConCombiner.SetPosition(470, 140)
            tControlLPRSystConCombiner.AddChainArc(tControlLPRSystConMax)
            tControlLPRSystConCombiner.ControlType = TPD.tpdControlType.tpdMaxProp
            TFanPressureController.AddChainArc(tControlLPRSystConCombiner)
            TFanPressureController.ControlType = TPD.tpdControlType.tpdSignalProportional
            TFanPressureController.Setpoint = 0.99
            TFanPressureController.Band = 0.09
            TFanPressureController.Gradient = 1
            TFanPressureController.Min = 0.1
            TFanPressureController.Max = 1
        Else
            ' Without the extras, the supply fan controller reads the duct after the fan, with
            ' setpoint open point + arc offset + 5, band 5 and gradient -1. Example: Pf 600 and Pe
            ' 300 give 395 + 0 + 5 = 400, and Pf = Pe = 300 gives 195 + 20 + 5 = 220.
            Dim TSensArcFanPres As TPD.SensorArc = TFanPressureController.AddSensorArc(TDuctFanDamp)
            TSensArcFanPres.AddNode(490, 150)
            TFanPressureController.ControlType = TPD.tpdControlType.tpdSingleProportional
            TFanPressureController.SensorType = TPD.tpdSensorType.tpdAirExtractTemp
            TFanPressureController.Setpoint = ESWBypassOpenPoint + varESWPressureArc + 5
            TFanPressureController.Band = 5
            TFanPressureController.Gradient = -1
            TFanPressureController.Min = 0
            TFanPressureController.Max = 1
            TFanPressureController.SensorArc1 = TSensArcFanPres
        End If

        TOptimiserController = Nothing
        THighLimitController = Nothing
        TSupplyMonitorController = Nothing
        TReturnMonitorController = Nothing
        TMixingController = Nothing
        ' Same economiser wiring and port numbering as the UKBR layout; only the supply monitor is
        ' drawn further right.
        If IsAshrae Then
            TOptimiserController = TSys.AddController()
            THighLimitController = TSys.AddController()
            TSupplyMonitorController = TSys.AddController()
            TReturnMonitorController = TSys.AddController()
            TOptimiserController.SetPosition(270, 60)
            THighLimitController.SetPosition(200, 60)
            TSupplyMonitorController.SetPosition(370, 60)
            TReturnMonitorController.SetPosition(280, 180)
            TOptimiserController.AddControlArc(TOptimiser)
            Dim TChainArcHighLimit As TPD.ControlArc = TOptimiserController.AddChainArc(THighLimitController)
            Dim TChainArcSupply As TPD.ControlArc = TOptimiserController.AddChainArc(TSupplyMonitorController)
            Dim TChainArcReturn As TPD.ControlArc = TOptimiserController.AddChainArc(TReturnMonitorController)
            TChainArcHighLimit.AddNode(270, 70)
            TChainArcSupply.AddNode(270, 70)
            TChainArcReturn.AddNode(300, 80)
            Dim TSensArcSupplyMonitor As TPD.SensorArc = TSupplyMonitorController.AddSensorArc(TDuctHCFan)
            Dim TSensArcHighLimit As TPD.SensorArc = THighLimitController.AddSensorArc(TDuctJ1ER)
            TSensArcSupplyMonitor.AddNode(380, 70)
            TSensArcHighLimit.AddNode(140, 70)
            TOptimiserController.ControlType = TPD.tpdControlType.tpdOptimiserControl
            TChainArcHighLimit.ControlPort = 0
            TChainArcReturn.ControlPort = 1
            TChainArcSupply.ControlPort = 2
            THighLimitController.ControlType = TPD.tpdControlType.tpdSingleProportional
            THighLimitController.SensorType = TPD.tpdSensorType.tpdAirInsertTemp
            THighLimitController.Setpoint = Optimiser.HighLimitShutoff
            THighLimitController.Band = 0.01
            THighLimitController.Gradient = 1
            THighLimitController.SensorArc1 = TSensArcHighLimit
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then
                THighLimitController.Min = 1
            End If
            TReturnMonitorController.ControlType = TPD.tpdControlType.tpdPassThrough
            TReturnMonitorController.Setpoint = 0
            TReturnMonitorController.SensorType = TPD.tpdSensorType.tpdAirInsertTemp
            TReturnMonitorController.SensorArc1 = TReturnMonitorController.AddSensorArc(TDuctTOFresh)
            TSupplyMonitorController.ControlType = TPD.tpdControlType.tpdPassThrough
            TSupplyMonitorController.Setpoint = 0
            TSupplyMonitorController.SensorType = TPD.tpdSensorType.tpdAirInsertTemp
            TSupplyMonitorController.SensorArc1 = TSensArcSupplyMonitor
        ElseIf Not (tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio And Optimiser.Behaviour = MixingBoxType.MixingBox) Then
            TMixingController = TSys.AddController()
            TMixingController.SetPosition(320, 70)
            TSensArcMixing = TMixingController.AddSensorArc(TDuctHCFan)
            TSensArcMixing.AddNode(380, 80)
            TCtrlArcHeatCoil = TMixingController.AddControlArc(TOptimiser)
            TCtrlArcHeatCoil.AddNode(270, 80)
            If Optimiser.Behaviour = MixingBoxType.Optimiser Then
                TMixingController.ControlType = TPD.tpdControlType.tpdPassThrough
                TMixingController.Name = rm.GetString("LBL_PassThroughOp")
            Else
                TMixingController.ControlType = TPD.tpdControlType.tpdSingleProportional
                TMixingController.Min = 1
                TMixingController.Max = 1
            End If
            TMixingController.Setpoint = 0
            TMixingController.SensorArc1 = TSensArcMixing
        End If

        ' Day types go to the always-created controllers and to the ASHRAE ones under the same
        ' flags used to create them. The mixing controller gets them when the behaviour is not
        ' MixingBox.
        For dayIdx As Integer = 1 To doc.EnergyCentre.GetCalendar().GetDayTypeCount()
            TDayType = doc.EnergyCentre.GetCalendar().GetDayType(dayIdx)
            THeatMinController.AddDayType(TDayType)
            THeatGroupController.AddDayType(TDayType)
            TCoolMinController.AddDayType(TDayType)
            TCoolGroupController.AddDayType(TDayType)
            TPassThroughController.AddDayType(TDayType)
            TFanPressureController.AddDayType(TDayType)
            TExtractPressureController.AddDayType(TDayType)
            tControlLPRSystConHeating.AddDayType(TDayType)
            tControlLPRSystConCooling.AddDayType(TDayType)
            tControlLPRSystConNotCooling.AddDayType(TDayType)
            tControlLPRSystConHeatingMin.AddDayType(TDayType)
            tControlLPRSystConMax.AddDayType(TDayType)
            If sysAshraeSys7 Then
                tControlLPRSystConCombiner.AddDayType(TDayType)
                tControlLPRSystConMinFA.AddDayType(TDayType)
            End If
            If IsAshrae Then
                THighLimitController.AddDayType(TDayType)
                TOptimiserController.AddDayType(TDayType)
                TReturnMonitorController.AddDayType(TDayType)
                TSupplyMonitorController.AddDayType(TDayType)
            ElseIf Optimiser.Behaviour <> tpdxEnums.MixingBoxType.MixingBox Then
                TMixingController.AddDayType(TDayType)
            End If
        Next

        'Now get the Group working
        Dim cGrpCompArray(1) As TPD.SystemComponent
        ' The group template is the supply damper and system zone with seven controllers: both
        ' zone group controllers and the five damper-signal controllers.
        cGrpCompArray(0) = TDamperFF
        cGrpCompArray(1) = TSystemZone
        Dim cGrpCtrlArray(6) As TPD.Controller
        cGrpCtrlArray(0) = THeatGroupController
        cGrpCtrlArray(1) = TCoolGroupController
        cGrpCtrlArray(2) = tControlLPRSystConCooling
        cGrpCtrlArray(3) = tControlLPRSystConHeating
        cGrpCtrlArray(4) = tControlLPRSystConNotCooling
        cGrpCtrlArray(5) = tControlLPRSystConHeatingMin
        cGrpCtrlArray(6) = tControlLPRSystConMax
        If sysAshraeSys7 Then
            ' ReDim Preserve grows the array to eight elements and keeps the seven already set, so
            ' the minimum fresh air controller joins the group too.
            ReDim Preserve cGrpCtrlArray(7)
            cGrpCtrlArray(7) = tControlLPRSystConMinFA
        End If
        Dim TCompGroup As TPD.ComponentGroup = TSys.AddGroup(cGrpCompArray, cGrpCtrlArray)
        TCompGroup.SetMultiplicity(Members.Count)
        If Type = SystemType.sysBaseline5 Then
            For Each Mem As npoPackVAVReheatMember In Members
                Mem.Damper.Name = String.Format(rm.GetString("FMT_NameDamper"), Mem.Zone.Name)

                ' Uses the same slot arithmetic as the UKBR layout: member index i writes to
                ' components 2i + 3 and 2i + 4.
                Dim TDamper1 As TPD.Damper = Mem.Damper.Export(TCompGroup.GetComponent(2 + Members.IndexOf(Mem) * 2 + 1), False)
                Dim TSysZone As TPD.SystemZone = Mem.Zone.Export(TCompGroup.GetComponent(2 + Members.IndexOf(Mem) * 2 + 2), False)
                Dim TRadiator As TPD.ZoneComponent = Mem.Radiator.Export(TSysZone, True)

                If CoolingCoil.DesignCondition IsNot Nothing Then DirectCast(TRadiator, TPD.Radiator).Duty.AddDesignCondition(CoolingCoil.DesignCondition.TPDObject)

                TDamper1.Capacity = Mem.Zone.GetZoneLoad(TSys.GetPlantRoom().GetEnergyCentre()).FloorArea
                ' Member dampers take the same open-point pressure drop as the supply damper.
                TDamper1.DesignPressureDrop = ESWBypassOpenPoint
                TSys.Multiplicity = Mem.Multiplicity
                If Mem.FreshAirFan.FanType = FanType.Sized Then
                    TSysZone.FlowRate.SizeValue1 = Mem.HeatingCoil.DeltaT
                    TSysZone.FlowRate.SizeValue2 = Mem.CoolingCoil.DeltaT
                End If
                ' ASHRAE zone fresh air is sized per floor area at 0.4 cfm/ft², converted to about
                ' 2.03 l/s per m².
                If IsAshrae Then
                    TSysZone.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedPercValue
                    TSysZone.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowMethodPerM2
                    TSysZone.FreshAir.SizeValue1 = tpdxMisc.FlowPerArea_LSM2fromCFMft(0.4)
                End If
            Next
        Else
            For Each Mem As sysVAVMember In Members
                Mem.Damper.Name = String.Format(rm.GetString("FMT_NameDamper"), Mem.Zone.Name)

                Dim TDamper1 As TPD.Damper = Mem.Damper.Export(TCompGroup.GetComponent(2 + Members.IndexOf(Mem) * 2 + 1), False)
                Dim TSysZone As TPD.SystemZone = Mem.Zone.Export(TCompGroup.GetComponent(2 + Members.IndexOf(Mem) * 2 + 2), False)
                Dim TRadiator As TPD.ZoneComponent = Mem.Radiator.Export(TSysZone, True)

                If CoolingCoil.DesignCondition IsNot Nothing Then DirectCast(TRadiator, TPD.Radiator).Duty.AddDesignCondition(CoolingCoil.DesignCondition.TPDObject)

                TDamper1.Capacity = Mem.Zone.GetZoneLoad(TSys.GetPlantRoom().GetEnergyCentre()).FloorArea
                TDamper1.DesignPressureDrop = ESWBypassOpenPoint
                ' Only the sysVAVMember branch sets member dampers to a minimum-of-design flow
                ' type.
                TDamper1.MinimumFlowType = TPD.tpdFlowRateType.tpdMinimumOfDesign
                TSys.Multiplicity = Mem.Multiplicity
                If Mem.FreshAirFan.FanType = FanType.Sized Then
                    TSysZone.FlowRate.SizeValue1 = Mem.HeatingCoil.DeltaT
                    TSysZone.FlowRate.SizeValue2 = Mem.CoolingCoil.DeltaT
                End If
                If IsAshrae Then
                    TSysZone.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedPercValue
                    TSysZone.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowMethodPerM2
                    TSysZone.FreshAir.SizeValue1 = tpdxMisc.FlowPerArea_LSM2fromCFMft(0.4)
                End If
            Next
        End If


        ' The same minimum-flow rules as the UKBR layout, applied here without a client test.
        If Optimiser.FlowType = FanType.Sized Then
            TOptimiser.MinFreshAirType = TPD.tpdFlowRateType.tpdMinimumPercent
            TFAF.MinimumFlowType = TPD.tpdFlowRateType.tpdMinimumPercent
            TExtractFan.MinimumFlowType = TPD.tpdFlowRateType.tpdMinimumPercent
        Else
            TFAF.MinimumFlowRate.Value = TOptimiser.MinFreshAirRate.Value
            TExtractFan.MinimumFlowRate.Value = TOptimiser.MinFreshAirRate.Value

        End If

        If FreshAirFan.FanType = tpdxEnums.FanType.Sized Then


            TFAF.DesignFlowType = TPD.tpdFlowRateType.tpdSizedPercent
            TExtractFan.DesignFlowType = TPD.tpdFlowRateType.tpdSizedPercent
            ' The extract damper also switches to sized-percent design flow, since it exists only
            ' in this layout.
            TDamperES.DesignFlowType = TPD.tpdFlowRateType.tpdSizedPercent
            TOptimiser.DesignFlowType = TPD.tpdFlowRateType.tpdSizedPercent

        End If

    End Sub

    ''' <summary>
    ''' Starts from a new sysVAV with constructor defaults and replaces each component with a clone
    ''' bound to the new system, using the dcs and grps maps. InitComponents then re-runs so
    ''' Components lists the clones. Zones are translated through the zones dictionary by GUID, and
    ''' assigning them runs the Zones setter, which creates a member per zone. Each new member then
    ''' takes the description, radiator and damper of the matching source member.
    ''' </summary>
    Public Overrides Function Clone(zones As Generic.Dictionary(Of String, Zone), grps As Generic.Dictionary(Of BaseGroup, BaseGroup), dcs As Generic.Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim s As New sysVAV
        s.Description = Description
        s.Multiplicity = Multiplicity
        s.Name = Name
        s.GUID = GUID
        s.ExcludeFromExport = ExcludeFromExport
        s.ExtractFan = ExtractFan.Clone(s, Nothing, dcs, grps)
        s.FreshAirFan = FreshAirFan.Clone(s, Nothing, dcs, grps)
        s.Exchanger = Exchanger.Clone(s, Nothing, dcs, grps)
        s.Optimiser = Optimiser.Clone(s, Nothing, dcs, grps)
        s.HeatingCoil = HeatingCoil.Clone(s, Nothing, dcs, grps)
        s.CoolingCoil = CoolingCoil.Clone(s, Nothing, dcs, grps)
        s.PreHeatCoil = PreHeatCoil.Clone(s, Nothing, dcs, grps)
        ' Rebuilds the new system's Components, which still pointed at the constructor's default
        ' objects.
        s.InitComponents()
        Dim cln As New Collections.ObjectModel.Collection(Of Zone)
        For Each z As Zone In Me.Zones
            ' The dictionary indexer throws KeyNotFoundException if a zone's GUID has no entry.
            cln.Add(zones(z.GUID))
        Next

        ' Runs the Zones setter, which creates default members and points each zone at the new
        ' system.
        s.Zones = cln
        For Each m1 As sysVAVMember In s.Members
            ' The source member is found on this system by the new zone's GUID, so the dictionary
            ' has to map each GUID to a zone carrying that same GUID.
            Dim m2 As sysVAVMember = FindMemberByGUID(m1.Zone.GUID)
            m1.Description = m2.Description
            m1.Radiator = m2.Radiator.Clone(s, Nothing, dcs, grps)
            m1.Damper = m2.Damper.Clone(s, Nothing, dcs, grps)
            m1.Zone.System = s
            ' Refreshes the member's component list after its radiator and damper are swapped.
            m1.InitComponents()
        Next
        ' RegsObject is cloned only when present; otherwise the new system keeps its own default.
        If RegsObject IsNot Nothing Then s.RegsObject = Me.RegsObject.Clone()
        Return s
    End Function
    ''' <summary>
    ''' Attaches the occupancy schedule to the optimiser's TPD object in on/off mode, switching to
    ''' ASHRAE mode when IsAshrae. For non-UKBR clients with MixingBox behaviour, the schedule just
    ''' attached is removed, and this step comes last so it takes effect after both mode choices.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)

        Optimiser.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOnOff
        If IsAshrae Then
            Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdAshrae
        End If
        If tpdxGlobals.LaunchClient <> LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then
            Optimiser.TPDObject.RemoveSchedule()
        End If


    End Sub
    Public Overrides Sub UpdatePropertyTransferStore()
        Try
            ' With no members, Members(0) throws before anything is written and the Catch falls
            ' back to the base version. An exception raised part way leaves the values already
            ' written in place before the base method runs.
            Dim mem As sysVAVMember = Members(0)
            Me.PropertyTransferStore.SupplyFanSet = True
            PropertyTransferStore.SupplyFanSFP = FreshAirFan.SFP
            PropertyTransferStore.SupplyFanHeatGain = FreshAirFan.HeatGainFactor
            Me.PropertyTransferStore.ExtractFanSet = True
            PropertyTransferStore.ExtractFanSFP = ExtractFan.SFP
            PropertyTransferStore.ExtractFanHeatGain = ExtractFan.HeatGainFactor
            Me.PropertyTransferStore.ExchangerSet = True

            PropertyTransferStore.ExchangerSensEff = Exchanger.SensibleEfficiency
            PropertyTransferStore.ExchangerLateEff = Exchanger.LatentEfficiency

            ' The UKBR adjustment runs after all fan and exchanger values are filled in.
            If tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio Then
                Me.PropertyTransferStore.AmendForUKBR()
            End If

        Catch ex As Exception
            MyBase.UpdatePropertyTransferStore()

        End Try

    End Sub
    ''' <summary>
    ''' Copies values back only for groups whose Set flag is true. Any exception hands over to the
    ''' base version, and values already applied stay in place.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            With Me.PropertyTransferStore
                If .SupplyFanSet Then
                    FreshAirFan.SFP = .SupplyFanSFP
                    FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                End If
                If .ExtractFanSet Then
                    ExtractFan.SFP = .ExtractFanSFP
                    ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                End If
                If .ExchangerSet Then
                    Me.Exchanger.SensibleEfficiency = .ExchangerSensEff
                    Me.Exchanger.LatentEfficiency = .ExchangerLateEff
                End If

            End With


        Catch ex As Exception
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

#End Region

#Region "File Handling"
    Public Overrides Sub Serialise(ByVal node As TPDx.XmlWrapper)
        ' Makes sure a pre-heat coil exists before serialising, so there is an object to write or
        ' read into and Components includes it.
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat
            InitComponents()

        End If
        MyBase.Serialise(node)
        ' The element names are the stored keys, so renaming one changes where that component is
        ' written and read.
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField)
        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField)
        node.Serialise(Of compFan)("ExtractFan", ExtractFanField)
        node.Serialise(Of compOptimiser)("Optimiser", OptimiserField)
        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)
        node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField)
        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)
        ' After a read, Components is rebuilt from whatever the fields now hold.
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub

#End Region

End Class
