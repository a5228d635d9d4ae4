''' <summary>
''' Models one packaged single-zone air-conditioning unit as a set of plant components: a heat
''' exchanger, fresh-air and extract fans, a cooling coil, a heating coil, a pre-heat coil, a mixing
''' box and the zone it serves. Init builds and names these parts and then calls InitComponents,
''' which rebuilds the inherited Components list in a fixed order before handing over to the base
''' class. The pre-heat coil is created lazily, either by its getter or by Serialise. Serialise
''' writes or reads every part by name and rebuilds Components after a read, so that the list holds
''' the loaded objects. ApplyOccupancySchedule drives the mixing box from an occupancy schedule.
''' </summary>
Public Class npoPSZACMember
	Inherits HVACSystemMember

	Private ExchangerField As compExchanger = Nothing
	Private FreshAirFanField As compFan = Nothing
	Private ExtractFanField As compFan = Nothing
	Private CoolingCoilField As compCoolCoil = Nothing
	Private HeatingCoilField As compHeatCoil = Nothing
	Private PreHeatCoilField As compPreHeat = Nothing
	Private OptimiserField As compOptimiser = Nothing
	Private ZoneField As Zone = Nothing
	''' <summary>
	''' Resource lookups supply the display names for the components created in Init.
	''' </summary>
	Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

#Region " Constructor(s) "

	''' <summary>
	''' This constructor does not call Init, so every component field stays Nothing until it is
	''' assigned.
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub
	Public Sub New(ByVal bNotional As Boolean)
		MyBase.New()
		Init(bNotional)
	End Sub
	''' <summary>
	''' The parent is stored before Init runs, because the fans and coils are built with a reference
	''' to this member.
	''' </summary>
	Public Sub New(ByVal parent As npoPSZAC, Optional ByVal bNotional As Boolean = False)
		MyBase.New()
		ParentField = parent
		Init(bNotional)
	End Sub

#End Region

	''' <summary>
	''' Shadows the inherited Parent and returns it typed as the owning npoPSZAC.
	''' </summary>
	Private Shadows ReadOnly Property MyParent() As npoPSZAC
		Get
			Return Parent
		End Get
	End Property

	''' <summary>
	''' The pre-heat coil is not created here. InitComponents creates it through the lazy
	''' PreHeatCoil getter.
	''' </summary>
	Private Sub Init(ByVal bNotional As Boolean)
		ExchangerField = New compExchanger
		FreshAirFanField = New compFan(Me, False, True, True)
		ExtractFanField = New compFan(Me, False, True, True)
		CoolingCoilField = New compCoolCoil(Me)
		HeatingCoilField = New compHeatCoil(Me)
		OptimiserField = New compOptimiser

		'Names
		ExchangerField.Name = rm.GetString("LBL_Exchanger")
		FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
		ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
		CoolingCoilField.Name = rm.GetString("LBL_DXCoolingCoil")
		HeatingCoilField.Name = rm.GetString("LBL_Furnace")
		OptimiserField.Name = rm.GetString("LBL_MixingBox")

		'Set types
		FreshAirFanField.FanType = tpdxEnums.FanType.Sized
		ExtractFanField.FanType = tpdxEnums.FanType.Sized

		' Must run last, so that Components holds the objects created above.
		InitComponents()
	End Sub

	''' <summary>
	''' Forwards the init type to six components. The pre-heat coil and the zone are not included.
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
		' The list is cleared first, so repeated calls (from Init and twice from Serialise) never
		' add a component twice.
		Components.Clear()
		Components.Add(ExchangerField)
		Components.Add(FreshAirFanField)
		Components.Add(ExtractFanField)
		Components.Add(CoolingCoilField)
		Components.Add(HeatingCoilField)
		' Uses the property rather than the field, so a missing pre-heat coil is created before it
		' is added.
		Components.Add(PreHeatCoil)
		Components.Add(Optimiser)

		CoolingCoilField.HasSetpoint = True
		HeatingCoilField.HasSetpoint = True

		MyBase.InitComponents()
	End Sub

	<OurCategory("LBL_Components")> <OurDisplayName("LBL_ExtractFan")>
	Public Property ExtractFan() As compFan
		Get
			Return ExtractFanField
		End Get
		Set(ByVal value As compFan)
			ExtractFanField = value
		End Set
	End Property

	<OurCategory("LBL_Components")> <OurDisplayName("LBL_FreshAirFan")>
	Public Property FreshAirFan() As compFan
		Get
			Return FreshAirFanField
		End Get
		Set(ByVal value As compFan)
			FreshAirFanField = value
		End Set
	End Property

	<OurCategory("LBL_Components")> <OurDisplayName("LBL_PreHeatCoil")>
	Public Property PreHeatCoil() As compPreHeat
		Get
			' Lazy creation means this getter never returns Nothing.
			If PreHeatCoilField Is Nothing Then
				PreHeatCoilField = New compPreHeat
			End If
			Return PreHeatCoilField
		End Get
		Set(ByVal value As compPreHeat)
			PreHeatCoilField = value
		End Set
	End Property

	<OurCategory("LBL_Components")> <OurDisplayName("LBL_Exchanger")>
	Public Property Exchanger() As compExchanger
		Get
			Return ExchangerField
		End Get
		Set(ByVal value As compExchanger)
			ExchangerField = value
		End Set
	End Property

	<OurCategory("LBL_Components")> <OurDisplayName("LBL_Furnace")>
	Public Property HeatingCoil() As compHeatCoil
		Get
			Return HeatingCoilField
		End Get
		Set(ByVal value As compHeatCoil)
			HeatingCoilField = value
		End Set
	End Property

	<OurCategory("LBL_Components")> <OurDisplayName("LBL_DXCoolingCoil")>
	Public Property CoolingCoil() As compCoolCoil
		Get
			Return CoolingCoilField
		End Get
		Set(ByVal value As compCoolCoil)
			CoolingCoilField = value
		End Set
	End Property

	<OurCategory("LBL_Components")> <OurDisplayName("LBL_MixingBox")>
	Public Property Optimiser() As compOptimiser
		Get
			Return OptimiserField
		End Get
		Set(ByVal value As compOptimiser)
			OptimiserField = value
		End Set
	End Property

	<OurCategory("LBL_Components")> <OurDisplayName("LBL_Zone")>
	Public Overrides Property Zone() As Zone
		Get
			Return ZoneField
		End Get
		Set(ByVal value As Zone)
			ZoneField = value
		End Set
	End Property

	Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
		' The schedule is attached only when the mixing box behaves as an optimiser. Any other
		' behaviour removes it, but the schedule mode is set to occupancy in both cases.
		If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
			Optimiser.TPDObject.SetSchedule(sched)
		Else
			Optimiser.TPDObject.RemoveSchedule()
		End If
		Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOptimiserScheduleOccupancy
	End Sub

	Public Sub SetZone(ByVal y As Zone)
		ZoneField = y
	End Sub

	Public Overrides Sub Serialise(ByVal node As XmlWrapper)
		'Ensure that all properties are not null, 
		'since we aim to serialise every element
		If PreHeatCoilField Is Nothing Then
			PreHeatCoilField = New compPreHeat
			' When writing, Components is rebuilt at once to include the new coil. A read rebuilds
			' it at the end instead.
			If node.Type <> XmlWrapper.WRType.Read Then
				InitComponents()
			End If
		End If

		MyBase.Serialise(node)

		node.Serialise("Exchanger", ExchangerField)
		node.Serialise("FreshAirFan", FreshAirFanField)
		node.Serialise("ExtractFan", ExtractFanField)
		node.Serialise("CoolingCoil", CoolingCoilField)
		node.Serialise("HeatingCoil", HeatingCoilField)
		node.Serialise("PreHeatCoil", PreHeatCoilField)
		node.Serialise("Optimiser", OptimiserField)
		' The zone is stored as an index into the project's zone list, and SetZone assigns the
		' resolved zone when reading.
		node.SerialiseIndex("Zone", tpdxGlobals.TheProject.Zones, ZoneField, AddressOf SetZone)

		' After a read the fields hold the deserialised objects, so Components must be rebuilt to
		' point at them.
		If node.Type = XmlWrapper.WRType.Read Then
			InitComponents()
		End If
	End Sub

End Class
