' Models one member of a chilled-beam group. Each member owns its own damper, zone heating and
' chilled beam components and its zone link, while the coil, fan and exchanger properties pass
' straight through to the parent group. Construction runs Init, which creates the owned components
' and then rebuilds the Components list from them. Serialise handles only the owned parts, storing
' the zone as an index into Project.Zones, and rebuilds the component list after a read.
Imports CYDAFEN.Classes
Imports TPD

Public Class sysChilledBeamGrpMember
    Inherits HVACSystemMember
    ''' <summary>
    ''' These three component fields belong to this member alone, unlike the coils, fans and
    ''' exchanger, which are held by the group.
    ''' </summary>
    Private DamperField As compDamper = Nothing
    Private ZoneField As Zone = Nothing
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private ZoneChilledBeamField As compChilledBeam = Nothing
    Public Sub New(parent As sysChilledBeamGrp)
        MyBase.New(parent)
        Init()
    End Sub
    ''' <summary>
    ''' Typed view of ParentField, so the shared-component properties can reach the group's members.
    ''' </summary>
    Private ReadOnly Property MySystem As sysChilledBeamGrp
        Get
            Return ParentField
        End Get
    End Property
    Private Sub Init()
        ' The fields must be created before InitComponents runs, otherwise Nothing would be added
        ' to Components.
        DamperField = New compDamper(Me)
        ZoneHeatingField = New compZoneHeating(Me)
        ZoneHeatingField.Name = RM.GetString("LBL_ZoneHeating")
        ZoneChilledBeamField = New compChilledBeam(Me)
        ZoneChilledBeamField.Name = RM.GetString("LBL_ChilledBeam")
        InitComponents()
    End Sub
    Public Overrides Sub InitComponents()
        ' Clearing first makes the call repeatable. The list is filled with damper, zone heating
        ' and chilled beam, in that order, and then the base class runs.
        Components.Clear()
        Components.Add(DamperField)
        Components.Add(ZoneHeatingField)
        Components.Add(ZoneChilledBeamField)
        MyBase.InitComponents()
    End Sub
    ''' <summary>
    ''' Left empty, so no member-specific setup happens for any InitType.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)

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
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil As compHeatCoil
        Get
            ' Reads and writes go to the parent group, so a change made through one member is seen
            ' by every member of that group.
            Return MySystem.HeatingCoil
        End Get
        Set(value As compHeatCoil)
            MySystem.HeatingCoil = value
        End Set
    End Property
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
    '# zone heating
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
    '# zone chilled beam
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ChilledBeam")>
    Public Property ZoneChilledBeam As compChilledBeam
        Get
            Return ZoneChilledBeamField
        End Get
        Set(value As compChilledBeam)
            ZoneChilledBeamField = value
        End Set
    End Property
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' The comparison is against localized label text, so it only matches when Type holds the
        ' same resource string. In every other case the zone heating loses its schedule.
        If ZoneChilledBeam.Type <> RM.GetString("LBL_ActiveWithHeating") Then
            ZoneHeating.TPDObject.RemoveSchedule()
        End If
    End Sub
    ''' <summary>
    ''' Used as the callback for SerialiseIndex, so that a read can restore the zone from its stored
    ''' index.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Damper", DamperField, Me)
        ' The zone is saved as its position in Project.Zones rather than as a full object.
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)
        node.Serialise("ZoneHeating", ZoneHeatingField, Me)
        node.Serialise("ZoneChilledBeam", ZoneChilledBeamField, Me)

        ' After a read the component fields hold newly read objects, so Components is rebuilt to
        ' point at them. Writes leave the list unchanged.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

End Class
