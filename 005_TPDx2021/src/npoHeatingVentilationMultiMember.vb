''' <summary>
''' A per-zone member of a multi-zone heating and ventilation system. It owns its own damper and
''' zone heating component, while its pre-heat coil, supply fan, exchanger, optimiser and heating
''' coil properties read and write the parent system's components, so a value set through one member
''' is seen by every member of the same parent. Init builds the two owned components, and the
''' parent's system type chooses the zone heating type. InitComponents then rebuilds the Components
''' list, both at construction and again after the XML is read back.
''' </summary>
Public Class npoHeatingVentilationMultiMember
    Inherits HVACSystemMember

    Public Sub New(parent As npoHeatingVentilationMulti)
        MyBase.New(parent)
        Init()
    End Sub

    Private Sub Init()

        ' Both owned components get this member as their owner and must exist before
        ' InitComponents adds them to Components.
        _damper = New compDamper(Me)
        _zoneHeating = New compZoneHeating(Me)

        _damper.Name = RM.GetString("LBL_Damper")
        _zoneHeating.Name = RM.GetString("LBL_ZoneHeating")


        ' A sysBaseline9Multi parent gets a furnace and any other parent type gets direct electric
        ' heating; the ZoneHeating getter asserts this same pairing.
        If (Parent.Type = tpdxEnums.SystemType.sysBaseline9Multi) Then
            _zoneHeating.TypeVal = tpdxEnums.ZoneHeatingType.Furnace
        Else
            _zoneHeating.TypeVal = tpdxEnums.ZoneHeatingType.DirectElectric
        End If

        InitComponents()
    End Sub

    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)


    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first stops repeated calls, such as the one after deserialising, from adding
        ' the same component twice; only the two member-owned components are listed here.
        Components.Clear()
        Components.Add(_damper)
        Components.Add(_zoneHeating)
        MyBase.InitComponents()
    End Sub

    Private ReadOnly Property MySystem() As npoHeatingVentilationMulti
        Get
            ' CType throws InvalidCastException if ParentField holds any other type, and every
            ' shared-component property below goes through this cast.
            Return CType(ParentField, npoHeatingVentilationMulti)
        End Get
    End Property


    Private _damper As compDamper = Nothing
    Private _zoneHeating As compZoneHeating = Nothing
    Private _zone As Zone = Nothing

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return _zone
        End Get
        Set(value As Zone)
            _zone = value
        End Set
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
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
            Return _damper
        End Get
        Set(value As compDamper)
            _damper = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SupplyFan")>
    Public Property SupplyFan() As compFan
        Get
            Return MySystem.SupplyFan
        End Get
        Set(value As compFan)
            MySystem.SupplyFan = value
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
    <OurDisplayName("LBL_ZoneHeating")>
    Public Property ZoneHeating() As compZoneHeating
        Get
            ' The assertion compares the resource label strings, so it fails for a parent type
            ' other than sysBaseline9Multi or sysBaseline10Multi, or if the heating type no longer
            ' matches the parent.
            tpdxGlobals.TasAssert(((Parent.Type = tpdxEnums.SystemType.sysBaseline9Multi) AndAlso (_zoneHeating.Type = RM.GetString("LBL_Furnace"))) OrElse ((Parent.Type = tpdxEnums.SystemType.sysBaseline10Multi) AndAlso (_zoneHeating.Type = RM.GetString("LBL_DirectElectric"))))
            Return _zoneHeating
        End Get
        Set(value As compZoneHeating)
            _zoneHeating = value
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

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)

        ' The supplied schedule is not used here; the zone heating's plant schedule is removed
        ' instead.
        ZoneHeating.TPDObject.RemoveSchedule()
    End Sub


    ''' <summary>
    ''' Passed as the setter callback to SerialiseIndex, so on read it receives the zone resolved
    ''' from the stored index.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        _zone = y
    End Sub

    ''' <summary>
    ''' Serialise to/from XML
    ''' </summary>
    ''' <param name="node"></param>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Damper", _damper, Me)
        node.Serialise("ZoneHeating", _zoneHeating, Me)
        ' The zone is stored as its position in Project.Zones rather than inline, so it resolves
        ' only against the same project's zone list.
        node.SerialiseIndex("Zone", Project.Zones, _zone, AddressOf SetZone)
        ' After a read, Components is rebuilt from the current damper and zone heating fields.
        If (node.Type = XmlWrapper.WRType.Read) Then
            InitComponents()
        End If
    End Sub


End Class
