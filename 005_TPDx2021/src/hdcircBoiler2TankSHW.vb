''' <summary>
''' Models a combined heating and hot-water plant. One boiler circuit attaches to the primary tank's
''' top port, and a solar water circuit attaches to the secondary tank's top port. Init builds the
''' heating, DHW and solar sub-circuits together and lists their parts in Components. The grouped
''' constructor links each group or panel to its sub-circuit in both directions and registers it
''' with the plantroom, and Clear undoes those links. Export lays the parts out in a TPD plant room
''' and adds chained controllers. RetrieveResults rebinds the TPD components by GUID, splits boiler
''' consumption hour by hour between heating and DHW, and rewrites the custom boiler profile
''' capacities.
''' </summary>
Public Class hdcircBoiler2TankSHW
	Inherits BaseCircuit
	''' <summary>
	''' Builds a circuit with fresh default sub-circuits; the heating group, DHW group and solar
	''' panel stay unset until assigned, as Clone does after replacing the sub-circuits.
	''' </summary>
	Sub New(pl As Plantroom)
		MyBase.New(pl)
		Init()
	End Sub
	''' <summary>
	''' Each supplied group or panel is pointed at its sub-circuit and the sub-circuit back at it,
	''' so either side can reach the other; the Contains tests below add each to the plantroom only
	''' once.
	''' </summary>
	Sub New(pl As Plantroom, heatgrp As HeatGroup, dhwgrp As DHWGroup, shwpnl As SHWPanel)
		MyBase.New(pl)
		' Init must run before the assignments below, because it creates the sub-circuits they
		' dereference.
		Init()
		'	doesn't need a heatgroup specifically
		heatgrp.Circuit = Me.HeatingCircuit
		dhwgrp.Circuit = Me.DHWCircuit
		shwpnl.Circuit = Me.SHWCircuit
		Me.HeatingCircuit.HeatGroup = heatgrp
		Me.DHWCircuit.DHWGroup = dhwgrp
		Me.SHWCircuit.SHWPanel = shwpnl
		'	add References to plantroom collections
		If Not pl.HeatGroups.Contains(heatgrp) Then pl.HeatGroups.Add(heatgrp)
		If Not pl.DHWGroups.Contains(dhwgrp) Then pl.DHWGroups.Add(dhwgrp)
		If Not pl.Renewables.Contains(shwpnl) Then pl.Renewables.Add(shwpnl)
	End Sub
	''' <summary>
	''' Creates the three sub-circuits owned by this circuit, then hands the heating circuit the
	''' primary tank's top port and the solar circuit the secondary tank's top port, both numbered
	''' 3.
	''' </summary>
	Private Sub Init()
		Name = RM.GetString("LBL_NewHeatingAndDHWCircuit")
		dcircField = New dcirc2Tank(Me)
		hcircField = New hcircBoilerPort(Me)
		shwCircField = New shwcircPort(Me)
		hcircField.Port = dcircField.PrimaryTank.TopPort
		hcircField.Port.PortNumber = 3
		shwCircField.Port = dcircField.SecondaryTank.TopPort
		shwCircField.Port.PortNumber = 3

		'defaults
		hcircField.Boiler.MinTemp = 60
		hcircField.Boiler.Setpoint = 71

		'pump names...
		hcircField.Pump.Name = RM.GetString("LBL_HeatSidePump")
		dcircField.GroupPump.Name = RM.GetString("LBL_DHWSidePump")
		shwCircField.Pump.Name = RM.GetString("LBL_SHWPump")

		'	get rid of all except modelling?
		dcircField.GroupPump.GroupType = 0
		hcircField.Boiler.GroupType = 0
		hcircField.Pump.GroupType = 0

		'	pump modelling and UCKBR
		dcircField.GroupPump.GroupType += tpdxEnums.GroupType.DHW
		'	boiler modelling, UK13 and UKBR
		hcircField.Boiler.GroupType += tpdxEnums.GroupType.Heating
		hcircField.Boiler.GroupType += tpdxEnums.GroupType.DHW
		'	Pump modelling and UK13
		hcircField.Pump.GroupType += tpdxEnums.GroupType.Heating

		' Runs last so the component list is filled from the sub-circuit objects just created.
		InitComponents()
	End Sub
	''' <summary>
	''' Rebuilds Components in a fixed order: boiler, heating pump, DHW group pump, solar pump,
	''' primary tank and secondary tank. Clearing first keeps repeated calls, such as the one from
	''' Clone after the sub-circuits are replaced, from duplicating entries. Groups and the panel
	''' are not listed; instead, any group that is present is pointed back at its sub-circuit.
	''' </summary>
	Overloads Overrides Sub InitComponents()
		Me.Components.Clear()
		Me.Components.Add(hcircField.Boiler)
		Me.Components.Add(hcircField.Pump)
		Me.Components.Add(dcircField.GroupPump)
		Me.Components.Add(shwCircField.Pump)
		Me.Components.Add(dcircField.PrimaryTank)
		Me.Components.Add(dcircField.SecondaryTank)
		If Not hcircField.HeatGroup Is Nothing Then
			If Not hcircField.HeatGroup Is Nothing Then
				hcircField.HeatGroup.Circuit = Me.hcircField
			End If
		End If
		If Not dcircField.DHWGroup Is Nothing Then
			If Not dcircField.DHWGroup Is Nothing Then
				dcircField.DHWGroup.Circuit = Me.dcircField
			End If
		End If
	End Sub

	Overrides ReadOnly Property Type As tpdxEnums.CircuitType
		Get
			Return tpdxEnums.CircuitType.HD_Boiler2TankSHW
		End Get
	End Property

	''' <summary>
	''' Detaches the DHW group, heating group and solar panel, clearing each link on both sides. The
	''' DHW group leaves through PlantRoom.RemoveDHWGroup, while the other two are removed from
	''' their collections directly. Any project surface whose Renewable is the panel is also reset
	''' to Nothing, so no surface keeps the removed panel.
	''' </summary>
	Overrides Sub Clear()
		If Not Me.DHWCircuit.DHWGroup Is Nothing Then
			Me.DHWCircuit.DHWGroup.Circuit = Nothing
			Me.PlantRoom.RemoveDHWGroup(Me.DHWCircuit.DHWGroup)
		End If
		' Nulled even when already Nothing, so after Clear all three links are unset.
		Me.DHWCircuit.DHWGroup = Nothing
		If Not Me.HeatingCircuit.HeatGroup Is Nothing Then
			If Me.PlantRoom.HeatGroups.Contains(Me.HeatingCircuit.HeatGroup) Then Me.PlantRoom.HeatGroups.Remove(Me.HeatingCircuit.HeatGroup)
			Me.HeatingCircuit.HeatGroup.Circuit = Nothing
		End If
		Me.HeatingCircuit.HeatGroup = Nothing
		If Not Me.SHWCircuit.SHWPanel Is Nothing Then
			Me.SHWCircuit.SHWPanel.Circuit = Nothing
			If Me.PlantRoom.Renewables.Contains(Me.SHWCircuit.SHWPanel) Then Me.PlantRoom.Renewables.Remove(Me.SHWCircuit.SHWPanel)
			For Each surf In Me.PlantRoom.Project.Surfaces
				If surf.Renewable Is Me.SHWCircuit.SHWPanel Then
					surf.Renewable = Nothing
				End If
			Next
		End If
		Me.SHWCircuit.SHWPanel = Nothing
	End Sub
	''' <summary>
	''' Hidden from property browsing; reports the DHW and Heating flags together.
	''' </summary>
	<ComponentModel.Browsable(False)>
	Overrides ReadOnly Property GroupTypes As Integer
		Get
			' Starting from 0 makes the value just the two flags combined, matching the boiler's
			' GroupType from Init.
			Return 0 + tpdxEnums.GroupType.DHW + tpdxEnums.GroupType.Heating
		End Get
	End Property
	''' <summary>
	''' Backing field that Init, InitComponents and RetrieveResults use directly rather than through
	''' the property.
	''' </summary>
	Private hcircField As hcircBoilerPort = Nothing
	Public Property HeatingCircuit As hcircBoilerPort
		Get
			Return hcircField
		End Get
		Set(value As hcircBoilerPort)
			hcircField = value
		End Set
	End Property
	Private dcircField As dcirc2Tank = Nothing
	Public Property DHWCircuit As dcirc2Tank
		Get
			Return dcircField
		End Get
		Set(value As dcirc2Tank)
			dcircField = value
		End Set
	End Property
	Private shwCircField As shwcircPort = Nothing
	Public Property SHWCircuit As shwcircPort
		Get
			Return shwCircField
		End Get
		Set(value As shwcircPort)
			shwCircField = value
		End Set
	End Property

	''' <summary>
	''' Exports each sub-circuit first so the TPDObjects exist, then places and wires them. The
	''' heating group, DHW group and panel must all be set, because every one is dereferenced
	''' without a check.
	''' </summary>
	Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
		' The DHW part is exported 10 to the left of and 220 below the offset; the heating and
		' solar parts use the offset unchanged.
		Me.DHWCircuit.Export(plnt, New Point(offset.X - 10, offset.Y + 220))
		Me.HeatingCircuit.Export(plnt, offset)
		Me.SHWCircuit.Export(plnt, offset)

		' Layout relative to offset: with offset (100, 50), the boiler goes to (100, 70), the
		' primary tank to (290, 230) and the panel to (160, 440).
		Me.HeatingCircuit.Boiler.TPDObject.SetPosition(offset.X + 0, offset.Y + 20)
		Me.HeatingCircuit.Pump.TPDObject.SetPosition(offset.X + 90, offset.Y + 10)
		Me.HeatingCircuit.HeatGroup.TPDObject.SetPosition(offset.X + 190, offset.Y + 0)
		Me.DHWCircuit.PrimaryTank.TPDObject.SetPosition(offset.X + 190, offset.Y + 180)
		Me.DHWCircuit.GroupPump.TPDObject.SetPosition(offset.X + 260, offset.Y + 150)
		Me.DHWCircuit.DHWGroup.TPDObject.SetPosition(offset.X + 370, offset.Y + 140)
		Me.DHWCircuit.SecondaryTank.TPDObject.SetPosition(offset.X + 190, offset.Y + 300)
		Me.SHWCircuit.Pump.TPDObject.SetPosition(offset.X + 60, offset.Y + 320)
		Me.SHWCircuit.SHWPanel.TPDObject.SetPosition(offset.X + 60, offset.Y + 390)

		Me.HeatingCircuit.Boiler.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
		Me.HeatingCircuit.Pump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
		Me.HeatingCircuit.HeatGroup.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
		Me.DHWCircuit.PrimaryTank.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
		Me.DHWCircuit.GroupPump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
		Me.DHWCircuit.DHWGroup.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
		Me.DHWCircuit.SecondaryTank.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
		Me.SHWCircuit.Pump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionRight)
		' The panel is the only part set to face down.
		Me.SHWCircuit.SHWPanel.TPDObject.SetDirection(TPD.tpdDirection.tpdDirectionDown)

		' CType throws if a TPDObject is not of the named TPD type; the casts give access to
		' members such as Duty and GetOutputPipe.
		Dim dwgpumpobj = CType(Me.DHWCircuit.GroupPump.TPDObject, TPD.Pump)
		Dim dwgrpcobj = CType(Me.DHWCircuit.DHWGroup.TPDObject, TPD.DHWGroup)

		Dim hpumpobj = CType(Me.HeatingCircuit.Pump.TPDObject, TPD.Pump)
		Dim hgrpcobj = CType(Me.HeatingCircuit.HeatGroup.TPDObject, TPD.HeatingGroup)

		Dim shwpumpobj = CType(Me.SHWCircuit.Pump.TPDObject, TPD.Pump)
		Dim shwtnkobj = CType(Me.DHWCircuit.SecondaryTank.TPDObject, TPD.Tank)

		Dim boilobj = CType(Me.HeatingCircuit.Boiler.TPDObject, TPD.MultiBoiler)
		Dim shwpnlobj = CType(Me.SHWCircuit.SHWPanel.TPDObject, TPD.SolarPanel)

		Dim dwxtnk = CType(Me.DHWCircuit.PrimaryTank.TPDObject, TPD.Tank)

		' Output pipe (1, 1) of the primary tank is where bp_Ctrl senses under LCUKBR.
		Dim dwxout = CType(dwxtnk.GetOutputPipe(1, 1), TPD.Pipe)

		If LCUKBR() Then
			' Under LCUKBR the boiler duty gains a DHW design condition taken from the energy
			' centre.
			boilobj.Duty.AddDesignCondition(GetUKBRDHWDesignCondition(plnt.GetEnergyCentre))
		End If

		' Exported names come from format resources combined with the owning sub-circuit's name.
		boilobj.Name = FmtStr("FMT_NameHeatingCircuitBoiler", Me.HeatingCircuit.Name)
		hpumpobj.Name = FmtStr("FMT_NameHeatingCircuitPump", Me.HeatingCircuit.Name)
		hgrpcobj.Name = FmtStr("FMT_NameHeatingCollection", Me.HeatingCircuit.Name)
		shwpumpobj.Name = FmtStr("FMT_NameSHWPump", Me.SHWCircuit.Name)
		shwpnlobj.Name = FmtStr("FMT_NameSHWPanel", Me.SHWCircuit.Name)
		dwxtnk.Name = FmtStr("FMT_NameDHWPrimaryTank", Me.DHWCircuit.Name)
		shwtnkobj.Name = FmtStr("FMT_NameDHWSecondaryTank", Me.DHWCircuit.Name)
		dwgpumpobj.Name = FmtStr("FMT_NameDHWPump", Me.DHWCircuit.Name)
		dwgrpcobj.Name = FmtStr("FMT_NameDHWCollection", Me.DHWCircuit.Name)

		' Exactly one of y_Ctrl and bp_Ctrl is created, depending on LCUKBR; the other stays
		' Nothing, and the later day-type loop and chaining rely on that. as_Ctrl is always
		' created.
		Dim y_Ctrl As TPD.PlantController = Nothing	'	only define this if not ukbr

		Dim as_Ctrl = plnt.AddController
		Dim bp_Ctrl As TPD.PlantController = Nothing


		If LCUKBR() Then
			bp_Ctrl = plnt.AddController
			Dim bp_Sensor = bp_Ctrl.AddSensorArc(dwxout)

			bp_Ctrl.SetPosition(offset.X + 400, offset.Y + 230)
			bp_Ctrl.SensorArc1 = bp_Sensor

			' The occupancy schedule built from the DHW group with argument -1 drives bp_Ctrl and,
			' under the global flag, both DHW-side pumps too.
			Dim merge_sched = dwgrpcobj.GenerateScheduleOccupancy(-1)

			bp_Ctrl.SetSchedule(merge_sched)

			SetupWSCtrl(bp_Ctrl, tpdxEnums.WSCtrlSetup.TempHighZero, 57, 2)

			bp_Ctrl.SetbackBand = 1
			bp_Ctrl.SetbackGradient = 1
			bp_Ctrl.SetbackMax = 1
			bp_Ctrl.SetbackMin = 0
			bp_Ctrl.SetbackSetpoint = 150

			If GLOBAL_UKBR_DHW_PUMPS_LOAD_DAYS_ONLY Then
				Me.SHWCircuit.Pump.TPDObject.SetSchedule(merge_sched)
				Me.DHWCircuit.GroupPump.TPDObject.SetSchedule(merge_sched)
			End If

		Else
			' Outside LCUKBR, y_Ctrl senses the DHW group's output pipe with TempLowZero.
			y_Ctrl = plnt.AddController

			Dim y_Sensor = y_Ctrl.AddSensorArc(dwgrpcobj.GetOutputPipe(1, 1))

			y_Ctrl.SetPosition(offset.X + 320, offset.Y + 260)
			y_Ctrl.SensorArc1 = y_Sensor

			SetupWSCtrl(y_Ctrl, tpdxEnums.WSCtrlSetup.TempLowZero, 10, 0)
		End If

		' as_Ctrl switches the solar pump on the temperature difference between the pump outlet
		' (sensor 1) and the secondary tank outlet (sensor 2).
		as_Ctrl.AddControlArc(shwpumpobj)

		Dim as_sens1 = as_Ctrl.AddSensorArc(CType(shwpumpobj.GetOutputPipe(1, 1), TPD.Pipe))
		Dim as_sens2 = as_Ctrl.AddSensorArc(CType(shwtnkobj.GetOutputPipe(1, 1), TPD.Pipe))

		as_Ctrl.SetPosition(offset.X + 140, offset.Y + 280)
		as_Ctrl.SensorArc1 = as_sens1
		as_Ctrl.SensorArc2 = as_sens2

		SetupWSCtrl(as_Ctrl, tpdxEnums.WSCtrlSetup.TempDifference, 1, 1)


		Dim qu_ctrl As TPD.PlantController = Nothing
		Dim dw_ctrl As TPD.PlantController = Nothing
		Dim boil_ctrl As TPD.PlantController = Nothing
		Dim hw_ctrl As TPD.PlantController = Nothing

		' qu_ctrl and hw_ctrl sense load on the DHW group and the heating group respectively,
		' through component sensor 1, and both use the Load setup.
		qu_ctrl = plnt.AddController

		qu_ctrl.SetPosition(offset.X + 320, offset.Y + 230)

		Dim qu_sens = qu_ctrl.AddSensorArcToComponent(dwgrpcobj, 1)

		qu_ctrl.SensorArc1 = qu_sens

		SetupWSCtrl(qu_ctrl, tpdxEnums.WSCtrlSetup.Load, 0.1, 0.1)

		hw_ctrl = plnt.AddController

		hw_ctrl.SetPosition(offset.X + 160, offset.Y + 120)

		Dim hw_sens = hw_ctrl.AddSensorArcToComponent(hgrpcobj, 1)

		hw_ctrl.SensorArc1 = hw_sens

		SetupWSCtrl(hw_ctrl, tpdxEnums.WSCtrlSetup.Load, 0.1, 0.1)

		' boil_ctrl is a timer controller that drives the heating pump and is chained to both load
		' controllers. Under LCUKBR it is also chained to bp_Ctrl, which was created only in the
		' earlier LCUKBR branch, so the two tests must agree.
		boil_ctrl = plnt.AddController

		boil_ctrl.AddControlArc(hpumpobj)
		boil_ctrl.AddChainArc(qu_ctrl)
		boil_ctrl.AddChainArc(hw_ctrl)
		If LCUKBR() Then
			boil_ctrl.AddChainArc(bp_Ctrl)
		End If
		boil_ctrl.SetPosition(offset.X + 120, offset.Y + 60)
		boil_ctrl.ControlType = TPD.tpdControlType.tpdControlTimer

		' With the timer switch on, a separate optimum controller drives the DHW group pump,
		' chained to qu_ctrl and, outside LCUKBR, to y_Ctrl. With it off, y_Ctrl drives the pump
		' outside LCUKBR; under LCUKBR no controller here gets a control arc to that pump.
		If Me.DHWCircuit.SecondaryCirculationTimerSwitch Then

			dw_ctrl = plnt.AddController
			dw_ctrl.AddChainArc(qu_ctrl)
			dw_ctrl.AddControlArc(dwgpumpobj)

			If Not LCUKBR() Then
				dw_ctrl.AddChainArc(y_Ctrl)
			End If

			dw_ctrl.SetPosition(offset.X + 290, offset.Y + 200)

			dw_ctrl.ControlType = TPD.tpdControlType.tpdControlOptimum
		Else
			If Not LCUKBR() Then
				y_Ctrl.AddControlArc(dwgpumpobj)
			End If
		End If

		' Day types are numbered from 1, and every controller actually created receives each one;
		' the null tests skip the controllers the branches above did not create.
		For d As Integer = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount

			Dim dyt = plnt.GetEnergyCentre.GetCalendar.GetDayType(d)

			If Not boil_ctrl Is Nothing Then boil_ctrl.AddDayType(dyt)
			If Not hw_ctrl Is Nothing Then hw_ctrl.AddDayType(dyt)
			If Not qu_ctrl Is Nothing Then qu_ctrl.AddDayType(dyt)
			If Not dw_ctrl Is Nothing Then dw_ctrl.AddDayType(dyt)
			If Not y_Ctrl Is Nothing Then y_Ctrl.AddDayType(dyt)
			If Not as_Ctrl Is Nothing Then as_Ctrl.AddDayType(dyt)
			If Not bp_Ctrl Is Nothing Then bp_Ctrl.AddDayType(dyt)
		Next

	End Sub
	''' <summary>
	''' New(pl) runs Init, whose fresh sub-circuits are then replaced by clones of this circuit's;
	''' the dictionaries map old fuel sources, renewables and groups to their copies. The groups are
	''' not added to the plantroom here.
	''' </summary>
	Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
		Dim newcirc As New hdcircBoiler2TankSHW(pl)

		newcirc.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring

		newcirc.Name = Me.Name
		newcirc.HeatingCircuit = Me.HeatingCircuit.Clone(newcirc, srcs, renews, grps)
		newcirc.DHWCircuit = Me.DHWCircuit.Clone(newcirc, srcs, renews, grps)
		newcirc.SHWCircuit = Me.SHWCircuit.Clone(newcirc, srcs, renews, grps)

		' Must follow the replacements above so that Components refers to the cloned parts, not
		' the ones Init created.
		newcirc.InitComponents()
		newcirc.CircuitLength = Me.CircuitLength

		' Re-parents the cloned ports onto the clone's own tanks.
		newcirc.HeatingCircuit.Port.Parent = newcirc.DHWCircuit.PrimaryTank
		newcirc.SHWCircuit.Port.Parent = newcirc.DHWCircuit.SecondaryTank

		Return newcirc
	End Function

	Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ObjectModel.Collection(Of ResultContainer)
		' Only plant room 1 of the document is read.
		Dim plnt = doc.EnergyCentre.GetPlantRoom(1)

		' Components are numbered from 1; each GUID is matched against the eight parts tracked
		' here, and a component that matches none is ignored.
		For n = 1 To plnt.GetComponentCount

			Dim comp = plnt.GetComponent(n)

			Dim compGuid As String = Me.GetComponentGUID(comp)
			If compGuid = Me.hcircField.Boiler.GUID Then
				Me.hcircField.Boiler.TPDObject = comp
			End If
			If compGuid = Me.hcircField.Pump.GUID Then
				Me.hcircField.Pump.TPDObject = comp
			End If
			If compGuid = Me.dcircField.GroupPump.GUID Then
				Me.dcircField.GroupPump.TPDObject = comp
			End If
			If compGuid = Me.shwCircField.Pump.GUID Then
				Me.shwCircField.Pump.TPDObject = comp
			End If
			If compGuid = Me.hcircField.HeatGroup.GUID Then
				Me.hcircField.HeatGroup.TPDObject = comp
			End If
			If compGuid = Me.dcircField.DHWGroup.GUID Then
				Me.dcircField.DHWGroup.TPDObject = comp
			End If
			If compGuid = Me.dcircField.PrimaryTank.GUID Then
				Me.dcircField.PrimaryTank.TPDObject = comp
			End If
			If compGuid = Me.dcircField.SecondaryTank.GUID Then
				Me.dcircField.SecondaryTank.TPDObject = comp
			End If
		Next

		' The boiler demand collection holds one container per boiler profile, and each
		' container's Obj is used later as a profile key.
		Dim heatgroupRes As ResultContainer = Me.hcircField.HeatGroup.GetResults
		Dim dhwgroupRes As ObjectModel.Collection(Of ResultContainer) = Me.HeatingCircuit.Boiler.GetDemand
		' Percentage to fraction: an efficiency of 80 gives 0.8.
		Dim distEfficiency As Single = Me.HeatingCircuit.HeatGroup.DistributionEfficiency / 100
		' 8760 entries, one per hour of a 365-day year, indexed 0 to 8759.
		Dim BoilerFractions(8759) As Single
		Dim GroupFractions(8759) As Single

		'	Recalc the group demand fractions
		'	basically, Boiler Demands * gen efficiency / group losses /Group demand
		'	if a hex is used between boiler and group then the demand must be the group side of the hex
		For n = 0 To 8759
			Dim hne = heatgroupRes.Values(n)
			Dim ddhw = 0.0
			For Each demand As ResultContainer In dhwgroupRes
				ddhw = ddhw + demand.Values(n)
			Next
			Dim ddhwne = CSng(ddhw)
			If ddhwne = 0 Then
				GroupFractions(n) = 0
				BoilerFractions(n) = 0
			Else
				Dim fr = hne / distEfficiency / ddhwne
				If fr > 1 Then fr = 1
				GroupFractions(n) = fr
				BoilerFractions(n) = 1 - GroupFractions(n)
			End If
		Next

		Dim outputs As New ObjectModel.Collection(Of ResultContainer)

		'	get the <compBoilerProfile objects
		Dim boilConsRes As ObjectModel.Collection(Of ResultContainer) = Me.hcircField.Boiler.GetResults

		'	Modify the consumption results to fit the group demand
		For Each cr In boilConsRes
			' Separate arrays are copied, so the two containers built from one result do not share
			' a values array.
			Dim crdhw(8759) As Single : Dim crhw(8759) As Single
			cr.Values.CopyTo(crdhw, 0) : cr.Values.CopyTo(crhw, 0)

			' Each consumption result yields two containers: the DHW one paired with
			' BoilerFractions and the heating one with GroupFractions.
			Dim dhwptjr = New ResultContainer(cr.Obj, ResultCategoryType.BoilerDHWConsumption, cr.FuelSource, crdhw, BoilerFractions)
			Dim hwptjr = New ResultContainer(cr.Obj, ResultCategoryType.BoilerHeatingConsumption, cr.FuelSource, crhw, GroupFractions)

			outputs.Add(dhwptjr)
			outputs.Add(hwptjr)
		Next

		'	calculate the weightings for the timeslices...
		Dim totanndemand As Double = 0
		Dim boildemandweights As New Dictionary(Of compBoilerProfile, Double)

		'	for each of the ResultsContainers specific to compBoilerProfiles
		For Each bDem In dhwgroupRes
			' Dictionary.Add throws on a repeated key, so each demand container's Obj must be
			' distinct.
			totanndemand += bDem.GetAnnualValue
			boildemandweights.Add(bDem.Obj, bDem.GetAnnualValue)

			Dim dweightsdhw(8759) As Single : bDem.Values.CopyTo(dweightsdhw, 0)
			Dim dweightsres = New ResultContainer(bDem.Obj, ResultCategoryType.HeatingDemand, Nothing, dweightsdhw, GroupFractions)

			outputs.Add(dweightsres)
		Next

		'	rewrite the boiler's customboilerprofiles with new capacities
		Me.HeatingCircuit.Boiler.CustomBoilerProfiles.Clear()
		For Each prof In Me.HeatingCircuit.Boiler.BoilerProfiles
			Dim capacity As Double = 0
			If Not totanndemand = 0.0 Then capacity = boildemandweights(prof) / totanndemand * 100
			Dim prof2 = prof.Copy : prof2.Capacity = capacity
			Me.HeatingCircuit.Boiler.CustomBoilerProfiles.Add(prof2)
		Next

		' Pump and group results follow the consumption and demand containers in the output.
		outputs.Add(Me.hcircField.Pump.GetResults)
		outputs.Add(Me.dcircField.GroupPump.GetResults)
		outputs.Add(Me.shwCircField.Pump.GetResults)
		outputs.Add(Me.hcircField.HeatGroup.GetResults)
		outputs.Add(Me.dcircField.DHWGroup.GetResults)

		Return outputs

	End Function

	Public Overrides ReadOnly Property Size As Point
		Get
			' Bounds Export's layout, whose placements reach 400 to the right of and 390 below the
			' offset.
			Return New Point(450, 500)
		End Get
	End Property
	''' <summary>
	''' Writes the base data first, then each sub-circuit under its own node name.
	''' </summary>
	Overrides Sub Serialise(node As XmlWrapper)
		MyBase.Serialise(node)
		node.Serialise("hcirc", hcircField, Me)
		node.Serialise("dcirc", dcircField, Me)
		node.Serialise("shwCirc", shwCircField, Me)
	End Sub
	''' <summary>
	''' When the circuit has a Parent, the parent applies the whole store. Otherwise each section is
	''' applied only if its Set flag is true. On an exception the base method runs, and any sections
	''' applied before the failure stay applied.
	''' </summary>
	Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
		If Not Me.Parent Is Nothing Then
			Me.Parent.ApplyPropertyTransferStorePlant(ptsp)
		Else
			Try
				If ptsp.HeatingGroupSet Then
					Me.HeatingCircuit.HeatGroup.DistributionEfficiency = ptsp.HeatingGroupDistributionEfficiency
					Me.HeatingCircuit.HeatGroup.DistributionHeatLoss = ptsp.HeatingGroupDistributionLoss
					Me.HeatingCircuit.HeatGroup.UseDistributionHeatLossProfile = ptsp.HeatingGroupUseDistributionHeatLossProfile
				End If
				If ptsp.DHWGroupSet Then
					Me.DHWCircuit.DHWGroup.DistributionEfficiency = ptsp.DHWGroupDistributionEfficiency
					Me.DHWCircuit.DHWGroup.DistributionHeatLoss = ptsp.DHWGroupDistributionLoss
					Me.DHWCircuit.DHWGroup.UseDistributionHeatLossProfile = ptsp.DHWGroupUseDistributionHeatLossProfile
				End If
				If ptsp.BoilerSet Then
					Me.HeatingCircuit.Boiler.ControlStrategy = ptsp.BoilerControlStrategy
					Me.HeatingCircuit.Boiler.NewDistrictHeating = ptsp.BoilerNewDistrictHeating
					' Standard profiles are set before custom ones, in the same order that
					' CreatePropertyTransferStorePlant reads them.
					Me.HeatingCircuit.Boiler.SetBoilerProfiles(ptsp.BoilerProfiles.profiles)
					Me.HeatingCircuit.Boiler.SetCustomBoilerProfiles(ptsp.BoilerCustomProfiles.profiles)
					Me.HeatingCircuit.Boiler.SupplyTempReset = ptsp.BoilerSupplyTempReset
				End If
				If ptsp.SHWSet Then
					Me.SHWCircuit.SHWPanel.Capacity = ptsp.SHWCapacity
					Me.SHWCircuit.SHWPanel.DesignFlowRatePerM2 = ptsp.SHWDesignFlowRatePerM2
					Me.SHWCircuit.SHWPanel.DesignPressureDrop = ptsp.SHWDesignPressureDrop
					Me.SHWCircuit.SHWPanel.AlphaOne = ptsp.SHWFirstOrder
					Me.SHWCircuit.SHWPanel.Inclination = ptsp.SHWInclination
					Me.SHWCircuit.SHWPanel.MaximumEfficiency = ptsp.SHWMaxEfficiency
					Me.SHWCircuit.SHWPanel.Multiplicity = ptsp.SHWMultiplicity
					Me.SHWCircuit.SHWPanel.Orientation = ptsp.SHWOrientation
					Me.SHWCircuit.SHWPanel.PanelCalcType = ptsp.SHWPanelCalcType
					Me.SHWCircuit.SHWPanel.AlphaTwo = ptsp.SHWSecondOrder
					Me.SHWCircuit.SHWPanel.SolarReflectance = ptsp.SHWSolarReflectance
					Me.SHWCircuit.SHWPanel.SurfaceArea = ptsp.SHWSurfaceArea
				End If
				If ptsp.TankSet Then
					Me.DHWCircuit.PrimaryTank.HeatLossForInsulationSizing = ptsp.TankDesignHeatLoss
					Me.DHWCircuit.PrimaryTank.InsulationSizeType = ptsp.TankHeatLossMethod
					Me.DHWCircuit.PrimaryTank.Height = ptsp.TankHeight
					Me.DHWCircuit.PrimaryTank.InsulationConductivity = ptsp.TankInsulationConductivity
					Me.DHWCircuit.PrimaryTank.InsulationThickness = ptsp.TankInsulationThickness
					Me.DHWCircuit.PrimaryTank.Volume = ptsp.TankVolume
				End If
				If ptsp.SecondarySet Then
					Me.DHWCircuit.BRUKLGroupPumpPeakPower = ptsp.SecondaryPumpPower
					Me.DHWCircuit.SecondaryCirculationTimerSwitch = ptsp.SecondaryTimerSwitch
				End If
			Catch ex As Exception
				DBGMSG("Something went wrong")
				MyBase.ApplyPropertyTransferStorePlant(ptsp)
			End Try
		End If
	End Sub

	''' <summary>
	''' Mirrors the apply method. Every Set flag is true, so a store made here carries all sections.
	''' Any failure while reading the parts, for example a missing group or panel, returns the base
	''' implementation's store instead.
	''' </summary>
	Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
		If Not Me.Parent Is Nothing Then
			Return Me.Parent.CreatePropertyTransferStorePlant
		End If
		Try
			Dim ptsp As New PropertyTransferStorePlant
			With ptsp
				.HeatingGroupSet = True
				.HeatingGroupUseDistributionHeatLossProfile = Me.HeatingCircuit.HeatGroup.UseDistributionHeatLossProfile
				.HeatingGroupDistributionLoss = Me.HeatingCircuit.HeatGroup.DistributionHeatLoss
				.HeatingGroupDistributionEfficiency = Me.HeatingCircuit.HeatGroup.DistributionEfficiency

				.DHWGroupSet = True
				.DHWGroupUseDistributionHeatLossProfile = Me.DHWCircuit.DHWGroup.UseDistributionHeatLossProfile
				.DHWGroupDistributionLoss = Me.DHWCircuit.DHWGroup.DistributionHeatLoss
				.DHWGroupDistributionEfficiency = Me.DHWCircuit.DHWGroup.DistributionEfficiency

				.BoilerSet = True
				.BoilerControlStrategy = Me.HeatingCircuit.Boiler.ControlStrategy
				.BoilerNewDistrictHeating = Me.HeatingCircuit.Boiler.NewDistrictHeating
				.BoilerProfiles = New compBoiler.BoilerProfilesObject(Me.HeatingCircuit.Boiler.Profiles)
				' Uses the Project of .BoilerProfiles, so that member must be assigned on the line
				' above first.
				.BoilerCustomProfiles = New compBoiler.BoilerProfilesObject(.BoilerProfiles.Project, Me.HeatingCircuit.Boiler.CustomBoilerProfiles)
				.BoilerSupplyTempReset = Me.HeatingCircuit.Boiler.SupplyTempReset

				.SHWSet = True
				.SHWCapacity = Me.SHWCircuit.SHWPanel.Capacity
				.SHWDesignFlowRatePerM2 = Me.SHWCircuit.SHWPanel.DesignFlowRatePerM2
				.SHWDesignPressureDrop = Me.SHWCircuit.SHWPanel.DesignPressureDrop
				.SHWFirstOrder = Me.SHWCircuit.SHWPanel.AlphaOne
				.SHWInclination = Me.SHWCircuit.SHWPanel.Inclination
				.SHWMaxEfficiency = Me.SHWCircuit.SHWPanel.MaximumEfficiency
				.SHWMultiplicity = Me.SHWCircuit.SHWPanel.Multiplicity
				.SHWOrientation = Me.SHWCircuit.SHWPanel.Orientation
				.SHWPanelCalcType = Me.SHWCircuit.SHWPanel.PanelCalcType
				.SHWSecondOrder = Me.SHWCircuit.SHWPanel.AlphaTwo
				.SHWSolarReflectance = Me.SHWCircuit.SHWPanel.SolarReflectance
				.SHWSurfaceArea = Me.SHWCircuit.SHWPanel.SurfaceArea

				.TankSet = True
				.TankDesignHeatLoss = Me.DHWCircuit.PrimaryTank.HeatLossForInsulationSizing
				.TankHeatLossMethod = Me.DHWCircuit.PrimaryTank.InsulationSizeType
				.TankHeight = Me.DHWCircuit.PrimaryTank.Height
				.TankInsulationConductivity = Me.DHWCircuit.PrimaryTank.InsulationConductivity
				.TankInsulationThickness = Me.DHWCircuit.PrimaryTank.InsulationThickness
				.TankVolume = Me.DHWCircuit.PrimaryTank.Volume

				.SecondarySet = True
				.SecondaryPumpPower = Me.DHWCircuit.BRUKLGroupPumpPeakPower
				.SecondaryTimerSwitch = Me.DHWCircuit.SecondaryCirculationTimerSwitch
			End With
			Return ptsp
		Catch ex As Exception
			DBGMSG("Something went wrong")
			Return MyBase.CreatePropertyTransferStorePlant()
		End Try
	End Function
End Class
