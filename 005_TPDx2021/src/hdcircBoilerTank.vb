' Models a combined heating and hot-water circuit built from two sub-circuits: a boiler-port
' heating circuit whose port is the top port of the hot-water circuit's tank. Both constructors
' build the sub-circuits through Init, and the second one also links heating and DHW groups to
' them and registers those groups with the plant room. Export writes every component and group to
' a TPD plant room at fixed offsets and wires up the controllers. RetrieveResults re-binds the TPD
' components by GUID and splits the boiler's hourly consumption into heating and DHW shares. The
' property-transfer methods copy settings in or out, deferring to Parent when one is set.
Imports System.Drawing

Public Class hdcircBoilerTank
Inherits BaseCircuit

#Region "Properties"
	Private _HeatingCircuit As hcircBoilerPort
	Public Property HeatingCircuit() As hcircBoilerPort
		Get
			Return _HeatingCircuit
		End Get
		Set(value As hcircBoilerPort)
			_HeatingCircuit = value
		End Set
	End Property

	Private _DHWCircuit As dcircTank
	Public Property DHWCircuit() As dcircTank
		Get
			Return _DHWCircuit
		End Get
		Set(value As dcircTank)
			_DHWCircuit = value
		End Set
	End Property

#End Region

#Region "Constructors"
	''' <summary>
	''' Leaves both groups unattached, but Export and RetrieveResults dereference HeatGroup and
	''' DHWGroup, so groups must be attached before either is called.
	''' </summary>
	Public Sub New(Pl As Plantroom)
		MyBase.New(Pl)
		HeatingCircuit = Nothing
		DHWCircuit = Nothing
		Init()
	End Sub

	''' <summary>
	''' The groups get a two-way link with the sub-circuits and are added to the plant room's group
	''' lists.
	''' </summary>
	Public Sub New(pl As Plantroom, heatgrp As HeatGroup, dhwgrp As DHWGroup)
		MyBase.New(pl)
		HeatingCircuit = Nothing
		DHWCircuit = Nothing
		Init()
		' Init has to run first: HeatingCircuit and DHWCircuit are Nothing until Init creates
		' them, and these assignments would fail without it.
		HeatingCircuit.HeatGroup = heatgrp
		DHWCircuit.DHWGroup = dhwgrp

		heatgrp.Circuit = HeatingCircuit
		dhwgrp.Circuit = DHWCircuit

		' The Contains checks stop a group that the plant room already holds from being added a
		' second time.
		If Not (PlantRoom.HeatGroups.Contains(heatgrp)) Then
			PlantRoom.HeatGroups.Add(heatgrp)
		End If

		If Not (PlantRoom.DHWGroups.Contains(dhwgrp)) Then
			PlantRoom.DHWGroups.Add(dhwgrp)
		End If
	End Sub

	''' <summary>
	''' The DHW circuit is created first because the heating circuit's port is taken from that
	''' circuit's tank.
	''' </summary>
	Private Sub Init()
		Name = RM.GetString("LBL_NewHeatingAndDHWCircuit")
		DHWCircuit = New dcircTank(Me)
		HeatingCircuit = New hcircBoilerPort(Me)

		HeatingCircuit.Port = DHWCircuit.Tank.TopPort
		' The number is set through HeatingCircuit.Port, which now returns the tank's TopPort.
		HeatingCircuit.Port.PortNumber = 3

		HeatingCircuit.Pump.Name = RM.GetString("LBL_HeatSidePump")
		DHWCircuit.GroupPump.Name = RM.GetString("LBL_DHWSidePump")

		' Each GroupType is reset to zero and then built up with +=, so each flag is added exactly
		' once. The boiler ends with Heating plus DHW, the same value GroupTypes reports. The
		' heating pump carries only Heating, and the DHW group pump carries only DHW.
		DHWCircuit.GroupPump.GroupType = 0

		HeatingCircuit.Boiler.GroupType = 0
		HeatingCircuit.Pump.GroupType = 0

		HeatingCircuit.Boiler.MinTemp = 60
		HeatingCircuit.Boiler.Setpoint = 71

		DHWCircuit.GroupPump.GroupType += GroupType.DHW
		HeatingCircuit.Boiler.GroupType += GroupType.Heating
		HeatingCircuit.Boiler.GroupType += GroupType.DHW
		HeatingCircuit.Pump.GroupType += GroupType.Heating

		InitComponents()
	End Sub

	''' <summary>
	''' Rebuilds Components in a fixed order: boiler, heating pump, DHW group pump, then tank. The
	''' groups are not listed as components; when one is attached, its Circuit back-reference is
	''' restored instead. Clone calls this after swapping in the cloned sub-circuits, so the list
	''' points at the copies.
	''' </summary>
	Public Overrides Sub InitComponents()
		Components.Clear()

		With Components
			.Add(HeatingCircuit.Boiler)
			.Add(HeatingCircuit.Pump)
			.Add(DHWCircuit.GroupPump)
			.Add(DHWCircuit.Tank)
		End With

		If Not (HeatingCircuit.HeatGroup Is Nothing) AndAlso Not (HeatingCircuit.HeatGroup Is Nothing) Then
			HeatingCircuit.HeatGroup.Circuit = HeatingCircuit
		End If

		If Not (DHWCircuit.DHWGroup Is Nothing) AndAlso Not (DHWCircuit.DHWGroup Is Nothing) Then
			DHWCircuit.DHWGroup.Circuit = DHWCircuit
		End If
	End Sub

#End Region

	Public Overrides ReadOnly Property Type As CircuitType
		Get
			Return CircuitType.HD_BoilerTank
		End Get
	End Property

	''' <summary>
	''' Detaches both groups. The DHW group is removed through PlantRoom.RemoveDHWGroup, and the
	''' heating group is removed from HeatGroups only if it is present. Afterwards both group
	''' references are Nothing whether or not a group was attached. The sub-circuits and their
	''' components are left in place.
	''' </summary>
	Public Overrides Sub Clear()
		If Not (DHWCircuit.DHWGroup Is Nothing) Then
			DHWCircuit.DHWGroup.Circuit = Nothing
			PlantRoom.RemoveDHWGroup(DHWCircuit.DHWGroup)
		End If

		DHWCircuit.DHWGroup = Nothing

		If Not (HeatingCircuit.HeatGroup Is Nothing) Then
			If (PlantRoom.HeatGroups.Contains(HeatingCircuit.HeatGroup)) Then
				PlantRoom.HeatGroups.Remove(HeatingCircuit.HeatGroup)
			End If

			HeatingCircuit.HeatGroup.Circuit = Nothing
		End If

		HeatingCircuit.HeatGroup = Nothing
	End Sub

	<System.ComponentModel.Browsable(False)> _
Public Overrides ReadOnly Property GroupTypes As Integer
		Get
			Return (0 + GroupType.DHW + GroupType.Heating)
		End Get
	End Property

	''' <summary>
	''' The sub-circuit exports run first, because the TPDObject of every component and group is
	''' read straight after. Each object is then placed at a fixed offset inside the 530 by 300
	''' Size. For example, an offset of (100, 50) puts the DHW group at (550, 180).
	''' </summary>
	Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As System.Drawing.Point)
		Dim tpdDHWTank As TPD.Tank
		Dim tpdBoiler As TPD.MultiBoiler
		Dim tpdDHWGrpPump As TPD.Pump
		Dim tpdDHWGroup As TPD.DHWGroup
		Dim tpdHeatingPump As TPD.Pump
		Dim tpdHeatingGroup As TPD.HeatingGroup

		DHWCircuit.Export(plnt, New Point(offset.X + 50, offset.Y + 130))
		HeatingCircuit.Export(plnt, offset)

		HeatingCircuit.Boiler.TPDObject.SetPosition(offset.X + 0, offset.Y + 100)
		HeatingCircuit.Pump.TPDObject.SetPosition(offset.X + 60, offset.Y + 10)
		HeatingCircuit.HeatGroup.TPDObject.SetPosition(offset.X + 250, offset.Y + 0)
		DHWCircuit.Tank.TPDObject.SetPosition(offset.X + 250, offset.Y + 130)
		DHWCircuit.GroupPump.TPDObject.SetPosition(offset.X + 350, offset.Y + 100)
		DHWCircuit.DHWGroup.TPDObject.SetPosition(offset.X + 450, offset.Y + 130)

		HeatingCircuit.Boiler.TPDObject.SetDirection(TPD.tpdDirection.TPD_DIR_RIGHT)
		HeatingCircuit.Pump.TPDObject.SetDirection(TPD.tpdDirection.TPD_DIR_RIGHT)
		HeatingCircuit.HeatGroup.TPDObject.SetDirection(TPD.tpdDirection.TPD_DIR_RIGHT)
		DHWCircuit.Tank.TPDObject.SetDirection(TPD.tpdDirection.TPD_DIR_RIGHT)
		DHWCircuit.GroupPump.TPDObject.SetDirection(TPD.tpdDirection.TPD_DIR_RIGHT)
		DHWCircuit.DHWGroup.TPDObject.SetDirection(TPD.tpdDirection.TPD_DIR_RIGHT)

		tpdDHWTank = DHWCircuit.Tank.TPDObject
		tpdBoiler = HeatingCircuit.Boiler.TPDObject
		tpdDHWGrpPump = DHWCircuit.GroupPump.TPDObject
		tpdDHWGroup = DHWCircuit.DHWGroup.TPDObject
		tpdHeatingPump = HeatingCircuit.Pump.TPDObject
		tpdHeatingGroup = HeatingCircuit.HeatGroup.TPDObject

		' The output pipes of the DHW group and the tank are the sensing points for the DHW
		' controllers below; which one is used depends on LCUKBR.
		Dim tpdDHWPipe As TPD.Pipe = tpdDHWGroup.GetOutputPipe(1, 1)
		Dim tpdTankPipe As TPD.Pipe = tpdDHWTank.GetOutputPipe(1, 1)

		If LCUKBR() Then
			' Under LCUKBR, the boiler duty gets an extra design condition taken from the plant
			' room's energy centre.
			tpdBoiler.Duty.AddDesignCondition(GetUKBRDHWDesignCondition(plnt.GetEnergyCentre()))
		End If
		tpdBoiler.Name = FmtStr("FMT_NameHeatingBoiler", HeatingCircuit.Name)
		tpdHeatingPump.Name = FmtStr("FMT_NameHeatingPump", HeatingCircuit.Name)
		tpdHeatingGroup.Name = FmtStr("FMT_NameHeatingCollection", HeatingCircuit.Name)
		tpdDHWTank.Name = FmtStr("FMT_NameDHWTank", DHWCircuit.Name)
		tpdDHWGrpPump.Name = FmtStr("FMT_NameDHWPump", DHWCircuit.Name)
		tpdDHWGroup.Name = FmtStr("FMT_NameDHWCollection", DHWCircuit.Name)

		' DHW Plant
		' Components have been placed, do plant controllers here 

		Dim ctlCheckPump As TPD.PlantController = Nothing
		Dim ctlCheckLCUK As TPD.PlantController = Nothing
		Dim sacDWHTank As TPD.PlantSensorArc

		' Exactly one of ctlCheckLCUK and ctlCheckPump is created here, so later code must test
		' which one exists. The LCUKBR controller senses the tank output pipe and runs on the DHW
		' group's occupancy schedule. The other controller senses the DHW group's output pipe.
		If LCUKBR() Then
			Dim stCombi As TPD.PlantSchedule
			ctlCheckLCUK = plnt.AddController()
			sacDWHTank = ctlCheckLCUK.AddSensorArc(tpdTankPipe)
			ctlCheckLCUK.SetPosition(offset.X + 400, offset.Y + 230)
			ctlCheckLCUK.SensorArc1 = sacDWHTank
			stCombi = tpdDHWGroup.GenerateScheduleOccupancy(-1)
			ctlCheckLCUK.SetSchedule(stCombi)
			SetupWSCtrl(ctlCheckLCUK, WSCtrlSetup.TempHighZero, 57, 2)
			ctlCheckLCUK.SetbackBand = 1
			ctlCheckLCUK.SetbackGradient = 1
			ctlCheckLCUK.SetbackMax = 1
			ctlCheckLCUK.SetbackMin = 0
			ctlCheckLCUK.SetbackSetpoint = 150

			If GLOBAL_UKBR_DHW_PUMPS_LOAD_DAYS_ONLY Then
				' With the global flag set, the DHW group pump shares the controller's occupancy
				' schedule.
				DHWCircuit.GroupPump.TPDObject.SetSchedule(stCombi)
			End If

		Else
			ctlCheckPump = plnt.AddController()
			Dim sacDWHGrpPump As TPD.PlantSensorArc

			sacDWHGrpPump = ctlCheckPump.AddSensorArc(tpdDHWPipe)
			ctlCheckPump.SetPosition(offset.X + 400, offset.Y + 230)
			ctlCheckPump.SensorArc1 = sacDWHGrpPump
			SetupWSCtrl(ctlCheckPump, WSCtrlSetup.TempLowZero, 10, 0)
		End If


		' Boiler Start Check
		Dim ctlCheckDHW As TPD.PlantController = Nothing

		' Both check controllers sense the load on their group, one on the DHW group and one on
		' the heating group, with identical Load settings.
		ctlCheckDHW = plnt.AddController()

		Dim sacChkDHW As TPD.PlantSensorArc

		ctlCheckDHW.SetPosition(offset.X + 400, offset.Y + 260)
		sacChkDHW = ctlCheckDHW.AddSensorArcToComponent(tpdDHWGroup, 1)
		ctlCheckDHW.SensorArc1 = sacChkDHW
		SetupWSCtrl(ctlCheckDHW, WSCtrlSetup.Load, 0.1, 0.1)

		' Check Heating
		Dim ctlCheckHeating As TPD.PlantController = Nothing
		Dim sacChkHeating As TPD.PlantSensorArc

		ctlCheckHeating = plnt.AddController()

		ctlCheckHeating.SetPosition(offset.X + 220, offset.Y + 110)
		sacChkHeating = ctlCheckHeating.AddSensorArcToComponent(tpdHeatingGroup, 1)
		ctlCheckHeating.SensorArc1 = sacChkHeating
		SetupWSCtrl(ctlCheckHeating, WSCtrlSetup.Load, 0.1, 0.1)

		' And the Start Boiler one
		Dim ctlWSCtrl As TPD.PlantController = Nothing

		' The controller that switches the heating pump is chained to both load checks, and under
		' LCUKBR also to the schedule controller.
		ctlWSCtrl = plnt.AddController()
		ctlWSCtrl.SetPosition(offset.X + 110, offset.Y + 70)
		ctlWSCtrl.AddControlArc(tpdHeatingPump)
		ctlWSCtrl.ControlType = TPD.tpdControlType.TPD_CTL_ON
		ctlWSCtrl.AddChainArc(ctlCheckDHW)
		ctlWSCtrl.AddChainArc(ctlCheckHeating)
		If LCUKBR() Then
			ctlWSCtrl.AddChainArc(ctlCheckLCUK) ' Link DHW pump & secondary pump schedules
		End If

		Dim ctlWSCtrlSec As TPD.PlantController = Nothing

		' With the timer switch on, a dedicated controller drives the DHW group pump from the DHW
		' load check, and outside LCUKBR also from ctlCheckPump.
		If DHWCircuit.SecondaryCirculationTimerSwitch = True Then

			' Set up schedule for secondary circulation pump

			ctlWSCtrlSec = plnt.AddController()
			ctlWSCtrlSec.AddChainArc(ctlCheckDHW)
			ctlWSCtrlSec.AddControlArc(tpdDHWGrpPump)
			If Not LCUKBR() Then
				ctlWSCtrlSec.AddChainArc(ctlCheckPump)
			End If
			ctlWSCtrlSec.SetPosition(offset.X + 380, offset.Y + 160)
			ctlWSCtrlSec.ControlType = CType(3, TPD.tpdControlType)

		Else
			' DHW pump on when? just with DHW boiler..

			If Not LCUKBR() Then
				' Without the timer switch and outside LCUKBR, ctlCheckPump drives the pump
				' directly. Under LCUKBR no control arc is added to the pump at all.
				ctlCheckPump.AddControlArc(tpdDHWGrpPump)
			End If
		End If

		Dim ptNumDayTypes As Integer
		Dim dtThisDay As TPD.PlantDayType

		Dim i As Integer

		' Every controller created above receives each of the calendar's day types, counted from
		' 1. The Nothing checks are needed because which controllers exist depends on LCUKBR and
		' the timer switch.
		ptNumDayTypes = plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount
		For i = 1 To ptNumDayTypes
			dtThisDay = plnt.GetEnergyCentre.GetCalendar.GetDayType(i)

			If ctlWSCtrl IsNot Nothing Then
				ctlWSCtrl.AddDayType(dtThisDay)
			End If
			If ctlCheckDHW IsNot Nothing Then
				ctlCheckDHW.AddDayType(dtThisDay)
			End If
			If ctlCheckHeating IsNot Nothing Then
				ctlCheckHeating.AddDayType(dtThisDay)
			End If
			If ctlWSCtrlSec IsNot Nothing Then
				ctlWSCtrlSec.AddDayType(dtThisDay)
			End If
			If ctlCheckPump IsNot Nothing Then
				ctlCheckPump.AddDayType(dtThisDay)
			End If
			If ctlCheckLCUK IsNot Nothing Then
				ctlCheckLCUK.AddDayType(dtThisDay)
			End If
		Next

	End Sub

	''' <summary>
	''' The constructor builds throwaway sub-circuits through Init, and these are then replaced by
	''' clones that have cpy as their parent. The mapping dictionaries are passed on to the
	''' sub-circuit clones.
	''' </summary>
	Public Overrides Function Clone(Pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
		Dim cpy As hdcircBoilerTank

		cpy = New hdcircBoilerTank(Pl)
		cpy.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
		cpy.Name = Name
		cpy.HeatingCircuit = HeatingCircuit.Clone(cpy, srcs, renews, grps)
		cpy.DHWCircuit = DHWCircuit.Clone(cpy, srcs, renews, grps)
		' The cloned port is re-parented to the cloned tank and then reassigned to that tank's
		' TopPort. This keeps the copy from referring to the source circuit's tank.
		cpy.HeatingCircuit.Port.Parent = cpy.DHWCircuit.Tank
		cpy.InitComponents()

		cpy.CircuitLength = CircuitLength

		cpy.HeatingCircuit.Port = cpy.DHWCircuit.Tank.TopPort

		Return cpy
	End Function

	''' <summary>
	''' Only plant room 1 is scanned. Each component whose GUID matches one of the six parts becomes
	''' that part's TPDObject, and the results are then read through those bindings.
	''' </summary>
	Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ObjectModel.Collection(Of ResultContainer)
		Dim pl As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
		Dim hgGrpResults As ResultContainer
		Dim dhwGrpResults As ResultContainer
		Dim boReqResults As ObjectModel.Collection(Of ResultContainer)

		For j As Integer = 1 To pl.GetComponentCount
			Dim comp As TPD.PlantComponent = pl.GetComponent(j)
			Dim compGUID As String = GetComponentGUID(comp)

			If compGUID = HeatingCircuit.Boiler.GUID Then
				HeatingCircuit.Boiler.TPDObject = comp
			End If

			If compGUID = HeatingCircuit.Pump.GUID Then
				HeatingCircuit.Pump.TPDObject = comp
			End If

			If compGUID = DHWCircuit.GroupPump.GUID Then
				DHWCircuit.GroupPump.TPDObject = comp
			End If

			If compGUID = HeatingCircuit.HeatGroup.GUID Then
				HeatingCircuit.HeatGroup.TPDObject = comp
			End If

			If compGUID = DHWCircuit.DHWGroup.GUID Then
				DHWCircuit.DHWGroup.TPDObject = comp
			End If

			If compGUID = DHWCircuit.Tank.GUID Then
				DHWCircuit.Tank.TPDObject = comp
			End If
		Next

		hgGrpResults = HeatingCircuit.HeatGroup.GetResults()
		dhwGrpResults = DHWCircuit.DHWGroup.GetResults()
		boReqResults = HeatingCircuit.Boiler.GetDemand()
		' DistributionEfficiency is a percentage, so a value of 80 becomes 0.8.
		Dim eff As Single = HeatingCircuit.HeatGroup.DistributionEfficiency / 100

		Dim dhwEnergy(8759) As Single
		Dim hgEnergy(8759) As Single

		' Walks the 8760 hourly slots. In each hour, the boiler requirement is summed across all
		' profile demand results.
		For i As Integer = 0 To 8759
			Dim demand As Single = hgGrpResults.Values(i)
			Dim requirement As Double = 0

			For Each r As ResultContainer In boReqResults
				requirement += r.Values(i)
			Next

			Dim d As Single = CSng(requirement)

			If d = 0 Then
				dhwEnergy(i) = 0
				hgEnergy(i) = 0
			Else
				' This gives the heating share of the boiler requirement. For example, a heating
				' demand of 40 with eff 0.8 needs 50; against a requirement of 100, r is 0.5, so
				' heating gets 0.5 and DHW gets 0.5. The share is capped at 1, leaving DHW at 0.
				' Hours with zero requirement give 0 to both shares.
				Dim r As Single = (demand / eff) / d

				If r > 1 Then
					r = 1
				End If

				hgEnergy(i) = r
				dhwEnergy(i) = 1 - hgEnergy(i)
			End If
		Next

		Dim c As New ObjectModel.Collection(Of ResultContainer)
		Dim BoilerResults As ObjectModel.Collection(Of ResultContainer) = HeatingCircuit.Boiler.GetResults

		' Each boiler result yields two containers: one for DHW consumption and one for heating
		' consumption. Each gets its own copy of the hourly values, paired with the matching share
		' array.
		For Each r As ResultContainer In BoilerResults
			Dim dhw(), hg() As Single

			ReDim dhw(8759)
			ReDim hg(8759)
			r.Values.CopyTo(dhw, 0)
			r.Values.CopyTo(hg, 0)

			Dim dhwr As New ResultContainer(r.Obj, ResultCategoryType.BoilerDHWConsumption, r.FuelSource, dhw, dhwEnergy)
			Dim hgr As New ResultContainer(r.Obj, ResultCategoryType.BoilerHeatingConsumption, r.FuelSource, hg, hgEnergy)

			c.Add(dhwr)
			c.Add(hgr)
		Next

		Dim total As Double = 0

		' The map is keyed by the profile object, so two demand results with the same Obj would
		' make Add throw.
		Dim p As New Dictionary(Of compBoilerProfile, Double)
		For Each r As ResultContainer In boReqResults
			total += r.GetAnnualValue
			p.Add(r.Obj, r.GetAnnualValue)

			Dim vals(8759) As Single

			r.Values.CopyTo(vals, 0)
			Dim res As New ResultContainer(r.Obj, ResultCategoryType.HeatingDemand, Nothing, vals, hgEnergy)

			c.Add(res)
		Next

		' Rebuilds the custom profiles as copies of the boiler profiles, with Capacity set to each
		' profile's percentage of total annual demand. For example, annual demands of 300 and 100
		' give 75 and 25. A zero total gives 0 to every profile. Each boiler profile needs an
		' entry in p, or the lookup throws.
		HeatingCircuit.Boiler.CustomBoilerProfiles.Clear()
		For Each bp As compBoilerProfile In HeatingCircuit.Boiler.BoilerProfiles
			Dim perc As Double = 0

			If total <> 0 Then
				perc = p(bp) / total * 100
			End If

			Dim cp As compBoilerProfile = bp.Copy

			cp.Capacity = perc
			HeatingCircuit.Boiler.CustomBoilerProfiles.Add(cp)
		Next

		' Pump and group results are appended last. They follow, in order, the per-boiler
		' consumption pairs and the per-profile demand results.
		c.Add(HeatingCircuit.Pump.GetResults())
		c.Add(DHWCircuit.GroupPump.GetResults())
		c.Add(hgGrpResults)
		c.Add(dhwGrpResults)


		Return c
	End Function

	''' <summary>
	''' The fixed footprint covers Export's layout, whose offsets reach x+450 and y+260.
	''' </summary>
	Public Overrides ReadOnly Property Size As Point
		Get
			Return New Point(530, 300)
		End Get
	End Property

	''' <summary>
	''' Base data is written first, then each sub-circuit under its own tag, with this circuit
	''' passed as the parent.
	''' </summary>
	Public Overrides Sub Serialise(node As XmlWrapper)
		MyBase.Serialise(node)
		node.Serialise("hcirc", HeatingCircuit, Me)
		node.Serialise("dcirc", DHWCircuit, Me)
	End Sub

	''' <summary>
	''' When this circuit sits inside a parent, the whole transfer goes to the parent and nothing is
	''' applied here. Otherwise, each section is applied only when its Set flag is true.
	''' </summary>
	Public Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
		If Not (Parent Is Nothing) Then
			Parent.ApplyPropertyTransferStorePlant(ptsp)
			Return
		End If

		Try
			If ptsp.HeatingGroupSet Then
				HeatingCircuit.HeatGroup.DistributionEfficiency = ptsp.HeatingGroupDistributionEfficiency
				HeatingCircuit.HeatGroup.DistributionHeatLoss = ptsp.HeatingGroupDistributionLoss
				HeatingCircuit.HeatGroup.UseDistributionHeatLossProfile = ptsp.HeatingGroupUseDistributionHeatLossProfile
			End If

			If ptsp.DHWGroupSet Then
				DHWCircuit.DHWGroup.DistributionEfficiency = ptsp.DHWGroupDistributionEfficiency
				DHWCircuit.DHWGroup.DistributionHeatLoss = ptsp.DHWGroupDistributionLoss
				DHWCircuit.DHWGroup.UseDistributionHeatLossProfile = ptsp.DHWGroupUseDistributionHeatLossProfile
			End If

			If ptsp.BoilerSet Then
				HeatingCircuit.Boiler.ControlStrategy = ptsp.BoilerControlStrategy
				HeatingCircuit.Boiler.NewDistrictHeating = ptsp.BoilerNewDistrictHeating
				HeatingCircuit.Boiler.SetBoilerProfiles(ptsp.BoilerProfiles.profiles)
				HeatingCircuit.Boiler.SetCustomBoilerProfiles(ptsp.BoilerCustomProfiles.profiles)
				HeatingCircuit.Boiler.SupplyTempReset = ptsp.BoilerSupplyTempReset
			End If

			If ptsp.TankSet Then
				DHWCircuit.Tank.HeatLossForInsulationSizing = ptsp.TankDesignHeatLoss
				DHWCircuit.Tank.InsulationSizeType = ptsp.TankHeatLossMethod
				DHWCircuit.Tank.Height = ptsp.TankHeight
				DHWCircuit.Tank.InsulationConductivity = ptsp.TankInsulationConductivity
				DHWCircuit.Tank.InsulationThickness = ptsp.TankInsulationThickness
				DHWCircuit.Tank.Volume = ptsp.TankVolume
			End If

			If ptsp.SecondarySet Then
				DHWCircuit.BRUKLGroupPumpPeakPower = ptsp.SecondaryPumpPower
				DHWCircuit.SecondaryCirculationTimerSwitch = ptsp.SecondaryTimerSwitch
			End If

		Catch ex As Exception
			' If a section fails, the base implementation is applied. Any sections applied before
			' the failure stay applied.
			DBGMSG("Something went wrong")
			MyBase.ApplyPropertyTransferStorePlant(ptsp)
		End Try
	End Sub

	''' <summary>
	''' When a parent exists, it produces the store. Otherwise the store snapshots the heating
	''' group, DHW group, boiler, tank and secondary pump settings, with every Set flag true, so
	''' ApplyPropertyTransferStorePlant restores all of them.
	''' </summary>
	Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
		If Not (Parent Is Nothing) Then
			Return Parent.CreatePropertyTransferStorePlant()
		End If

		Try
			Dim ptsp As New PropertyTransferStorePlant With {.HeatingGroupSet = True, _
			 .HeatingGroupUseDistributionHeatLossProfile = HeatingCircuit.HeatGroup.UseDistributionHeatLossProfile, _
			 .HeatingGroupDistributionLoss = HeatingCircuit.HeatGroup.DistributionHeatLoss, _
			 .HeatingGroupDistributionEfficiency = HeatingCircuit.HeatGroup.DistributionEfficiency,
			.DHWGroupSet = True, _
			 .DHWGroupUseDistributionHeatLossProfile = DHWCircuit.DHWGroup.UseDistributionHeatLossProfile, _
			 .DHWGroupDistributionLoss = DHWCircuit.DHWGroup.DistributionHeatLoss, _
			 .DHWGroupDistributionEfficiency = DHWCircuit.DHWGroup.DistributionEfficiency, _
			 .BoilerSet = True, _
			 .BoilerControlStrategy = HeatingCircuit.Boiler.ControlStrategy, _
			 .BoilerNewDistrictHeating = HeatingCircuit.Boiler.NewDistrictHeating, _
			 .BoilerProfiles = New compBoiler.BoilerProfilesObject(HeatingCircuit.Boiler.Profiles)}

			' The custom profiles are wrapped with the same Project as the standard profiles built
			' just above.
			ptsp.BoilerCustomProfiles = New compBoiler.BoilerProfilesObject(ptsp.BoilerProfiles.Project, HeatingCircuit.Boiler.CustomBoilerProfiles)
			ptsp.BoilerSupplyTempReset = HeatingCircuit.Boiler.SupplyTempReset

			ptsp.TankSet = True
			ptsp.TankDesignHeatLoss = DHWCircuit.Tank.HeatLossForInsulationSizing
			ptsp.TankHeatLossMethod = DHWCircuit.Tank.InsulationSizeType
			ptsp.TankHeight = DHWCircuit.Tank.Height
			ptsp.TankInsulationConductivity = DHWCircuit.Tank.InsulationConductivity
			ptsp.TankInsulationThickness = DHWCircuit.Tank.InsulationThickness
			ptsp.TankVolume = DHWCircuit.Tank.Volume

			ptsp.SecondarySet = True
			ptsp.SecondaryPumpPower = DHWCircuit.BRUKLGroupPumpPeakPower
			ptsp.SecondaryTimerSwitch = DHWCircuit.SecondaryCirculationTimerSwitch

			Return ptsp

		Catch ex As Exception
			' Any failure while reading these settings falls back to the base class's store.
			DBGMSG("Something went wrong")
			Return MyBase.CreatePropertyTransferStorePlant()
		End Try
	End Function
End Class
