' Holds one zone of a natural-ventilation system together with the zone heating component that
' serves it. The heating object sits in the inherited Components list, which InitComponents
' rebuilds from the current field. It therefore has to be rerun whenever ZoneHeating is replaced
' or loaded, and sysNatVent and Serialise both do so.
Imports TPD

Public Class sysNatVentMember
    Inherits HVACSystemMember
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private ZoneField As Zone = Nothing

    Public Sub New(ByVal parentSystem As sysNatVent)
        MyBase.New(parentSystem)
        Init()
    End Sub
    Private Sub Init()
        ZoneHeatingField = New compZoneHeating(Me)

        ZoneHeatingField.Name = RM.GetString("LBL_ZoneHeating")

        InitComponents()

        ' The preset applies only when the parent holds exactly one zone at construction.
        ' sysNatVent.AddZone adds the zone before creating its member, so via that path only the
        ' first zone's member gets it.
        If LCUKBR() AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If
    End Sub

    ''' <summary>
    ''' Overwrites each classification selector with a fixed value for this system kind, replacing
    ''' whatever it held.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx2021.HvacType.CentralHeatingUsingWaterRadiators
        PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx2021.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NoCentralMechVentAssociated
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        HeatRecType.Type = hvacTypeHeatRec.NoHeatRecAssociated
    End Sub
    Public Overrides Sub InitComponents()
        ' Clearing first keeps the list at exactly one entry, however often this runs.
        Components.Clear()
        Components.Add(ZoneHeatingField)
        MyBase.InitComponents()
    End Sub

    Public Overrides Sub InitSpecial(initType As tpdxEnums.InitType)
        ZoneHeating.InitSpecial(initType)
    End Sub
#Region "Public Properties"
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
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ZoneHeating")>
    Public Property ZoneHeating As compZoneHeating
        Get
            Return ZoneHeatingField
        End Get
        Set(value As compZoneHeating)
            ZoneHeatingField = value
        End Set
    End Property
#End Region
    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y
    End Sub


    ''' <summary>
    ''' The zone is written as a reference into Project.Zones and handed back through SetZone on
    ''' read.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)


        'ZoneHeating
        node.Serialise("ZoneHeating", ZoneHeatingField, Me)

        'Zone
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)

        'This call will initialise the components based on the isLoading property of node. So it needs to be last.
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()

    End Sub


    ''' <summary>
    ''' Any component that is not a radiator is ignored and leaves MonthlyHeating unchanged.
    ''' Otherwise the radiator is bound to ZoneHeating before its demand is read from it.
    ''' </summary>
    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
        'ZoneHeating
        Dim tpdZoneHeating = TryCast(tpdComp, TPD.Radiator)
        If tpdZoneHeating IsNot Nothing Then
            ZoneHeating.TPDObject = tpdZoneHeating
            MonthlyHeating = ZoneHeating.getHeatingDemandFromRad
        End If
    End Sub
End Class
