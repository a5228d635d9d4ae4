''' <summary>
''' Models one member of a constant-volume rooftop air system that owns seven plant components: a
''' heat exchanger, a mixing-box optimiser, supply and extract fans, and cooling, heating and
''' pre-heat coils. Construction creates and labels the components, sets their default performance
''' values, and registers them in the inherited Components list through InitComponents. When LCUKBR
''' holds and the parent has exactly one zone, it also fills in a fixed set of HVAC type selections.
''' Serialise writes or reads each component and the zone index, then rebuilds the component list
''' after a read. After a simulation, RetreieveResults checks the system GUID and takes the monthly
''' heating demand from the matching heating coil.
''' </summary>
Public Class sysCAVRooftopMember
    Inherits HVACSystemMember


    Public Sub New(parent As sysCAVRooftop)
        MyBase.New(parent)
        ' Init reads Parent.Zones, so it must run after the base constructor has set up the
        ' parent.
        Init()
    End Sub

    Private Sub Init()
        ' Each component is created with this member as its owner; names and defaults are applied
        ' only once all seven exist.
        ExchangerField = New compExchanger(Me, False)
        OptimiserField = New compOptimiser(Me)
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)
        PreHeatCoilField = New compPreHeat(Me)


        ExchangerField.Name = RM.GetString("LBL_Exchanger")
        OptimiserField.Name = RM.GetString("LBL_MixingBox")
        FreshAirFanField.Name = RM.GetString("LBL_SupplyFan")
        ExtractFanField.Name = RM.GetString("LBL_ExtractFan")
        CoolingCoilField.Name = RM.GetString("LBL_TerminalCoolingCoil")
        HeatingCoilField.Name = RM.GetString("LBL_TerminalHeatingCoil")
        PreHeatCoilField.Name = RM.GetString("LBL_PreHeatCoil")
        ' The defaults are a sensible efficiency of 0.7 and SFP values of 1.0 for the supply fan
        ' and 0.6 for the extract fan, with both fans of the Sized type.
        Exchanger.SensibleEfficiency = 0.7
        FreshAirFanField.SFP = 1.0
        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.SFP = 0.6
        ExtractFan.FanType = tpdxEnums.FanType.Sized
        ' This must come after the fields are assigned, or the Components list would receive
        ' Nothing entries.
        Call InitComponents()

        If LCUKBR() Then
            ' With zero or several zones, the type selections stay at whatever the base class left
            ' them.
            If Parent.Zones.Count = 1 Then
                Call InitBRUKL()
            End If
        End If

    End Sub
    Public Overrides Sub InitBRUKL()
        Me.HVACType.Type = TPDx2021.HvacType.ConstantVolumeSystemFixedFreshAirRate
        Me.PumpConfigType.Type = EnumPumpConfig.CSP
        Me.DemandControlType.Type = TPDx2021.DemandControlType.None
        Me.CoolingConfigType.Type = hvacTypeCooling.Pacsdt 'Capacity Control - Systems with No Previous BRUKL Result
        Me.DHWConfigType.Type = hvacTypeDHW.DFng 'Fuel - Gas All DHW is generated  by Gas Generators
        Me.HeatingConfigType.Type = hvacTypeHeating.BNBNG 'Fuel Only n Gas , Biomass or LPG
        Me.HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        Me.FanType.Type = hvacTypeFan.NBcmvhc
        'List combobox entries not automatically intiated, so selecting type for validation
        Me.ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        Me.ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem

        ' The heat recovery type is set separately from the fan and zone fan types above.
        Me.HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub
    Public Overrides Sub InitComponents()

        ' Clearing first lets this method run more than once, in the constructor and after every
        ' read in Serialise, without duplicating entries.
        Me.Components.Clear()
        Me.Components.Add(ExchangerField)
        Me.Components.Add(OptimiserField)
        Me.Components.Add(FreshAirFanField)
        Me.Components.Add(ExtractFanField)
        Me.Components.Add(CoolingCoilField)
        Me.Components.Add(HeatingCoilField)
        Me.Components.Add(PreHeatCoilField)
        ' Only the two terminal coils get setpoints here; the pre-heat coil is left unchanged.
        CoolingCoil.HasSetpoint = True
        HeatingCoil.HasSetpoint = True
        MyBase.InitComponents()

    End Sub

    ''' <summary>
    ''' No extra initialisation is done for any InitType.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
    End Sub

#Region "Components"

    Private ExchangerField As compExchanger = Nothing
    Private OptimiserField As compOptimiser = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing

#Region "Fans"

    ''' <summary>
    ''' The setters of these component properties replace only the backing field; the Components
    ''' list keeps the old object until InitComponents runs again.
    ''' </summary>
    <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan() As compFan

        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
        End Set
    End Property
#End Region

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger() As compExchanger

        Get
            Return ExchangerField
        End Get
        Set(value As compExchanger)
            ExchangerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser() As compOptimiser
        Get
            Return OptimiserField
        End Get
        Set(value As compOptimiser)
            OptimiserField = value
        End Set
    End Property


    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil() As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The zone is held apart from the components and can be set through the Zone property or
    ''' through SetZone.
    ''' </summary>
    Private ZoneField As Zone = Nothing
    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property

#Region "Abstract Overrides"

    ''' <summary>
    ''' The schedule is always attached first, and the schedule mode is set as well.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        Optimiser.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.ScheduleMode = CType(1, TPD.tpdOptimiserScheduleMode)
        'if no schedule reference
        If Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then _
            Optimiser.TPDObject.RemoveSchedule()
    End Sub


#End Region

    ''' <summary>
    ''' Serves as the callback that SerialiseIndex uses to assign the zone it resolves on read.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' Each component is written or read under a fixed key name, after the base member's data.
        node.Serialise("Exchanger", ExchangerField, Me)
        node.Serialise("Optimiser", OptimiserField, Me)
        node.Serialise("FreshAirFan", FreshAirFanField, Me)
        node.Serialise("ExtractFan", ExtractFanField, Me)
        node.Serialise("CoolingCoil", CoolingCoilField, Me)
        node.Serialise("HeatingCoil", HeatingCoilField, Me)
        node.Serialise("PreHeatCoil", PreHeatCoilField, Me)
        ' The zone is stored as its index in Project.Zones rather than as a full object.
        node.SerialiseIndex("Zone", Project.Zones, ZoneField,
        AddressOf SetZone)
        ' Reading replaces the component fields, so the Components list is rebuilt to point at the
        ' newly loaded objects.
        If node.Type = XmlWrapper.WRType.Read Then
            Call InitComponents() 'create from file
        End If
    End Sub
    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
        Dim tpdHeatingCoil As TPD.HeatingCoil
        ' If tpdComp is Nothing or is not a heating coil, nothing changes and MonthlyHeating keeps
        ' its earlier value.
        tpdHeatingCoil = TryCast(tpdComp, TPD.HeatingCoil)
        If tpdHeatingCoil IsNot Nothing Then
            ' The coil's TPDObject is rebound to the result component before its demand is read.
            HeatingCoil.TPDObject = tpdHeatingCoil
            MonthlyHeating = HeatingCoil.getHeatingDemandFromHeatingCoil()
        End If
    End Sub

    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        ' A GUID mismatch throws before any results are read, so results from another system can
        ' never be stored here.
        If Not tpdSystem.GUID = GUID Then
            Throw New Exception("Retreiving Results for the incorrect air side system!")
        End If

        ' The heating coil is found within the system by its own GUID.
        RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(HeatingCoil.GUID))
    End Sub
End Class
