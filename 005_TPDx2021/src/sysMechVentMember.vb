''' <summary>
''' Models one zone's member of a mechanical ventilation system: a heat exchanger, supply and
''' extract fans, zone heating and a pre-heat coil, all tied to one zone. Init creates the
''' components with default values and registers them in Components. InitSpecial passes an init type
''' to each component, and for Notional it then overrides the fan SFPs. Serialise reads or writes
''' each component and stores the zone as an index, then rebuilds Components after a read. After a
''' run, results are matched to this member by GUID, and monthly heating comes from the zone heating
''' radiator.
''' </summary>
Public Class sysMechVentMember
    Inherits HVACSystemMember

    ''' <summary>
    ''' These back the component properties and stay Nothing until Init creates them.
    ''' </summary>
    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing
    ''' <summary>
    ''' Init never sets this; it is filled through the Zone property or through SetZone while
    ''' reading.
    ''' </summary>
    Private ZoneField As Zone = Nothing

    ''' <summary>
    ''' The base constructor runs first so that Parent is set, because Init reads Parent.Zones.
    ''' </summary>
    Public Sub New(parent As sysMechVent)
        MyBase.New(parent)
        Call Init()
    End Sub

    ''' <summary>
    ''' Each component must exist before it is named, given defaults or registered. The BRUKL
    ''' defaults are applied only when LCUKBR() is true and the parent has exactly one zone.
    ''' </summary>
    Private Sub Init()
        ExchangerField = New compExchanger(Me, False)
        FreshAirFanField = New compFan(Me, False, True, True)
        ExtractFanField = New compFan(Me, False, True, True)
        ZoneHeatingField = New compZoneHeating(Me)
        PreHeatCoilField = New compPreHeat(Me)

        Exchanger.Name = RM.GetString("LBL_Exchanger")
        FreshAirFan.Name = RM.GetString("LBL_SupplyFan")
        ExtractFan.Name = RM.GetString("LBL_ExtractFan")
        ZoneHeating.Name = RM.GetString("LBL_ZoneHeating")
        PreHeatCoil.Name = RM.GetString("LBL_PreHeatCoil")

        ' These are the defaults for a new member. InitSpecial(Notional) later raises them to 1
        ' and 0.8.
        FreshAirFan.SFP = 0.7
        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFan.SFP = 0.4
        ExtractFan.FanType = tpdxEnums.FanType.Sized
        Exchanger.SensibleEfficiency = 0.7
        Exchanger.HeatingOnly = True

        ' This has to follow creation, or Components would receive Nothing entries.
        Call InitComponents()
        If LCUKBR() AndAlso Parent.Zones.Count = 1 Then Call InitBRUKL()
    End Sub

    ''' <summary>
    ''' Each Part L selector gets a fixed enum value. Inside this class, it is called only from Init
    ''' under the single-zone condition.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        HVACType.type = TPDx2021.HvacType.CentralHeatingUsingWaterRadiators
        PumpConfigType.type = EnumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.type = TPDx2021.DemandControlType.None
        CoolingConfigType.type = hvacTypeCooling.VCCCACLessEqual750
        DHWConfigType.type = hvacTypeDHW.DFng
        HeatingConfigType.type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.type = hvacHeatSource.LTHWb
        FanType.type = hvacTypeFan.NBaocs
        ZoneFanTypeSupplyExtract.type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        HeatRecType.type = hvacTypeHeatRec.PHE
    End Sub

    ''' <summary>
    ''' Clearing first keeps repeated calls, such as the one after a read, from adding duplicates.
    ''' Components ends up in this order: exchanger, supply fan, extract fan, zone heating, pre-heat
    ''' coil.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(ZoneHeatingField)
        Components.Add(PreHeatCoilField)
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' The fan SFPs are set after the component calls, so for Notional these values replace
    ''' whatever the components' own InitSpecial set.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        ZoneHeating.InitSpecial(type)
        PreHeatCoil.InitSpecial(type)
        Select Case type
            Case tpdxEnums.InitType.Notional
                FreshAirFan.SFP = 1
                ExtractFan.SFP = 0.8
        End Select
    End Sub

    ''' <summary>
    ''' The setters only swap the field. Components still holds the old object until InitComponents
    ''' runs again.
    ''' </summary>
    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_SupplyFan")>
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

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property


    <OurCategory("LBL_Components"), OurDisplayName("LBL_ZoneHeating")>
    Public Property ZoneHeating As compZoneHeating
        Get
            Return ZoneHeatingField
        End Get
        Set(value As compZoneHeating)
            ZoneHeatingField = value
        End Set
    End Property

    ''' <summary>
    ''' No local state is kept here: the value is read from and written to the parent sysMechVent,
    ''' so every member of that parent shares it.
    ''' </summary>
    <OurCategory("LBL_System")>
    <System.ComponentModel.DisplayName("Part L: Fresh Air is Heated")>
    <System.ComponentModel.Description("If this value is set to true, Extract Fan Type can be disregarded.")>
    Public Property FreshAirIsHeated As Boolean
        Get
            Return CType(Parent, sysMechVent).FreshAirIsHeated
        End Get
        Set(value As Boolean)
            CType(Parent, sysMechVent).FreshAirIsHeated = value
        End Set
    End Property


    ''' <summary>
    ''' Only the two fans take the occupancy schedule here.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        FreshAirFan.TPDObject.SetSchedule(sched)
        ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' This is the callback SerialiseIndex uses to restore the zone it found in Project.Zones.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub
    ''' <summary>
    ''' The zone is stored as its index in Project.Zones rather than as a copy. After a read,
    ''' InitComponents points Components at the objects that were just read.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField, {Me})
        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField, {Me})
        node.Serialise(Of compFan)("ExtractFan", ExtractFanField, {Me})
        node.Serialise(Of compZoneHeating)("ZoneHeating", ZoneHeatingField, {Me})
        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField, {Me})
        node.SerialiseIndex(Of Zone)("Zone", Project.Zones, ZoneField, AddressOf SetZone)
        If node.Type = XmlWrapper.WRType.Read Then Call InitComponents()

    End Sub

    ''' <summary>
    ''' If the component is not a TPD.Radiator, nothing happens and MonthlyHeating keeps its
    ''' previous value. The radiator is assigned before getHeatingDemandFromRad is called, so that
    ''' call works on this radiator.
    ''' </summary>
    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
        Dim rad As TPD.Radiator = TryCast(tpdComp, TPD.Radiator)
        If rad IsNot Nothing Then
            ZoneHeating.TPDObject = rad
            MonthlyHeating = ZoneHeating.getHeatingDemandFromRad()
        End If
    End Sub

    ''' <summary>
    ''' A TPD system with a different GUID throws. Otherwise the zone heating component is looked up
    ''' by its own GUID.
    ''' </summary>
    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        If tpdSystem.GUID <> GUID Then Throw New Exception("Retreiving Results for the incorrect air side system!")
        RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(ZoneHeating.GUID))
    End Sub

End Class
