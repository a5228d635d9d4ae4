' Models one zone's share of a sysPFPVAV system. The member owns a terminal heating coil (exposed
' as Radiator), a damper and a terminal fan. Its pre-heat, heating and cooling coil, fan,
' exchanger and optimiser properties read and write the parent system's shared components through
' MySystem. The constructor that takes a parent builds, names and registers the owned components.
' The parameterless constructor leaves them empty for Serialise, which rebuilds Components after
' reading.
Imports System.ComponentModel
Imports TPDTypeConverters

Public Class sysPFPVAVMember
    Inherits HVACSystemMember

#Region "Private Data"
    Private RadiatorField As compHeatCoil = Nothing
    Private DamperField As compDamper = Nothing
    Private TerminalFanField As compFan = Nothing
    Private ZoneField As Zone = Nothing
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager
#End Region

    Public Sub New()
    End Sub

    Public Sub New(ByVal parent As sysPFPVAV)
        Me.ParentField = parent
        Init()
    End Sub

    ''' <summary>
    ''' Casts the stored parent, so a parent of another type throws InvalidCastException. With no
    ''' parent, every forwarding property below fails on Nothing.
    ''' </summary>
    Private ReadOnly Property MySystem As sysPFPVAV
        Get
            Return CType(Me.ParentField, sysPFPVAV)
        End Get
    End Property

#Region "Methods"
    ''' <summary>
    ''' Components are created before InitComponents so the list holds real objects. The BRUKL
    ''' defaults are applied only for UKBRStudio and only when the parent system serves exactly one
    ''' zone.
    ''' </summary>
    Private Sub Init()
        RadiatorField = New compHeatCoil(Me)
        TerminalFanField = New compFan(Me, True, False, False)
        DamperField = New compDamper

        Radiator.Name = rm.GetString("LBL_ZoneHeating")
        DamperField.Name = rm.GetString("LBL_Damper")
        TerminalFanField.Name = rm.GetString("LBL_TerminalFan")
        TerminalFanField.SFP = 0.6
        TerminalFanField.FanType = tpdxEnums.FanType.AirChangesPerHour
        InitComponents()

        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If
    End Sub

    ''' <summary>
    ''' Sets fixed regulation classifications for this member. None depends on the member's
    ''' components or zone, so calling it again reapplies the same values.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx.hvacType.SdVAV
        PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx.DemandControlType.None

        CoolingConfigType.Type = hvacTypeCooling.VCccac
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb

        FanType.Type = hvacTypeFan.NBcmvihchr
    End Sub

    ''' <summary>
    ''' Clearing first stops repeated calls from adding duplicates, and the list always holds the
    ''' three owned components in this order. Replacing one through its property setter shows in
    ''' Components only after this runs again. The base call then sets each component's
    ''' ParentObject.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(Radiator)
        Components.Add(DamperField)
        Components.Add(TerminalFanField)
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Empty override, so the system's InitSpecial has no effect on this member.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

    End Sub
#End Region

#Region "Properties"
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

    ''' <summary>
    ''' Forwards to the parent system, so every member of the same system sees and changes one
    ''' shared pre-heat coil. The properties below that use MySystem forward the same way.
    ''' </summary>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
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
    <OurDisplayName("LBL_TerminalHeatingCoil")>
    Public Property Radiator() As compHeatCoil
        Get
            Return RadiatorField
        End Get
        Set(ByVal value As compHeatCoil)
            RadiatorField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalFan")>
    Public Property TerminalFan() As compFan
        Get
            Return TerminalFanField
        End Get
        Set(ByVal value As compFan)
            TerminalFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan() As compFan
        Get
            Return MySystem.ExtractFan
        End Get
        Set(ByVal value As compFan)
            MySystem.ExtractFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_FreshAirFan")>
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

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil() As compCoolCoil
        Get
            Return MySystem.CoolingCoil
        End Get
        Set(ByVal value As compCoolCoil)
            MySystem.CoolingCoil = value
        End Set
    End Property
#End Region

#Region "XML"
    ''' <summary>
    ''' Callback passed to SerialiseIndex so that it can assign the zone it reads.
    ''' </summary>
    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y
    End Sub
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Radiator", RadiatorField)
        node.Serialise("Damper", DamperField)
        node.Serialise("TerminalFan", TerminalFanField)
        node.SerialiseIndex(Of Zone)("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)
        ' After a read the three component fields hold new objects, so Components is rebuilt from
        ' them and re-parented. A write leaves the list as it is.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub
#End Region

End Class
