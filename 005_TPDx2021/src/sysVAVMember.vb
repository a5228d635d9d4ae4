' Holds one zone of a VAV system. The zone heating and damper belong to the member and are listed
' in its Components, which InitComponents rebuilds. The preheat coil, fans, exchanger, optimiser
' and air-side coils are pass-through properties to the parent sysVAV. Setting one of these on any
' member therefore replaces the single component seen by all members of that system. Construction,
' serialisation and results retrieval follow the same pattern as the natural-ventilation member,
' with the damper handled alongside the heating.
Imports TPD

Public Class sysVAVMember
    Inherits HVACSystemMember
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private DamperField As compDamper = Nothing
    Private ZoneField As Zone = Nothing

    Public Sub New(ByVal parentSystem As sysVAV)
        MyBase.New(parentSystem)
        Init()
    End Sub
    ''' <summary>
    ''' Typed view of the inherited parent, used by every pass-through property below.
    ''' </summary>
    Private ReadOnly Property MySystem As sysVAV
        Get
            Return ParentField
        End Get
    End Property

    Private Sub Init()
        ZoneHeatingField = New compZoneHeating(Me)
        DamperField = New compDamper(Me)
        ZoneHeatingField.Name = RM.GetString("LBL_ZoneHeating")
        DamperField.Name = RM.GetString("LBL_Damper")
        InitComponents()

        ' Same rule as the natural-ventilation member: the preset applies only when the parent's
        ' zone list holds exactly one zone at construction.
        If LCUKBR() AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If
    End Sub

    ''' <summary>
    ''' Differs from the natural-ventilation preset only in the HVAC type, cooling, fan and heat
    ''' recovery values. The other seven selectors get the same values.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx2021.HvacType.SingleDuctVAV
        PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem

        DemandControlType.Type = TPDx2021.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.VCCCACLessEqual750
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvhc
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub
    Public Overrides Sub InitComponents()
        ' The order is heating then damper. Clearing first stops repeated calls from duplicating
        ' either entry.
        Components.Clear()
        Components.Add(ZoneHeatingField)
        Components.Add(DamperField)
        MyBase.InitComponents()
    End Sub

    Public Overrides Sub InitSpecial(initType As tpdxEnums.InitType)
        ' Radiator is the property over the zone heating field, so both member-owned components
        ' get the same init type.
        Radiator.InitSpecial(initType)
        Damper.InitSpecial(initType)
    End Sub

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
    ''' <summary>
    ''' Reads through to the parent system each time, so the value is never held on the member.
    ''' </summary>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            Return MySystem.PreHeatCoil
        End Get
        Set(value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Damper")>
    Public Property Damper As compDamper
        Get
            Return DamperField
        End Get
        Set(value As compDamper)
            DamperField = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the same zone heating field that Serialise handles under the name ZoneHeating; only
    ''' the property name differs.
    ''' </summary>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ZoneHeating")>
    Public Property Radiator As compZoneHeating
        Get
            Return ZoneHeatingField
        End Get
        Set(value As compZoneHeating)
            ZoneHeatingField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan As compFan
        Get
            Return MySystem.ExtractFan
        End Get
        Set(value As compFan)
            MySystem.ExtractFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set(value As compFan)
            MySystem.FreshAirFan = value
        End Set
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(value As compExchanger)
            MySystem.Exchanger = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser As compOptimiser
        Get
            Return MySystem.Optimiser
        End Get
        Set(value As compOptimiser)
            MySystem.Optimiser = value
        End Set
    End Property
    ''' <summary>
    ''' Air side heating coil
    ''' </summary>
    ''' <value>The heating coil.</value>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return MySystem.HeatingCoil
        End Get
        Set(value As compHeatCoil)
            MySystem.HeatingCoil = value
        End Set
    End Property

    ''' <summary>
    ''' Air side cooling coil
    ''' </summary>
    ''' <value>The cooling coil.</value>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return MySystem.CoolingCoil
        End Get
        Set(value As compCoolCoil)
            MySystem.CoolingCoil = value
        End Set
    End Property


    ''' <summary>
    ''' Works on the TPD objects bound to the radiator and damper, so both must be set before this
    ''' runs. The radiator's schedule is removed, and the damper follows sched instead.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As PlantSchedule)
        Radiator.TPDObject.RemoveSchedule()
        Damper.TPDObject.SetSchedule(sched)
    End Sub

    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y
    End Sub


    ''' <summary>
    ''' Reading and writing run these same calls in the same order: heating, then damper, then zone.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        'ZoneHeating
        node.Serialise("ZoneHeating", ZoneHeatingField, Me)

        'Damper
        node.Serialise("Damper", DamperField, Me)

        'Zone
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)

        'This call will initialise the components based on the isLoading property of node. So it needs to be last.
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub

    ''' <summary>
    ''' Only a radiator component updates MonthlyHeating. The damper and the shared parts play no
    ''' part in the heating demand read here.
    ''' </summary>
    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
        'ZoneHeating
        Dim tpdZoneHeating = TryCast(tpdComp, TPD.Radiator)
        If tpdZoneHeating IsNot Nothing Then
            Radiator.TPDObject = tpdZoneHeating
            MonthlyHeating = Radiator.getHeatingDemandFromRad
        End If
    End Sub
End Class
