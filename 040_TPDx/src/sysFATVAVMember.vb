' Represents one zone's branch of a sysFATVAV system. Each member owns its own zone heating coil,
' damper and terminal fan, while the central components (pre-heat coil, extract and fresh-air
' fans, exchanger, optimiser, heating and cooling coils) pass straight through to the parent, so
' every member of the same system shares those instances. The parent-taking constructor builds and
' names the owned components and registers them in Components. Serialise reads or writes those
' components and the zone, and rebuilds Components after a read.
Imports System.Resources

Public Class sysFATVAVMember
    Inherits HVACSystemMember

    ''' <summary>
    ''' Creates a member with no parent and no owned components. The pass-through properties read
    ''' ParentField, so they fail until a parent is assigned.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal parent As sysFATVAV)
        ' The parent must be set before Init, because Init reads Parent.Zones.
        ParentField = parent
        Init()
    End Sub

    Private ReadOnly Property MySystem As sysFATVAV
        Get
            Return ParentField
        End Get
    End Property

    ''' <summary>
    ''' The components are created before InitComponents so that it adds real instances rather than
    ''' Nothing.
    ''' </summary>
    Private Sub Init()
        RadiatorField = New compHeatCoil(Me)
        TerminalFanField = New compFan(Me, True, False, False)
        DamperField = New compDamper
        Radiator.Name = rm.GetString("LBL_ZoneHeating")
        DamperField.Name = rm.GetString("LBL_Damper")
        TerminalFanField.Name = rm.GetString("LBL_TerminalFan")
        ' The terminal fan defaults to an SFP of 0.6 and is sized by air changes per hour.
        TerminalFanField.SFP = 0.6
        TerminalFanField.FanType = tpdxEnums.FanType.AirChangesPerHour
        InitComponents()
        ' Compliance defaults are applied only when the launch client is UKBRStudio and the parent
        ' system has exactly one zone. In every other case the classification types keep whatever
        ' values the base class gives them.
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            If Parent.Zones.Count = 1 Then
                InitBRUKL()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets a fixed combination of compliance classification types for this system kind.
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

    Public Overrides Sub InitComponents()
        ' Clearing first stops duplicate entries when this runs again, once from Init and again
        ' after a Serialise read. The owned components go in before the base class adds its own.
        Components.Clear()

        Components.Add(Radiator)
        Components.Add(DamperField)
        Components.Add(TerminalFanField)
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' No special initialisation is needed for any InitType.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
    End Sub

#Region " Components "

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal Value As Zone)
            ZoneField = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes go to the parent system. Assigning a coil here replaces it for every member
    ''' of that system.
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

    ''' <summary>
    ''' Serialise passes this as a callback, which assigns the zone resolved while reading.
    ''' </summary>
    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)

        MyBase.Serialise(node)

        ' These key strings identify the elements in saved data. Renaming them stops existing
        ' files from loading their components.
        node.Serialise(Of compHeatCoil)("Radiator", RadiatorField)
        node.Serialise(Of compDamper)("Damper", DamperField)
        node.Serialise(Of compFan)("TerminalFan", TerminalFanField)

        ' The zone is resolved against the project-wide zone list, so the project's zones must be
        ' available when this member is read.
        node.SerialiseIndex(Of Zone)("Zone", tpdxGlobals.TheProject.Zones, ZoneField, AddressOf SetZone)

        ' A read replaces the component fields, so Components is rebuilt to point at the new
        ' instances instead of the old ones.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub

#Region " Private Properties "

    Private RadiatorField As compHeatCoil = Nothing
    Private DamperField As compDamper = Nothing
    Private TerminalFanField As compFan = Nothing
    Private ZoneField As Zone = Nothing
    ''' <summary>
    ''' Supplies the localised display names assigned in Init.
    ''' </summary>
    Private rm As ResourceManager = My.Resources.ResourceManager
#End Region

End Class
