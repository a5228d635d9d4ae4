' Models an HVAC system type where every instance in a project shares one heat-pump circuit and
' its refrigerant group, while each served zone gets its own member with DX coils, fans, a heat
' exchanger and a preheat coil. The first instance built from a Model creates the circuit and
' registers it in the plantroom, and later instances pick up that same circuit. The Zones setter
' and AddZone keep members one-to-one with zones, and both call SetupMember, which links each
' member's coils to the shared refrigerant group and applies fixed sizing defaults. Export writes
' each member as a separate TPD system with its own ducts, controllers and day types. Clone,
' SetCirc and Serialise restore the circuit link, and ClearSystem removes the circuit only when no
' other system of this type remains.
Imports System.Resources
Public Class npoPSZHP
	Inherits TPDx.HVACSystem

	''' <summary>
	''' Shared heat-pump circuit, the same object for every instance in the project. It is set by
	''' the Model constructor, by Clone through SetCirc, or by Serialise on read, and SetupMember
	''' needs it to be set before it runs.
	''' </summary>
	Private circField As hcHeatPump = Nothing

	Private rm As ResourceManager = My.Resources.ResourceManager

	''' <summary>
	''' Leaves circField as Nothing, so SetCirc (from Clone or Serialise) must run before any zone
	''' is added or SetupMember is reached.
	''' </summary>
	Public Sub New()
	End Sub

	Public Sub New(ByVal proj As Model)
		Dim canCreate As Boolean = True
		Dim tu As RefGroup = Nothing
		' Any other system whose exact runtime type is npoPSZHP supplies the circuit, and the
		' search stops at the first one found. Me is skipped in case it is already in the list.
		For Each sys As HVACSystem In proj.Systems
			If Not sys Is Me And sys.GetType Is GetType(npoPSZHP) Then
				canCreate = False
				Dim ash4 As npoPSZHP = sys
				circField = ash4.Circuit
				tu = circField.RefrigerantGroup
				Exit For
			End If
		Next
		' Only the first instance of this type gets here, so only one circuit and refrigerant
		' group are created per project.
		If canCreate Then
			tu = New RefGroup
			circField = New hcHeatPump(tu)
			circField.Locked = True
			proj.Plantroom.Circuits.Add(circField)

			' These are the same 1.15 and 1.25 fractions that SetupMember puts on each member's
			' cooling and heating coils.
			circField.HeatPump.CoolingSizeFraction = 1.15
			circField.HeatPump.HeatingSizeFraction = 1.25
		End If
	End Sub

	''' <summary>
	''' Exposed so the constructor of a later instance can reuse this circuit.
	''' </summary>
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

	<OurCategory("LBL_System")> _
	<System.ComponentModel.Browsable(False)> _
	Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
		Get
			' ClearSystem compares other systems against this value, while the constructor
			' compares runtime types instead.
			Return tpdxEnums.SystemType.sysBaseline4
		End Get
	End Property

	<System.ComponentModel.Browsable(False)> _
	 Public Overrides ReadOnly Property TypeStr() As String
		Get
			Return rm.GetString("LBL_ASHRAESys4FullName")
		End Get
	End Property

	Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
		Get
			Return ZonesField
		End Get
		Set(ByVal value As System.Collections.ObjectModel.Collection(Of Zone))
			' The base setter stores the list, and the getter above returns ZonesField.
			MyBase.Zones = value
			' Walks backwards so that removing a member does not shift the indices still to be
			' visited. This drops every member whose zone is no longer in the list.
			For i As Integer = Me.Members.Count - 1 To 0 Step -1
				Dim mem As npoPSZHPMember = Me.Members(i)
				If Not Zones.Contains(mem.Zone) Then
					Me.Members.Remove(mem)
				End If
			Next

			' Existing members keep their components, and zones without a member get a fresh one.
			' Because the loop runs in reverse, zones A, B, C with no members end up as members C,
			' B, A.
			For i As Integer = Zones.Count - 1 To 0 Step -1
				Dim zone As Zone = Me.Zones(i)
				zone.System = Me
				Dim found As Boolean = False    'litmus test
				For j As Integer = 0 To Me.Members.Count - 1
					If Me.Members(j).Zone Is zone Then
						found = True
						Exit For
					End If
				Next

				If Not found Then     'need to add this zone
					Dim newSyzone As New npoPSZHPMember(Me, False)
					newSyzone.Zone = zone
					Members.Add(newSyzone)

				End If
			Next

			' Runs on every member, not only new ones, so each assignment resets size fractions,
			' DeltaT, exchanger efficiencies and high-limit shutoff to the defaults.
			For Each mem As npoPSZHPMember In Members
				SetupMember(mem)
			Next
		End Set
	End Property

	''' <summary>
	''' Unlike the Zones setter, a new zone's member copies its settings from the first existing
	''' member, so added zones match the ones already there. A zone already in the list is ignored.
	''' </summary>
	Public Overrides Sub AddZone(_zone As Zone)
		If Not Zones.Contains(_zone) Then
			Zones.Add(_zone)
			_zone.System = Me

			Dim found As Boolean = False    'litmus test
			For i As Integer = 0 To Members.Count - 1
				If Me.Members(i).Zone Is _zone Then
					found = True
					Exit For
				End If
			Next

			If Not found Then     'need to add this zone
				Dim newSyzone As New npoPSZHPMember(Me, False)
				newSyzone.Zone = _zone
				' With no members yet, the new member keeps the components made by its own
				' constructor.
				If Members.Count > 0 Then

					Dim other As npoPSZHPMember = Members.First    'the first one
					newSyzone.Description = other.Description
					' Cloned with Nothing for the group and condition maps, so the source groups
					' are assigned again explicitly below wherever the first member has them.
					newSyzone.ExtractFan = other.ExtractFan.Clone(Me, Nothing, Nothing, Nothing)
					newSyzone.FreshAirFan = other.FreshAirFan.Clone(Me, Nothing, Nothing, Nothing)
					newSyzone.HeatingCoil = other.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing)
					newSyzone.CoolingCoil = other.CoolingCoil.Clone(Me, Nothing, Nothing, Nothing)
					newSyzone.Exchanger = other.Exchanger.Clone(Me, Nothing, Nothing, Nothing)
					newSyzone.PreHeatCoil = other.PreHeatCoil.Clone(Me, Nothing, Nothing, Nothing)

					If Not other.ExtractFan.ElecGroup Is Nothing Then
						newSyzone.ExtractFan.ElecGroup = other.ExtractFan.ElecGroup
					End If
					If Not other.FreshAirFan.ElecGroup Is Nothing Then
						newSyzone.FreshAirFan.ElecGroup = other.FreshAirFan.ElecGroup
					End If
					If Not other.HeatingCoil.HeatingGroup Is Nothing Then
						newSyzone.HeatingCoil.HeatingGroup = other.HeatingCoil.HeatingGroup
					End If
					If Not other.CoolingCoil.CoolGroup Is Nothing Then
						newSyzone.CoolingCoil.CoolGroup = other.CoolingCoil.CoolGroup
					End If
					If Not other.PreHeatCoil.HeatingGroup Is Nothing Then
						newSyzone.PreHeatCoil.HeatingGroup = other.PreHeatCoil.HeatingGroup
					End If

					' Called only after every component has been replaced, and the parent links
					' are set after it.
					newSyzone.InitComponents()

					newSyzone.HeatingCoil.ParentObject = Me
					newSyzone.CoolingCoil.ParentObject = Me
					newSyzone.Zone.System = Me

				End If
				Members.Add(newSyzone)
				' Runs after the copy, so the shared defaults override whatever sizing values were
				' copied from the first member.
				SetupMember(newSyzone)
			End If
		End If
	End Sub

	''' <summary>
	''' Ties every coil to the circuit's refrigerant group, so circField must be set first. The
	''' heating DeltaT set here later becomes the offset for the maximum off-coil temperature in
	''' Export.
	''' </summary>
	Private Sub SetupMember(_mem As npoPSZHPMember)
		_mem.CoolingCoil.RefrigerantGroup = circField.RefrigerantGroup
		_mem.HeatingCoil.RefrigerantGroup = circField.RefrigerantGroup
		_mem.PreHeatCoil.RefrigerantGroup = circField.RefrigerantGroup

		_mem.CoolingCoil.SizeFraction = 1.15
		_mem.HeatingCoil.SizeFraction = 1.25

		_mem.CoolingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20.0)
		_mem.HeatingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20.0)
		_mem.Exchanger.SensibleEfficiency = 0.5
		_mem.Exchanger.LatentEfficiency = 0.5
		_mem.Exchanger.EnthLatentExchange = True
		_mem.Optimiser.HighLimitShutoff = tpdxMisc.Temperature_CfromF(70.0)
	End Sub

	''' <summary>
	''' Uses the global project rather than a passed model. The shared refrigerant group and circuit
	''' are removed only if no other system reports sysBaseline4, because any such system still uses
	''' them.
	''' </summary>
	Public Overrides Sub ClearSystem(ByVal newType As tpdxEnums.SystemType)
		Dim iCanDelete As Boolean = True
		For Each otherSys As HVACSystem In tpdxGlobals.TheProject.Systems
			If Not otherSys Is Me And otherSys.Type = tpdxEnums.SystemType.sysBaseline4 Then
				iCanDelete = False
				Exit For
			End If
		Next
		If iCanDelete Then
			tpdxGlobals.TheProject.Plantroom.RefrigerantGroups.Remove(circField.RefrigerantGroup)
			tpdxGlobals.TheProject.Plantroom.Circuits.Remove(circField)
		End If
	End Sub


	''' <summary>
	''' Creates one TPD system per member, so a system serving three zones exports three separate
	''' systems, each named TypeStr and the zone name.
	''' </summary>
	Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)


		For Each mem As npoPSZHPMember In Me.Members
			' Done before the components are exported so that the exported extract fan and
			' optimiser carry the fresh-air flow.
			mem.ExtractFan.FlowRate = mem.FreshAirFan.FlowRate 'extract = fresh air
			mem.Optimiser.MaxFreshAir = mem.FreshAirFan.FlowRate

			Dim sys As TPD.System = plant.AddSystem

			' The member takes the GUID of the new TPD system, linking the two.
			mem.GUID = sys.GUID
			sys.Multiplicity = mem.Multiplicity
			' Records the integer 4 in the energy centre data store under a key built from this
			' system's GUID.
			CType(CType(CType(sys, TPD.ISystem).GetPlantRoom, TPD.IPlantRoom).GetEnergyCentre, TPD.IEnergyCentre).DataStore.SetInt(String.Format("AshraeSystemType{0}", CType(sys, TPD.ISystem).GUID), 4)

			sys.Name = TypeStr & " - " & mem.Zone.Name


			Dim jnRA As TPD.Junction = sys.AddJunction
			Dim jnOA As TPD.Junction = sys.AddJunction

			Dim tpdOptimiser As TPD.Optimiser = mem.Optimiser.Export(sys, True)
			Dim jn_mix As TPD.Junction = sys.AddJunction

			Dim coilHeat As compHeatCoil = mem.HeatingCoil
			Dim tpdHeatCoil As TPD.DXCoil = coilHeat.ExportDXHeatingCoil(sys, True)

			Dim coilCool As compCoolCoil = mem.CoolingCoil
			Dim tpdCoolCoil As TPD.DXCoil = coilCool.ExportDXCoolingCoil(sys, True)

			Dim exchx As compExchanger = mem.Exchanger
			Dim tpdExchx As TPD.Exchanger = exchx.Export(sys, True)

			Dim fanFresh As compFan = mem.FreshAirFan
			Dim tpdFanFresh As TPD.Fan = fanFresh.Export(sys, True)

			Dim fanExtract As compFan = mem.ExtractFan
			Dim tpdFanExtr As TPD.Fan = fanExtract.Export(sys, True)

			Dim space As Zone = mem.Zone
			Dim tpdSpace As TPD.SystemZone = space.Export(sys, True)

			' For example, a zone lower limit of 20 with a heating DeltaT of 11 gives a maximum
			' off-coil of 31. The cooling minimum is the upper limit minus the cooling DeltaT.
			tpdHeatCoil.MaximumOffcoil.Value = space.LowerLimit + coilHeat.DeltaT
			tpdCoolCoil.MinimumOffcoil.Value = space.UpperLimit - coilCool.DeltaT

			Dim tpdPreheatCoil As TPD.DXCoil
			Dim ctrl_heat As TPD.Controller = sys.AddController
			Dim ctrl_cool As TPD.Controller = sys.AddController
			Dim ctrl_heatx As TPD.Controller = sys.AddController

			jnRA.SetPosition(100, 110)
			jnOA.SetPosition(100, 190)
			tpdOptimiser.SetPosition(260, 100)
			jn_mix.SetPosition(260, 200)
			tpdHeatCoil.SetPosition(380, 100)
			tpdCoolCoil.SetPosition(330, 100)
			tpdExchx.SetPosition(160, 100)
			tpdFanFresh.SetPosition(450, 100)
			tpdFanExtr.SetPosition(400, 240)
			tpdSpace.SetPosition(630, 80)

			ctrl_heat.SetPosition(590, 170)
			ctrl_cool.SetPosition(590, 210)
			ctrl_heatx.SetPosition(390, 40)

			tpdFanExtr.SetDirection(TPD.tpdDirection.tpdDirect)

			jnOA.SetDirection(TPD.tpdDirection.tpdDirect)

			jn_mix.SetDirection(TPD.tpdDirection.tpdLeft)

			Dim ductIn As TPD.Duct
			' ductIn is the first duct from jnRA in both branches, and ctrl_oa later senses on it.
			' Without the preheat coil, jnRA feeds the exchanger directly.
			If mem.PreHeatCoil.Enabled Then
				'the preheat coil goes in the top left, ahead of the exchanger
				tpdPreheatCoil = CType(mem.PreHeatCoil.ExportDXHeatingCoil(sys, True), TPD.DXCoil)
				tpdPreheatCoil.SetPosition(130, 100)
				ductIn = sys.AddDuct(jnRA, 1, tpdPreheatCoil, 1)
				sys.AddDuct(tpdPreheatCoil, 1, tpdExchx, 1)
			Else
				ductIn = sys.AddDuct(jnRA, 1, tpdExchx, 1)
			End If
			' Air runs through the exchanger, optimiser, cooling coil, heating coil, fresh fan,
			' zone and extract fan to jn_mix. jn_mix feeds exchanger port 2 and optimiser port 2,
			' and exchanger port 2 leads to jnOA.
			sys.AddDuct(tpdExchx, 1, tpdOptimiser, 1)
			sys.AddDuct(tpdOptimiser, 1, tpdCoolCoil, 1)
			sys.AddDuct(tpdCoolCoil, 1, tpdHeatCoil, 1)
			Dim ductDown As TPD.Duct = sys.AddDuct(tpdHeatCoil, 1, tpdFanFresh, 1)
			sys.AddDuct(tpdFanFresh, 1, tpdSpace, 1)
			Dim ductRet As TPD.Duct = sys.AddDuct(tpdSpace, 1, tpdFanExtr, 1)
			Dim ductExtr As TPD.Duct = sys.AddDuct(tpdFanExtr, 1, jn_mix, 1)
			ductExtr.AddNode(270, 250)
			sys.AddDuct(jn_mix, 1, tpdExchx, 2)
			sys.AddDuct(jn_mix, 1, tpdOptimiser, 2)
			sys.AddDuct(tpdExchx, 2, jnOA, 1)
			ductRet.AddNode(730, 110)
			ductRet.AddNode(730, 260)
			' The exchanger controller senses ductDown, the duct after the heating coil.
			Dim ctrl_heatx_Arc As TPD.ControlArc = ctrl_heatx.AddControlArc(tpdExchx)

			Dim ctrlCoolArc As TPD.ControlArc = ctrl_cool.AddControlArc(tpdCoolCoil)
			Dim ctrlHeatArc As TPD.ControlArc = ctrl_heat.AddControlArc(tpdHeatCoil)
			' Port 1 is chosen so the label sits the right way on the schematic.
			ctrlHeatArc.ControlPort = 1	'so labels the right way 
			Dim snsTempFromMixedArr As TPD.SensorArc = ctrl_heatx.AddSensorArc(ductDown)

			Dim snsHeatArc As TPD.SensorArc = ctrl_heat.AddSensorArcToComponent(tpdSpace, 1)
			Dim snsCoolArc As TPD.SensorArc = ctrl_cool.AddSensorArcToComponent(tpdSpace, 1)

			ctrl_heatx_Arc.AddNode(180, 50)
			snsTempFromMixedArr.AddNode(430, 50)
			ctrlHeatArc.AddNode(400, 180)
			snsHeatArc.AddNode(645, 180)
			ctrlCoolArc.AddNode(340, 220)
			snsCoolArc.AddNode(645, 220)

			' Both coil controllers sense the zone with a band of 0.5. Cooling uses gradient +1,
			' while heating uses -1 so its output rises as temperature falls.
			With ctrl_cool
				.Band = 0.5
				.ControlType = TPD.tpdControlType.tpdHC
				.Gradient = 1.0
				.Max = 1.0
				.Min = 0.0
				.SensorArc1 = snsCoolArc
				.SensorType = TPD.tpdSensorType.tpdSpaceRel
				.SensorPresetType = TPD.tpdSensorPresetType.tpdCtrlSetpointSpace
			End With

			With ctrl_heat
				.Band = 0.5
				.ControlType = TPD.tpdControlType.tpdHC
				.Gradient = -1.0
				.Max = 1.0
				.Min = 0.0
				.SensorArc1 = snsHeatArc
				.SensorType = TPD.tpdSensorType.tpdSpaceRel
				.SensorPresetType = TPD.tpdSensorPresetType.tpdCtrlSetpointOffCoil
			End With

			With ctrl_heatx
				.ControlType = TPD.tpdControlType.tpdOnOff
				.Setpoint = 0.0
				.SensorArc1 = snsTempFromMixedArr
			End With

			' ctrl_opt drives the optimiser and is chained to the outside-air, return-air and
			' shutoff controllers.
			Dim ctrl_opt As TPD.Controller = sys.AddController
			Dim ctrl_oa As TPD.Controller = sys.AddController
			Dim ctrl_ra As TPD.Controller = sys.AddController
			Dim ctrl_shutOff As TPD.Controller = sys.AddController

			ctrl_opt.SetPosition(270, 60)
			ctrl_oa.SetPosition(200, 60)
			ctrl_ra.SetPosition(350, 60)
			ctrl_shutOff.SetPosition(300, 160)

			ctrl_opt.AddControlArc(tpdOptimiser)
			Dim chainOA As TPD.ControlArc = ctrl_opt.AddChainArc(ctrl_oa)
			Dim chainRA As TPD.ControlArc = ctrl_opt.AddChainArc(ctrl_ra)
			Dim chainShutoff As TPD.ControlArc = ctrl_opt.AddChainArc(ctrl_shutOff)

			chainOA.AddNode(270, 70)
			chainRA.AddNode(270, 70)
			chainShutoff.AddNode(320, 80)

			Dim snsArc_OA As TPD.SensorArc = ctrl_ra.AddSensorArc(ductDown)
			Dim snsArc_RA As TPD.SensorArc = ctrl_oa.AddSensorArc(ductIn)

			snsArc_OA.AddNode(430, 70)
			snsArc_RA.AddNode(140, 70)
			With ctrl_opt
				.ControlType = TPD.tpdControlType.tpdS3HC
				' Ports 0, 1 and 2 must match the order the chained controllers are expected in,
				' as the inline note warns.
				chainOA.ControlPort = 0	'VERY VERY IMPORTANT - without this all below get wrong ports
				chainShutoff.ControlPort = 1
				chainRA.ControlPort = 2
			End With

			With ctrl_oa
				.ControlType = TPD.tpdControlType.tpdHC
				.SensorType = TPD.tpdSensorType.tpdReturnRel
				.Setpoint = mem.Optimiser.HighLimitShutoff
				.Band = 0.01
				.Gradient = 1
				.SensorArc1 = snsArc_RA
				' An Optimiser-type mixing box gets a minimum of 1.0. Otherwise a HighLimitShutoff
				' of exactly -1000.0 forces both Setpoint and Max to 0.
				If mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
					.Min = 1.0	'coz don't shut BH ever
				ElseIf mem.Optimiser.HighLimitShutoff = -1000.0 Then
					.Setpoint = 0
					.Max = 0
				End If
			End With

			With ctrl_shutOff
				.ControlType = TPD.tpdControlType.tpdOnOff
				.Setpoint = 0.0
				.SensorType = TPD.tpdSensorType.tpdReturnRel
				.SensorArc1 = ctrl_shutOff.AddSensorArc(ductExtr)
			End With

			With ctrl_ra
				.ControlType = TPD.tpdControlType.tpdOnOff
				.Setpoint = 0.0
				.SensorType = TPD.tpdSensorType.tpdReturnRel
				.SensorArc1 = snsArc_OA
			End With


			' Day types are indexed from 1 up to the count, and every one is added to all seven
			' controllers. A calendar with no day types skips the loop.
			Dim totDT As Integer = CType(CType(doc, TPD.ITPD).EnergyCentre, TPD.IEnergyCentre).GetCalendar.GetDayTypeCount()
			Dim d As Integer = 1
			Do While d <= totDT
				Dim dt As TPD.PlantDayType = CType(CType(doc, TPD.ITPD).EnergyCentre, TPD.IEnergyCentre).GetCalendar.GetDayType(d)
				ctrl_heat.AddDayType(dt)
				ctrl_cool.AddDayType(dt)
				ctrl_heatx.AddDayType(dt)

				ctrl_opt.AddDayType(dt)
				ctrl_oa.AddDayType(dt)
				ctrl_ra.AddDayType(dt)
				ctrl_shutOff.AddDayType(dt)
				d += 1
			Loop


			' Sizing modes are set only when the launch client is not UKBRStudio. Otherwise the
			' exported components keep the flow types they were exported with.
			If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then

				If mem.Optimiser.FlowType = tpdxEnums.FanType.Sized Then
					tpdOptimiser.MinFreshAirType = TPD.tpdFlowRateType.tpdSizeFreshAir
				End If

				If fanFresh.FanType = tpdxEnums.FanType.Sized Then
					' With a sized fresh-air fan, the zone's flow sizing uses the heating and
					' cooling DeltaT, and both fans and the optimiser switch to sized design flow.
					tpdSpace.FlowRate.SizeValue1 = coilHeat.DeltaT
					tpdSpace.FlowRate.SizeValue2 = coilCool.DeltaT

					tpdFanFresh.DesignFlowType = TPD.tpdFlowRateType.tpdSizeFlow

					tpdFanExtr.DesignFlowType = TPD.tpdFlowRateType.tpdSizeFlow

					tpdOptimiser.DesignFlowType = TPD.tpdFlowRateType.tpdSizeFlow
				End If
			End If

		Next

	End Sub

	''' <summary>
	''' The clone shares the same circuit object rather than a copy. Zones are looked up by GUID in
	''' the zones dictionary, so a zone missing from it makes the Dictionary indexer throw
	''' KeyNotFoundException.
	''' </summary>
	Public Overrides Function Clone(zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
		Dim retVal As New npoPSZHP
		retVal.SetCirc(circField)
		retVal.Description = Me.Description
		retVal.Multiplicity = Me.Multiplicity
		retVal.Name = Me.Name
		retVal.GUID = Me.GUID
		retVal.ExcludeFromExport = Me.ExcludeFromExport

		Dim newZones As New System.Collections.ObjectModel.Collection(Of Zone)
		For Each _z As Zone In Me.Zones
			newZones.Add(zones(_z.GUID))
		Next

		' The Zones setter creates default members and runs SetupMember on them. The loop below
		' then replaces those components, and SetupMember is not run again on the clones.
		retVal.Zones = newZones

		For Each mem As npoPSZHPMember In retVal.Members

			Dim orig As npoPSZHPMember = Me.FindMemberByGUID(mem.Zone.GUID)

			mem.Description = orig.Description
			' Passing grps and dcs maps the groups and design conditions onto the cloned ones,
			' unlike AddZone, which passes Nothing.
			mem.ExtractFan = orig.ExtractFan.Clone(retVal, Nothing, dcs, grps)
			mem.FreshAirFan = orig.FreshAirFan.Clone(retVal, Nothing, dcs, grps)
			mem.HeatingCoil = orig.HeatingCoil.Clone(retVal, Nothing, dcs, grps)
			mem.CoolingCoil = orig.CoolingCoil.Clone(retVal, Nothing, dcs, grps)
			mem.Exchanger = orig.Exchanger.Clone(retVal, Nothing, dcs, grps)
			mem.PreHeatCoil = orig.PreHeatCoil.Clone(retVal, Nothing, dcs, grps)

			mem.InitComponents()

			mem.HeatingCoil.ParentObject = retVal
			mem.CoolingCoil.ParentObject = retVal
			mem.Zone.System = retVal
		Next

		If Not RegsObject Is Nothing Then
			retVal.RegsObject = RegsObject.Clone()
		End If

		Return retVal
	End Function

	''' <summary>
	''' No properties are carried over for this system: the store is reset here and discarded on
	''' apply.
	''' </summary>
	Public Overrides Sub UpdatePropertyTransferStore()
		PropertyTransferStore = New PropertyTransferStore
	End Sub

	Public Overrides Sub ApplyPropertyTransferStore()
		PropertyTransferStore = Nothing
	End Sub

	''' <summary>
	''' Used by Clone and as the setter callback in Serialise.
	''' </summary>
	Public Sub SetCirc(ByVal y As hcHeatPump)
		circField = y
	End Sub
	Public Overrides Sub Serialise(ByVal node As XmlWrapper)
		MyBase.Serialise(node)
		' The circuit is serialised against the project's plantroom circuit list, with SetCirc as
		' the setter callback. Components are initialised only on read.
		node.SerialiseIndex(Of BaseCircuit)("circ", tpdxGlobals.TheProject.Plantroom.Circuits, circField, AddressOf SetCirc)
		If node.Type = XmlWrapper.WRType.Read Then 'which in fact means the node now exists coz it was read-in
			InitComponents()
		End If
	End Sub
End Class
