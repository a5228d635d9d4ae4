''' <summary>
''' Models one zone's mixed-mode air-side plant, made of a heat exchanger, supply, extract and
''' terminal fans, terminal cooling and heating coils and a pre-heat coil. The constructor runs
''' Init, which builds and names each component, sets default efficiency and specific fan powers,
''' then calls InitComponents to load them into the base Components list. Serialise writes or reads
''' every component and the zone, then rebuilds Components after a read. After a simulation,
''' RetreieveResults checks the system GUID and takes monthly heating demand from the matching
''' heating coil.
''' </summary>
Public Class sysMixedModeMember
    Inherits HVACSystemMember

#Region " Fields "
    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private TerminalFanField As compFan = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing
    Private ZoneField As Zone = Nothing
#End Region

#Region " Standard Code "
    Public Sub New(parent As sysMixedMode)
        MyBase.New(parent)
        Call Init()
    End Sub
    Private Sub Init()
        ExchangerField = New compExchanger(Me, False)
        FreshAirFanField = New compFan(Me, False, True, True)
        ExtractFanField = New compFan(Me, False, True, True)
        ' The terminal fan differs from the two air-handling fans only in its last constructor
        ' argument.
        TerminalFanField = New compFan(Me, False, True, False)
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)
        PreHeatCoilField = New compPreHeat(Me)

        ExchangerField.Name = RM.GetString("LBL_Exchanger")
        FreshAirFanField.Name = RM.GetString("LBL_SupplyFan")
        ExtractFanField.Name = RM.GetString("LBL_ExtractFan")
        TerminalFanField.Name = RM.GetString("LBL_TerminalFan")
        CoolingCoilField.Name = RM.GetString("LBL_TerminalCoolingCoil")
        HeatingCoilField.Name = RM.GetString("LBL_TerminalHeatingCoil")
        PreHeatCoilField.Name = RM.GetString("LBL_PreHeatCoil")


        'defaults
        Exchanger.SensibleEfficiency = 0.7
        FreshAirFanField.SFP = 1.0
        FreshAirFan.FanType = tpdxEnums.FanType.Sized

        ExtractFanField.SFP = 0.6
        ExtractFan.FanType = tpdxEnums.FanType.Sized

        TerminalFanField.SFP = 0.5
        TerminalFanField.FanType = tpdxEnums.FanType.Sized

        ' This must come after the fields are created, because InitComponents adds the fields
        ' themselves to Components and would otherwise add Nothing.
        InitComponents()

        ' The classification defaults are applied only when tpdxMisc.LCUKBR() is true and the
        ' parent system has exactly one zone.
        If tpdxMisc.LCUKBR() AndAlso Parent.Zones.Count = 1 Then InitBRUKL()


    End Sub

    ''' <summary>
    ''' Every classification setting is overwritten with a fixed value, so calling this discards any
    ''' earlier choices for these types.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx2021.HvacType.Fancoil
        PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx2021.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvhc
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NBfcu
        HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub


    Public Overrides Sub InitComponents()
        ' Clearing first keeps repeated calls, such as the one after a Serialise read, from adding
        ' duplicate entries.
        Components.Clear()
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(TerminalFanField)
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        Components.Add(PreHeatCoilField)
        ' The base call runs only after the list is filled, so it sees all seven components in
        ' this order.
        MyBase.InitComponents()

    End Sub

    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        ' Each component applies its own special initialisation before the member-level values
        ' below, so those values are set last.
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        TerminalFan.InitSpecial(type)
        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        PreHeatCoil.InitSpecial(type)

        Select Case type
            ' For the notional case the fan powers become 1.0 for supply, 0.8 for extract and 0.3
            ' for terminal; other init types keep whatever the components set.
            Case tpdxEnums.InitType.Notional
                FreshAirFan.SFP = 1.0
                ExtractFan.SFP = 0.8
                TerminalFan.SFP = 0.3
        End Select
    End Sub
#End Region


#Region " Components "

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalFan")>
    Public Property TerminalFan As compFan
        Get
            Return TerminalFanField
        End Get
        Set(value As compFan)
            TerminalFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(value As compExchanger)
            ExchangerField = value
        End Set
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Only the fresh air and extract fans take the occupancy schedule, and both need their
    ''' TPDObject set beforehand.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        FreshAirFan.TPDObject.SetSchedule(sched)
        ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' Used as the setter callback when the zone is read back through SerialiseIndex.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Exchanger", ExchangerField, Me)
        node.Serialise("FreshAirFan", FreshAirFanField, Me)
        node.Serialise("ExtractFan", ExtractFanField, Me)
        node.Serialise("TerminalFan", TerminalFanField, Me)
        node.Serialise("CoolingCoil", CoolingCoilField, Me)
        node.Serialise("HeatingCoil", HeatingCoilField, Me)
        node.Serialise("PreHeatCoil", PreHeatCoilField, Me)
        ' The zone is saved by reference into Project.Zones instead of as a nested copy, so it
        ' resolves to the project's own zone object.
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)
        ' A read can replace the component fields with new objects, so Components is rebuilt to
        ' point at them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
        ' TryCast gives Nothing when the component is missing or is not a heating coil, and in
        ' that case MonthlyHeating is left unchanged.
        Dim hc As TPD.HeatingCoil = TryCast(tpdComp, TPD.HeatingCoil)
        If hc IsNot Nothing Then
            ' The coil is rebound to the result object before its demand is read.
            HeatingCoil.TPDObject = hc
            MonthlyHeating = HeatingCoil.getHeatingDemandFromHeatingCoil()
        End If
    End Sub

    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        ' A mismatched system aborts here, before any result is read.
        If tpdSystem.GUID <> GUID Then Throw New Exception("Retreiving Results for the incorrect air side system!")
        ' The lookup uses the heating coil's GUID, and a failed lookup is absorbed by the TryCast
        ' in RetreieveHeatingDemandResults.
        RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(HeatingCoil.GUID))
    End Sub

End Class
