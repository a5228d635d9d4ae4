''' <summary>
''' Models a single-zone constant-volume ASHRAE baseline system with its Type fixed at sysBaseline1.
''' Export turns each member into its own TPD system: it sets flow limits, records the ASHRAE type
''' number, builds the coils, fans, exchanger, optimiser and zone, then joins them with ducts,
''' controllers, sensor arcs and day types. Three flags chosen from Type decide between DX and
''' ordinary coils and between two optimiser control schemes. Clone copies the header fields and
''' zones, then copies each member's components from the source member that shares its zone GUID.
''' Serialise rebuilds components after reading.
''' </summary>
Public Class npoOneZoneCAV
	Inherits HVACSystem

	Public Sub New(model As Model)
		MyBase.New(model)
	End Sub

    Public Overrides ReadOnly Property IsAshrae As Boolean
        Get
            Return True
        End Get
    End Property

    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysBaseline1
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return tpdxMisc.FmtStr("FMT_BaselineSystemNo", "1")
        End Get
    End Property

    Public Overrides Sub Export(plant As TPD.PlantRoom)
		' Each member is cast to npoOneZoneCAVMember and becomes a separate TPD system, so a
		' system with three zones exports three systems.
		For Each tao As npoOneZoneCAVMember In Members
			'set extract fan flow rate
			tao.ExtractFan.FlowRate = tao.FreshAirFan.FlowRate
			' Capping the optimiser's fresh air at the fresh air fan flow rate, as with the
			' extract fan above, keeps supply, extract and maximum fresh air equal.
			tao.Optimiser.MaxFreshAir = tao.FreshAirFan.FlowRate
			Dim sys As TPD.System = plant.AddSystem()
			' The member takes the new TPD system's GUID, which links it to what was exported.
			tao.GUID = sys.GUID
			sys.Multiplicity = tao.Multiplicity
			sys.Description = tao.Description
			Dim bIsDXSystem As Boolean = False
			Dim bIsDFSystem As Boolean = False
			Dim bHasHumidifier As Boolean = False
			' With the Type this class returns, only the first case runs: a DX cooling coil, an
			' ordinary heating and pre-heat coil, and the single mixing controller branch.
			Select Case Type
				Case tpdxEnums.SystemType.sysBaseline1
					'Add properties for ASHRAE baseline systems
					sys.GetPlantRoom().GetEnergyCentre().DataStore.SetInt("AshraeSystemType" & sys.GUID, 1)
					bIsDXSystem = True
				Case tpdxEnums.SystemType.sysBaseline2
					sys.GetPlantRoom().GetEnergyCentre().DataStore.SetInt("AshraeSystemType" & sys.GUID, 2)
					bIsDXSystem = True
					bIsDFSystem = True
				Case tpdxEnums.SystemType.sysBaseline3
					sys.GetPlantRoom().GetEnergyCentre().DataStore.SetInt("AshraeSystemType" & sys.GUID, 3)
					bIsDXSystem = True
					bHasHumidifier = True
				Case tpdxEnums.SystemType.sysBaseline4
					sys.GetPlantRoom().GetEnergyCentre().DataStore.SetInt("AshraeSystemType" & sys.GUID, 4)
					bIsDXSystem = True
					bIsDFSystem = True
					bHasHumidifier = True
				Case tpdxEnums.SystemType.sysBaseline12
					sys.GetPlantRoom().GetEnergyCentre().DataStore.SetInt("AshraeSystemType" & sys.GUID, 12)
					bHasHumidifier = True
				Case tpdxEnums.SystemType.sysBaseline13
					sys.GetPlantRoom().GetEnergyCentre().DataStore.SetInt("AshraeSystemType" & sys.GUID, 13)
					bHasHumidifier = True
			End Select

			' A lone member is named after the system and several members are named after their
			' zones, which keeps the exported names distinct.
			If (Members.Count = 1) Then
				sys.Name = TypeStr & " - " & Name
			Else
				sys.Name = TypeStr & " - " & tao.Zone.Name
			End If
			Dim junc1 As TPD.Junction = sys.AddJunction()
			Dim junc2 As TPD.Junction = sys.AddJunction()
			Dim optim As TPD.Optimiser = CType(tao.Optimiser.Export(sys, True), TPD.Optimiser)
			Dim juncZone As TPD.Junction = sys.AddJunction()

			Dim cool_coil As TPD.CoolingCoil = Nothing
			Dim dx_cool_coil As TPD.DXCoil = Nothing
			Dim heat_coil As TPD.HeatingCoil = Nothing
			Dim dx_heat_coil As TPD.DXCoil = Nothing
			If bIsDXSystem Then
				dx_cool_coil = CType(tao.CoolingCoil.ExportDXCoolingCoil(sys, True), TPD.DXCoil)
				' The lowest off-coil temperature is the zone upper limit less the coil's DeltaT,
				' for example 24 − 10 = 14.
				dx_cool_coil.MinimumOffcoil.Value = tao.Zone.UpperLimit - tao.CoolingCoil.DeltaT
				dx_cool_coil.SetPosition(300 + 30, 50 * 2)
			Else
				cool_coil = CType(tao.CoolingCoil.Export(sys, True), TPD.CoolingCoil)
				cool_coil.MinimumOffcoil.Value = tao.Zone.UpperLimit - tao.CoolingCoil.DeltaT
				cool_coil.SetPosition(300 + 30, 50 * 2)
			End If
			If bIsDFSystem Then
				dx_heat_coil = CType(tao.HeatingCoil.ExportDXHeatingCoil(sys, True), TPD.DXCoil)
				' The highest off-coil temperature is the zone lower limit plus the coil's DeltaT,
				' for example 20 + 10 = 30.
				dx_heat_coil.MaximumOffcoil.Value = tao.Zone.LowerLimit + tao.HeatingCoil.DeltaT
				dx_heat_coil.SetPosition(350 + 30, 50 * 2)
			Else
				heat_coil = CType(tao.HeatingCoil.Export(sys, True), TPD.HeatingCoil)
				heat_coil.MaximumOffcoil.Value = tao.Zone.LowerLimit + tao.HeatingCoil.DeltaT
				heat_coil.SetPosition(350 + 30, 50 * 2)
			End If
			Dim exch As TPD.Exchanger = CType(tao.Exchanger.Export(sys, True), TPD.Exchanger)
			Dim fanfresh As TPD.Fan = CType(tao.FreshAirFan.Export(sys, True), TPD.Fan)
			Dim fanextract As TPD.Fan = CType(tao.ExtractFan.Export(sys, True), TPD.Fan)
			' The zone export receives the optimiser and fresh air fan components along with the
			' system.
			Dim sysZone As TPD.SystemZone = tao.Zone.Export(sys, True, tao.Optimiser, tao.FreshAirFan)

			Dim ctrl_opt_const As TPD.Controller = sys.AddController()
			Dim ctrl_cool_coil As TPD.Controller = sys.AddController()
			Dim ctrl_pass As TPD.Controller = sys.AddController()

			'Positioning on diagram
			junc1.SetPosition(100, 55 * 2)
			junc2.SetPosition(100, 95 * 2)
			optim.SetPosition(130 * 2, 50 * 2)
			juncZone.SetPosition(130 * 2, 100 * 2)
			exch.SetPosition(80 * 2, 50 * 2)
			fanfresh.SetPosition(225 * 2, 50 * 2)
			fanextract.SetPosition(200 * 2, 120 * 2)
			sysZone.SetPosition(315 * 2, 40 * 2)
			ctrl_opt_const.SetPosition(295 * 2, 85 * 2)
			ctrl_cool_coil.SetPosition(295 * 2, 105 * 2)
			ctrl_pass.SetPosition(175 * 2, 20 * 2)
			fanextract.SetDirection(CType(1, TPD.tpdDirection))
			junc2.SetDirection(CType(1, TPD.tpdDirection))
			juncZone.SetDirection(CType(3, TPD.tpdDirection))

			Dim preHtr As TPD.HeatingCoil = Nothing
			Dim preDXHtr As TPD.DXCoil = Nothing
			Dim duct1 As TPD.Duct = Nothing
			' An enabled pre-heat coil sits between junc1 and the exchanger. In both cases duct1
			' is the duct leaving junc1, which the humidifier branch later senses.
			If (tao.PreHeatCoil.Enabled) Then
				If bIsDFSystem Then
					preDXHtr = CType(tao.PreHeatCoil.ExportDXHeatingCoil(sys, True), TPD.DXCoil)
					preDXHtr.SetPosition(65 * 2, 50 * 2)
					duct1 = sys.AddDuct(junc1, 1, preDXHtr, 1)
					sys.AddDuct(preDXHtr, 1, exch, 1)
				Else
					preHtr = CType(tao.PreHeatCoil.Export(sys, True), TPD.HeatingCoil)
					preHtr.SetPosition(65 * 2, 50 * 2)
					duct1 = sys.AddDuct(junc1, 1, preHtr, 1)
					sys.AddDuct(preHtr, 1, exch, 1)
				End If
			Else
				duct1 = sys.AddDuct(junc1, 1, exch, 1)
			End If

			Dim freshDuct As TPD.Duct = Nothing
			' Supply air runs from the exchanger through the optimiser, the cooling coil and the
			' heating coil. freshDuct is the duct into the fresh air fan, and the pass, enthalpy
			' and mixing controllers sense it.
			sys.AddDuct(exch, 1, optim, 1)
			If bIsDXSystem Then
				sys.AddDuct(optim, 1, dx_cool_coil, 1)
				If bIsDFSystem Then
					sys.AddDuct(dx_cool_coil, 1, dx_heat_coil, 1)
					freshDuct = sys.AddDuct(dx_heat_coil, 1, fanfresh, 1)
				Else
					sys.AddDuct(dx_cool_coil, 1, heat_coil, 1)
					freshDuct = sys.AddDuct(heat_coil, 1, fanfresh, 1)
				End If
			Else
				sys.AddDuct(optim, 1, cool_coil, 1)
				sys.AddDuct(cool_coil, 1, heat_coil, 1)
				freshDuct = sys.AddDuct(heat_coil, 1, fanfresh, 1)
			End If

			sys.AddDuct(fanfresh, 1, sysZone, 1)
			' Extract air runs from the zone through the extract fan to juncZone, which splits
			' into exchanger port 2 and optimiser port 2. Exchanger port 2 then leads out to
			' junc2.
			Dim d4 As TPD.Duct = sys.AddDuct(sysZone, 1, fanextract, 1)
			Dim ductExtractFinish As TPD.Duct = sys.AddDuct(fanextract, 1, juncZone, 1)
			sys.AddDuct(juncZone, 1, exch, 2)
			sys.AddDuct(juncZone, 1, optim, 2)
			sys.AddDuct(exch, 2, junc2, 1)


			d4.AddNode(365 * 2, 55 * 2)
			d4.AddNode(365 * 2, 130 * 2)
			ductExtractFinish.AddNode(135 * 2, 125 * 2)


			' Fresh air temp sensor ... how do i know whether this is a merge point
			Dim apv1 As TPD.ControlArc = ctrl_pass.AddControlArc(exch)
			apv1.AddNode(90 * 2, 25 * 2)

			Dim acv1 As TPD.ControlArc
			If bIsDXSystem Then
				acv1 = ctrl_cool_coil.AddControlArc(dx_cool_coil)
				acv1.AddNode(169 * 2, 110 * 2)
			Else
				acv1 = ctrl_cool_coil.AddControlArc(cool_coil)
				acv1.AddNode(170 * 2, 110 * 2)
			End If

			Dim acv2 As TPD.ControlArc
			If bIsDFSystem Then
				acv2 = ctrl_opt_const.AddControlArc(dx_heat_coil)
				acv2.ControlPort = 1
				acv2.AddNode(201 * 2, 90 * 2)
			Else
				acv2 = ctrl_opt_const.AddControlArc(heat_coil)
				acv2.AddNode(195 * 2, 90 * 2)
			End If


			'sa temp sensor ... the secondary input
			Dim asv1 As TPD.SensorArc = ctrl_pass.AddSensorArc(freshDuct)
			If bIsDFSystem Then
				asv1.AddNode(215 * 2, 25 * 2)
			Else
				asv1.AddNode(425, 25 * 2)
			End If
			Dim asv2 As TPD.SensorArc = ctrl_opt_const.AddSensorArcToComponent(sysZone, 1)
			asv2.AddNode(645, 90 * 2)

			'SA Temp loop control 
			Dim asv3 As TPD.SensorArc = ctrl_cool_coil.AddSensorArcToComponent(sysZone, 1)
			asv3.AddNode(645, 110 * 2)
			ctrl_cool_coil.SensorArc1 = asv3
			' The cooling controller is a thermostat on the zone's upper limit, and ctrl_opt_const
			' drives the heating coil on the zone's lower limit, both with a 0.5 band.
			tpdxMisc.SetupASCtrl(ctrl_cool_coil, tpdxEnums.CtrlSetup.ThermUL, 0, 0.5)

			ctrl_opt_const.SensorArc1 = asv2
			tpdxMisc.SetupASCtrl(ctrl_opt_const, tpdxEnums.CtrlSetup.ThermLL, 0, 0.5)
			ctrl_pass.SensorArc1 = asv1
			tpdxMisc.SetupASCtrl(ctrl_pass, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)

			' The Or sets one bit of the exchanger's flags and leaves the others as they were.
			exch.Flags = exch.Flags Or 2

			Dim ctrl_switch_heating As TPD.Controller = Nothing
			Dim ctrl_switch_op As TPD.Controller = Nothing
			Dim ctrl_switch_enthalpy As TPD.Controller = Nothing
			Dim ctrl_switch_zero As TPD.Controller = Nothing
			Dim ctrl_mix As TPD.Controller = Nothing
			Dim assv1 As TPD.SensorArc
			Dim assv2 As TPD.SensorArc
			' With a humidifier, ctrl_switch_heating drives the optimiser. Its three chained
			' controllers feed ports 0, 2 and 1: the outdoor sensor on duct1, the supply sensor on
			' freshDuct, and the extract sensor on ductExtractFinish.
			If bHasHumidifier Then
				ctrl_switch_heating = sys.AddController()
				ctrl_switch_op = sys.AddController()
				ctrl_switch_enthalpy = sys.AddController()

				ctrl_switch_zero = sys.AddController()
				ctrl_switch_heating.SetPosition(270, 30 * 2)
				ctrl_switch_op.SetPosition(200, 30 * 2)
				ctrl_switch_enthalpy.SetPosition(320, 30 * 2)
				ctrl_switch_zero.SetPosition(300, 90 * 2)

				ctrl_switch_heating.AddControlArc(optim)
				Dim acv3 As TPD.ControlArc = ctrl_switch_heating.AddChainArc(ctrl_switch_op)
				Dim acv4 As TPD.ControlArc = ctrl_switch_heating.AddChainArc(ctrl_switch_enthalpy)
				Dim acv5 As TPD.ControlArc = ctrl_switch_heating.AddChainArc(ctrl_switch_zero)

				acv3.AddNode(135 * 2, 35 * 2)
				acv4.AddNode(135 * 2, 35 * 2)
				acv5.AddNode(155 * 2, 40 * 2)

				assv1 = ctrl_switch_enthalpy.AddSensorArc(freshDuct)

				assv2 = ctrl_switch_op.AddSensorArc(duct1)
				If bIsDFSystem Then
					assv1.AddNode(215 * 2, 35 * 2)
				Else
					assv1.AddNode(425, 35 * 2)
				End If
				assv2.AddNode(70 * 2, 35 * 2)

				ctrl_switch_heating.ControlType = CType(5, TPD.tpdControlType)
				acv3.ControlPort = 0
				acv5.ControlPort = 1
				acv4.ControlPort = 2
				ctrl_switch_op.SensorArc1 = assv2
				' A SpecialOptions value of 2 selects the enthalpy-based setup and any other value
				' selects the temperature-based one, both switching at HighLimitShutoff with a
				' 0.01 band.
				If tao.Optimiser.SpecialOptions = 2 Then
					tpdxMisc.SetupASCtrl(ctrl_switch_op, tpdxEnums.CtrlSetup.EnthLowZero, tao.Optimiser.HighLimitShutoff, 0.01)
				Else
					tpdxMisc.SetupASCtrl(ctrl_switch_op, tpdxEnums.CtrlSetup.TempLowZero, tao.Optimiser.HighLimitShutoff, 0.01)
				End If
				If tao.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then
					ctrl_switch_op.Min = 1
				End If

				ctrl_switch_zero.SensorArc1 = ctrl_switch_zero.AddSensorArc(ductExtractFinish)
				tpdxMisc.SetupASCtrl(ctrl_switch_zero, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)

				ctrl_switch_enthalpy.SensorArc1 = assv1
				tpdxMisc.SetupASCtrl(ctrl_switch_enthalpy, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)
			Else
				' Without a humidifier, one controller drives the optimiser from freshDuct.
				' Optimiser behaviour gives a named pass-through, and any other behaviour always
				' returns one.
				ctrl_mix = sys.AddController()

				ctrl_mix.SetPosition(175 * 2, 35 * 2)
				ctrl_mix.AddControlArc(optim).AddNode(145 * 2, 40 * 2)


				Dim asv4 As TPD.SensorArc = ctrl_mix.AddSensorArc(freshDuct)
				If bIsDFSystem Then
					asv4.AddNode(215 * 2, 40 * 2)
				Else
					asv4.AddNode(425, 40 * 2)
				End If
				ctrl_mix.SensorArc1 = asv4
				If tao.Optimiser.Behaviour = TPDx2021.tpdxEnums.MixingBoxType.Optimiser Then
					tpdxMisc.SetupASCtrl(ctrl_mix, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)
					ctrl_mix.Name = RM.GetString("LBL_PassThroughOp")
				Else
					tpdxMisc.SetupASCtrl(ctrl_mix, tpdxEnums.CtrlSetup.AlwaysReturnOne, 0, 0)
				End If
			End If

			' Day types are indexed from 1 to the count. The controllers that get them depend on
			' the same bHasHumidifier test that created them, since the controllers from the other
			' branch are still Nothing.
			For i As Integer = 1 To plant.GetEnergyCentre().GetCalendar().GetDayTypeCount()
				'get dayType from id
				Dim day As TPD.PlantDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(i)

				ctrl_opt_const.AddDayType(day)
				ctrl_cool_coil.AddDayType(day)
				ctrl_pass.AddDayType(day)

				If bHasHumidifier Then
					ctrl_switch_op.AddDayType(day)
					ctrl_switch_heating.AddDayType(day)
					ctrl_switch_zero.AddDayType(day)
					ctrl_switch_enthalpy.AddDayType(day)
				Else
					ctrl_mix.AddDayType(day)
				End If
			Next

			optim.MinFreshAirType = CType(3, TPD.tpdFlowRateType)
			optim.DesignFlowType = CType(2, TPD.tpdFlowRateType)

			fanfresh.DesignFlowType = CType(2, TPD.tpdFlowRateType)
			fanextract.DesignFlowType = CType(2, TPD.tpdFlowRateType)

			' Only a sized fresh air fan passes the heating and cooling coil DeltaT values to the
			' zone's flow rate sizing.
			If tao.FreshAirFan.FanType = TPDx2021.tpdxEnums.FanType.Sized Then
				sysZone.FlowRate.SizeValue1 = tao.HeatingCoil.DeltaT
				sysZone.FlowRate.SizeValue2 = tao.CoolingCoil.DeltaT
			End If
		Next
	End Sub

	Public Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
		Dim retVal As New npoOneZoneCAV(model)
		retVal.Description = Description
		retVal.Multiplicity = Multiplicity
		retVal.Name = Name
		retVal.GUID = GUID
		retVal.ExcludeFromExport = ExcludeFromExport
		' Each zone is swapped for its counterpart in the zones dictionary, looked up by GUID;
		' Dictionary.Item throws KeyNotFoundException if a GUID is missing.
		Dim myZones As New ObjectModel.Collection(Of Zone)
		For Each z As Zone In Me.Zones
			myZones.Add(zones.Item(z.GUID))
		Next
		retVal.Zones = myZones
		' Members is read only after Zones is assigned, and each new member is paired with the
		' source member whose zone GUID matches its own.
		For Each znC As npoOneZoneCAVMember In retVal.Members
			Dim fromObj As npoOneZoneCAVMember = CType(FindMemberByGUID(znC.Zone.GUID), npoOneZoneCAVMember)
			znC.Description = fromObj.Description
			'extract fan
			znC.ExtractFan = fromObj.ExtractFan.Clone(znC, dcs, grps)
			'fresh air fan
			znC.FreshAirFan = fromObj.FreshAirFan.Clone(znC, dcs, grps)
			'Heating coil
			znC.HeatingCoil = fromObj.HeatingCoil.Clone(znC, dcs, grps)
			'Cooling coil
			znC.CoolingCoil = fromObj.CoolingCoil.Clone(znC, dcs, grps)
			'Heat Exch
			znC.Exchanger = fromObj.Exchanger.Clone(znC, dcs, grps)
			znC.PreHeatCoil = fromObj.PreHeatCoil.Clone(znC, dcs, grps)
			'Optimiser
			znC.Optimiser = fromObj.Optimiser.Clone(znC, dcs, grps)

			' The components were replaced one by one above, so the member's component list is
			' rebuilt from them and its zone is pointed back at the clone.
			znC.InitComponents()
			znC.Zone.System = retVal
		Next

		' The regulation object is cloned only if the source has one; otherwise the clone has
		' none.
		If RegsObject IsNot Nothing Then
			retVal.RegsObject = RegsObject.Clone(model)
		End If

		Return retVal
	End Function

	Public Overrides Sub UpdatePropertyTransferStore()
		' A new empty store is created, so no properties are recorded for transfer, and applying
		' one simply discards it.
		Me.PropertyTransferStore = New PropertyTransferStore()
	End Sub

	Public Overrides Sub ApplyPropertyTransferStore()
		Me.PropertyTransferStore = Nothing
	End Sub

	Public Overrides Sub Serialise(node As XmlWrapper)
		MyBase.Serialise(node)
		' After a read, component lists are rebuilt from the deserialised state.
		If node.Type = XmlWrapper.WRType.Read Then
			InitComponents()
		End If
	End Sub
End Class
