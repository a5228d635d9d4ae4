''' <summary>
''' A system member that owns seven components: a heat exchanger, a fresh-air fan, an extract fan,
''' cooling and heating coils, a pre-heat coil and an optimiser. It links them to one zone. The
''' flagged constructors create the components through Init, and InitComponents lists them in the
''' inherited Components collection. Serialise writes or reads every component and the zone, then
''' rebuilds that list after a read. The parameterless constructor creates no components, so those
''' fields stay Nothing until they are assigned or the pre-heat coil is read.
''' </summary>
Public Class npoPTHPMember
  Inherits HVACSystemMember
  Private _PreHeatCoil As compPreHeat
  Private _Exchanger As compExchanger = Nothing
  Private _FreshAirFan As compFan = Nothing
  Private _ExtractFan As compFan = Nothing
  Private _CoolingCoil As compCoolCoil = Nothing
  Private _HeatingCoil As compHeatCoil = Nothing
  Private _Optimiser As compOptimiser = Nothing
  Private _Zone As Zone = Nothing
  Private rm As Resources.ResourceManager = My.Resources.ResourceManager


  Sub New()
  End Sub
  Sub New(bNotional As Boolean)
    Init(bNotional)
  End Sub

  ''' <summary>
  ''' The parent is stored before Init runs, so the components built in Init are created while
  ''' Parent is already set.
  ''' </summary>
  Sub New(parent As npoPTHP, Optional bNotional As Boolean = False)
    ParentField = parent
    Init(bNotional)
  End Sub

  Private ReadOnly Property MyParent() As npoPTHP
    Get
      ' DirectCast throws if Parent is some other type, and returns Nothing if Parent is Nothing.
      Return DirectCast(Parent, npoPTHP)
    End Get
  End Property

  ''' <summary>
  ''' Each component is named from a resource key, and both fans are set to Sized. Init ends with
  ''' InitComponents, so a newly built member already has its Components list filled.
  ''' </summary>
  Private Sub Init(bNotional As Boolean)
    _Exchanger = New compExchanger()
    _FreshAirFan = New compFan(Me, False, True, True)
    _ExtractFan = New compFan(Me, False, True, True)
    _CoolingCoil = New compCoolCoil(Me)
    _HeatingCoil = New compHeatCoil(Me)
    _Optimiser = New compOptimiser()

    _Exchanger.Name = rm.GetString("LBL_Exchanger")
    _FreshAirFan.Name = rm.GetString("LBL_FreshAirFan")
    _ExtractFan.Name = rm.GetString("LBL_ExtractFan")
    _CoolingCoil.Name = rm.GetString("LBL_DXCoolingCoil")
    _HeatingCoil.Name = rm.GetString("LBL_DXHeatingCoil")
    _Optimiser.Name = rm.GetString("LBL_MixingBox")
    _FreshAirFan.FanType = tpdxEnums.FanType.Sized
    _ExtractFan.FanType = tpdxEnums.FanType.Sized

    InitComponents()
  End Sub



  Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
    Exchanger.InitSpecial(type)
    FreshAirFan.InitSpecial(type)
    ExtractFan.InitSpecial(type)
    CoolingCoil.InitSpecial(type)
    HeatingCoil.InitSpecial(type)
    Optimiser.InitSpecial(type)
  End Sub
  ''' <summary>
  ''' Clearing first means repeated calls rebuild the list without duplicates. The pre-heat coil is
  ''' added through its property, so it is created here if it is still Nothing. The list order is
  ''' exchanger, the two fans, the two coils, pre-heat, then optimiser.
  ''' </summary>
  Public Overrides Sub InitComponents()
    Components.Clear()
    Components.Add(_Exchanger)
    Components.Add(_FreshAirFan)
    Components.Add(_ExtractFan)
    Components.Add(_CoolingCoil)
    Components.Add(_HeatingCoil)
    Components.Add(Me.PreHeatCoil)
    Components.Add(Optimiser)
    _CoolingCoil.HasSetpoint = True
    _HeatingCoil.HasSetpoint = True

    MyBase.InitComponents()
  End Sub


  <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
  Public Property ExtractFan() As compFan
    Get
      Return _ExtractFan
    End Get
    Set(value As compFan)
      _ExtractFan = value
    End Set
  End Property
  <OurCategory("LBL_Components"), OurDisplayName("LBL_FreshAirFan")>
  Public Property FreshAirFan() As compFan
    Get
      Return _FreshAirFan
    End Get
    Set(value As compFan)
      _FreshAirFan = value
    End Set
  End Property
  <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
  Public Property PreHeatCoil() As compPreHeat
    Get
      ' Lazy creation means this getter never returns Nothing.
      If _PreHeatCoil Is Nothing Then _PreHeatCoil = New compPreHeat
      Return _PreHeatCoil
    End Get
    Set(value As compPreHeat)
      _PreHeatCoil = value
    End Set
  End Property
  <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
  Public Property Exchanger() As compExchanger
    Get
      Return _Exchanger
    End Get
    Set(value As compExchanger)
      _Exchanger = value
    End Set
  End Property
  <OurCategory("LBL_Components"), OurDisplayName("LBL_DXHeatingCoil")>
  Public Property HeatingCoil() As compHeatCoil
    Get
      Return _HeatingCoil
    End Get
    Set(value As compHeatCoil)
      _HeatingCoil = value
    End Set
  End Property
  <OurCategory("LBL_Components"), OurDisplayName("LBL_DXCoolingCoil")>
  Public Property CoolingCoil() As compCoolCoil
    Get
      Return _CoolingCoil
    End Get
    Set(value As compCoolCoil)
      _CoolingCoil = value
    End Set
  End Property
  <OurCategory("LBL_Components"), OurDisplayName("LBL_MixingBox")>
  Public Property Optimiser() As compOptimiser
    Get
      ' Every read through this property resets HighLimitShutoff to -1000, so any other value set
      ' on the optimiser is overwritten on the next access.
      _Optimiser.HighLimitShutoff = -1000
      Return _Optimiser
    End Get
    Set(value As compOptimiser)
      _Optimiser = value
    End Set
  End Property
  <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
  Public Overrides Property Zone() As Zone
    Get
      Return _Zone
    End Get
    Set(value As Zone)
      _Zone = value
    End Set
  End Property

  Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
    ' The occupancy schedule is attached only when the mixing box behaves as an optimiser;
    ' otherwise any schedule is removed. The schedule mode is set to Occupancy in both cases.
    If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
      Optimiser.TPDObject.SetSchedule(sched)
    Else
      Optimiser.TPDObject.RemoveSchedule()
    End If
    Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.Occupancy
  End Sub

  ''' <summary>
  ''' This is passed to SerialiseIndex as the setter for the zone.
  ''' </summary>
  Public Sub SetZone(y As Zone)
    _Zone = y
  End Sub

  Public Overrides Sub Serialise(node As XmlWrapper)
    ' When writing with no pre-heat coil, one is created and Components is rebuilt so the new coil
    ' is included. On a read, the rebuild happens after loading instead.
    If _PreHeatCoil Is Nothing Then
      _PreHeatCoil = New compPreHeat
      If node.Type <> XmlWrapper.WRType.Read Then InitComponents()
    End If
    MyBase.Serialise(node)
    node.Serialise(Of compExchanger)("Exchanger", _Exchanger)
    node.Serialise(Of compFan)("FreshAirFan", _FreshAirFan)
    node.Serialise(Of compFan)("ExtractFan", _ExtractFan)
    node.Serialise(Of compCoolCoil)("CoolingCoil", _CoolingCoil)
    node.Serialise(Of compHeatCoil)("HeatingCoil", _HeatingCoil)
    node.Serialise(Of compPreHeat)("PreHeatCoil", _PreHeatCoil)
    node.Serialise(Of compOptimiser)("Optimiser", _Optimiser)
    ' The zone is stored as its index in the project's zone list and restored through SetZone.
    node.SerialiseIndex(Of Zone)("Zone", tpdxGlobals.TheProject.Zones, _Zone,
                                 AddressOf SetZone)
    If node.Type = XmlWrapper.WRType.Read Then
      InitComponents()
    End If
  End Sub

End Class
