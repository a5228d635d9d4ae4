''' <summary>
''' Models a packaged terminal air-conditioning unit as an HVAC system member that owns an
''' exchanger, two sized fans, a DX cooling coil, a heating coil, a pre-heat coil and a mixing box,
''' and registers them in the inherited Components list. The constructors that take a flag build
''' these through Init, which names each component from resources and then calls InitComponents. The
''' parameterless constructor skips Init, so every component field stays Nothing until a property
''' setter or Serialise fills it. Serialise writes or reads each component under a fixed key and
''' rebuilds the Components list after a read. ApplyOccupancySchedule drives the mixing box's TPD
''' object.
''' </summary>
Public Class npoPTACMember
    Inherits HVACSystemMember
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager
    Public Sub New()
    End Sub
    Public Sub New(ByVal bNotional As Boolean)
        Init(bNotional)
    End Sub
    Public Sub New(ByVal parent As npoPTAC, Optional ByVal bNotional As Boolean = False)
        ' The parent is assigned before Init, so it is already in place when the components are
        ' built with Me as their owner.
        ParentField = parent
        Init(bNotional)
    End Sub

    Private ReadOnly Property MyParent() As npoPTAC
        Get
            Return CType(Parent, npoPTAC)
        End Get
    End Property

    ''' <summary>
    ''' InitComponents must run last: it adds the component properties to the list and sets
    ''' HasSetpoint on both coils, so every component has to exist by then.
    ''' </summary>
    Private Sub Init(ByVal bNotional As Boolean)
        ExchangerField = New compExchanger
        FreshAirFanField = New compFan(Me, False, True, True)
        ExtractFanField = New compFan(Me, False, True, True)
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)
        OptimiserField = New compOptimiser

        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
        CoolingCoilField.Name = rm.GetString("LBL_DXCoolingCoil")
        HeatingCoilField.Name = rm.GetString("LBL_HeatingCoil")
        OptimiserField.Name = rm.GetString("LBL_MixingBox")

        FreshAirFanField.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.FanType = tpdxEnums.FanType.Sized

        InitComponents()
    End Sub


    ''' <summary>
    ''' Forwards the init type to six components; the pre-heat coil is not among them.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        Optimiser.InitSpecial(type)
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first lets this run more than once, from Init and again after a read, without
        ' adding duplicate entries.
        Components.Clear()
        Components.Add(Exchanger)
        Components.Add(FreshAirFan)
        Components.Add(ExtractFan)
        Components.Add(CoolingCoil)
        Components.Add(HeatingCoil)
        ' The PreHeatCoil getter creates a coil when none exists, so this entry is never Nothing.
        Components.Add(PreHeatCoil)
        Components.Add(Optimiser)
        ' These flags are set on every call, so coils replaced during a read get them again.
        CoolingCoil.HasSetpoint = True
        HeatingCoil.HasSetpoint = True
        MyBase.InitComponents()
    End Sub

#Region "Pesky components"

    <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")> _
    Public Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set(ByVal value As compFan)
            ExtractFanField = value
        End Set
    End Property
    Private ExtractFanField As compFan = Nothing


    <OurCategory("LBL_Components"), OurDisplayName("LBL_FreshAirFan")> _
    Public Property FreshAirFan() As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(ByVal value As compFan)
            FreshAirFanField = value
        End Set
    End Property
    Private FreshAirFanField As compFan = Nothing

    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")> _
    Public Property PreHeatCoil() As compPreHeat
        Get
            ' Lazy creation lets objects that never set a pre-heat coil still return one.
            If PreHeatCoilField Is Nothing Then PreHeatCoilField = New compPreHeat
            Return PreHeatCoilField
        End Get

        Set(ByVal value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property
    Private PreHeatCoilField As compPreHeat = Nothing


    <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")> _
    Public Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal value As compExchanger)
            ExchangerField = value
        End Set
    End Property
    Private ExchangerField As compExchanger = Nothing

    <OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingCoil")> _
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(ByVal value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property
    Private HeatingCoilField As compHeatCoil = Nothing

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DXCoolingCoil")> _
    Public Property CoolingCoil() As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(ByVal value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property
    Private CoolingCoilField As compCoolCoil = Nothing

    <OurCategory("LBL_Components"), OurDisplayName("LBL_MixingBox")> _
    Public Property Optimiser() As compOptimiser
        Get
            ' Every read of this property resets the high-limit shutoff to -1000, so a value set
            ' on the object elsewhere lasts only until the next access.
            OptimiserField.HighLimitShutoff = -1000
            Return OptimiserField
        End Get
        Set(ByVal value As compOptimiser)
            OptimiserField = value
        End Set
    End Property
    Private OptimiserField As compOptimiser = Nothing

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")> _
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal value As Zone)
            ZoneField = value
        End Set
    End Property
    Private ZoneField As Zone = Nothing
#End Region

    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        ' The occupancy schedule is attached only in optimiser mode and removed otherwise; in both
        ' cases the schedule mode then becomes moisture control.
        If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
            Optimiser.TPDObject.SetSchedule(sched)
        Else
            Optimiser.TPDObject.RemoveSchedule()
        End If
        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdMoistureControl
    End Sub

    ''' <summary>
    ''' Used as the assign callback for SerialiseIndex, and writes the field directly, bypassing the
    ''' Zone setter.
    ''' </summary>
    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        ' On a write, a missing pre-heat coil is created and InitComponents rebuilds the list so
        ' it includes that coil. On a read this is skipped, because InitComponents runs after
        ' loading.
        If Me.PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat
            If node.Type <> XmlWrapper.WRType.Read Then InitComponents()
        End If
        MyBase.Serialise(node)
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField)
        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField)
        node.Serialise(Of compFan)("ExtractFan", ExtractFanField)
        node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField)
        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)
        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)
        node.Serialise(Of compOptimiser)("Optimiser", OptimiserField)
        ' The zone is handled through the project's zone collection, and SetZone is the callback
        ' that assigns the result.
        node.SerialiseIndex(Of Zone)("Zone", tpdxGlobals.TheProject.Zones, ZoneField, AddressOf SetZone)
        If node.Type = XmlWrapper.WRType.Read Then
            ' After a read the list is rebuilt, so Components holds the objects just loaded rather
            ' than the ones that existed before.
            InitComponents()
        End If
    End Sub
End Class
