' Holds the per-zone part of a VAV system: each member owns its own zone heating and damper, while
' the pre-heat coil, fans, exchanger, optimiser and heating and cooling coils are forwarded to the
' parent sysVAV, so every member of a system sees the same shared objects. Init builds the
' member's own components, and InitComponents rebuilds the Components list from them. Serialise
' does the same rebuild after a read. A legacy radiator heat coil is held only until the Radiator
' getter converts it into zone heating.
Imports System.ComponentModel
Imports System.Xml.Serialization

Public Class sysVAVMember
    Inherits HVACSystemMember

    'Constructors
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' ParentField must be set before Init, because Init reads Parent.Zones.Count and the
    ''' forwarding properties go through MySystem.
    ''' </summary>
    Public Sub New(parent As sysVAV)
        ParentField = parent
        Call Init()
    End Sub

    'Locals
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager


    ''=======================================================================================================
    ''METHODS
    ''=======================================================================================================


    ' '=======================================================================================================
    ' 'PROPERTIES
    ' '=======================================================================================================

#Region "Locals"

    ''' <summary>
    ''' ParentField cast to sysVAV; the forwarding properties below depend on it, so they need a
    ''' member built with a parent or given one later.
    ''' </summary>
    Private ReadOnly Property MySystem As sysVAV
        Get
            Return ParentField
        End Get
    End Property

    ''' <summary>
    ''' Legacy heat coil; it becomes Nothing as soon as the Radiator getter has converted it into
    ''' ZoneHeatingField.
    ''' </summary>
    Private RadiatorField As compHeatCoil = Nothing
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private DamperField As compDamper = Nothing

    Private ZoneField As Zone = Nothing

#End Region

    Private Sub Init()

        ' Even a new member starts with a heat coil; the Radiator access two lines down converts
        ' it at once into zone heating.
        RadiatorField = New compHeatCoil(Me)
        DamperField = New compDamper()

        Radiator.Name = rm.GetString("LBL_ZoneHeating")

        Damper.Name = rm.GetString("LBL_Damper")

        InitComponents()

        'This System is compatible with BRUKL, so set settings so that they are set if necessary.
        If LaunchClient = LaunchClientType.UKBRStudio Then
            ' BRUKL defaults apply only when the parent system serves exactly one zone.
            If Parent.Zones.Count = 1 Then 'BRUKL 1 zone per system
                InitBRUKL()
            End If
        End If

    End Sub

    Public Overrides Sub InitBRUKL()

        ' Fixed compliance defaults for a VAV member; these overwrite any earlier choices whenever
        ' InitBRUKL is called.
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

        ' Clearing first lets this run again after deserialisation or cloning without listing a
        ' component twice.
        Components.Clear()
        ' Reading Radiator here also performs any pending conversion of a legacy heat coil.
        Components.Add(Radiator)
        Components.Add(DamperField)

        'Call the parent last.
        MyBase.InitComponents()

    End Sub

    ''' <summary>
    ''' Initialise multiple connected components of the same type
    ''' </summary>
    ''' <param name="type"></param>
    Public Overrides Sub InitSpecial(type As InitType)
        ' Both owned components get the same init type, so they stay consistent with each other.
        Radiator.InitSpecial(type)
        Damper.InitSpecial(type)
    End Sub

    ''' <summary>
    ''' Reference to the corresponding zone from the parent system's collection of zones.
    ''' </summary>
    ''' <returns></returns>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
            ' The coil belongs to the system; setting it through one member replaces it for all
            ' members.
            Return MySystem.PreHeatCoil
        End Get
        Set(value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Damper")>
    Public Property Damper() As compDamper
        Get
            Return DamperField
        End Get
        Set(value As compDamper)
            DamperField = value
        End Set
    End Property

    ''' <summary>
    ''' Zone heating. A legacy radiator coil is converted to zone heating on first access.
    ''' </summary>
    ''' <returns></returns>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ZoneHeating")>
    Public Property Radiator() As compZoneHeating
        Get
            ' Lazy conversion: with no zone heating but a legacy coil, the coil is wrapped and
            ' dropped; with neither, a blank zone heating is created, so the getter never returns
            ' Nothing.
            If ZoneHeatingField Is Nothing Then
                If RadiatorField IsNot Nothing Then
                    ZoneHeatingField = New compZoneHeating(RadiatorField)
                    RadiatorField = Nothing
                Else
                    ZoneHeatingField = New compZoneHeating(Me)
                End If
            End If
            Return ZoneHeatingField
        End Get
        Set(value As compZoneHeating)
            ZoneHeatingField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan() As compFan
        Get
            Return MySystem.ExtractFan
        End Get
        Set(value As compFan)
            MySystem.ExtractFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_FreshAirFan")>
    Public Property FreshAirFan() As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set(value As compFan)
            MySystem.FreshAirFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger() As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(value As compExchanger)
            MySystem.Exchanger = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser() As compOptimiser
        Get
            Return MySystem.Optimiser
        End Get
        Set(value As compOptimiser)
            MySystem.Optimiser = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return MySystem.HeatingCoil
        End Get
        Set(value As compHeatCoil)
            MySystem.HeatingCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil() As compCoolCoil
        Get
            Return MySystem.CoolingCoil
        End Get
        Set(value As compCoolCoil)
            MySystem.CoolingCoil = value
        End Set
    End Property

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        If LaunchClient <> LaunchClientType.UKBRStudio Then
            ' Outside the UKBRStudio client the zone heating's TPD object loses its schedule;
            ' under that client the schedule is left as it is.
            Radiator.TPDObject.RemoveSchedule()
        End If
    End Sub

    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)

        'Serialize attributes
        MyBase.Serialise(node)

        'Serialize members
        node.Serialise("Radiator", RadiatorField)
        ' Both fields are written; on read an older file may fill only RadiatorField, which
        ' InitComponents below then converts via Radiator.
        node.Serialise("ZoneHeating", ZoneHeatingField)
        node.Serialise("Damper", DamperField)

        ' The zone is stored as an index into the project's zone list and restored through
        ' SetZone.
        node.SerialiseIndex("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)

        'Initialise components on deserialisation.
        If node.Type = XmlWrapper.WRType.Read Then
            ' Rebuilds Components from whatever was just read, so the list matches the loaded
            ' fields.
            InitComponents()
        End If
    End Sub
End Class
