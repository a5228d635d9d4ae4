' Models a chilled-beam system in which one shared air handler serves a group of zones. The air
' handler has a preheat coil, a heat exchanger, cooling and heating coils and supply and extract
' fans, and each zone has a sysChilledBeamGrpMember carrying its damper, zone heating and chilled
' beam. The constructor builds default components, and InitComponents copies them into the base
' Components list; InitComponents must run again whenever the component fields are replaced, as in
' Clone and when reading in Serialise. The Zones setter and AddZone give each zone a member.
' Export builds the TPD plant network with one grouped damper and zone that are repeated per
' member, then fills each member's slots.
Imports System.Collections.ObjectModel

Public Class sysChilledBeamGrp : Inherits HVACSystem

	''' <summary>
	''' Backing fields for the six air-handler components; Clone and Serialise read and assign some
	''' of them directly instead of going through the properties.
	''' </summary>
	Private ExchangerField As compExchanger = Nothing
	Private FreshAirFanField As compFan = Nothing
	Private ExtractFanField As compFan = Nothing
	Private HeatingCoilField As compHeatCoil = Nothing
	Private CoolingCoilField As compCoolCoil = Nothing
	Private PreHeatCoilField As compPreHeat = Nothing

	Public Sub New(model As Model)
		MyBase.New(model)

		Exchanger = New compExchanger(Me, False)
		FreshAirFan = New compFan(Me, False, True, False)
		ExtractFan = New compFan(Me, False, True, False)
		HeatingCoil = New compHeatCoil(Me)
		CoolingCoil = New compCoolCoil(Me)
		PreHeatCoil = New compPreHeat(Me)

		Exchanger.Name = RM.GetString("LBL_Exchanger")
		' Default specific fan powers are 0.7 for supply and 0.4 for extract;
		' ApplyPropertyTransferStore can later overwrite these and the heat gain factors.
		FreshAirFan.SFP = 0.7
		FreshAirFan.Name = RM.GetString("LBL_SupplyFan")
		ExtractFan.SFP = 0.4
		ExtractFan.Name = RM.GetString("LBL_ExtractFan")
		HeatingCoil.Name = RM.GetString("LBL_HeatingCoil")
		CoolingCoil.Name = RM.GetString("LBL_CoolingCoil")
		PreHeatCoil.Name = RM.GetString("LBL_PreHeatCoil")

		FreshAirFan.FanType = FanType.Sized
		ExtractFan.FanType = FanType.Sized

		' Called only after all six components exist, because it adds each one to Components and
		' sets flags on the coils.
		InitComponents()
	End Sub

	<OurCategory("LBL_System"), System.ComponentModel.Browsable(False)> Public Overrides ReadOnly Property Type As SystemType
		Get
			Return SystemType.sysChilledBeamGrp
		End Get
	End Property
	<System.ComponentModel.Browsable(False)> Public Overrides ReadOnly Property TypeStr As String
		Get
			Return RM.GetString("LBL_ChilledBeamWithGroupedMechVent")
		End Get
	End Property

	Public Overrides Sub InitComponents()
		' Clearing first means repeated calls, from Clone or after deserialising, replace the list
		' instead of appending duplicates.
		Components.Clear()
		Components.Add(PreHeatCoil)
		Components.Add(Exchanger)
		Components.Add(FreshAirFan)
		Components.Add(ExtractFan)
		Components.Add(HeatingCoil)
		Components.Add(CoolingCoil)

		' These flags enable the values that Export later reads: HeatingCoil.TargetTemp for the
		' heating controller and CoolingCoil.DehumDewpoint for the dewpoint controller.
		HeatingCoil.HasTargetTemp = True
		CoolingCoil.HasSetpoint = True
		CoolingCoil.HasDehumDewpoint = True

		' The base is called last so it sees the complete component list.
		MyBase.InitComponents()

	End Sub

	Public Property ExtractFan As compFan
		Get
			Return ExtractFanField
		End Get
		Set(value As compFan)
			ExtractFanField = value
		End Set
	End Property
	Public Property FreshAirFan As compFan
		Get
			Return FreshAirFanField
		End Get
		Set(value As compFan)
			FreshAirFanField = value
		End Set
	End Property
	Public Property PreHeatCoil As compPreHeat
		Get
			Return PreHeatCoilField
		End Get
		Set(value As compPreHeat)
			PreHeatCoilField = value
		End Set
	End Property
	Public Property Exchanger As compExchanger
		Get
			Return ExchangerField
		End Get
		Set(value As compExchanger)
			ExchangerField = value
		End Set
	End Property
	Public Property HeatingCoil As compHeatCoil
		Get
			Return HeatingCoilField
		End Get
		Set(value As compHeatCoil)
			HeatingCoilField = value
		End Set
	End Property
	Public Property CoolingCoil As compCoolCoil
		Get
			Return CoolingCoilField
		End Get
		Set(value As compCoolCoil)
			CoolingCoilField = value
		End Set
	End Property

	<OurCategory("LBL_System"), System.ComponentModel.Browsable(False)> Public Overrides Property Zones As Collection(Of Zone)
		Get
			Return ZonesField
		End Get
		Set(value As Collection(Of Zone))
			' The base setter stores the collection, then Members is reconciled against it.
			MyBase.Zones = value

			Dim m As sysChilledBeamGrpMember
			Dim z As Zone

			' The loop runs backwards so removing a member does not shift the indices still to be
			' visited; members whose zone is no longer present are dropped.
			For i = Members.Count - 1 To 0 Step -1
				m = Members(i)
				If Not Zones.Contains(m.Zone) Then Members.Remove(m)
			Next

			' Every zone is pointed at this system, and a zone without a matching member gets a
			' default one; unlike AddZone, nothing is copied from existing members here.
			For i = Zones.Count - 1 To 0 Step -1
				z = Zones(i)
				z.System = Me

				'check if this zone has a matching member
				Dim found As Boolean = False
				For j As Integer = 0 To Members.Count - 1
					If Members(j).Zone Is z Then
						found = True
						Exit For
					End If
				Next

				'if match not found, add Member for the zone
				If Not found Then
					Dim m2 As New sysChilledBeamGrpMember(Me) 'member created so init does not try and force a chilled beam
					m2.Zone = z
					Members.Add(m2)
				End If
			Next
		End Set
	End Property
	Public Overrides Sub AddZone(_zone As Zone)
		' A zone that is already present is ignored, so calling this twice adds neither a
		' duplicate zone nor a duplicate member.
		If Not Zones.Contains(_zone) Then
			Zones.Add(_zone)
			_zone.System = Me

			Dim found As Boolean = False
			For j As Integer = 0 To Members.Count - 1
				If Members(j).Zone Is _zone Then
					found = True
					Exit For
				End If
			Next

			If Not found Then
				Dim m As New sysChilledBeamGrpMember(Me)	'member created so init does not try and force a chilled beam
				m.Zone = _zone
				' When other members exist, the new member inherits the first member's description
				' and a clone of its damper. When there are none, it keeps its defaults and
				' InitComponents is not called here.
				If Members.Count > 0 Then
					Dim m0 As sysChilledBeamGrpMember = Members.First
					m.Description = m0.Description
					m.Damper = CType(m0.Damper.Clone(m, Nothing, Nothing), compDamper)
					m.Zone.System = Me

					m.InitComponents()
					m.Zone.System = Me		'do again to reinit the props
				End If
				Members.Add(m)
			End If
		End If
	End Sub

	Public Overrides Sub Export(plant As TPD.PlantRoom)
		' The extract flow is forced to equal the supply flow before export, and the extract fan's
		' design flow below also uses the supply fan's rate.
		ExtractFan.FlowRate = FreshAirFan.FlowRate

		Dim newsys As TPD.System = plant.AddSystem
		GUID = newsys.GUID

		' ThermUL starts at 150 and takes the lowest zone UpperLimit. For example, zones with
		' limits 26 and 24 give 24, and the supply low-limit controller then uses 24 minus
		' CoolingCoil.DeltaT. With no zones it stays at 150.
		Dim ThermUL As Double = 150
		For Each z In Zones
			If z.UpperLimit < ThermUL Then ThermUL = z.UpperLimit
		Next

		newsys.Name = TypeStr & " - " & Name

		'filter junctions
		Dim j1 = newsys.AddJunction	  'bypass
		Dim j2 As TPD.Junction = newsys.AddJunction	  'bypass

		'exchanger
		Dim s3 As TPD.Exchanger = Exchanger.Export(newsys, True)

		'fans
		Dim s4 As TPD.Fan = FreshAirFan.Export(newsys, True)
		Dim s11 As TPD.Fan = ExtractFan.Export(newsys, True)

		'other equipment
		Dim s8 As TPD.Damper = newsys.AddDamper
		Dim s5 As TPD.HeatingCoil = HeatingCoil.Export(newsys, True)
		Dim s6 As TPD.CoolingCoil = CoolingCoil.Export(newsys, True)
		Dim s10 As TPD.SystemZone = newsys.AddSystemZone

		' These coordinates only lay out the diagram; the ducts added below define the
		' connections.
		j1.SetPosition(100, 110)
		j2.SetPosition(100, 190)
		s3.SetPosition(160, 100)
		s4.SetPosition(450, 100) 'supply fan
		s11.SetPosition(250, 190)
		s8.SetPosition(600, 90)
		s5.setposition(350, 100)
		s6.setposition(250, 100)
		s10.SetPosition(700, 80)

		s11.SetDirection(TPD.tpdDirection.tpdLeft)
		j2.SetDirection(TPD.tpdDirection.tpdLeft)

		' The preheat coil is inserted between the inlet junction and the exchanger only when it
		' is enabled; otherwise the junction feeds the exchanger directly.
		If PreHeatCoil.Enabled Then
			Dim s12 As TPD.HeatingCoil = PreHeatCoil.Export(newsys, True) 'preheat coil
			s12.SetPosition(130, 100)
			newsys.AddDuct(j1, 1, s12, 1)
			newsys.AddDuct(s12, 1, s3, 1)
		Else
			newsys.AddDuct(j1, 1, s3, 1)
		End If
		' Supply path: exchanger port 1, cooling coil, heating coil, supply fan, damper, zone. d1,
		' after the heating coil, and d2, after the supply fan, are kept as sensor points.
		newsys.AddDuct(s3, 1, s6, 1)
		newsys.AddDuct(s6, 1, s5, 1)
		Dim d1 As TPD.Duct = newsys.AddDuct(s5, 1, s4, 1)
		Dim d2 As TPD.Duct = newsys.AddDuct(s4, 1, s8, 1)
		newsys.AddDuct(s8, 1, s10, 1)

		' Return path: zone, extract fan, exchanger port 2, outlet junction j2. d4 gets bend nodes
		' only for drawing.
		Dim d4 As TPD.Duct = newsys.AddDuct(s10, 1, s11, 1)
		newsys.AddDuct(s11, 1, s3, 2)
		newsys.AddDuct(s3, 2, j2, 1)


		d4.AddNode(800, 110)
		d4.AddNode(800, 210)

		'Set properties of exchanger
		s3.LatentEfficiency.Value = Exchanger.LatentEfficiency
		s3.SensibleEfficiency.Value = Exchanger.SensibleEfficiency
		s3.Setpoint.Value = Exchanger.Setpoint

		'Set properites of the fan(s)
		s4.DesignFlowRate.Value = FreshAirFan.FlowRate
		s4.HeatGainFactor = FreshAirFan.HeatGainFactor
		s4.OverallEfficiency.Value = FreshAirFan.Efficiency
		s4.Pressure = FreshAirFan.Pressure
		s11.DesignFlowRate.Value = FreshAirFan.FlowRate
		s11.HeatGainFactor = ExtractFan.HeatGainFactor
		s11.OverallEfficiency.Value = ExtractFan.Efficiency
		s11.Pressure = ExtractFan.Pressure

		'pass through controller
		Dim c13 As TPD.Controller = newsys.AddController
		c13.SetPosition(300, 250)
		Dim sa348 As TPD.SensorArc = c13.AddSensorArc(d1)
		sa348.AddNode(410, 260)
		Dim ca263 As TPD.ControlArc = c13.AddControlArc(s3)
		ca263.AddNode(180, 260)
		If LCUKBR() Then s3.Flags = s3.Flags Or TPD.Flags.tpdHI_ENABLED
		c13.SensorArc1 = sa348
		SetupASCtrl(c13, CtrlSetup.TempPassThrough, 0, 0)
		c13.Name = RM.GetString("LBL_PassThrough")


		'supply
		Dim c402 As TPD.Controller = newsys.AddController
		Dim c410 As TPD.Controller = newsys.AddController
		Dim c411 As TPD.Controller = newsys.AddController
		Dim c412 As TPD.Controller = newsys.AddController
		Dim c413 As TPD.Controller = newsys.AddController
		Dim c414 As TPD.Controller = newsys.AddController

		c402.SetPosition(670, 170)
		c410.SetPosition(560, 170)
		c411.SetPosition(530, 150)
		c412.SetPosition(500, 180)
		c413.SetPosition(480, 150)
		c414.SetPosition(420, 150)

		Dim ca501 As TPD.ControlArc = c410.AddChainArc(c402)
		ca501.AddNode(570, 180)

		c412.AddChainArc(c411)
		Dim ca502 As TPD.ControlArc = c412.AddChainArc(c410)
		ca502.AddNode(560, 200)

		Dim ca503 As TPD.ControlArc = c414.AddChainArc(c412)
		ca503.AddNode(430, 190)
		Dim ca504 As TPD.ControlArc = c414.AddChainArc(c413)
		ca504.AddNode(430, 160)
		Dim ca505 As TPD.ControlArc = c414.AddControlArc(s6)
		ca505.AddNode(260, 160)

		Dim sa409 As TPD.SensorArc = c402.AddSensorArcToComponent(s10, 1)
		sa409.AddNode(715, 180)
		c402.SensorArc1 = sa409
		' c402 uses the zone upper limit thermostat setup; it is the controller placed in the
		' group below, so it is repeated for each member.
		SetupASCtrl(c402, CtrlSetup.ThermUL, 0, 0.1)

		c413.SensorArc1 = c413.AddSensorArc(d2)
		SetupASCtrl(c413, CtrlSetup.TempLowZero, ThermUL - CoolingCoil.DeltaT, 0.1)

		Dim sa415 As TPD.SensorArc = c411.AddSensorArc(d2)
		sa415.AddNode(555, 160)
		c411.SensorArc1 = sa415

		c411.ControlType = TPD.tpdControlType.tpdProportional
		c411.SensorType = TPD.tpdSensorType.tpdDewpointProfile
		' The dewpoint controller's setpoint is derived with HumratFromDewpoint from the cooling
		' coil's dehumidification dewpoint, with output limited to 0 to 1.
		c411.Setpoint = HumratFromDewpoint(CoolingCoil.DehumDewpoint)
		c411.Gradient = 1
		c411.Max = 1
		c411.Min = 0
		c411.Band = 0.0001

		c410.ControlType = TPD.tpdControlType.tpdOptimum
		c412.ControlType = TPD.tpdControlType.tpdIntOnly
		c414.ControlType = TPD.tpdControlType.tpdOptimum

		' The heating controller senses d2 and drives the heating coil toward
		' HeatingCoil.TargetTemp.
		Dim c420 As TPD.Controller = newsys.AddController
		c420.SetPosition(440, 50)
		Dim sa421 As TPD.SensorArc = c420.AddSensorArc(d2)
		sa421.AddNode(555, 60)
		Dim ca422 As TPD.ControlArc = c420.AddControlArc(s5)
		ca422.AddNode(360, 60)
		c420.SensorArc1 = sa421
		SetupASCtrl(c420, CtrlSetup.TempHighZero, HeatingCoil.TargetTemp, 0.1)

		' Day types are numbered from 1, and every controller created above receives each day type
		' from the plant calendar.
		Dim nodes As Integer = plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
		For i As Integer = 1 To nodes
			Dim dt As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(i)
			c413.AddDayType(dt)
			c414.AddDayType(dt)
			c411.AddDayType(dt)
			c412.AddDayType(dt)
			c13.AddDayType(dt)
			c402.AddDayType(dt)
			c410.AddDayType(dt)
			c420.AddDayType(dt)
		Next

		' The group holds the damper s8 and zone s10 with controller c402, and its multiplicity
		' equals the member count, so the set is repeated once per member.
		Dim grpComps(1) As TPD.SystemComponent
		grpComps(0) = s8
		grpComps(1) = s10
		Dim grpCtrl(0) As TPD.Controller
		grpCtrl(0) = c402

		Dim grp As TPD.ComponentGroup = newsys.AddGroup(grpComps, grpCtrl)
		grp.SetMultiplicity(Members.Count)

		'group electrical
		If FreshAirFan.ElecGroup IsNot Nothing Then s4.SetElectricalGroup1(FreshAirFan.ElecGroup.TPDObject)
		If ExtractFan.ElecGroup IsNot Nothing Then s11.SetElectricalGroup1(ExtractFan.ElecGroup.TPDObject)


		'export all the members
		For Each mem As sysChilledBeamGrpMember In Members
			' Each member uses a consecutive pair of group slots starting after the first two:
			' member 0 uses components 3 and 4, member 1 uses 5 and 6, and so on.
			Dim s7 As TPD.Damper = mem.Damper.Export(grp.GetComponent(2 + (Members.IndexOf(mem) * 2) + 1), False)
			Dim s9 As TPD.SystemZone = mem.Zone.Export(grp.GetComponent(2 + (Members.IndexOf(mem) * 2) + 2), False, FreshAirFan, FreshAirFan)

			' The beam type is matched against a localised label. An active beam with heating
			' takes its heating settings from ZoneHeating and no radiator is exported; any other
			' type exports a radiator plus a beam.
			If mem.ZoneChilledBeam.Type = RM.GetString("LBL_ActiveWithHeating") Then
				Dim s14 As TPD.ChilledBeam
				mem.ZoneChilledBeam.HeatingDuty = mem.ZoneHeating.Duty
				mem.ZoneChilledBeam.HeatingDesignCondition = mem.ZoneHeating.DesignCondition
				mem.ZoneChilledBeam.HeatingGroup = mem.ZoneHeating.Group
				mem.ZoneChilledBeam.HeatingSizeFraction = mem.ZoneHeating.SizeFraction
				s14 = mem.ZoneChilledBeam.Export(s9, True)
				s14.CoolingDuty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
				s14.HeatingDuty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
			Else
				Dim s1 As TPD.Radiator = mem.ZoneHeating.Export(s9, True)
				s1.Duty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
				Dim s2 As TPD.ChilledBeam = mem.ZoneChilledBeam.Export(s9, True)
				s2.CoolingDuty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
				s2.HeatingDuty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
			End If

			s7.DesignFlowType = CType(5, TPD.tpdFlowRateType)
			s9.FlowRate.SizeFraction = mem.ZoneChilledBeam.InductionRatio
			' The zone supply flow is the fresh air scaled by the beam's induction ratio, so fresh
			' air of 0.1 with a ratio of 3 gives 0.3. The remaining sizing fields are copied from
			' FreshAir so both use the same method.
			s9.FlowRate.Value = s9.FreshAir.Value * mem.ZoneChilledBeam.InductionRatio
			s9.FlowRate.Type = s9.FreshAir.Type
			s9.FlowRate.Method = s9.FreshAir.Method
			s9.FlowRate.SizeValue1 = s9.FreshAir.SizeValue1
			s9.FlowRate.SizeValue2 = s9.FreshAir.SizeValue2
		Next

		newsys.Multiplicity = Multiplicity
		newsys.Description = Description

		'because the members of the group must not be multiplied
		'and we can't just apply an overall multiplier on the group
		'we have to force the flow rate method to "zone" otherwise
		'the plantlink will change the flowrates to single zone
		'when the system is exported with member assigned to > 1 zone
		s4.DesignFlowType = CType(3, TPD.tpdFlowRateType)
		s11.DesignFlowType = CType(3, TPD.tpdFlowRateType)
	End Sub

	Public Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone),
												 grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
		' The constructor's default components are replaced by clones of this system's components
		' below.
		Dim newsys As New sysChilledBeamGrp(model)

		newsys.Description = Description
		newsys.Multiplicity = Multiplicity
		newsys.Name = Name
		newsys.GUID = GUID
		newsys.ExcludeFromExport = ExcludeFromExport

		newsys.ExtractFan = CType(ExtractFan.Clone(newsys, dcs, grps), compFan)
		newsys.FreshAirFan = CType(FreshAirFan.Clone(newsys, dcs, grps), compFan)
		newsys.Exchanger = CType(Exchanger.Clone(newsys, dcs, grps), compExchanger)
		newsys.PreHeatCoil = CType(PreHeatCoil.Clone(newsys, dcs, grps), compPreHeat)
		newsys.HeatingCoilField = CType(HeatingCoilField.Clone(newsys, dcs, grps), compHeatCoil)
		newsys.CoolingCoilField = CType(CoolingCoilField.Clone(newsys, dcs, grps), compCoolCoil)

		' Rebuilds Components so that it refers to the cloned components rather than the
		' constructor defaults.
		newsys.InitComponents()

		Dim zl As New Collection(Of Zone)

		' Every zone's GUID must be a key in the zones dictionary, because the Dictionary indexer
		' throws KeyNotFoundException for a missing key.
		For Each z In Me.Zones
			zl.Add(zones(z.GUID))
		Next
		' Assigning Zones runs the setter, which creates one fresh member per zone; the loop below
		' then copies settings into each of them.
		newsys.Zones = zl

		For Each m As sysChilledBeamGrpMember In newsys.Members
			' The source member for the same zone GUID is looked up on this system, and its
			' damper, heating and chilled beam are cloned into the new member before that member
			' is reinitialised.
			Dim m0 As sysChilledBeamGrpMember = CType(FindMemberByGUID(m.Zone.GUID), sysChilledBeamGrpMember)
			m.Description = m0.Description
			m.Damper = CType(m0.Damper.Clone(m, dcs, grps), compDamper)
			m.ZoneHeating = CType(m0.ZoneHeating.Clone(m, dcs, grps), compZoneHeating)
			m.ZoneChilledBeam = CType(m0.ZoneChilledBeam.Clone(m, dcs, grps), compChilledBeam)
			m.Zone.System = newsys
			m0.CopyAdditionalExtractOptionsToArgObject(m, grps, dcs)
			m.InitComponents()
		Next

		' Regulation settings are cloned only when this system has them.
		If RegsObject IsNot Nothing Then newsys.RegsObject = RegsObject.Clone(model)
		Return newsys
	End Function

	Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
		' Only the supply and extract fans receive the occupancy schedule.
		FreshAirFan.TPDObject.SetSchedule(sched)
		ExtractFan.TPDObject.SetSchedule(sched)
	End Sub

	Public Overrides Sub UpdatePropertyTransferStore()
		' The store is created on first use.
		If PropertyTransferStore Is Nothing Then
			PropertyTransferStore = New PropertyTransferStore
		End If
		Try
			' The Set flags tell ApplyPropertyTransferStore which groups of values to copy back.
			PropertyTransferStore.SupplyFanSet = True
			PropertyTransferStore.SupplyFanSFP = FreshAirFan.SFP
			PropertyTransferStore.SupplyFanHeatGain = FreshAirFan.HeatGainFactor

			PropertyTransferStore.ExtractFanSet = True
			PropertyTransferStore.ExtractFanSFP = ExtractFan.SFP
			PropertyTransferStore.ExtractFanHeatGain = ExtractFan.HeatGainFactor

			PropertyTransferStore.ExchangerSet = True
			PropertyTransferStore.ExchangerSensEff = Exchanger.SensibleEfficiency
			PropertyTransferStore.ExchangerLateEff = Exchanger.LatentEfficiency

			' After the values are stored, the store is amended further when LCUKBR returns true.
			If LCUKBR() Then PropertyTransferStore.AmendForUKBR()
		Catch
			DBGMSG("Something went wrong")

			MyBase.UpdatePropertyTransferStore()
		End Try
	End Sub

	Public Overrides Sub ApplyPropertyTransferStore()
		Try
			With PropertyTransferStore
				' Each group is applied only if its Set flag is true, so a store filled elsewhere
				' without these flags leaves the components unchanged.
				If .SupplyFanSet Then
					FreshAirFan.SFP = .SupplyFanSFP
					FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
				End If
				If .ExtractFanSet Then
					ExtractFan.SFP = .ExtractFanSFP
					ExtractFan.HeatGainFactor = .ExtractFanHeatGain
				End If
				If .ExchangerSet Then
					Exchanger.SensibleEfficiency = .ExchangerSensEff
					Exchanger.LatentEfficiency = .ExchangerLateEff
				End If
			End With
		Catch ex As Exception
			DBGMSG("Something went wrong")

			' Any exception here likewise falls back to the base implementation.
			MyBase.ApplyPropertyTransferStore()
		End Try
	End Sub

	Public Overrides Sub Serialise(node As XmlWrapper)
		MyBase.Serialise(node)

		node.Serialise("Exchanger", ExchangerField, Me)
		node.Serialise("FreshAirFan", FreshAirFanField, Me)
		node.Serialise("ExtractFan", ExtractFanField, Me)
		node.Serialise("HeatingCoil", HeatingCoilField, Me)
		node.Serialise("CoolingCoil", CoolingCoilField, Me)
		node.Serialise("PreHeatCoil", PreHeatCoilField, Me)

		' After reading, InitComponents rebuilds Components and the coil flags so that they match
		' the loaded fields.
		If node.Type = XmlWrapper.WRType.Read Then
			InitComponents()
		End If
	End Sub
End Class
