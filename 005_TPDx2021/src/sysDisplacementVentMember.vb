' Models one displacement-ventilation system member built from seven components: a heat exchanger,
' supply and extract fans, cooling and heating coils, a pre-heat coil and zone heating. The
' constructor creates and names these components, then registers them in the inherited Components
' list through InitComponents. Serialise reads and writes the same component fields and rebuilds
' Components after a read. RetreieveResults pulls the heating-coil and zone-heating components
' from the matching TPD system and sums their monthly heating demand into MonthlyHeating.
Imports System.ComponentModel
Imports System.Xml.Serialization

Public Class sysDisplacementVentMember
    Inherits HVACSystemMember
    ''' <summary>
    ''' Backing fields for the component properties below; Init fills them, and InitComponents
    ''' copies the same objects into Components.
    ''' </summary>
    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private ZoneField As Zone = Nothing
    ''' <summary>
    ''' Returns the inherited Parent typed as the owning sysDisplacementVent.
    ''' </summary>
    Private ReadOnly Property MyParent() As sysDisplacementVent
        Get
            Return Parent
        End Get
    End Property
    Public Sub New(parent As sysDisplacementVent)
        ' The base constructor runs first, so Parent is already set when Init reads Parent.Zones.
        MyBase.New(parent)
        Init()
    End Sub
    Private Sub Init()
        ExchangerField = New compExchanger(Me, False)
        FreshAirFanField = New compFan(Me,False,True,True)
        ExtractFanField = New compFan(Me, False, True, True)
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)
        ZoneHeatingField = New compZoneHeating(Me)
        PreHeatCoilField = New compPreHeat(Me)
        ' Display names come from resource strings, not from the fields themselves.
        ExchangerField.Name = RM.GetString("LBL_Exchanger")
        FreshAirFanField.Name = RM.GetString("LBL_SupplyFan")
        ExtractFanField.Name = RM.GetString("LBL_ExtractFan")
        CoolingCoilField.Name = RM.GetString("LBL_TerminalCoolingCoil")
        HeatingCoilField.Name = RM.GetString("LBL_TerminalHeatingCoil")
        ZoneHeatingField.Name = RM.GetString("LBL_ZoneHeating")
        PreHeatCoilField.Name = RM.GetString("LBL_PreHeatCoil")

        ' Default specific fan powers: 1 for the supply fan and 0.6 for the extract fan, both fans
        ' sized.
        FreshAirFanField.SFP = 1
        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.SFP = 0.6
        ExtractFan.FanType = tpdxEnums.FanType.Sized
        ' Components must be registered before the optional InitBRUKL call below.
        InitComponents()
        ' The InitBRUKL defaults apply only when LCUKBR() is true and the parent system has
        ' exactly one zone.
        If LCUKBR() AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If
    End Sub
    ''' <summary>
    ''' Sets each inherited configuration selector to a fixed preset for this system type.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx2021.HvacType.ChilledCeilingOrPassiveChilledBeamsDisplacementVent
        PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx2021.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.VCCCWCLessEqual750
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvhc
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        HeatRecType.Type = hvacTypeHeatRec.PHE

    End Sub
    ''' <summary>
    ''' Passes the init type to every component first, so the fan SFP values set below override
    ''' whatever the fans set for themselves.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        ZoneHeating.InitSpecial(type)
        PreHeatCoil.InitSpecial(type)
        Select Case type
            ' For Notional the fans get SFP 1.0 and 0.8; any other type keeps the SFP values the
            ' components now hold.
            Case tpdxEnums.InitType.Notional
                FreshAirFan.SFP = 1.0
                ExtractFan.SFP = 0.8
            Case Else

        End Select
    End Sub
    Public Overrides Sub InitComponents()
        ' Clearing first lets this run repeatedly (for example after each read) without
        ' duplicating entries; the order matches the order used in Serialise.
        Components.Clear()
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        Components.Add(PreHeatCoilField)
        Components.Add(ZoneHeatingField)


        MyBase.InitComponents()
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
    <OurCategory("LBL_Components"), OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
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


    <OurCategory("LBL_Components"), OurDisplayName("LBL_ZoneHeating")>
    Public Property ZoneHeating As compZoneHeating
        Get
            Return ZoneHeatingField
        End Get
        Set(value As compZoneHeating)
            ZoneHeatingField = value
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

    ''' <summary>
    ''' Only the two fans receive the occupancy schedule; the coils, exchanger and zone heating are
    ''' left unchanged.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        FreshAirFan.TPDObject.SetSchedule(sched)
        ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' Passed as the setter callback to SerialiseIndex, so a read can restore the zone reference.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    ''' <summary>
    ''' One method serves both directions; node.Type decides whether the fields are written or
    ''' replaced from the node.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("Exchanger", ExchangerField, Me)
        node.Serialise("FreshAirFan", FreshAirFanField, Me)
        node.Serialise("ExtractFan", ExtractFanField, Me)
        node.Serialise("CoolingCoil", CoolingCoilField, Me)
        node.Serialise("HeatingCoil", HeatingCoilField, Me)
        node.Serialise("PreHeatCoil", PreHeatCoilField, Me)
        node.Serialise("ZoneHeating", ZoneHeatingField, Me)
        ' The zone is stored as its index in Project.Zones rather than as a nested object.
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)


        ' A read may replace the component fields with new objects, so Components is rebuilt to
        ' point at them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub
    ''' <summary>
    ''' Accepts either a TPD heating coil or a radiator; for any other component, or Nothing, both
    ''' casts fail and MonthlyHeating is not changed.
    ''' </summary>
    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
        Dim myheat = TryCast(tpdComp, TPD.HeatingCoil)
        Dim myrad = TryCast(tpdComp, TPD.Radiator)
        Dim _DemandArray As Array = Nothing
        If myheat IsNot Nothing Then
            ' The TPD object is stored on the matching component before its demand is read, since
            ' the getter reads through that component.
            HeatingCoil.TPDObject = myheat
            _DemandArray = HeatingCoil.getHeatingDemandFromHeatingCoil
        End If

        If myrad IsNot Nothing Then
            ZoneHeating.TPDObject = myrad
            _DemandArray = ZoneHeating.getHeatingDemandFromRad
        End If

        If _DemandArray IsNot Nothing Then
            If MonthlyHeating Is Nothing Then
                ' The first result is stored as the returned array itself; later results are added
                ' into it.
                MonthlyHeating = _DemandArray
            Else
                ' already got some, ADD to it

                For i = 1 To 12
                    MonthlyHeating(i) += _DemandArray(i)
                Next

            End If
        End If
    End Sub
    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        ' Results are read only from the TPD system whose GUID matches this member; any other
        ' system throws.
        If tpdSystem.GUID <> GUID Then Throw New Exception("Retreiving Results for the incorrect air side system!")
        ' Coil and zone-heating demands are looked up by their own GUIDs and summed into
        ' MonthlyHeating; this method does not reset MonthlyHeating first.
        RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(HeatingCoil.GUID))
        RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(ZoneHeating.GUID))


    End Sub

End Class
