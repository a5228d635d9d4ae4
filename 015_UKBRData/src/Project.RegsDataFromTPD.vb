' Turns the results of a TPD simulation into per-system HVAC records for the notional or reference
' building, stored in either the BRUKL or the EPC HVAC data collection. UpdateRegsDataFromTPD
' first indexes the plant room's TPD systems by GUID and the project's zones by GUID, then clears
' old records of the requested building type. For each actual system it walks the regs systems of
' the matching notional or reference template, takes an annual summary for each regs member or
' regs system serving the actual system's zones, and tallies floor area per activity.
' CombineAnnualSummary merges the summaries, and each actual system that yields a combined summary
' gets one record of area-normalised demand, consumption, auxiliary energy and efficiencies.
Imports CYDAFEN.Maths
Imports TPD

Imports System.Xml.Serialization
Imports TPDx

Partial Public Class Project
	Implements IXmlSerialise

	''' <summary>
	''' Uses the results of a TPD run to populate the HVAC system data
	''' of the notional or reference building for each actual system.
	''' </summary>
	Public Sub UpdateRegsDataFromTPD(ByVal type As epcAnalysis, ByRef tpddoc As TPD.TPDDoc, ByVal isbrukl As Boolean,
				ByVal resDict As Dictionary (Of TPDx.BaseCircuit, Collections.ObjectModel.Collection(Of TPDx.ResultContainer)))

		' Only plant room 1 is indexed, keyed by TPD system GUID; keys are later matched against
		' either a regs member's GUID or a whole regs system's GUID, and Add throws if two systems
		' share a GUID.
		Dim sys2IDMap = New Dictionary(Of String, TPD.System)
		Dim pr As TPD.PlantRoom = tpddoc.EnergyCentre.GetPlantRoom(1)
		Dim nsys As Integer = pr.GetSystemCount()
		Dim s As Integer
		For s = 1 To nsys
			Dim sys As TPD.System = pr.GetSystem(s)
			sys2IDMap.Add(sys.GUID, sys)
		Next
		' Shared by both branches below, but reassigned from sys2IDMap just before each
		' GetAnnualSummary call, so no stale value reaches a call.
		Dim sysID As TPD.System = Nothing

		Dim DataCollection As Collections.ObjectModel.Collection(Of BRUKL_HVAC_SYSTEM_DATA)
		If isbrukl = True Then
			DataCollection = BRUKLData.HVAC_SYSTEM_DATACol
		Else
			DataCollection = EPCData.HVAC_SYSTEM_DATACol
		End If

		' Walking backwards keeps the remaining indices valid while removing; only records of this
		' building type are dropped, so notional and reference records coexist in one collection.
		For i As Integer = DataCollection.Count - 1 To 0 Step -1
			If DataCollection(i).buildingType = type Then
				DataCollection.RemoveAt(i)
			End If
		Next

		' Reused for every actual system and cleared at the start of each pass.
		Dim AnnualSummaryColl As New Collections.ObjectModel.Collection(Of HelperClasses.UKBRAnnualSummary)

		Dim tpdxFileSet As FileSet = Nothing
		' Any other type leaves tpdxFileSet as Nothing, and the loop over its template systems
		' would then fail.
		Select Case type
			Case epcAnalysis.NOTIONAL
				tpdxFileSet = CurrentRun.NotionalFileSet
			Case epcAnalysis.REFERENCE
				tpdxFileSet = CurrentRun.ReferenceFileSet
		End Select

		' Holds every zone of every source set by GUID; a duplicate GUID makes Add throw, and each
		' later Item lookup throws if a regs zone is not in this dictionary.
		Dim zoneDict = New Dictionary (Of String, Zone)

		For Each ss In myProject.Building.SourceSets
			For Each z In ss.Zones
				' make a zone dictionary for access later?
				zoneDict.Add (z.GUID, z)
			Next
		Next

		For Each sys As TPDx.HVACSystem In CurrentRun.ActualFileSet.TPDxTemplate.Systems
			' The actual system's zone GUIDs decide which regs members or regs systems feed this
			' record.
			Dim zonesInSystem As  New Collections.ObjectModel.Collection (Of String)
			For Each z As TPDx.Zone In sys.Zones
				zonesInSystem.Add (z.GUID)
			Next

			' One slot per activity ID from 1000 to 1316, indexed by ActivityID - 1000, so an ID
			' outside that range raises an index error; each added area is the zone area times the
			' regs multiplicity, rounded.
			Dim ActFanArea ( ) As Double = New Double (316) {}   'should make enumerable below 
			Dim ActFanTotalArea As Double = 0
			AnnualSummaryColl.Clear()

			' Set to the first regs system that contributes a summary; it supplies the record's
			' type, heat source and fuels.
			Dim brsys As TPDx.HVACSystem = Nothing

			For Each regsys As TPDx.HVACSystem In tpdxFileSet.TPDxTemplate.Systems
				If regsys.ExcludeFromExport = False Then
					' The first non-excluded regs system that serves this actual system's zones
					' supplies type, heat source and fuels for the whole record.
					Select Case regsys.Type
						' Zone-based types: one summary is taken per member that serves one of the
						' actual system's zones and whose GUID has a TPD system.
						Case TPDx.tpdxEnums.SystemType.UNDERFLOOR_HEATING, TPDx.tpdxEnums.SystemType.DECENTRALISED_MECH_VENTILATION, tpdxEnums.SystemType.UNFlOODEDPIPESAIR, TpdxEnums.SystemType.CENTRALHEATING,
							 TpdxEnums.SystemType.sysNatVent,
							 TpdxEnums.SystemType.CHILLER_PEOPLECOOLING_CHCT,
							 TpdxEnums.SystemType.VRF_PEOPLECOOLING_CHCT,
								 TpdxEnums.SystemType.CHILLER_PEOPLECOOLING_CHCT_Both, TpdxEnums.SystemType.VRF_PEOPLECOOLING_CHCT_Both
							For Each regmem In regsys.Members
								If zonesInSystem.Contains(regmem.Zone.GUID) = True Then
									If sys2IDMap.ContainsKey(regmem.GUID) Then
										sysID = sys2IDMap.Item(regmem.GUID)
										Dim z = zoneDict.Item (regmem.Zone.GUID)
										'07/11/2019 Changes to ActFanArea and ActFanArea for the reference model.
										ActFanArea(z.ActivityID - 1000) += System.Math.Round(z.Area * CDbl(regsys.Multiplicity))
										ActFanTotalArea += System.Math.Round(z.Area * CDbl(regsys.Multiplicity))

										Dim annSum = GetAnnualSummary(regmem, sysID, tpddoc, True, resDict)
										Select Case type
											Case epcAnalysis.NOTIONAL
												Dim zoneRM As Zone = zoneDict.Item(regmem.Zone.GUID)
												Dim rsys As TPDx.BRUKL_System = sys.FindMemberByGUID(regmem.Zone.GUID).RegsObject
												' Notional pump power per unit area depends on the
												' pump type of the actual system's member for this
												' zone: 0 with no pumps, 0.3 for LTHW only, 0.9 for
												' both LTHW and CHW.
												Dim SpecificPumpPower As Double = 0

												Select Case rsys.HVACType.GetPumpPowerType
													Case enumPumpPower.NONE
														SpecificPumpPower = 0
													Case enumPumpPower.LTHWOnly
														SpecificPumpPower = 0.3
													Case enumPumpPower.BothLTHWAndCHW
														SpecificPumpPower = 0.9
												End Select

												Dim annfanhour As HelperClasses.Sys_Heat_T_Hours
												annfanhour = Sys_Heat_T_HoursLookupv4_1d(zoneRM.ActivityID)
												If Not IsNothing(annfanhour) Then
													' SBEM fans = NotionalFPS x annual hours for the
													' activity x multiplicity, e.g. 2 x 3000 x 1 = 6000;
													' pumps use area instead, e.g. 0.3 x 100 x 3000 =
													' 90000. With no hours entry for the activity, the
													' values from GetAnnualSummary stay.
													annSum.SBEMFans = (zoneRM.NotionalFPS * annfanhour.GetAnnualHours() * CDbl(regsys.Multiplicity))
													annSum.SBEMPumps = SpecificPumpPower * zoneRM.Area * annfanhour.GetAnnualHours() * CDbl(regsys.Multiplicity)
												End If

											Case epcAnalysis.REFERENCE
												Dim zoneRM As Zone = zoneDict.Item(regmem.Zone.GUID)
												Dim rsys As TPDx.BRUKL_System = regmem.RegsObject
												' The reference building uses a fixed pump power of
												' 0.6 per unit area whatever the pump type, and
												' ReferenceFPS for fans.
												Dim SpecificPumpPower As Double = 0.6

												Dim annfanhour As HelperClasses.Sys_Heat_T_Hours
												annfanhour = Sys_Heat_T_HoursLookupv4_1d(zoneRM.ActivityID)
												If Not IsNothing(annfanhour) Then
													annSum.SBEMFans = zoneRM.ReferenceFPS * annfanhour.GetAnnualHours() * CDbl(regsys.Multiplicity)
													annSum.SBEMPumps = SpecificPumpPower * zoneRM.Area * annfanhour.GetAnnualHours() * CDbl(regsys.Multiplicity)
												End If

										End Select
										If IsNothing(brsys) Then brsys = regsys
										AnnualSummaryColl.Add(annSum)
									End If
								End If
							Next

						' Whole-system types: the TPD system matching the regs system's GUID gives
						' one summary per served zone, each scaled down to that zone's share.
						Case TPDx.tpdxEnums.SystemType.REFURB_VENTILATION, _
TPDx.tpdxEnums.SystemType.FANCOILS, _
TPDx.tpdxEnums.SystemType.WATERLOOP_VRF, _
TPDx.tpdxEnums.SystemType.VRF_PEOPLECOOLING, _
TPDx.tpdxEnums.SystemType.WATERLOOP_VRF_AirToWaterHP_WLHP_VRFHP, _
TPDx.tpdxEnums.SystemType.WATERLOOP_VRF_AirToWaterHeatPump_VRFHeatPump, _
TPDx.tpdxEnums.SystemType.VRF_PEOPLECOOLING_Both

							If sys2IDMap.ContainsKey(regsys.GUID) Then
								sysID = sys2IDMap.Item(regsys.GUID)
								For Each regzone In regsys.Zones
									If zonesInSystem.Contains(regzone.GUID) = True Then
										Dim annSum As HelperClasses.UKBRAnnualSummary = GetAnnualSummary(regsys, sysID, tpddoc, False, resDict)
										'07/11/2019 Changes to ActFanArea and ActFanArea for the reference model.
										Dim zoneRM As Zone = zoneDict.Item(regzone.GUID)
										ActFanArea(zoneRM.ActivityID - 1000) += System.Math.Round(zoneRM.Area * CDbl(regsys.Multiplicity))
										ActFanTotalArea += System.Math.Round(zoneRM.Area * CDbl(regsys.Multiplicity))

										' Area before scaling; each consumption and demand is
										' multiplied by zone area over this, e.g. a 100 m2 zone of
										' a 500 m2 system keeps 0.2 of each value. A zero
										' AreaServed gives infinite or NaN results under Double
										' division.
										Dim zoneArea As Double = annSum.AreaServed

										annSum.AreaServed = zoneRM.Area
										annSum.AnnualAuxiliaryConsumption *= (zoneRM.Area / zoneArea)
										annSum.AnnualFanConsumption *= (zoneRM.Area / zoneArea)
										annSum.AnnualPumpConsumption *= zoneRM.Area / zoneArea
										annSum.AnnualCoolingConsumption *= zoneRM.Area / zoneArea
										annSum.AnnualHeatingConsumption *= zoneRM.Area / zoneArea
										annSum.AnnualCoolingDemand *= zoneRM.Area / zoneArea
										annSum.AnnualHeatingDemand *= zoneRM.Area / zoneArea

										Select Case type
											Case epcAnalysis.NOTIONAL
												' Pump power type comes from the first member in
												' this zone only, while pump area and fan hours
												' accumulate over all its members and fan power ends
												' as the last member's NotionalFPS.
												Dim useSBEMPumpData As Boolean = True
												Dim SBEMSpecificPumpPower As Double = 0
												Dim SBEMTotalPumpArea As Double = 0
												Dim SBEMFanPower As Double = 0
												Dim SBEMTotalFanArea As Double = 0
												Dim SBEMTotalFanHours As Double = 0

												For Each regmem In regsys.Members
													If regmem.Zone.GUID = regzone.GUID Then
														Dim rsys As TPDx.BRUKL_System = sys.FindMemberByGUID(regmem.Zone.GUID).RegsObject

														Dim memberZone As Zone = zoneDict.Item(regmem.Zone.GUID)

														If useSBEMPumpData = True Then
															''''''''Pump Power
															Select Case rsys.HVACType.GetPumpPowerType
																Case enumPumpPower.NONE
																	SBEMSpecificPumpPower = 0
																Case enumPumpPower.LTHWOnly
																	SBEMSpecificPumpPower = 0.3
																Case enumPumpPower.BothLTHWAndCHW
																	SBEMSpecificPumpPower = 0.9
															End Select
														End If
														'07/11/2019 Changes to ActFanArea and ActFanArea for the reference model.
														SBEMTotalPumpArea += memberZone.Area
														SBEMFanPower = memberZone.NotionalFPS

														' should this be the foreach loop?
														Dim annfansum = Sys_Heat_T_HoursLookupv4_1d(memberZone.ActivityID)
														If Not IsNothing(annfansum) Then
															SBEMTotalFanHours += annfansum.GetAnnualHours
														End If
														useSBEMPumpData = False
													End If
											Next
											' E.g. 0.3 x 100 m2 x 3000 h x multiplicity 2 =
											' 180000; CInt on the fan hours rounds to the nearest
											' integer, ties to even.
											annSum.SBEMPumps = (SBEMSpecificPumpPower * SBEMTotalPumpArea * SBEMTotalFanHours * CDbl(regsys.Multiplicity))
											annSum.SBEMFans = SBEMFanPower * CInt(SBEMTotalFanHours) * CDbl(regsys.Multiplicity)
										' Reference summaries keep whatever SBEM fields
										' GetAnnualSummary returned.
										Case epcAnalysis.REFERENCE

										End Select
										If IsNothing(brsys) Then brsys = regsys
										AnnualSummaryColl.Add(annSum)
									End If
								Next

							End If
						' Other system types contribute nothing to the record.
						Case Else

					End Select
				End If
			Next

			' If the combined summary is successful, then we create a new entry
			If CombineAnnualSummary(AnnualSummaryColl) = True Then
				' No record is added when there are no summaries or the combine fails; the record
				' is built solely from element 0 of the combined collection.
				If AnnualSummaryColl.Count > 0 Then
					'Should make these enumerable a la RSL
					Dim TTSumNew As BRUKL_HVAC_SYSTEM_DATA = New BRUKL_HVAC_SYSTEM_DATA
					With TTSumNew
						'add excess area to max ones
						Dim Difference As Double = System.Math.Round(AnnualSummaryColl(0).AreaServed) - ActFanTotalArea
						If Difference <> 0 Then
							Dim maxArea As Double = 0
							Dim maxAreaID As Integer = 0
							Dim myAreaIndex As Integer = 0
							'just add to biggest zone
							For myAreaIndex = 0 To 316
								If ActFanArea(myAreaIndex) > 0 Then
									If ActFanArea(myAreaIndex) > maxArea Then
										maxArea = ActFanArea(myAreaIndex)
										maxAreaID = myAreaIndex
									End If
								End If
							Next
							ActFanArea(maxAreaID) += Difference
						End If


						' Builds a flat list of activity ID and rounded area pairs, e.g. slots 5 =
						' 120 and 12 = 130 give {1005, 120, 1012, 130}; a separator is added only
						' when the last character is not the opening brace.
						.ACT_AREA = "{"
						Dim i As Integer
						For i = 0 To 316
							If ActFanArea(i) > 0 Then
								If Microsoft.VisualBasic.Right(.ACT_AREA, 1) <> "{" Then
									.ACT_AREA &= ", "
								End If
								.ACT_AREA &= (CStr(i + 1000) & ", " & CStr(CInt(ActFanArea(i))))
							End If
						Next
						.ACT_AREA &= "}"

						'need to change the above as the value at the top of TTSUM will vary for the different activities
						Dim regsys As TPDx.BRUKL_System = brsys.RegsObject

						.strName = "Name"
						.AREA = AnnualSummaryColl(0).AreaServed

						' brsys cannot be Nothing here, since every Add to AnnualSummaryColl is
						' preceded by setting it.
						.TYPE = BRUKLFuncs.hvacTypeToString(regsys.HVACType.Type)
						.HEAT_SOURCE = BRUKLFuncs.hvacHeatSourceToString(regsys.BRUKL_HeatCirc.HeatSource.Type)

						Dim HeatingFuel As String
						HeatingFuel = tpdxFuelTypeToString(GetFirstHeatingFuelType(brsys))
						' An empty fuel string falls back to the string for Unassigned; cooling
						' below does the same.
						If HeatingFuel = "" Then
							HeatingFuel = tpdxFuelTypeToString(tpdxEnums.FuelType.Unassigned)
						End If
						.FUEL_TYPE = HeatingFuel

						Dim CoolingFuel As String
						CoolingFuel = tpdxFuelTypeToString(GetFirstCoolingFuelType(brsys))
						If CoolingFuel = "" Then
							CoolingFuel = tpdxFuelTypeToString(tpdxEnums.FuelType.Unassigned)
						End If
						.FUEL_TYPE_COOL = CoolingFuel

						' Demand is divided by 1000 and by area with a 3.6 factor, e.g. 50,000,000
						' over 1000 m2 gives 180; the consumption lines below drop the 3.6, so
						' 20,000,000 over 1000 m2 gives 20.
						.MJPerM2_HEAT_DEM = AnnualSummaryColl(0).AnnualHeatingDemand * 3.6 / 1000 / AnnualSummaryColl(0).AreaServed
						.MJPerM2_COOL_DEM = AnnualSummaryColl(0).AnnualCoolingDemand * 3.6 / 1000 / AnnualSummaryColl(0).AreaServed

						.KWHPerM2_HEAT = AnnualSummaryColl(0).AnnualHeatingConsumption / 1000 / AnnualSummaryColl(0).AreaServed
						.KWHPerM2_COOL = AnnualSummaryColl(0).AnnualCoolingConsumption / 1000 / AnnualSummaryColl(0).AreaServed

						Dim TotalFansPumps As Double = 0
						' Per-user registry flags, both defaulting to False, pick TPD-simulated
						' fan and pump consumption when True and the SBEM estimates otherwise; the
						' two choices are independent.
						Dim pumpregVal As Boolean = Application.UserAppDataRegistry.GetValue("PumpCalc", False)
						Dim fanregVal As Boolean = Application.UserAppDataRegistry.GetValue("FanCalc", False)
						If fanregVal = True Then
							TotalFansPumps += AnnualSummaryColl(0).AnnualFanConsumption
						Else
							TotalFansPumps += AnnualSummaryColl(0).SBEMFans
						End If

						If pumpregVal = True Then
							TotalFansPumps += AnnualSummaryColl(0).AnnualPumpConsumption
						Else
							TotalFansPumps += AnnualSummaryColl(0).SBEMPumps
						End If

						' Auxiliary energy per area counts fans and pumps only;
						' AnnualAuxiliaryConsumption is not used here.
						.KWHPerM2_AUX = TotalFansPumps / 1000 / AnnualSummaryColl(0).AreaServed

						.HEAT_SSEFF = AnnualSummaryColl(0).SeasonalHeatingSystemEfficiency
						.COOL_SSEER = AnnualSummaryColl(0).SeasonalCoolingSystemEfficiency

						.HEAT_GEN_SEFF = AnnualSummaryColl(0).HeatingGeneratorEfficiency
						.COOL_GEN_SEER = AnnualSummaryColl(0).CoolingGeneratorEfficiency

						' Tagging the record with its building type lets the next call for the
						' same type remove it at the start.
						.buildingType = type
					End With
					' Appended to the same BRUKL or EPC collection that was cleared at the start.
					DataCollection.Add(TTSumNew)
				End If
			End If
		Next

	End Sub

End Class
