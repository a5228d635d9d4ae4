' Models one member of a chilled-beam group. Each member owns its own damper, zone heating and
' chilled beam components and a zone link. Its coil, fan and exchanger properties read and write
' the parent group's objects, so setting one on a member changes it for every member of that
' group. The parent-taking constructor builds the owned components, and InitComponents lists them.
' Serialise rebuilds that list after reading. ApplyOccupancySchedule reads zone heating through
' its getter, which adjusts the heating type on every read.
Imports System.Resources

Public Class sysChilledBeamGrpMember
    Inherits HVACSystemMember

    Private DamperField As compDamper = Nothing
    Private ZoneField As Zone = Nothing
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private ZoneChilledBeamField As compChilledBeam = Nothing
    Private rm As ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Leaves the parent and the owned components unset, so the pass-through properties need a
    ''' parent before use.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal parent As sysChilledBeamGrp)
        ParentField = parent
        Init()
    End Sub

    ''' <summary>
    ''' Every pass-through property depends on this cast of the stored parent.
    ''' </summary>
    Private ReadOnly Property MySystem As sysChilledBeamGrp
        Get
            Return CType(ParentField, sysChilledBeamGrp)
        End Get
    End Property

    ''' <summary>
    ''' Each member gets fresh components, so a member's damper, zone heating and chilled beam are
    ''' never shared with other members.
    ''' </summary>
    Private Sub Init()
        DamperField = New compDamper
        ZoneHeatingField = New compZoneHeating(Me) With {.Name = rm.GetString("LBL_ZoneHeating")}
        ZoneChilledBeamField = New compChilledBeam(Me) With {.Name = rm.GetString("LBL_ChilledBeam")}

        InitComponents()
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first lets this run again, as Serialise does after a read, without adding
        ' duplicate entries.
        Components.Clear()
        Components.Add(DamperField)
        Components.Add(ZoneHeatingField)
        Components.Add(ZoneChilledBeamField)

        ' The base implementation runs only after the three owned components are in the list.
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' No member-specific setup is done for any init type.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

    End Sub

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal value As Zone)
            ZoneField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return MySystem.HeatingCoil
        End Get
        Set(ByVal value As compHeatCoil)
            MySystem.HeatingCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return MySystem.CoolingCoil
        End Get
        Set(ByVal value As compCoolCoil)
            MySystem.CoolingCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            Return MySystem.PreHeatCoil
        End Get
        Set(ByVal value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Damper")>
    Public Property Damper As compDamper
        Get
            Return DamperField
        End Get
        Set(ByVal value As compDamper)
            DamperField = value
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan As compFan
        Get
            Return MySystem.ExtractFan
        End Get
        Set(ByVal value As compFan)
            MySystem.ExtractFan = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_FreshAirFan")>
    Public Property FreshAirFan As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set(ByVal value As compFan)
            MySystem.FreshAirFan = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(ByVal value As compExchanger)
            MySystem.Exchanger = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_ZoneHeating")>
    Public Property ZoneHeating As compZoneHeating
        Get
            ' Reading has a side effect. An active-with-heating beam forces the heating type to
            ' beam heating. If the beam is set to anything else while the heating type is still
            ' beam heating, the type falls back to radiator. Any other heating type is left
            ' unchanged.
            If ZoneChilledBeamField.Type = rm.GetString("LBL_ActiveWithHeating") Then
                ZoneHeatingField.Type = rm.GetString("LBL_BeamHeating")
            ElseIf ZoneHeatingField.Type = rm.GetString("LBL_BeamHeating") Then
                ZoneHeatingField.Type = rm.GetString("LBL_Radiator")
            End If
            Return ZoneHeatingField
        End Get
        Set(ByVal value As compZoneHeating)
            ' Replacing the component does not update Components. Call InitComponents afterwards
            ' if the list must match.
            ZoneHeatingField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_ChilledBeam")>
    Public Property ZoneChilledBeam As compChilledBeam
        Get
            Return ZoneChilledBeamField
        End Get
        Set(ByVal value As compChilledBeam)
            ZoneChilledBeamField = value
        End Set
    End Property

    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        ' The schedule is left untouched entirely when launched from the UK BR Studio client.
        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            ' Zone heating keeps its schedule only when the beam itself heats. Otherwise the
            ' schedule is removed.
            If ZoneChilledBeam.Type <> rm.GetString("LBL_ActiveWithHeating") Then
                ZoneHeating.TPDObject.RemoveSchedule()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Serves as the callback through which SerialiseIndex hands back the zone it resolved.
    ''' </summary>
    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Damper", DamperField)
        ' The zone is stored as an index into the project's zone list rather than as a nested
        ' object.
        node.SerialiseIndex("Zone", tpdxGlobals.TheProject.Zones, ZoneField, AddressOf SetZone)
        node.Serialise("ZoneHeating", ZoneHeatingField)
        node.Serialise("ZoneChilledBeam", ZoneChilledBeamField)
        ' After reading, the fields may hold new objects, so the component list is rebuilt from
        ' them.
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub

End Class
