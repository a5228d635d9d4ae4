''' <summary>
''' Holds one zone's share of an extract-only system: a zone, an extract fan and zone heating, with
''' Components listing the fan and then the heating. Init gives the fan the air-changes-per-hour
''' type and SFP 0.3. Under LCUKBR() it sets the fan's extra option 4 and, for a single-zone parent,
''' calls InitBRUKL. Serialise stores the zone as an index into the project's zones and rebuilds
''' Components on read, and heating results arrive through RetreieveHeatingDemandResults.
''' </summary>
Public Class sysExtractOnlyMember
    Inherits HVACSystemMember

    Public Sub New(ByVal parent As sysExtractOnly)
        MyBase.New(parent)
        Call Init()
    End Sub

    Public Sub New(ByVal parent As sysExtractOnly_v1)
        ' Wraps the old system in a sysExtractOnly built by its conversion constructor and uses
        ' that as parent.
        Me.New(New sysExtractOnly(parent.Project, parent))
    End Sub

    Private Sub Init()
        ExtractFan = New compFan(Me, True, True, True)
        ZoneHeating = New compZoneHeating(Me)
        ExtractFan.Name = RM.GetString("LBL_ExtractFan")
        ZoneHeating.Name = RM.GetString("LBL_ZoneHeating")
        ExtractFan.FanType = tpdxEnums.FanType.AirChangesPerHour
        ExtractFan.SFP = 0.3

        InitComponents()
        If LCUKBR() Then
            ExtractFan.SetExtraOption(4, True)
            ' The count already includes the zone being added, because AddZone and the Zones
            ' setter fill Zones first. So only the member of a system with a single zone gets
            ' these settings.
            If Me.Parent.Zones.Count = 1 Then InitBRUKL()
        End If

    End Sub

    Public Overrides Sub InitBRUKL()
        Me.HVACType.Type = TPDx2021.HvacType.CentralHeatingUsingWaterRadiators
        PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx2021.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NoCentralMechVentAssociated
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NBlsevssa
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        HeatRecType.Type = hvacTypeHeatRec.NoHeatRecAssociated
    End Sub

    Private _ZoneHeating As compZoneHeating
    Private _ExtractFan As compFan

    Public Overrides Sub InitComponents()

        ' Clearing first stops repeated calls from duplicating entries. The property setters do
        ' not touch Components, so this must run again after ExtractFan or ZoneHeating is
        ' replaced.
        MyBase.Components.Clear()
        MyBase.Components.Add(ExtractFan)
        MyBase.Components.Add(ZoneHeating)
        MyBase.InitComponents()

    End Sub
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)


    End Sub
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ZoneHeating")>
    Public Property ZoneHeating() As compZoneHeating
        Get
            Return _ZoneHeating
        End Get
        Set(ByVal value As compZoneHeating)
            _ZoneHeating = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan() As compFan
        Get
            Return _ExtractFan
        End Get
        Set(ByVal value As compFan)
            _ExtractFan = value
        End Set
    End Property

    Private ZoneField As Zone = Nothing

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal value As Zone)
            ZoneField = value
        End Set
    End Property
    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y
    End Sub


    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("Fan", ExtractFan, Me)
        node.Serialise("ZoneHeating", ZoneHeating, Me)

        ' The zone is written as an index into Project.Zones and restored through SetZone.
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)

        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub

    Public Overrides Sub RetreieveHeatingDemandResults(ByVal tpdComp As TPD.SystemComponent)
        Dim tmp As TPD.Radiator = TryCast(tpdComp, TPD.Radiator)
        ' A component that is not a radiator leaves TPDObject and MonthlyHeating unchanged.
        If tmp IsNot Nothing Then
            ZoneHeating.TPDObject = tmp
            MonthlyHeating = ZoneHeating.getHeatingDemandFromRad()
        End If



    End Sub

End Class
