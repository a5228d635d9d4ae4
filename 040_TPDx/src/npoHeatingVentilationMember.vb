' Defines a baseline system type that reports a fixed system type and a resource-based display
' name, and a member of a heating-and-ventilation system. Each member owns its damper, its zone
' heating and its zone. The preheat coil, supply fan, exchanger, optimiser and heating coil are
' read and written through the parent system, so members of one system share them. The zone
' heating type label follows the parent's system type, and the component list is rebuilt after
' loading.
Imports TPD

Public Class npoSystem10
Inherits npoHeatingVentilation
Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager
Public Sub New()
End Sub

Public Sub New(ByVal proj As Model)
    MyBase.New(proj)
End Sub

<OurCategory("LBL_System"), ComponentModel.Browsable(False)>
Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
    Get
        Type = tpdxEnums.SystemType.sysBaseline10
    End Get
End Property

<ComponentModel.Browsable(False)>
Public Overrides ReadOnly Property TypeStr As String
    Get
        TypeStr = rm.GetString("LBL_ASHRAESys10FullName")
    End Get
End Property
End Class

Public Class npoHeatingVentilationMember
Inherits HVACSystemMember
Dim DamperField As compDamper = Nothing
Dim ZoneHeatingField As compZoneHeating = Nothing
Dim ZoneField As Zone = Nothing
Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

Public Sub New()
End Sub
''' <summary>
''' Only constructors that run Init create the damper and zone heating. The parameterless
''' constructor leaves both Nothing until ZoneHeating is first read.
''' </summary>
Public Sub New(ByVal bNotional As Boolean)
    Init(bNotional)
End Sub

Public Sub New(ByVal parent As npoHeatingVentilation, Optional ByVal bNotional As Boolean = False)
    ParentField = parent
    Init(bNotional)
End Sub

''' <summary>
''' DirectCast throws InvalidCastException if the parent is any other system class.
''' </summary>
Private ReadOnly Property MyParent() As npoHeatingVentilation
Get
    MyParent = DirectCast(Parent, npoHeatingVentilation)
End Get
End Property

Private Sub Init(ByVal bNotional As Boolean)
    DamperField = New compDamper
    ZoneHeatingField = New compZoneHeating
    DamperField.Name = rm.GetString("LBL_Damper")
    ZoneHeatingField.Name = rm.GetString("LBL_ZoneHeating")
    ' InitComponents must run after both fields are assigned, because it adds them to Components.
    InitComponents()
End Sub

Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
End Sub

Public Overrides Sub InitComponents()
    ' Clearing first keeps repeated calls, such as the one after a serialisation read, from adding
    ' the same components twice.
    Components.Clear()
    Components.Add(DamperField)
    ' This goes through the ZoneHeating property rather than the field, so a missing component is
    ' created and its type label is refreshed before it is listed.
    Components.Add(ZoneHeating)
    MyBase.InitComponents()
End Sub

Private ReadOnly Property MySystem() As npoHeatingVentilation
Get
    MySystem = DirectCast(ParentField, npoHeatingVentilation)
End Get
End Property

<OurCategory("LBL_Components"),
OurDisplayName("LBL_Zone")>
Public Overrides Property Zone() As Zone
    Get
        Zone = ZoneField
    End Get
    Set(ByVal value As Zone)
        ZoneField = value
    End Set
End Property

<OurCategory("LBL_Components"),
OurDisplayName("LBL_PreHeatCoil")>
Public Property PreHeatCoil() As compPreHeat
    Get
        ' Delegated properties need a parent, because MySystem returns Nothing without one and the
        ' access raises NullReferenceException.
        PreHeatCoil = MySystem.PreHeatCoil
    End Get
    Set(ByVal value As compPreHeat)
        MySystem.PreHeatCoil = value
    End Set
End Property

<OurCategory("LBL_Components"),
OurDisplayName("LBL_Damper")>
Public Property Damper() As compDamper
Get
    Damper = DamperField
End Get
Set(ByVal value As compDamper)
    DamperField = value
End Set
End Property

<OurCategory("LBL_Components"),
OurDisplayName("LBL_SupplyFan")>
Public Property SupplyFan() As compFan
    Get
        SupplyFan = MySystem.SupplyFan
    End Get
    Set(ByVal value As compFan)
        MySystem.SupplyFan = value
    End Set
End Property

<OurCategory("LBL_Components"),
OurDisplayName("LBL_Exchanger")>
Public Property Exchanger() As compExchanger
Get
    Exchanger = MySystem.Exchanger
End Get
Set(ByVal value As compExchanger)
    MySystem.Exchanger = value
End Set
End Property

<OurCategory("LBL_Components"),
OurDisplayName("LBL_MixingBox")>
Public Property Optimiser() As compOptimiser
Get
    Optimiser = MySystem.Optimiser
End Get
Set(ByVal value As compOptimiser)
    MySystem.Optimiser = value
End Set
End Property

<OurCategory("LBL_Components"),
OurDisplayName("LBL_ZoneHeating")>
Public Property ZoneHeating() As compZoneHeating
Get
        ' The component is created lazily, with this member passed as its owner.
        If ZoneHeatingField Is Nothing Then
            ZoneHeatingField = New compZoneHeating(Me)
        End If

        ' Once there is a parent, the type is rewritten on every read, so any other value given to
        ' Type is lost the next time this property is read.
        If Parent IsNot Nothing AndAlso Parent.Type = tpdxEnums.SystemType.sysBaseline9 Then
            ' For example, a parent of type sysBaseline9 gives the Furnace label, while
            ' sysBaseline10 gives DirectElectric. With no parent, the existing type is left
            ' unchanged.
            ZoneHeatingField.Type = rm.GetString("LBL_Furnace")
        ElseIf Parent IsNot Nothing Then
            ZoneHeatingField.Type = rm.GetString("LBL_DirectElectric")
        End If
        
        ZoneHeating = ZoneHeatingField
    End Get
    Set(ByVal value As compZoneHeating)
        ZoneHeatingField = value
    End Set
End Property

<OurCategory("LBL_Components"),
OurDisplayName("LBL_HeatingCoil")>
Public Property HeatingCoil() As compHeatCoil
    Get
        HeatingCoil = MySystem.HeatingCoil
    End Get
    Set(ByVal value As compHeatCoil)
        MySystem.HeatingCoil = value
    End Set
End Property

Public Overrides Sub ApplyOccupancySchedule(sched As PlantSchedule)
    ' Except under UKBRStudio, the zone heating's TPD object has its schedule removed, and the
    ' given schedule is not read here.
    If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
        ZoneHeating.TPDObject.RemoveSchedule()
    End If
End Sub

''' <summary>
''' SerialiseIndex uses this as a callback to assign the zone it resolves from the stored index.
''' </summary>
Public Sub SetZone(y As Zone)
    ZoneField = y
End Sub

Public Overrides Sub Serialise(ByVal node As XmlWrapper)
    MyBase.Serialise(node)
    node.Serialise("Damper", DamperField)
    node.Serialise("ZoneHeating", ZoneHeatingField)
    ' The zone is stored as its position in the project's zone list, not as an object.
    node.SerialiseIndex("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)

    If node.Type = XmlWrapper.WRType.Read Then
        ' After a read, rebuilding the list makes Components refer to the deserialised damper and
        ' zone heating rather than those created by Init.
        InitComponents()
    End If
End Sub
End Class
