' Models one member of a constant-air-volume rooftop system: seven components (exchanger,
' optimiser, fresh-air and extract fans, cooling, heating and pre-heat coils) and the zone it
' serves. The parent-taking constructor creates, names and configures the components, then
' registers them in the inherited Components list. The parameterless constructor leaves them unset
' so that Serialise can fill them on read. Components is built from the current field values, so
' InitComponents must run again after the fields change, as Serialise does after reading.
Imports System.CodeDom

Public Class sysCAVRooftopMember
    Inherits HVACSystemMember

    Private ExchangerField As compExchanger = Nothing
    Private OptimiserField As compOptimiser = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing
    Private ZoneField As Zone = Nothing

    ''' <summary>
    ''' No parent is set and the component fields stay Nothing until Serialise reads them and
    ''' rebuilds Components.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' ParentField must be set before Init, because Init reads Parent.Zones to decide whether to
    ''' apply the BRUKL defaults.
    ''' </summary>
    Public Sub New(parent As sysCAVRooftop)
        MyBase.New()
        ParentField = parent
        Init()
    End Sub

    ''' <summary>
    ''' Field initializers run after MyBase.New and before the rest of the constructor body, so rm
    ''' is ready when Init calls GetString.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager


    ''' <summary>
    ''' Display names come from resource strings; the exchanger and fan figures are defaults set
    ''' before the components are registered.
    ''' </summary>
    Private Sub Init()
        Me.Exchanger = New compExchanger
        Me.Optimiser = New compOptimiser
        Me.FreshAirFan = New TPDx.compFan(Me, False, True, False)
        Me.ExtractFan = New TPDx.compFan(Me, False, True, False)
        Me.CoolingCoil = New compCoolCoil(Me)
        Me.HeatingCoil = New compHeatCoil(Me)

        Exchanger.Name = rm.GetString("LBL_Exchanger")
        Optimiser.Name = rm.GetString("LBL_MixingBox")
        FreshAirFan.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFan.Name = rm.GetString("LBL_ExtractFan")
        CoolingCoil.Name = rm.GetString("LBL_TerminalCoolingCoil")
        HeatingCoil.Name = rm.GetString("LBL_TerminalHeatingCoil")

        Exchanger.SensibleEfficiency = 0.7

        FreshAirFan.SFP = 1.2
        FreshAirFan.FanType = tpdxEnums.FanType.Sized

        ExtractFan.SFP = 0.9
        ExtractFan.FanType = tpdxEnums.FanType.Sized

        ' The pre-heat coil is not created here; its getter creates it when InitComponents reads
        ' the property.
        InitComponents()

        ' The defaults apply only for the UKBRStudio client and a parent with exactly one zone;
        ' otherwise the configuration types keep their base values.
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If

    End Sub

    ''' <summary>
    ''' Sets each configuration selector to one fixed combination and leaves the components
    ''' untouched.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx.hvacType.Cvsffar
        PumpConfigType.Type = enumPumpConfig.CSP
        Me.DemandControlType.Type = TPDx.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvihchr
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first stops repeated calls from duplicating entries, and the Add order fixes
        ' the order of Components. PreHeatCoil is read through its property, so Nothing is never
        ' added for it.
        Components.Clear()
        Components.Add(ExchangerField)
        Components.Add(OptimiserField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        Components.Add(PreHeatCoil)
        ' These flags are set again on every rebuild, including after a read.
        CoolingCoil.HasSetpoint = True
        HeatingCoil.HasSetpoint = True

        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Does nothing for any init type.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)

    End Sub

    <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_FreshAirFan")>
    Public Property FreshAirFan As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(value As compExchanger)
            ExchangerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser As compOptimiser
        Get
            Return OptimiserField
        End Get
        Set(value As compOptimiser)
            OptimiserField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            ' Because of this check, the getter never returns Nothing, even after Nothing has been
            ' assigned.
            If PreHeatCoilField Is Nothing Then
                PreHeatCoilField = New compPreHeat
            End If
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' The optimiser's TPD object gets the occupancy schedule, with a mode that leaves it
        ' inactive at start.
        Optimiser.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOptimiserScheduleModeInactiveAtStart

        ' Outside UKBRStudio, an optimiser behaving as a plain mixing box has the schedule removed
        ' again.
        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then
            Optimiser.TPDObject.RemoveSchedule() 'because 1)mix box has no schedule() and TPDOBject class has set one (BUG)
        End If
    End Sub

    ''' <summary>
    ''' Passed to SerialiseIndex as the callback that stores the zone resolved from the project's
    ''' zone list.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        ' PreHeatCoilField can still be Nothing here. Creating it, and on write rebuilding Components
        ' before the base call, keeps the component list in step with the seven components written below.
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat
            If node.Type <> XmlWrapper.WRType.Read Then
                InitComponents()
            End If
        End If

        ' Base data comes first. The component nodes follow in this fixed order under these
        ' element names, which reading and writing share.
        MyBase.Serialise(node)

        node.Serialise("Exchanger", ExchangerField)
        node.Serialise("Optimiser", OptimiserField)
        node.Serialise("FreshAirFan", FreshAirFanField)
        node.Serialise("ExtractFan", ExtractFanField)
        node.Serialise("CoolingCoil", CoolingCoilField)
        node.Serialise("HeatingCoil", HeatingCoilField)
        node.Serialise("PreHeatCoil", PreHeatCoilField)
        ' The zone is stored as an index into the project's Zones rather than as a nested object.
        node.SerialiseIndex("Zone", tpdxGlobals.TheProject.Zones, ZoneField, AddressOf SetZone)

        ' After a read the fields hold the newly read objects, so Components is rebuilt to match
        ' them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub
End Class
