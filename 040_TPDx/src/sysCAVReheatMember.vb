' Represents one zone's part of a CAV reheat system. Each member owns its own zone-heating
' component, damper and zone link, and forwards the pre-heat, fan, exchanger, optimiser and coil
' properties to the parent sysCAVReheat, so all members share one set of air-side components.
' Constructing with a parent builds the owned parts, then InitComponents fills Components with
' Radiator and the damper. Serialise reads or writes the owned fields and, on read, rebuilds
' Components so it holds the loaded objects.
Imports TPDx.tpdxEnums

Public Class sysCAVReheatMember
    Inherits HVACSystemMember

    ''' <summary>
    ''' Used only by the Radiator getter, which wraps it into a compZoneHeating once and then sets
    ''' it back to Nothing.
    ''' </summary>
    Private RadiatorField As compHeatCoil
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private DamperField As compDamper = Nothing
    Private ZoneField As Zone = Nothing

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Leaves the parent and components unset; on read, Serialise fills the fields and calls
    ''' InitComponents, whose Radiator getter creates a zone heating if none was loaded.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(parent As sysCAVReheat)
        MyBase.New()
        ParentField = parent
        ' Init reads Parent.Zones for the BRUKL check, so the parent must be assigned before it
        ' runs.
        Init()
    End Sub

    Private ReadOnly Property MySystem As sysCAVReheat
        Get
            ' Every forwarded component property goes through this cast, so the parent must be a
            ' sysCAVReheat.
            Return CType(ParentField, sysCAVReheat)
        End Get
    End Property

    Private Sub Init()
        ZoneHeatingField = New compZoneHeating(Me)
        DamperField = New compDamper
        ZoneHeatingField.Name = rm.GetString("LBL_ZoneHeating")
        DamperField.Name = rm.GetString("LBL_Damper")

        InitComponents()

        ' Defaults are applied only for UKBRStudio and a parent with exactly one zone; for
        ' example, a two-zone system keeps its current types.
        If LaunchClient = LaunchClientType.UKBRStudio AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If
    End Sub

    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx.hvacType.Trcv
        PumpConfigType.Type = enumPumpConfig.CSP
        DemandControlType.Type = TPDx.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.Pacot
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvihchr
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first keeps repeated calls, such as one after each read, from adding duplicate
        ' entries.
        Components.Clear()
        Components.Add(Radiator)
        Components.Add(DamperField)
        ' A zone heating that was loaded, assigned or wrapped from an old coil may point at
        ' another owner, so it is re-parented here before the base call.
        If Radiator.ParentObject IsNot Me Then
            Radiator.ParentObject = Me
        End If
        MyBase.InitComponents()
    End Sub

    Public Overrides Sub InitSpecial(type As InitType)
    End Sub

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal value As Zone)
            ZoneField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Damper")>
    Public Property Damper As compDamper
        Get
            Return DamperField
        End Get
        Set(ByVal value As compDamper)
            DamperField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            Return MySystem.PreHeatCoil
        End Get
        Set(ByVal value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ZoneHeating")>
    Public Property Radiator As compZoneHeating
        Get
            ' Prefers an existing zone heating. Otherwise it converts a legacy RadiatorField coil
            ' and clears that field so the conversion happens only once. Failing both, it creates
            ' a new one owned by this member.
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
        Set(ByVal value As compZoneHeating)
            ZoneHeatingField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan As compFan
        Get
            Return MySystem.ExtractFan
        End Get
        Set(ByVal value As compFan)
            MySystem.ExtractFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_FreshAirFan")>
    Public Property FreshAirFan As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set(ByVal value As compFan)
            MySystem.FreshAirFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(ByVal value As compExchanger)
            MySystem.Exchanger = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser As compOptimiser
        Get
            Return MySystem.Optimiser
        End Get
        Set(ByVal value As compOptimiser)
            MySystem.Optimiser = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return MySystem.HeatingCoil
        End Get
        Set(ByVal value As compHeatCoil)
            MySystem.HeatingCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return MySystem.CoolingCoil
        End Get
        Set(ByVal value As compCoolCoil)
            MySystem.CoolingCoil = value
        End Set
    End Property

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' Only outside UKBRStudio is the schedule removed from the radiator's TPD object.
        If LaunchClient <> LaunchClientType.UKBRStudio Then
            Radiator.TPDObject.RemoveSchedule()
        End If
    End Sub

    ''' <summary>
    ''' Used as the SerialiseIndex callback, so a read can assign the zone resolved from its stored
    ''' index.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Radiator", RadiatorField)
        node.Serialise("ZoneHeating", ZoneHeatingField)
        node.Serialise("Damper", DamperField)
        ' The zone is stored as a position in TheProject.Zones rather than as a copy of the zone.
        node.SerialiseIndex("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)
        ' Components was built in the constructor from the old objects, so it is rebuilt after
        ' reading.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub
End Class
