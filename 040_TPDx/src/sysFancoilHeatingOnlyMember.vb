''' <summary>
''' Models one zone's share of a heating-only fan-coil system: a heat exchanger, fresh-air, extract
''' and terminal fans, a terminal heating coil and a pre-heat coil, each held in a field and shown
''' as a property-grid entry. Construction runs Init, which builds and names the components, sets
''' default specific fan powers and then calls InitComponents to rebuild the base Components list
''' from the fields. Code that swaps a component field must call InitComponents again, or the list
''' keeps the old object. ECVAV reads and writes the parent system, so it needs a parent. Serialise
''' handles each component under a fixed key, stores the zone by index in the project's zone list
''' and rebuilds the component list after a read.
''' </summary>
Public Class sysFancoilHeatingOnlyMember
  Inherits HVACSystemMember


  Private ExchangerField As compExchanger = Nothing
  Private FreshAirFanField As compFan = Nothing
  Private ExtractFanField As compFan = Nothing
  Private TerminalFanField As compFan = Nothing
  Private HeatingCoilField As compHeatCoil = Nothing
  Private PreHeatCoilField As compPreHeat = Nothing
  Private ZoneField As Zone = Nothing

  Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager ' Get resource manager reference

  ''' <summary>
  ''' Leaves every component field Nothing; only the pre-heat coil is created on demand, by its
  ''' getter.
  ''' </summary>
  Public Sub New()
  End Sub


  Public Sub New(bNotional As Boolean)
    Init(bNotional)
  End Sub

  ''' <summary>
  ''' Parent is stored before Init because Init reads Parent to decide whether the single-zone BRUKL
  ''' classification applies.
  ''' </summary>
  Public Sub New(parent As sysFancoilHeatingOnly, Optional bNotional As Boolean = False)
    Me.ParentField = parent

    Init(bNotional)
  End Sub


  Private ReadOnly Property MyParent As sysFancoilHeatingOnly
    Get
      Return Parent
    End Get
  End Property


  Private Sub Init(ByVal bNotional As Boolean)


    'common initialisation
    ExchangerField = New compExchanger()
    FreshAirFanField = New compFan(Me, False, True, True)
    ExtractFanField = New compFan(Me, False, True, True)
    TerminalFanField = New compFan(Me, False, True, False)
    HeatingCoilField = New compHeatCoil(Me)
    ExchangerField.Name = rm.GetString("LBL_Exchanger")
    FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
    ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
    TerminalFanField.Name = rm.GetString("LBL_TerminalFan")
    HeatingCoilField.Name = rm.GetString("LBL_TerminalHeatingCoil")
    ' Default specific fan powers for a new member; InitSpecial with Notional replaces them with
    ' 1, 0.8 and 0.5.
    FreshAirFanField.SFP = 1.2
    FreshAirFanField.FanType = tpdxEnums.FanType.Sized
    ExtractFanField.SFP = 0.9
    ExtractFanField.FanType = tpdxEnums.FanType.Sized
    TerminalFanField.SFP = 0.6
    TerminalFanField.FanType = tpdxEnums.FanType.Sized

    ' Has to follow the field creation above, since InitComponents copies the current field
    ' references into Components; the pre-heat coil is created there through its getter.
    InitComponents()


    ' The classification is applied only when launched from UK BR Studio and the parent serves
    ' exactly one zone; with no parent or several zones it is left as it was.
    If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Parent IsNot Nothing AndAlso Parent.Zones.Count = 1 Then
      InitBRUKL()
    End If

  End Sub

  Public Overrides Sub InitBRUKL()

    HVACType.Type = TPDx.hvacType.Fcs
    PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem
    DemandControlType.Type = TPDx.DemandControlType.None
    DHWConfigType.Type = hvacTypeDHW.DFng
    HeatingConfigType.Type = hvacTypeHeating.BNBNG
    HeatSourceConfigType.Type = hvacHeatSource.LTHWb
    FanType.Type = hvacTypeFan.NBcmvihchr

  End Sub

  ''' <summary>
  ''' The five components get the init type first, so for Notional the fan SFPs set afterwards
  ''' override any value the components set.
  ''' </summary>
  Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
    Exchanger.InitSpecial(type)
    FreshAirFan.InitSpecial(type)
    ExtractFan.InitSpecial(type)
    TerminalFan.InitSpecial(type)
    HeatingCoil.InitSpecial(type)
    Select Case type
      Case tpdxEnums.InitType.Notional
        FreshAirFan.SFP = 1
        ExtractFan.SFP = 0.8
        TerminalFan.SFP = 0.5
    End Select

  End Sub

  Public Overrides Sub InitComponents()
    ' Clearing first lets this run repeatedly without duplicates. PreHeatCoil goes through its
    ' getter, so a Nothing field becomes a new coil before it is added.
    Components.Clear()
    Components.Add(ExchangerField)
    Components.Add(FreshAirFanField)
    Components.Add(ExtractFanField)
    Components.Add(TerminalFanField)
    Components.Add(HeatingCoilField)
    Components.Add(PreHeatCoil)
    MyBase.InitComponents()
  End Sub

  <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
  Public Property ExtractFan As compFan
    Get
      Return ExtractFanField
    End Get
    Set(value As compFan)
      ExtractFanField = value
    End Set
  End Property

  <OurCategory("LBL_Components"), OurDisplayName("LBL_FreshAirFan")>
  Public Property FreshAirFan As compFan
    Get
      Return FreshAirFanField
    End Get
    Set(value As compFan)
      FreshAirFanField = value
    End Set
  End Property

  <OurCategory("LBL_Components"), OurDisplayName("LBL_TerminalFan")>
  Public Property TerminalFan As compFan
    Get
      Return TerminalFanField
    End Get
    Set(value As compFan)
      TerminalFanField = value
    End Set
  End Property


  <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
  Public Property PreHeatCoil As compPreHeat
    Get
      ' Lazy creation keeps the pre-heat coil non-null for InitComponents and other callers, even
      ' though Init never builds one.
      If (PreHeatCoilField Is Nothing) Then PreHeatCoilField = New compPreHeat()
      Return PreHeatCoilField
    End Get
    Set(ByVal value As compPreHeat)
      PreHeatCoilField = value
    End Set
  End Property


  <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
  Public Property Exchanger As compExchanger
    Get
      Return ExchangerField
    End Get
    Set(value As compExchanger)
      ExchangerField = value
    End Set
  End Property

  <OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingCoil")>
  Public Property HeatingCoil As compHeatCoil
    Get
      Return HeatingCoilField
    End Get
    Set(value As compHeatCoil)
      HeatingCoilField = value
    End Set
  End Property

  <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
  Public Overrides Property Zone As Zone
    Get
      Return ZoneField
    End Get
    Set(value As Zone)
      ZoneField = value
    End Set
  End Property

  <OurCategory("LBL_System"),
    OurDisplayName("LBL_ECVAV"),
    OurDescription("STR_ThisWillHaveNoEffectOnResultsUnlessDSM")>
  Public Property ECVAV As Boolean
    Get
      ' The value lives on the parent system, so every member of one parent shares it, and a
      ' member without a parent cannot use it.
      Return MyParent.ECVAV
    End Get
    Set(ByVal value As Boolean)
      MyParent.ECVAV = value
    End Set
  End Property


  Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
    ' Only the fresh-air and extract fans follow occupancy, and each fan's TPDObject must be set
    ' before this runs.
    FreshAirFan.TPDObject.SetSchedule(sched)
    ExtractFan.TPDObject.SetSchedule(sched)
  End Sub

  ''' <summary>
  ''' Passed to SerialiseIndex so that a read can assign the zone it finds in the project's zone
  ''' list.
  ''' </summary>
  Public Overloads Sub SetZone(y As Zone)
    ZoneField = y
  End Sub

  Public Overrides Sub Serialise(node As XmlWrapper)
    ' A missing pre-heat coil is created before anything is written or read. A write rebuilds the
    ' component list so the new coil is included, while a read rebuilds it at the end anyway.
    If PreHeatCoilField Is Nothing Then
      PreHeatCoilField = New compPreHeat()
      If node.Type <> XmlWrapper.WRType.Read Then
        InitComponents()
      End If
    End If
    MyBase.Serialise(node)
    node.Serialise(Of compExchanger)("Exchanger", ExchangerField)
    node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField)
    node.Serialise(Of compFan)("ExtractFan", ExtractFanField)
    node.Serialise(Of compFan)("TerminalFan", TerminalFanField)
    node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)
    node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)
    ' The zone is kept as a reference into TheProject.Zones rather than written out in full, and
    ' on read it is assigned through SetZone.
    node.SerialiseIndex(Of Zone)("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)

    ' Reading may have replaced the component fields, so Components is rebuilt to point at the
    ' objects just read.
    If node.Type = XmlWrapper.WRType.Read Then InitComponents()
  End Sub
End Class
