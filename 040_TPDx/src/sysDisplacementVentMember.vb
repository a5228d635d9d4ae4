' Models one member of a displacement ventilation system, built from an exchanger, fresh-air and
' extract fans, terminal cooling and heating coils, a preheat coil and zone heating, served to one
' zone. Init creates and names these parts, sets fan defaults, then InitComponents copies them
' into the inherited Components list in a fixed order before the base class adds its own.
' InitSpecial passes an initialisation type to every part and then applies member-level fan
' overrides. Serialise handles each part under a fixed node name and stores the zone as an index
' into the project's zone list.
Imports System.Resources

Public Class sysDisplacementVentMember
    Inherits HVACSystemMember

    'Assigned via Property
    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private ZoneField As Zone = Nothing

    Private rm As ResourceManager = My.Resources.ResourceManager
    ''' <summary>
    ''' Runs no Init, so every component field stays Nothing except those that the PreHeatCoil and
    ''' ZoneHeating getters create on first access.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal bNotional As Boolean)
        MyBase.New()
        Init(bNotional)
    End Sub

    Public Sub New(ByVal parent As sysDisplacementVent, Optional ByVal bNotional As Boolean = False)
        MyBase.New()
        ' The parent is stored before Init because Init reads Parent.Zones to decide whether to
        ' apply the BRUKL defaults.
        Me.ParentField = parent
        Init(bNotional)
    End Sub

    Private ReadOnly Property MyParent() As sysDisplacementVent
        Get
            Return CType(Parent, sysDisplacementVent)
        End Get
    End Property

    Private Sub Init(ByVal bNotional As Boolean)
        ExchangerField = New compExchanger()
        FreshAirFanField = New compFan(Me, False, True, True)
        ExtractFanField = New compFan(Me, False, True, True)
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)
        ZoneHeatingField = New compZoneHeating(Me)

        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
        CoolingCoilField.Name = rm.GetString("LBL_TerminalCoolingCoil")
        HeatingCoilField.Name = rm.GetString("LBL_TerminalHeatingCoil")
        ZoneHeatingField.Name = rm.GetString("LBL_ZoneHeating")

        ' Each fan gets its own specific fan power and is marked Sized, giving 1.2 for fresh air
        ' and 0.9 for extract. A Notional InitSpecial later lowers these to 1.0 and 0.8.
        FreshAirFanField.SFP = 1.2
        FreshAirFan.FanType = tpdxEnums.FanType.Sized

        ExtractFanField.SFP = 0.9
        ExtractFan.FanType = tpdxEnums.FanType.Sized

        InitComponents()
        ' The BRUKL defaults apply only when launched from UKBRStudio and the parent serves
        ' exactly one zone. A member with no parent skips them.
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            If Parent IsNot Nothing AndAlso Parent.Zones.Count = 1 Then
                InitBRUKL()
            End If
        End If
    End Sub

    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx.hvacType.Ccpcbdv
        PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.VCccwc
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBaocs
    End Sub

    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        ' Each component is initialised first, so the Notional SFP values set below override
        ' anything the fans' own InitSpecial assigned.
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        ZoneHeating.InitSpecial(type)

        Select Case type
            Case tpdxEnums.InitType.Notional
                FreshAirFan.SFP = 1.0
                ExtractFan.SFP = 0.8
        End Select
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first lets this run repeatedly, as Serialise does, without adding the same
        ' component twice.
        Me.Components.Clear()
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        ' This goes through the property rather than the field, so a missing preheat coil is
        ' created here instead of adding Nothing to the list.
        Components.Add(PreHeatCoil)
        Components.Add(ZoneHeatingField)
        MyBase.InitComponents()
    End Sub

    <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_FreshAirFan")>
    Public Property FreshAirFan() As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
            ' The coil is created lazily, so callers and InitComponents never receive Nothing even
            ' after the parameterless constructor.
            If PreHeatCoilField Is Nothing Then
                PreHeatCoilField = New compPreHeat()
            End If
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(value As compExchanger)
            ExchangerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_ZoneHeating")>
    Public Property ZoneHeating() As compZoneHeating
        Get
            ' Besides creating the object on demand, this getter restores a blank name and re-adds
            ' the object to Components if absent. Reading the property therefore keeps the list
            ' consistent.
            If ZoneHeatingField Is Nothing Then
                ZoneHeatingField = New compZoneHeating(Me)
            End If
            If ZoneHeatingField.Name = "" Then
                ZoneHeatingField.Name = rm.GetString("LBL_ZoneHeating")
            End If
            If Not Components.Contains(ZoneHeatingField) Then Components.Add(ZoneHeatingField)
            Return ZoneHeatingField
        End Get
        Set(value As compZoneHeating)
            ZoneHeatingField = value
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

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' Only the two fans follow the occupancy schedule. The coils, exchanger and zone heating
        ' keep whatever schedule they already have.
        FreshAirFan.TPDObject.SetSchedule(sched)
        ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' Exists as a callback for SerialiseIndex, which resolves the stored zone index back to a
    ''' Zone.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub


    Public Overrides Sub Serialise(node As XmlWrapper)

        ' This makes sure a preheat coil exists, and on write is in Components, before the component
        ' nodes are handled.
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat()
            If node.Type <> XmlWrapper.WRType.Read Then
                InitComponents()
            End If
        End If
        ' The base class state is handled before this member's own components.
        MyBase.Serialise(node)
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField)
        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField)
        node.Serialise(Of compFan)("ExtractFan", ExtractFanField)
        node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField)
        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)
        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)
        node.Serialise(Of compZoneHeating)("ZoneHeating", ZoneHeatingField)

        ' The zone is stored by its position in TheProject.Zones, not as a full node, so on read
        ' it resolves to the project's existing Zone object.
        node.SerialiseIndex(Of Zone)("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)

        If node.Type = Xml.XmlNodeType.None Then
            ' For this node type, Components is rebuilt from the fields just serialised so the
            ' list matches them.
            InitComponents()
        End If
    End Sub


End Class
