''' <summary>
''' Represents one zone's member of a sysMechVentRecirc system. Only zone heating and a damper
''' belong to each member, and they make up its Components. The preheat coil, extract and supply
''' fans, exchanger, optimiser and heating coil properties read and write the parent system's
''' objects, so a change made through any member is seen by all members of that system. Init creates
''' the two owned components and, under LCUKBR() with a single-zone parent, calls InitBRUKL.
''' Serialise stores the zone as an index into the parent project's zones.
''' </summary>
Public Class sysMechVentRecircMember
    Inherits HVACSystemMember


    Private ZoneHeatingField As compZoneHeating = Nothing
    Private DamperField As compDamper = Nothing

    Private ZoneField As Zone = Nothing

    Private ReadOnly Property MySystem() As sysMechVentRecirc
        Get
            ' DirectCast throws InvalidCastException when ParentField is not a sysMechVentRecirc.
            Return DirectCast(ParentField, sysMechVentRecirc)
        End Get
    End Property

    Public Sub New(ByVal parent As sysMechVentRecirc)
        MyBase.New(parent)
        Call Init()
    End Sub

    Private Sub Init()
        ZoneHeatingField = New compZoneHeating(Me)
        DamperField = New compDamper(Me)
        ZoneHeatingField.Name = RM.GetString("LBL_ZoneHeating")
        InitComponents()
        ' AndAlso skips the zone count when LCUKBR() is false, and InitBRUKL runs only when the
        ' parent has exactly one zone.
        If LCUKBR() AndAlso Parent.Zones.Count = 1 Then InitBRUKL()
    End Sub

    Public Overrides Sub InitBRUKL()
        Me.HVACType.Type = TPDx2021.HvacType.CentralHeatingUsingAirDistribution
        PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx2021.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.VCCCACLessEqual750
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvho
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub

    Public Overrides Sub InitComponents()

        ' Components holds only the member-owned heating and damper, in that order; the shared
        ' system components are not listed. Clearing first stops repeated calls from duplicating
        ' entries.
        MyBase.Components.Clear()
        MyBase.Components.Add(ZoneHeatingField)
        MyBase.Components.Add(DamperField)
        MyBase.InitComponents()

    End Sub

    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)


    End Sub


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


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
            ' Forwards to the parent system, so every member of one system shares the same preheat
            ' coil.
            Return MySystem.PreHeatCoil
        End Get
        Set(ByVal value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Damper")>
    Public Property Damper() As compDamper
        Get
            Return DamperField
        End Get
        Set(ByVal value As compDamper)
            DamperField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ZoneHeating")>
    Public Property ZoneHeating() As compZoneHeating
        Get
            Return ZoneHeatingField
        End Get
        Set(ByVal value As compZoneHeating)
            ZoneHeatingField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan() As compFan
        Get
            ' Like the other system-level properties around it, this reads and writes the parent's
            ' single object, shared by all members.
            Return MySystem.ExtractFan
        End Get
        Set(ByVal value As compFan)
            MySystem.ExtractFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan() As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set(ByVal value As compFan)
            MySystem.FreshAirFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger() As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(ByVal value As compExchanger)
            MySystem.Exchanger = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser() As compOptimiser
        Get
            Return MySystem.Optimiser
        End Get
        Set(ByVal value As compOptimiser)
            MySystem.Optimiser = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return MySystem.HeatingCoil
        End Get
        Set(ByVal value As compHeatCoil)
            MySystem.HeatingCoil = value
        End Set
    End Property

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)

        ' The passed schedule is ignored. Instead the zone heating's TPD object has its schedule
        ' removed, and a TPDObject of Nothing would throw NullReferenceException.
        ZoneHeating.TPDObject.RemoveSchedule()
    End Sub

    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y

    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("ZoneHeating", ZoneHeatingField, Me)
        node.Serialise("Damper", DamperField, Me)
        ' Zones are resolved through Parent.Project.Zones, and SetZone is the callback that
        ' restores the field on read.
        node.SerialiseIndex("Zone", Parent.Project.Zones, ZoneField, AddressOf SetZone)

        ' Rebuilds Components after a read so it holds the loaded heating and damper objects.
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub

    Public Overrides Sub RetreieveHeatingDemandResults(ByVal tpdComp As TPD.SystemComponent)
        Dim tmp As TPD.Radiator = TryCast(tpdComp, TPD.Radiator)
        ' Only a radiator is accepted. It becomes the zone heating's TPD object, and the monthly
        ' heating demand is read back from it.
        If tmp IsNot Nothing Then
            ZoneHeating.TPDObject = tmp
            MonthlyHeating = ZoneHeating.getHeatingDemandFromRad()
        End If

    End Sub


End Class
