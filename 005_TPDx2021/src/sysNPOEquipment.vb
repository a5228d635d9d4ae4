' Defines two system types, each with its own zone member class. Each constructor that is asked to
' create circuits either reuses the heat pump circuit of another system of exactly the same type
' in the model or creates a locked hcHeatPump with its own RefGroup in the plant room.
' npoPackVAVReheat also takes the shared hot-water circuit from GetNPOSharedHotWaterCircuit.
' Whenever zones change, SetupMember wires each member's coils to those circuits' groups and
' applies fixed sizing, coil temperature difference, exchanger and optimiser presets. On save,
' circuits are stored through SerialiseIndex against Project.Plantroom.Circuits, and on read the
' component lists are rebuilt.
Imports tpdxEnums

Public Class npoPackVAVReheat
	Inherits sysVAV

#Region " Ctors and Dtors "
	''' <summary>
	''' Leaves both circuit fields Nothing, so a circuit must be supplied (SetCoolCirc/SetHeatCirc
	''' or Serialise) before AddZone or the Zones setter runs SetupMember, which dereferences them.
	''' </summary>
	Public Sub New(ByVal model As Model)
		MyBase.New(model)
		' preset common options
		Me.CoolingCoil.SetExtraOption(2, False)
		Me.CoolingCoil.SetExtraOption(1, True)
		Me.CoolingCoil.DehumDewpoint = DeltaT_CfromF(5.0)
		Me.FreshAirFan.SetExtraOption(2, False)
		Me.FreshAirFan.SetExtraOption(1, True)
	End Sub

	Public Sub New(ByVal model As Model, ByVal CreateNewCircuits As Boolean)
		MyBase.New(model)
		' preset common options
		Me.CoolingCoil.SetExtraOption(2, False)
		Me.CoolingCoil.SetExtraOption(1, True)
		Me.CoolingCoil.DehumDewpoint = DeltaT_CfromF(5.0)
		Me.FreshAirFan.SetExtraOption(2, False)
		Me.FreshAirFan.SetExtraOption(1, True)

		' Circuit sharing: all systems of this type in a model end up on one cooling heat pump
		' circuit and one refrigerant group.
		If CreateNewCircuits Then
			Dim createnew As Boolean = True
			Dim rg As RefGroup = Nothing
			For Each hvs As HVACSystem In model.Systems
				' GetType Is compares exact types, so a subclass of npoPackVAVReheat does not
				' count as a system to share with.
				If hvs IsNot Me AndAlso hvs.GetType Is GetType(npoPackVAVReheat) Then
					createnew = False
					Dim sys As npoPackVAVReheat = hvs
					coolCircField = sys.CoolingCircuit
					rg = coolCircField.RefrigerantGroup
					Exit For
				End If
			Next
			' Only the first such system creates the circuit. Locked is set before it is added to
			' the plant room, and its sizing fractions (1.15 cooling, 1.25 heating) match those
			' SetupMember gives member coils.
			If createnew Then
				rg = New RefGroup(model.Plantroom)
				coolCircField = New hcHeatPump(model.Plantroom, rg, True, 5)
				coolCircField.Locked = True
				model.Plantroom.Circuits.Add(coolCircField)
				coolCircField.HeatPump.CoolingSizeFraction = 1.15
				coolCircField.HeatPump.HeatingSizeFraction = 1.25
			End If
			' Runs on both the reused and the new group, so CoolingOnly is set whichever path was
			' taken.
			rg.CoolingOnly = True
			' The hot-water heating circuit comes from the shared-plant helper rather than this
			' constructor's search.
			heatCircField = GetNPOSharedHotWaterCircuit(Me, True)
		End If

	End Sub
#End Region

#Region " Private Data Members "
	''' <summary>
	''' Typed hcHeatPump internally, but exposed only as BaseCircuit through CoolingCircuit.
	''' </summary>
	Private coolCircField As hcHeatPump = Nothing
	Private heatCircField As npoHeating = Nothing
#End Region

#Region " Properties "
	Public ReadOnly Property CoolingCircuit() As BaseCircuit
		Get
			Return coolCircField
		End Get
	End Property
	Public ReadOnly Property HeatingCircuit() As BaseCircuit
		Get
			Return heatCircField
		End Get
	End Property
	Public Overrides ReadOnly Property IsAshrae() As Boolean
		Get
			Return True
		End Get
	End Property
	<OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
	Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
		Get
			Return tpdxEnums.SystemType.sysBaseline5
		End Get
	End Property

	<System.ComponentModel.Browsable(False)>
	Public Overrides ReadOnly Property TypeStr() As String
		Get
			Return FmtStr("FMT_BaselineSystemNo", "5")
		End Get
	End Property

	''' <summary>
	''' Relies on the base AddZone to create the member. The member is found by zone GUID, and if
	''' none matches, no presets are applied.
	''' </summary>
	Public Overrides Sub AddZone(ByVal _zone As Zone)
		MyBase.AddZone(_zone)
		Dim _mem As npoPackVAVReheatMember = Nothing
		For Each _cur As npoPackVAVReheatMember In Members
			If _cur.Zone.GUID = _zone.GUID Then
				_mem = _cur
				Exit For
			End If
		Next
		If _mem IsNot Nothing Then
			SetupMember(_mem)
		End If
	End Sub

	''' <summary>
	''' Every assignment re-runs SetupMember on all members, overwriting any sizing or group edits
	''' made to them.
	''' </summary>
	Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
		Get
			Return MyBase.Zones
		End Get
		Set(value As System.Collections.ObjectModel.Collection(Of Zone))
			MyBase.Zones = value
			For Each _mem As npoPackVAVReheatMember In Members
				SetupMember(_mem)
			Next
		End Set
	End Property
	''' <summary>
	''' HeatingCoil, CoolingCoil, PreHeatCoil, Exchanger and Optimiser on a member delegate to this
	''' system's single components. Running this once per member therefore rewrites the same shared
	''' objects each time, while Radiator is the only per-member component touched here.
	''' </summary>
	Private Sub SetupMember(ByVal _mem As npoPackVAVReheatMember)
		_mem.CoolingCoil.RefrigerantGroup = coolCircField.RefrigerantGroup
		_mem.HeatingCoil.HeatingGroup = heatCircField.HeatGroup
		_mem.PreHeatCoil.HeatingGroup = heatCircField.HeatGroup
		_mem.Radiator.Group = heatCircField.HeatGroup

		' Sizing fractions mirror the heat pump's 1.15 cooling and 1.25 heating.
		_mem.CoolingCoil.SizeFraction = 1.15
		_mem.HeatingCoil.SizeFraction = 1.25
		_mem.Radiator.SizeFraction = 1.25

		_mem.HeatingCoil.DeltaT = DeltaT_CfromF(20)
		_mem.CoolingCoil.DeltaT = DeltaT_CfromF(20)

		_mem.Exchanger.SensibleEfficiency = 0.5
		_mem.Exchanger.LatentEfficiency = 0.5
		_mem.Exchanger.EnthLatentExchange = True

		_mem.Optimiser.HighLimitShutoff = Temperature_CfromF(70.0)
		_mem.Optimiser.SpecialOptions = 1
	End Sub

	''' <summary>
	''' Shared heating plant and this system's own cooling plant are tested separately, so either or
	''' both may be removed. In each case the group is removed from the plant room before its
	''' circuit.
	''' </summary>
	Public Overrides Sub ClearSystem(ByVal newType As tpdxEnums.SystemType)

		If MustClearShared(Me, newType, GetNPOSharedPlant(GroupType.Heating)) Then
			Me.Project.Plantroom.HeatGroups.Remove(heatCircField.HeatGroup)
			Me.Project.Plantroom.Circuits.Remove(heatCircField)
		End If
		If MustClearSeparate(Me) Then
			Me.Project.Plantroom.RefrigerantGroups.Remove(coolCircField.RefrigerantGroup)
			Me.Project.Plantroom.Circuits.Remove(coolCircField)
		End If
	End Sub

	''' <summary>
	''' No properties are carried over: Update stores an empty store and Apply simply discards it.
	''' </summary>
	Public Overrides Sub UpdatePropertyTransferStore()
		Me.PropertyTransferStore = New PropertyTransferStore()
	End Sub

	Public Overrides Sub ApplyPropertyTransferStore()
		Me.PropertyTransferStore = Nothing
	End Sub

	''' <summary>
	''' Public so Serialise can hand it to SerialiseIndex as the callback that restores the circuit
	''' on read.
	''' </summary>
	Public Sub SetCoolCirc(ByVal y As hcHeatPump)
		coolCircField = y
	End Sub

	Public Sub SetHeatCirc(ByVal y As npoHeating)
		heatCircField = y
	End Sub

	Public Overrides Sub Serialise(node As XmlWrapper)
		MyBase.Serialise(node)
		' Circuits are recorded against Project.Plantroom.Circuits rather than written out in
		' full, so the callback receives the plant room's own circuit instance.
		node.SerialiseIndex(Of BaseCircuit)("coolCirc", Project.Plantroom.Circuits, coolCircField, AddressOf SetCoolCirc)
		node.SerialiseIndex(Of BaseCircuit)("heatCirc", Project.Plantroom.Circuits, heatCircField, AddressOf SetHeatCirc)

		' On read, the component list is rebuilt after the base and circuit data are restored.
		If node.Type = XmlWrapper.WRType.Read Then
			InitComponents()
		End If
	End Sub
#End Region

End Class
''' <summary>
''' Zone member of npoPackVAVReheat. It owns only its zone heating (Radiator) and Damper and
''' forwards every other component to the parent system.
''' </summary>
Public Class npoPackVAVReheatMember
	Inherits HVACSystemMember

#Region " Ctors and Dtors "
	Public Sub New(parent As sysVAV)
		MyBase.New(parent)
		Init()
	End Sub
#End Region

#Region " Private Data Members "
	Private ZoneHeatingField As compZoneHeating = Nothing
	Private DamperField As compDamper = Nothing
	Private ZoneField As Zone = Nothing
#End Region

#Region " Member Functions "
	''' <summary>
	''' ParentField is returned as sysVAV, so the delegating properties below need a sysVAV parent,
	''' as the constructor requires.
	''' </summary>
	Private ReadOnly Property MySystem() As sysVAV
		Get
			Return ParentField
		End Get
	End Property
	''' <summary>
	''' Names come from the resource manager, and InitComponents then registers the two new
	''' components.
	''' </summary>
	Private Sub Init()
		ZoneHeatingField = New compZoneHeating(Me)
		DamperField = New compDamper(Me)

		ZoneHeatingField.Name = tpdxGlobals.RM.GetString("LBL_ZoneHeating")
		DamperField.Name = tpdxGlobals.RM.GetString("LBL_Damper")

		Me.InitComponents()
	End Sub

	''' <summary>
	''' The list is cleared first so repeated calls (constructor, then Serialise read) don't
	''' duplicate entries. This member's own components are placed before those added by the base.
	''' </summary>
	Public Overrides Sub InitComponents()
		Me.Components.Clear()
		Me.Components.Add(ZoneHeatingField)
		Me.Components.Add(DamperField)
		MyBase.InitComponents()
	End Sub

	''' <summary>
	''' Only the two member-owned components are initialised here; shared system components are left
	''' to the system.
	''' </summary>
	Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
		Radiator.InitSpecial(type)
		Damper.InitSpecial(type)
	End Sub
#End Region

#Region " Properties "
	<OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
	Public Overrides Property Zone() As Zone
		Get
			Return ZoneField
		End Get
		Set(ByVal Value As Zone)
			ZoneField = Value
		End Set
	End Property
	<OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
	Public Property PreHeatCoil() As compPreHeat
		Get
			Return MySystem.PreHeatCoil
		End Get
		Set(ByVal Value As compPreHeat)
			MySystem.PreHeatCoil = Value
		End Set
	End Property

	<OurCategory("LBL_Components"), OurDisplayName("LBL_Damper")>
	Public Property Damper() As compDamper
		Get
			Return DamperField
		End Get
		Set(ByVal Value As compDamper)
			DamperField = Value
		End Set
	End Property
	<OurCategory("LBL_Components"), OurDisplayName("LBL_ZoneHeating")>
	Public Property Radiator() As compZoneHeating
		Get
			Return ZoneHeatingField
		End Get
		Set(ByVal Value As compZoneHeating)
			ZoneHeatingField = Value
		End Set
	End Property
	<OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
	Public Property ExtractFan() As compFan
		Get
			Return MySystem.ExtractFan
		End Get
		Set(ByVal Value As compFan)
			MySystem.ExtractFan = Value
		End Set
	End Property
	<OurCategory("LBL_Components"), OurDisplayName("LBL_SupplyFan")>
	Public Property FreshAirFan() As compFan
		Get
			Return MySystem.FreshAirFan
		End Get
		Set(ByVal Value As compFan)
			MySystem.FreshAirFan = Value
		End Set
	End Property
	<OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
	Public Property Exchanger() As compExchanger
		Get
			Return MySystem.Exchanger
		End Get
		Set(ByVal Value As compExchanger)
			MySystem.Exchanger = Value
		End Set
	End Property
	<OurCategory("LBL_Components"), OurDisplayName("LBL_MixingBox")>
	Public Property Optimiser() As compOptimiser
		Get
			Return MySystem.Optimiser
		End Get
		Set(ByVal Value As compOptimiser)
			MySystem.Optimiser = Value
		End Set
	End Property
	''' <summary>
	''' The heating coil.
	''' </summary>
	<OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingCoil")>
	Public Property HeatingCoil() As compHeatCoil
		Get
			Return MySystem.HeatingCoil
		End Get
		Set(ByVal Value As compHeatCoil)
			MySystem.HeatingCoil = Value
		End Set
	End Property
	''' <summary>
	''' The cooling coil.
	''' </summary>
	<OurCategory("LBL_Components"), OurDisplayName("LBL_DXCoolingCoil")>
	Public Overridable Property CoolingCoil() As compCoolCoil
		Get
			Return MySystem.CoolingCoil
		End Get
		Set(ByVal Value As compCoolCoil)
			MySystem.CoolingCoil = Value
		End Set
	End Property

	''' <summary>
	''' The given schedule is not used; the radiator's TPD object simply has its schedule removed.
	''' </summary>
	Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
		Radiator.TPDObject.RemoveSchedule()
	End Sub

	Public Sub SetZone(ByVal y As Zone)
		ZoneField = y
	End Sub

	''' <summary>
	''' ZoneHeating and Damper are passed Me as the constructor argument, matching how Init creates
	''' them. The zone is stored against Parent.Project.Zones and restored through SetZone.
	''' </summary>
	Public Overrides Sub Serialise(node As XmlWrapper)
		MyBase.Serialise(node)
		node.Serialise("ZoneHeating", ZoneHeatingField, New Object() {Me})
		node.Serialise("Damper", DamperField, New Object() {Me})

		node.SerialiseIndex(Of Zone)("Zone", Parent.Project.Zones, ZoneField, AddressOf SetZone)

		' Rebuilding on read makes Components hold whatever instances the fields hold after
		' reading, not those made in the constructor.
		If node.Type = XmlWrapper.WRType.Read Then
			InitComponents()
		End If
	End Sub

#End Region

End Class

''' <summary>
''' Single-zone heat pump variant. One hcHeatPump circuit serves cooling, heating and preheat
''' through its refrigerant group, with no separate hot-water circuit.
''' </summary>
Public Class npoPSZHP
	Inherits npoOneZoneCAV

#Region " Ctors and Dtors "
	Public Sub New(ByVal model As Model)
		MyBase.New(model)

	End Sub

	Public Sub New(ByVal model As Model, ByVal CreateNewCircuits As Boolean)
		MyBase.New(model)


		' Same sharing rule as npoPackVAVReheat: reuse the circuit of another exact npoPSZHP,
		' otherwise create a locked one. Unlike that class, CoolingOnly is not set on the group.
		If CreateNewCircuits Then
			Dim createnew As Boolean = True
			Dim rg As RefGroup = Nothing
			For Each hvs As HVACSystem In model.Systems
				If hvs IsNot Me AndAlso hvs.GetType Is GetType(npoPSZHP) Then
					createnew = False
					Dim sys As npoPSZHP = hvs
					circField = sys.Circuit
					rg = circField.RefrigerantGroup
					Exit For
				End If
			Next
			If createnew Then
				rg = New RefGroup(model.Plantroom)
				circField = New hcHeatPump(model.Plantroom, rg, True, 4)
				circField.Locked = True
				model.Plantroom.Circuits.Add(circField)
				circField.HeatPump.CoolingSizeFraction = 1.15
				circField.HeatPump.HeatingSizeFraction = 1.25

			End If
		End If

	End Sub
#End Region

#Region " Private Data Members "
	''' <summary>
	''' Stays Nothing unless the constructor creates or finds a circuit, or SetCirc supplies one;
	''' SetupMember dereferences it.
	''' </summary>
	Private circField As hcHeatPump = Nothing
#End Region

#Region " Properties "
	Public ReadOnly Property Circuit() As BaseCircuit
		Get
			Return circField
		End Get
	End Property
	Public Overrides ReadOnly Property IsAshrae() As Boolean
		Get
			Return True
		End Get
	End Property
	<OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
	Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
		Get
			Return tpdxEnums.SystemType.sysBaseline4
		End Get
	End Property

	<System.ComponentModel.Browsable(False)>
	Public Overrides ReadOnly Property TypeStr() As String
		Get
			Return FmtStr("FMT_BaselineSystemNo", "4")
		End Get
	End Property

	''' <summary>
	''' After the base stores the list, members are reconciled with it. Members whose zone is gone
	''' are removed, walking backwards so removals do not shift unvisited indices. Each zone without
	''' a member then gets a new one, every zone's System is pointed here, and SetupMember is
	''' reapplied to all members.
	''' </summary>
	Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
		Get
			Return ZonesField
		End Get
		Set(ByVal Value As System.Collections.ObjectModel.Collection(Of Zone))
			MyBase.Zones = Value

			' iterate members, if zone not in list remove it
			Dim _mem As npoOneZoneCAVMember
			Dim _zone As Zone
			Dim i As Integer
			For i = Members.Count - 1 To 0 Step -1
				_mem = Members(i)
				If Not Zones.Contains(_mem.Zone) Then
					Members.Remove(_mem)
				End If
			Next

			' iterate _zones, if not in list add it
			For i = Zones.Count - 1 To 0 Step -1
				_zone = Zones(i)
				_zone.System = Me
				Dim found As Boolean = False
				Dim j As Integer
				For j = 0 To Members.Count - 1
					If Members(j).Zone Is _zone Then
						found = True
						Exit For
					End If
				Next
				If Not found Then
					' Members created here are npoOneZoneCAVMember instances with default
					' components, unlike AddZone, which copies from the first member.
					Dim _newMem As New npoOneZoneCAVMember(Me)
					_newMem.Zone = _zone
					Members.Add(_newMem)
				End If
			Next

			For Each _mem In Members
				SetupMember(_mem)
			Next

		End Set
	End Property
	''' <summary>
	''' Does nothing if the zone is already listed. A zone that already has a member is also not set
	''' up again.
	''' </summary>
	Public Overrides Sub AddZone(ByVal _zone As Zone)
		If Not Zones.Contains(_zone) Then
			Zones.Add(_zone)
			_zone.System = Me
			Dim found As Boolean = False
			Dim j As Integer
			For j = 0 To Members.Count - 1
				If Members.Item(j).Zone Is _zone Then
					found = True
					Exit For
				End If
			Next
			If Not found Then
				Dim _mem As New npoOneZoneCAVMember(Me)
				_mem.Zone = _zone
				' With existing members, the new one copies the first member's description and
				' gets clones of its components owned by the new member. For example, with three
				' members, the new fourth takes clones of member 0's fans, coils and exchanger.
				If Members.Count > 0 Then
					Dim _mem0 As npoOneZoneCAVMember = Members.First()
					_mem.Description = _mem0.Description
					_mem.ExtractFan = _mem0.ExtractFan.Clone(_mem, Nothing, Nothing)
					_mem.FreshAirFan = _mem0.FreshAirFan.Clone(_mem, Nothing, Nothing)
					_mem.HeatingCoil = _mem0.HeatingCoil.Clone(_mem, Nothing, Nothing)
					_mem.CoolingCoil = _mem0.CoolingCoil.Clone(_mem, Nothing, Nothing)
					_mem.Exchanger = _mem0.Exchanger.Clone(_mem, Nothing, Nothing)
					_mem.PreHeatCoil = _mem0.PreHeatCoil.Clone(_mem, Nothing, Nothing)

					' Each group is reassigned after cloning, and only when the source has one, so
					' a missing group stays unset.
					If _mem0.ExtractFan.ElecGroup IsNot Nothing Then
						_mem.ExtractFan.ElecGroup = _mem0.ExtractFan.ElecGroup
					End If
					If _mem0.FreshAirFan.ElecGroup IsNot Nothing Then
						_mem.FreshAirFan.ElecGroup = _mem0.FreshAirFan.ElecGroup
					End If
					If _mem0.HeatingCoil.HeatingGroup IsNot Nothing Then
						_mem.HeatingCoil.HeatingGroup = _mem0.HeatingCoil.HeatingGroup
					End If
					If _mem0.CoolingCoil.CoolGroup IsNot Nothing Then
						_mem.CoolingCoil.CoolGroup = _mem0.CoolingCoil.CoolGroup
					End If
					If _mem0.PreHeatCoil.HeatingGroup IsNot Nothing Then
						_mem.PreHeatCoil.HeatingGroup = _mem0.PreHeatCoil.HeatingGroup
					End If

					' Rebuilds the new member's component list so it holds the clones.
					_mem.InitComponents()
					_mem.Zone.System = Me
				End If

				' SetupMember runs last, so its refrigerant groups and presets override anything
				' copied from the first member.
				Members.Add(_mem)
				SetupMember(_mem)
			End If
		End If
	End Sub

	''' <summary>
	''' All three coils are put on the one heat pump refrigerant group; there is no radiator here.
	''' </summary>
	Private Sub SetupMember(ByVal _mem As npoOneZoneCAVMember)
		_mem.CoolingCoil.RefrigerantGroup = circField.RefrigerantGroup
		_mem.HeatingCoil.RefrigerantGroup = circField.RefrigerantGroup
		_mem.PreHeatCoil.RefrigerantGroup = circField.RefrigerantGroup

		_mem.CoolingCoil.SizeFraction = 1.15
		_mem.HeatingCoil.SizeFraction = 1.25

		_mem.CoolingCoil.DeltaT = DeltaT_CfromF(20)
		_mem.HeatingCoil.DeltaT = DeltaT_CfromF(20)

		_mem.Exchanger.SensibleEfficiency = 0.5
		_mem.Exchanger.LatentEfficiency = 0.5
		_mem.Exchanger.EnthLatentExchange = True

		_mem.Optimiser.HighLimitShutoff = Temperature_CfromF(70.0)
		_mem.Optimiser.SpecialOptions = 1
	End Sub


	''' <summary>
	''' Only this system's own circuit and refrigerant group are candidates for removal, group
	''' first.
	''' </summary>
	Public Overrides Sub ClearSystem(ByVal newType As tpdxEnums.SystemType)
		If MustClearSeparate(Me) Then
			Me.Project.Plantroom.RefrigerantGroups.Remove(circField.RefrigerantGroup)
			Me.Project.Plantroom.Circuits.Remove(circField)
		End If
	End Sub

	Public Overrides Sub UpdatePropertyTransferStore()
		Me.PropertyTransferStore = New PropertyTransferStore()
	End Sub

	Public Overrides Sub ApplyPropertyTransferStore()
		Me.PropertyTransferStore = Nothing
	End Sub

	Public Sub SetCirc(ByVal y As hcHeatPump)
		circField = y
	End Sub

	''' <summary>
	''' The single circuit is recorded against the plant room circuits, with SetCirc restoring it on
	''' read.
	''' </summary>
	Public Overrides Sub Serialise(node As XmlWrapper)
		MyBase.Serialise(node)
		node.SerialiseIndex(Of BaseCircuit)("circ", Project.Plantroom.Circuits, circField, AddressOf SetCirc)

		If node.Type = XmlWrapper.WRType.Read Then
			InitComponents()
		End If
	End Sub
#End Region

End Class
''' <summary>
''' Adds nothing to npoOneZoneCAVMember; the constructor only narrows the parent to npoPSZHP.
''' </summary>
Public Class npoPSZHPMember
	Inherits npoOneZoneCAVMember

#Region " Ctors and Dtors "
	Public Sub New(parent As npoPSZHP)
		MyBase.New(parent)
	End Sub
#End Region

End Class
