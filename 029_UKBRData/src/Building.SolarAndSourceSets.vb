Imports System.IO
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Xml.XPath
Imports TPDx
Imports EDSL.Controls

Partial Public Class Building
	Implements IXmlSerialise

	Public Sub CalcSolarVars(ByRef myZone As Zone, ByVal tbdZone As TBD.zone)

		'Calculating solar limit per zone
		' - following Part L2A rev O, SBEM Clarifications document - Section 7, up to date 27th Nov 2009

		'  Zone may be treated as
		' - top lit (or side lit) if the glazed area of the sloping or vertical surfaces is at least one third of the area of these surfaces irrespective of location
		' - roof lit if the glazed area of horizontal or near horizontal Roof surfaces is at least one fifth of the area of these surfaces.
		'   In certain circumstances a zone may be treated as having top, side and roof lighting. A zone will only be considered as having no solar access either if there are no external windows and rooflights
		'   or the living area of a dwelling is next to a thermally adjacent glazing.

		Dim Bnchmrk As HelperClasses.SolarLimitData
		Dim CurrSurface As TBD.zoneSurface
		Dim CurrBE As TBD.buildingElement
		Dim CurrCnstrctn As TBD.Construction
		Dim CurrMaterial As TBD.material

		Dim dExposedRoofArea As Double = 0
		Dim sMaxAltitude As Single = 0
		Dim sZoneHeight As Single = 0
		Dim bInternalBlinds As Boolean = False
		Dim sZoneTopAlt As Single = -999999
		Dim sZoneBottomAlt As Single = 999999

		' ** Calculate roof area **
		'Move through the surfaces.
		Dim IntCounter As Long = 0
		' A facadeLength of -1 marks an external zone, the same test isLinkToExternalZone uses.
		' Such zones get a solar limit of 0, and their ExposedRoofArea and InternalBlinds are left
		' as they were.
		If tbdZone.facadeLength <> (-1) Then
			CurrSurface = tbdZone.GetSurface(IntCounter)
			While Not CurrSurface Is Nothing
				If CurrSurface.type = TBD.SurfaceType.tbdExposed Then

					'The area of the horizontal or sloped surface(s) from TBD

					'We should now be using the surface orientation to decide if it's a sloping or horizontal roof.
					'No-one should be doing multiple roof surfaces in the geometry for a single roof.  If they do,
					'we assume they know what they're doing.

					If CurrSurface.inclination < 70 Then
						dExposedRoofArea = dExposedRoofArea + CurrSurface.area
					End If

				ElseIf CurrSurface.type = TBD.SurfaceType.tbdLink Then

					'A rooflight defined in TBD as a separate glazedroof surface which is linked to a parent roof surface.

					'The parent roof surface of this Rooflight
					Dim linkedSurface As TBD.zoneSurface
					linkedSurface = CurrSurface.linkSurface

					'Linked zone of this Rooflight
					Dim linkedSurfaceZone As TBD.zone
					linkedSurfaceZone = linkedSurface.zone

					If Not linkedSurfaceZone Is Nothing AndAlso linkedSurfaceZone.facadeLength = (-1) Then
						If CurrSurface.inclination < 70 Then
							dExposedRoofArea = dExposedRoofArea + CurrSurface.area
						End If
					End If

				End If

				CurrBE = CurrSurface.buildingElement
				If CurrBE.ghost Then
					' this surface is not active, so disregard
				Else

					CurrCnstrctn = CurrBE.GetConstruction()
					If Not CurrCnstrctn Is Nothing Then
						' Only materials(1) is tested, so a blind layer at any other position is
						' not detected.
						CurrMaterial = CurrCnstrctn.materials(1)
						If ((CurrMaterial.type = TBD.MaterialType.mtBlind) And (CurrMaterial.isBlind = True)) Then
							bInternalBlinds = True
						End If
					End If

					'Substitute elements have blind substitutes.
					If bInternalBlinds = False Then
						' At most 51 substitutes are examined, and the search stops at the first
						' empty index.
						For intSelSubElementNo = 0 To 50
							If CurrBE.GetSubstituteElement(intSelSubElementNo) Is Nothing Then
								Exit For
							Else
								Dim CurrSubElement = CurrBE.GetSubstituteElement(intSelSubElementNo)
								If Not CurrSubElement.GetSubstituteElement Is Nothing Then
									CurrCnstrctn = CurrSubElement.GetSubstituteElement().GetConstruction()
									If Not CurrCnstrctn Is Nothing Then
										CurrMaterial = CurrCnstrctn.materials(1)
										If ((CurrMaterial.type = TBD.MaterialType.mtBlind) And (CurrMaterial.isBlind = True)) Then
											bInternalBlinds = True
											Exit For
										End If
									End If
								End If
							End If
						Next
					End If
				End If

				' altitude is a surface's mid height and altitudeRange its full height, so
				' altitude 3 with range 2 spans 2 to 4. The ±999999 starting values let the first
				' surface set both bounds. A zone with no surfaces keeps them, which gives a
				' height of 1999998 and so takes the 6 m-or-taller branches.
				If (CurrSurface.altitude - (0.5 * CurrSurface.altitudeRange)) < sZoneBottomAlt Then
					sZoneBottomAlt = CurrSurface.altitude - (0.5 * CurrSurface.altitudeRange)
				End If

				If (CurrSurface.altitude + (0.5 * CurrSurface.altitudeRange)) > sZoneTopAlt Then
					sZoneTopAlt = CurrSurface.altitude + (0.5 * CurrSurface.altitudeRange)
				End If

				IntCounter = IntCounter + 1
				CurrSurface = tbdZone.GetSurface(IntCounter)
			End While

			myZone.ExposedRoofArea = dExposedRoofArea
			myZone.InternalBlinds = bInternalBlinds

			sZoneHeight = Math.Abs(sZoneTopAlt - sZoneBottomAlt)

			If Not WeatherFile = WeatherFileType.NONE Then
				' get the row in weather file info that matches the WeatherFile
				Bnchmrk = Project.SolarLimitDataLookup(WeatherFile)
				' Lit types not listed here leave SolarLimit at whatever value it already had.
				Select Case myZone.TopLitSideLit

					Case LitType.Top_Lit, LitType.Side_Lit
						' Top-lit or side-lit zones with a facade longer than 0.1 are scaled by
						' facade length. For example, a 12 m facade with a benchmark of 0.4 gives
						' 12 × 0.4 × 1000 = 4800. Otherwise the larger of floor area and exposed
						' roof area is used.
						If tbdZone.facadeLength > 0.1 Then
							myZone.SolarLimit = tbdZone.facadeLength * Bnchmrk.Bnchmrk1FacadeWidth * 1000
						ElseIf myZone.Area > myZone.ExposedRoofArea Then
							myZone.SolarLimit = myZone.Area * Bnchmrk.Bnchmrk2Area * 1000
						Else
							myZone.SolarLimit = myZone.ExposedRoofArea * Bnchmrk.Bnchmrk2Area * 1000
						End If

					Case LitType.Top_and_Side_Lit, LitType.Side_and_Roof_Lit
						' Zones 6 m or taller use Bnchmrk3Area; lower zones use Bnchmrk2Area.
						If sZoneHeight < 6 Then
							If myZone.Area > myZone.ExposedRoofArea Then
								myZone.SolarLimit = myZone.Area * Bnchmrk.Bnchmrk2Area * 1000
							Else
								myZone.SolarLimit = myZone.ExposedRoofArea * Bnchmrk.Bnchmrk2Area * 1000
							End If
						Else
							If myZone.Area > myZone.ExposedRoofArea Then
								myZone.SolarLimit = myZone.Area * Bnchmrk.Bnchmrk3Area * 1000
							Else
								myZone.SolarLimit = myZone.ExposedRoofArea * Bnchmrk.Bnchmrk3Area * 1000
							End If
						End If

					Case LitType.Roof_Lit
						If sZoneHeight < 6 Then
							If myZone.Area > myZone.ExposedRoofArea Then
								myZone.SolarLimit = myZone.Area * Bnchmrk.Bnchmrk2Area * 1000
							Else
								myZone.SolarLimit = myZone.ExposedRoofArea * Bnchmrk.Bnchmrk2Area * 1000
							End If
						Else
							If myZone.Area > myZone.ExposedRoofArea Then
								myZone.SolarLimit = myZone.Area * Bnchmrk.Bnchmrk3Area * 1000
							Else
								myZone.SolarLimit = myZone.ExposedRoofArea * Bnchmrk.Bnchmrk3Area * 1000
							End If
						End If
				End Select

			Else
				myZone.SolarLimit = 0
			End If
		Else
			myZone.SolarLimit = 0
		End If


	End Sub

	''' <summary>
	''' The notional parasitic power is a quadratic in the wall-to-floor ratio, divided by 0.8,
	''' scaled by illuminance / 100 × 0.03, rounded to 2 places, then capped at 0.3. For England
	''' with a ratio of 1: (1.93 + 0.007 + 0.063) / 0.8 = 2.5. At 200 lux that gives 2.5 × 2 × 0.03
	''' = 0.15. At 500 lux it gives 0.375, which is capped to 0.3. A country not listed gives 0.
	''' </summary>
	Public Function CalcNotionalParasiticPower(ByVal wallFloorAreaRatio As Double, ByVal sTargetIlluminance As Double, ByVal regsCountry As CountryType, ByVal notZone As Zone)

		'This version is dependant on country

		Dim notplp As Double
		Dim bFossilFuelHeating As Boolean = False
		Dim tpdxZn As TPDx.Zone = Nothing

		tpdxZn = Project.Building.TPDxSource.ZoneByGUID(notZone.GUID)
		If Not tpdxZn Is Nothing Then
			bFossilFuelHeating = Project.IsTPDxZoneHeatedAndNatVent(tpdxZn)
		End If

		Dim wfr As Double = wallFloorAreaRatio
		Dim ptdUnderSizeFactor As Double = 0.8
		Dim oldnotplp As Double

		Select Case regsCountry
			Case CountryType.England
				notplp = (1.93 + (0.007 * wfr) + (0.063 * wfr * wfr)) / ptdUnderSizeFactor
			Case CountryType.Wales
				notplp = (1.79 + (0.007 * wfr) + (0.058 * wfr * wfr)) / ptdUnderSizeFactor
			Case CountryType.Scotland
				' Scotland uses the England coefficients only for a zone that is heated and
				' naturally ventilated. A zone with no matching TPDx zone falls to the Wales
				' coefficients.
				If bFossilFuelHeating Then
					notplp = (1.93 + (0.007 * wfr) + (0.063 * wfr * wfr)) / ptdUnderSizeFactor
				Else
					notplp = (1.79 + (0.007 * wfr) + (0.058 * wfr * wfr)) / ptdUnderSizeFactor
				End If
		End Select

		oldnotplp = notplp * (sTargetIlluminance / 100) * 0.03
		oldnotplp = Math.Round(oldnotplp, 2)

		If oldnotplp > 0.3 Then
			oldnotplp = 0.3
		End If

		Return oldnotplp

	End Function

	''' <summary>
	''' Surfaces are summed from index 1 up to the first Nothing. The result is 0 when there are
	''' none.
	''' </summary>
	Private Function CalcBESurfaceArea(ByVal BE As TBD.buildingElement) As Single

		Dim SurfaceArea As Single = 0.0
		Dim SurfaceAreaTemp As Single
		Dim count As Integer
		count = 1

		While Not BE.zoneSurfaces(count) Is Nothing

			SurfaceAreaTemp = BE.zoneSurfaces(count).area
			SurfaceArea = SurfaceArea + SurfaceAreaTemp
			count = count + 1

		End While

		Return SurfaceArea
	End Function

	Public Sub CalcDF(ByVal tbdBuilding As TBD.Building, ByVal tbdType As BuildFileType, ByVal mySourceSet As SourceSet)

		'This should only be run on the TBD files sources.
		'Runs through each zone and its surfaces.

		'Daylight ratios for rooflights is taken to be an angle of 45 deg.
		'   i.e. external ratio = 45 x light transmittance of glazing (g-value)
		'    and internal ratio = (90 - 45) x light transmittance of glazing (g-value)
		'The average daylight factor for a window or rooflight is the angular sum of the daylight ratio over the daylight resource.
		'daylight resource = (angle of the window or rooflight to the horizon) / (angle of the horizon, 90 deg)

		'We're storing the daylight factors in the UKBR Zone Lighting data object; as opposed to the general UKBR zone, as they're
		'no longer actually calculated by UKBR but instead are calculated by TPD.
		'Note that they are not currently sent to the middle end or back end either.

		Dim myZone As Zone
		Dim tbdZone As TBD.zone
		Dim CurrSurface As TBD.zoneSurface
		Dim CurrBE As TBD.buildingElement
		Dim CurrCnstrctn As TBD.Construction

		'Exposed area of the zone.
		Dim ZoneExposedArea As Double
		ZoneExposedArea = 0

		'Area of glazing including internal blinds.
		Dim GlazingArea As Double
		GlazingArea = 0

		Dim intSelSurfaceNo As Integer
		intSelSurfaceNo = 0

		'Zone surface glazing variables.
		Dim ZoneGlazingLTVT As Single
		Dim ZoneGlazingArea As Single
		Dim ZoneGlazingIncline As Single
		Dim ExtDayLightRatio As Double
		Dim IntDayLightRatio As Double
		Dim DayLightRatio As Double
		Dim MaxIncline As Double
		Dim MinIncline As Double
		Dim ZoneAltGlazing As Boolean

		'Deal with list from an earlier and later stage of the process.
		Dim myZones As Collection(Of Zone)
		myZones = mySourceSet.Zones

		Dim myZoneDict As Dictionary(Of String, Zone)
		' ToDictionary throws on a repeated key, so zone GUIDs in the source set must be unique.
		myZoneDict = myZones.ToDictionary(Function(z) z.GUID)

		Dim intSelZoneNo As Integer = 0

		While Not tbdBuilding.GetZone(intSelZoneNo) Is Nothing
			tbdZone = tbdBuilding.GetZone(intSelZoneNo)

			ZoneExposedArea = 0
			GlazingArea = 0

			intSelSurfaceNo = 0


			' TBD zones with no matching source-set zone are skipped entirely.
			If Not myZoneDict.ContainsKey(tbdZone.GUID) Then
				intSelZoneNo = intSelZoneNo + 1
				Continue While
			End If

			myZone = myZoneDict(tbdZone.GUID)

			While Not tbdZone.GetSurface(intSelSurfaceNo) Is Nothing
				CurrSurface = tbdZone.GetSurface(intSelSurfaceNo)

				'Exposed surface area.
				ZoneExposedArea = ZoneExposedArea + CurrSurface.area

				ZoneAltGlazing = isLinkToExternalZone(CurrSurface)

				If CurrSurface.type = TBD.SurfaceType.tbdExposed Or ZoneAltGlazing Then
					'If this is a glazing surface or linked external surface, store the area in Glazing Area.

					'Check if the glazing is active, ie. not linked to an external surface with no geometry.
					CurrBE = CurrSurface.buildingElement

					If CurrBE.ghost = False Then
						'Active element

						'Get construction for surface.
						CurrCnstrctn = CurrBE.GetConstruction()

						'Check if construction is glazing.
						If CurrCnstrctn.type = TBD.ConstructionTypes.ctGlazing Then
							ZoneGlazingLTVT = CurrCnstrctn.lightTransmittance
							ZoneGlazingArea = CurrSurface.area
							ZoneGlazingIncline = CurrSurface.inclination

							' Glazing inclined below 90 degrees is weighted by 90 minus half its
							' incline, times the light transmittance divided by 0.76, times its
							' area. For example, a horizontal rooflight of 2 m² with transmittance
							' 0.76 adds (90 - 0) × 1 × 2 = 180. At 89 degrees the weight is 45.5,
							' close to the flat 45 used for vertical glazing below.
							If CurrSurface.inclination < 90 Then
								ExtDayLightRatio = (ZoneGlazingIncline / 90) * 45
								MinIncline = 90 - ExtDayLightRatio
								IntDayLightRatio = MinIncline * (ZoneGlazingLTVT / 0.76) * ZoneGlazingArea
								GlazingArea = GlazingArea + IntDayLightRatio
							Else
								DayLightRatio = ((ZoneGlazingLTVT * 45) / 0.76) * ZoneGlazingArea
								GlazingArea = GlazingArea + DayLightRatio
							End If

						End If

					Else
						'Ghost element - do nothing.
					End If

				Else
					'Not a window surface - do nothing.
				End If


				intSelSurfaceNo = intSelSurfaceNo + 1

			End While

			' Daylight factors are computed for every build type, but only Design, Notional and
			' Reference store theirs.
			If Not myZone Is Nothing Then
				Select Case tbdType
					Case BuildFileType.Design
						myZone.CurrentLights.DesignDaylightFactor = GlazingArea / ZoneExposedArea
					Case BuildFileType.Notional
						myZone.CurrentLights.NotionalDaylightFactor = GlazingArea / ZoneExposedArea
					Case BuildFileType.Reference
						myZone.CurrentLights.ReferenceDaylightFactor = GlazingArea / ZoneExposedArea
					Case Else
						'Other type.  Do nothing.
				End Select
			End If

			intSelZoneNo = intSelZoneNo + 1

		End While

	End Sub

	Public Function isLinkToExternalZone(ByVal tbdSurf As TBD.zoneSurface) As Boolean

		'This function returns true if the submitted surface is a glazing surface which is linked 
		'to an external zones surface.

		isLinkToExternalZone = False

		If tbdSurf.type = TBD.SurfaceType.tbdLink AndAlso Not tbdSurf.linkSurface Is Nothing Then
			Dim linkedSurface As TBD.zoneSurface
			linkedSurface = tbdSurf.linkSurface

			If Not linkedSurface.zone Is Nothing Then
				If linkedSurface.zone.facadeLength = (-1) Then
					isLinkToExternalZone = True
				End If
			End If
		End If

	End Function

	''' <summary>
	''' The notional generation is the smaller of the floor-area value and the roof value. For
	''' example, in Wales 1000 m² gives 0.053 × 1000 × 120 = 6360, while a 100 m² roof gives 0.5 ×
	''' 100 × 120 = 6000, so 6000 is returned.
	''' </summary>
	Public Function GetNotOnSiteElecGen(ByVal GIA As Single, ByVal RoofArea As Single,
										ByVal regsCountry As CountryType) As Single

		'The Notional Building shall create a 13.5% ratio of on-site renewable electrical generation
		'against usable and lettable space.
		'Usable & lettable space = Gross Internal Area (GIA) for 9.1
		'12% Useful Thermal Energy per annum will be created per m2 of roof area for 9.1

		Dim NotBuilNotOnSiteElecGen As Single = 0
		Dim RoofAreaGen As Single = 0

		'based on floor area
		NotBuilNotOnSiteElecGen = NotPVEquation8(GIA, regsCountry)

		RoofAreaGen = NotPVEquation9(RoofArea)
		If RoofAreaGen < NotBuilNotOnSiteElecGen Then
			NotBuilNotOnSiteElecGen = RoofAreaGen
		End If

		Return NotBuilNotOnSiteElecGen

	End Function


	Private Function NotPVEquation8(ByVal GIA As Single, ByVal regsCountry As CountryType) As Single

		' 0.053*Usable & lettable space (m²)*Required target for annual average day
		'Where the on-site renewable electricity generation parameter is taken as 0.053 kWh/m².°C.day,
		'                the Required target for annual average day is taken as 120 °C.day for 9.1

		Dim NotBuilNotOnSiteElecGen1 As Single = 0
		Select Case regsCountry
			Case CountryType.Scotland
				NotBuilNotOnSiteElecGen1 = 0.045 * GIA * 120
			Case CountryType.Wales
				NotBuilNotOnSiteElecGen1 = 0.053 * GIA * 120
		End Select

		Return NotBuilNotOnSiteElecGen1

	End Function


	Private Function NotPVEquation9(ByVal RoofArea As Single) As Single

		Dim AreaGen As Single
		AreaGen = 0.5 * RoofArea * 120

		Return AreaGen

	End Function
	Public Function LoadSourceSet(ByVal sourceFile As String, ByVal bUpdateSS As Boolean, Optional ByVal thread As BackgroundWorker = Nothing) As Boolean
		' This flag is cleared first so that only this load decides whether the save prompt
		' appears.
		bSavePostImport = False

		'LoadSourceSet loads in all the sourceset data to create a new Sourceset object. 
		'loadsourceset, find, createsourcefromtbd, [removed find], ""createsourcefrom3D"", createsourcefromTPD, createsourcefromHTB

		Dim bResult As Boolean = True
		Dim [step] As String = ""
		Dim tbddoc As TBD.TBDdocument = Nothing

		Try
			[step] = "Opening """ & sourceFile & """"
			If Not thread Is Nothing Then thread.ReportProgress(1, [step])

			' check if the file is ok to open, if not do not continue
			If Not EDSL.Controls.FileAccess.TryOpenFile(sourceFile) Then
				Return False
			End If

			' now try opening file
			tbddoc = New TBD.TBDdocument
			Retry.RetryAction(Sub() tbddoc.open(sourceFile), 5, 100)

			Dim building As TBD.Building = tbddoc.Building

			' do some simple checks to see if the buildings valid
			If Not isSourceTBDOkay(building) Then
				MsgBox(Project.LastError.strMessage, vbOKOnly, "Error")

				'Close down the file.
				building = Nothing
				Retry.RetryAction(Sub() EDSL.Controls.FileAccess.ClearCOMObject(tbddoc), 5, 100)
				tbddoc = Nothing
				If Not thread Is Nothing Then thread.ReportProgress(0, "")

				Return False
			End If

			[step] = "TBD Parsing"
			If Not thread Is Nothing Then
				If bUpdateSS Then
					thread.ReportProgress(2, "Starting tbd update process...")
				Else
					thread.ReportProgress(2, "Starting tbd import process...")
				End If

			End If

			[step] = "Reading Source Data"
			If Not LoadSourceData(tbddoc, building, sourceFile, bUpdateSS, thread) Then
				bResult = False
			Else

				If bSavePostImport Then
					If MsgBox("Changes to the source file had to be made." & vbCrLf &
								"If these changes are not saved, the studio cannot progress." & vbCrLf &
								"Would you like to save?", MsgBoxStyle.YesNo, "Save Required") = MsgBoxResult.Yes Then
						tbddoc.save()
						' Refreshing the set after saving keeps its stored LastModified equal to
						' the file just written.
						Dim ss As SourceSet = SourceSets.FirstOrDefault(Function(s) s IsNot Nothing AndAlso s.SourceTBD.FilePath.ToLower() = sourceFile.ToLower())
						If ss Is Nothing Then ss = FindSourceSet(sourceFile, tbddoc)
						ss.SourceTBD.LastModified = File.GetLastWriteTime(ss.SourceTBD.FilePath)
					Else
						bResult = False
					End If
				End If

			End If
			building = Nothing
			Retry.RetryAction(Sub() EDSL.Controls.FileAccess.ClearCOMObject(tbddoc), 5, 100)
			tbddoc = Nothing

			' now check all PCM tbd files are valid, otherwise clear it from the SS
			'  now do not let sourceset proceed if PCM files are invalid
			For Each ss In SourceSets
				If Not ss.PCMSourceTBD.FilePath = "" Then
					If EDSL.Controls.FileAccess.TryOpenFile(ss.PCMSourceTBD.FilePath) Then
						If File.GetLastWriteTime(ss.PCMSourceTBD.FilePath) <> ss.PCMSourceTBD.LastModified Then
							If Not checkPCMSourceTBD(ss.PCMSourceTBD.FilePath, ss) Then
								' remove it from the SS
								ss.PCMSourceTBD.FilePath = ""
							Else ' update last modified as it is now saved to ccols
								ss.PCMSourceTBD.UpdateLastModified()
							End If
						End If
					Else
						Return False
					End If
				End If
			Next

		Catch ex As Exception
			bResult = False
			If Not tbddoc Is Nothing Then
				Retry.RetryAction(Sub() EDSL.Controls.FileAccess.ClearCOMObject(tbddoc), 5, 100)
				tbddoc = Nothing
			End If
			MsgBox("Failed at step: " & [step] & ", Error: " & ex.Message, vbOKOnly, "Error")
		End Try

		Return bResult

	End Function

	''' <summary>
	''' The result is True only when the building GUIDs match and at least one zone absent from the
	''' source set has a fixedConvectionCoefficient of -4. Every shared non-external zone must also
	''' match activity, volume and floor area exactly and must not itself be -4. The first mismatch
	''' stops the scan, and bStop then suppresses the "no PCM zones" message.
	''' </summary>
	Function checkPCMSourceTBD(ByVal strNewPCMpath As String, ByVal mySS As SourceSet) As Boolean
		Dim bResult As Boolean

		Dim tbddoc As TBD.TBDDocument
		tbddoc = New TBD.TBDDocument
		Try
		Retry.RetryAction(Sub() tbddoc.openReadOnly(strNewPCMpath), 5, 100)

		Dim strDescr As String = "PCM Source TBD File"
		Dim bStop As Boolean = False

		bResult = False
		If tbddoc.Building.GUID = mySS.GUID Then
			Dim idx As Long = 0
			While Not tbddoc.Building.GetZone(idx) Is Nothing
				Dim tbdZ As TBD.zone = tbddoc.Building.GetZone(idx)
				If Not mySS.ZoneByGUID(tbdZ.GUID) Is Nothing Then
					Dim myZ As Zone = mySS.ZoneByGUID(tbdZ.GUID)
					If myZ.IsExternal Then
						idx += 1
						Continue While
					End If
					If Not myZ.ActivityID = tbdZ.GetIC(0).GetInternalGain().activityID Then
						bResult = False
						MsgBox("PCM TBD file has different internal conditions applied to non-PCM zones.", MsgBoxStyle.Exclamation, strDescr)
						bStop = True
						Exit While
					End If
					If Not tbdZ.volume = myZ.Volume Then
						bResult = False
						MsgBox("PCM TBD file has different zone volumes.", MsgBoxStyle.Exclamation, strDescr)
						bStop = True
						Exit While
					End If
					If Not tbdZ.floorArea = myZ.Area Then
						bResult = False
						MsgBox("PCM TBD file has different zone floor areas.", MsgBoxStyle.Exclamation, strDescr)
						bStop = True
						Exit While
					End If
					If tbdZ.fixedConvectionCoefficient <> -4 Then
						idx += 1
						Continue While
					Else
						bResult = False
						MsgBox("Source TBD file has PCM zones.", MsgBoxStyle.Exclamation, strDescr)
						bStop = True
						Exit While
					End If
				Else
					If tbdZ.fixedConvectionCoefficient = -4 Then
						bResult = True
					End If
				End If
				idx += 1
			End While

			If bResult = False And bStop = False Then
				MsgBox("PCM TBD file contains no PCM zones.", MsgBoxStyle.Exclamation, strDescr)
			End If
		Else
			MsgBox("PCM TBD file has a different building GUID to Source TBD file.", MsgBoxStyle.Exclamation, strDescr)
			bResult = False
		End If
		Finally
		EDSL.Controls.FileAccess.ClearCOMObject(tbddoc)
		tbddoc = Nothing
		End Try

		Return bResult
	End Function
	''' <summary>
	''' Paths are matched case-insensitively. A match is re-cased to strPath, its file times are
	''' refreshed, and its TotalVolume is reset. A new set starts with its notional TBD and T3D
	''' pointing at the source files.
	''' </summary>
	Public Function FindSourceSet(ByVal strPath As String, ByVal tbddoc As TBD.TBDDocument)

		Dim mySS As SourceSet = Nothing

		For ss = 0 To SourceSets.Count - 1
			mySS = SourceSets(ss)
			If Not mySS Is Nothing And mySS.SourceTBD.FilePath.ToLower() = strPath.ToLower() Then
				mySS.SourceTBD.FilePath = strPath
				mySS.SourceTBD.LastModified = File.GetLastWriteTime(strPath)
				mySS.SourceT3D.FilePath = tbddoc.Building.path3DFile
				If Not mySS.SourceT3D.FilePath = "" Then
					mySS.SourceT3D.LastModified = File.GetLastWriteTime(tbddoc.Building.path3DFile)
				End If
				mySS.Building = Me
				mySS.bRemove = False
				mySS.TotalVolume = 0
				Return mySS
			End If
		Next

		mySS = New SourceSet

		mySS.SourceTBD.FilePath = strPath
		mySS.SourceTBD.LastModified = File.GetLastWriteTime(strPath)

		mySS.NotionalTBD.FilePath = strPath
		mySS.NotionalTBD.LastModified = mySS.SourceTBD.LastModified

		If Not tbddoc.Building.path3DFile = "" Then
			mySS.SourceT3D.FilePath = tbddoc.Building.path3DFile
			mySS.SourceT3D.LastModified = File.GetLastWriteTime(tbddoc.Building.path3DFile)

			mySS.NotionalT3D.FilePath = tbddoc.Building.path3DFile
			mySS.NotionalT3D.LastModified = mySS.SourceT3D.LastModified
		End If

		mySS.Building = Me
		mySS.bRemove = False
		mySS.TotalVolume = 0

		If Not SourceSets.Contains(mySS) Then
			SourceSets.Add(mySS)
		End If

		Return mySS

	End Function

	''' <summary>
	''' This is the mark half of a mark-and-sweep. UpdateSourceSetZone clears bRemove on every zone
	''' it finds again, and the CheckXbRemove routines then delete whatever is still marked.
	''' </summary>
	Public Sub SetbRemoveTrue(ByRef mySourceSet As SourceSet)

		'Need to set bRemove = True for all lists.

		For BECount = 0 To mySourceSet.BuildingElements.Count - 1
			mySourceSet.BuildingElements(BECount).bRemove = True
		Next

		For ZoneCount = 0 To mySourceSet.Zones.Count - 1
			mySourceSet.Zones(ZoneCount).bRemove = True
		Next

		For ZoneGroupCount = 0 To mySourceSet.ZoneGroups.Count - 1
			mySourceSet.ZoneGroups(ZoneGroupCount).bRemove = True
		Next

	End Sub

	Public Sub CheckBEbRemove(ByRef mySourceSet As SourceSet)

		Dim myBE As BuildingElement = Nothing
		Dim BECount As Integer

		' The loop runs backwards so that removing an item does not shift the indices still to be
		' visited.
		For BECount = mySourceSet.BuildingElements.Count - 1 To 0 Step -1
			myBE = mySourceSet.BuildingElements(BECount)

			If myBE.bRemove Then
				mySourceSet.BuildingElements.Remove(myBE)
				myBE = Nothing
			End If
		Next

	End Sub

	Public Sub CheckZonebRemove(ByRef mySourceSet As SourceSet)

		Dim myZone As Zone = Nothing
		Dim ZoneCount As Integer

		For ZoneCount = mySourceSet.Zones.Count - 1 To 0 Step -1
			myZone = mySourceSet.Zones(ZoneCount)

			If myZone.bRemove Then
				' Removing a zone also takes its TPDx zone out of its system, and deletes the
				' system once it has no zones left.
				Dim tpdxZone As TPDx.Zone = TPDxSource.ZoneByGUID(myZone.GUID)
				If Not tpdxZone Is Nothing Then
					If Not tpdxZone.System Is Nothing Then
						Dim tpdxSystem As TPDx.HVACSystem = tpdxZone.System
						tpdxZone.System.RemoveZone(tpdxZone)
						If tpdxSystem.Zones.Count = 0 Then
							Project.Building.TPDxSource.Systems.Remove(tpdxSystem)
						End If
					End If
					mySourceSet.Building.TPDxSource.Zones.Remove(tpdxZone)
					tpdxZone = Nothing
				End If
				mySourceSet.Zones.Remove(myZone)
				myZone = Nothing
			End If
		Next

	End Sub

	Public Sub CheckZGbRemove(ByRef mySourceSet As SourceSet)

		Dim myZG As ZoneGroup = Nothing
		Dim ZGCount As Integer

		For ZGCount = mySourceSet.ZoneGroups.Count - 1 To 0 Step -1
			myZG = mySourceSet.ZoneGroups(ZGCount)

			If myZG.bRemove Then
				mySourceSet.ZoneGroups.Remove(myZG)
				myZG = Nothing
			End If
		Next

	End Sub


	Public Sub UpdateSourceSetZone(ByRef mySourceSet As SourceSet, ByRef myZone As Zone, ByVal tbdZone As TBD.zone, ByVal tbdBuilding As TBD.Building, ByVal dayTypes As List(Of TBD.dayType), ByVal thread As BackgroundWorker)

		Try
			myZone.Name = tbdZone.name
			myZone.Area = tbdZone.floorArea
			myZone.Volume = tbdZone.volume
			myZone.WallFloorAreaRatio = tbdZone.wallFloorAreaRatio

			myZone.bRemove = False

			' TotalVolume only accumulates here. It relies on FindSourceSet resetting it to 0
			' before the zones are updated, and updating the same zone twice counts its volume
			' twice.
			mySourceSet.TotalVolume = mySourceSet.TotalVolume + tbdZone.volume

			'Attempt to define this early.
			myZone.CurrentLights.UserDaylightFactor = tbdZone.daylightFactor
			' A daylight factor of zero or less is treated as no user value.
			If myZone.CurrentLights.UserDaylightFactor > 0 Then
				myZone.CurrentLights.bUserDaylightFactor = True
			Else
				myZone.CurrentLights.UserDaylightFactor = 0
				myZone.CurrentLights.bUserDaylightFactor = False
			End If

			Dim tbdIC As TBD.InternalCondition = Nothing

			'Replaced with new GetNCMIC function.
			tbdIC = GetNCMIC(tbdBuilding, tbdZone, dayTypes, thread)

			Dim myAct As HelperClasses.ActivityData = Nothing

			If Not tbdIC Is Nothing Then
				myAct = Project.ActivityLookupv5_2(tbdIC.GetInternalGain().activityID)
				' For an unknown activity the zone keeps its earlier lighting and activity
				' settings, and HeatingEmitterRadiantProportion is not updated. The zone's
				' geometry and bRemove have already been set above.
				If myAct Is Nothing Then
					'Weve found an ic that has not yet been taken from an already loaded
					'but not yet saved tpd file.
					'Report it, so it gets picked up in a later release.
					If Not tbdIC.name = "Unoccupied and Unconditioned" Then
						thread.ReportProgress(-2, tbdIC.name & " is not an NCM Internal Condition")
					End If
					Return
				End If

				'Check if the activity type has changed.
				If myZone.ActivityID = tbdIC.GetInternalGain().activityID Then
					myZone.TopLitSideLit = myAct.TopLitSideLit
					myZone.dhw = tbdIC.GetInternalGain().domesticHotWater
					myZone.IsCorridorCirculationArea = myAct.isCorridororCirculation
					myZone.IsOfficeStorageSpace = myAct.isOfficeStorageSpace
					myZone.CurrentLights.TargetIlluminance = tbdIC.GetInternalGain().targetIlluminance

					'Only set the design target illuminance if it is default or zero.
					If myZone.CurrentLights.DesignIlluminance = 0 Then
						myZone.CurrentLights.DesignIlluminance = myZone.CurrentLights.TargetIlluminance
					End If

					Dim dPeople As Double = myAct.PeopleDensity * tbdZone.floorArea
					myZone.FARmax = tbdIC.GetInternalGain().freshAirRate * dPeople
					' The lower fresh-air rate is 60% of the maximum. For example, a rate of 10
					' per person, a density of 0.1 and 200 m² give 20 people, so FARmax is 200 and
					' FARlower is 120.
					myZone.FARlower = myZone.FARmax * 0.6

					If myAct.DisplayLighting <= 0 Then
						myZone.CurrentLights.DisplayLightingLampEfficacy = 0
					Else
						If myZone.CurrentLights.DisplayLightingLampEfficacy <= 0 Then
							myZone.CurrentLights.DisplayLightingLampEfficacy = 22
						End If
					End If

					If Not myAct.intSolarGainCheck = 0 Then
						myZone.bSolarGainCheck = True
					Else
						myZone.bSolarGainCheck = False
					End If

				Else 'Areas that have not yet been set up, as they are new when NCM was introduced.
					myZone.ActivityID = tbdIC.GetInternalGain().activityID
					myZone.dhw = tbdIC.GetInternalGain().domesticHotWater
					myZone.TopLitSideLit = myAct.TopLitSideLit
					If myZone.TopLitSideLit = LitType.Roof_Lit Then
						myZone.CurrentLights.bBackSpaceSensor = True
					Else
						myZone.CurrentLights.bBackSpaceSensor = False
					End If

					myZone.CurrentLights.APD = APDType.None
					myZone.CurrentLights.AreaCutOff = 30

					If Not myAct.intSolarGainCheck = 0 Then
						myZone.bSolarGainCheck = True
					Else
						myZone.bSolarGainCheck = False
					End If
					myZone.CurrentLights.TargetIlluminance = tbdIC.GetInternalGain().targetIlluminance
					myZone.CurrentLights.DesignIlluminance = tbdIC.GetInternalGain().targetIlluminance
					myZone.CurrentLights.bConstantIlluminanceControl = False
					If myAct.bDimming Then
						myZone.CurrentLights.DaylightControl = DaylightControlType.PhotocellDimming

						myZone.CurrentLights.MinIlluminance = 0.0
						' A back-space sensor is set only for roof-lit zones, and it drops the
						' minimum dimming percentage from 50 to 0.
						If myZone.CurrentLights.bBackSpaceSensor Then
							myZone.CurrentLights.MinimumPercentage = 0
						Else
							myZone.CurrentLights.MinimumPercentage = 50
						End If
					Else
						myZone.CurrentLights.DaylightControl = DaylightControlType.Manual
					End If

					myZone.CurrentLights.bEfficacyLightingFunc = True
					myZone.CurrentLights.LampType = ZoneLampType.UserDefined
					myZone.CurrentLights.LampEfficacy = 60
					'Calculated.
					If myAct.isOfficeStorageSpace Then
						myZone.CurrentLights.LampEfficiencyPer100Lux = 3.75
						' Power density scales with design illuminance; for example, 500 lux gives
						' 5.2 × 5 = 26.
						myZone.CurrentLights.LampGeneralPowerDensity = 3.75 * (myZone.CurrentLights.DesignIlluminance / 100)
					Else
						myZone.CurrentLights.LampEfficiencyPer100Lux = 5.2
						myZone.CurrentLights.LampGeneralPowerDensity = 5.2 * (myZone.CurrentLights.DesignIlluminance / 100)
					End If

					If myAct.DisplayLighting > 0 Then
						myZone.CurrentLights.DisplayLightingLampEfficacy = 22  'Default
					Else
						myZone.CurrentLights.DisplayLightingLampEfficacy = 0
					End If
					myZone.CurrentLights.DisplayLightingATS = False

					myZone.IsCorridorCirculationArea = myAct.isCorridororCirculation
					myZone.IsExternal = False
					myZone.IsOfficeStorageSpace = myAct.isOfficeStorageSpace

					' In this branch DaylightControl is only PhotocellDimming or Manual, so
					' parasitic power is non-zero only when the activity allows dimming.
					If myZone.CurrentLights.DaylightControl = DaylightControlType.Manual Or myZone.CurrentLights.DaylightControl = DaylightControlType.None Then
						myZone.CurrentLights.ParasiticPower = 0
					Else
						myZone.CurrentLights.ParasiticPower = CalcNotionalParasiticPower(tbdZone.wallFloorAreaRatio, tbdIC.GetInternalGain().targetIlluminance, Me.Country, myZone)
					End If
					myZone.CurrentLights.PhotocellOnTimerClock = False
					Dim dPeople As Double = myAct.PeopleDensity * tbdZone.floorArea
					myZone.FARmax = tbdIC.GetInternalGain().freshAirRate * dPeople
					myZone.FARlower = myZone.FARmax * 0.6
				End If

				myZone.HeatingEmitterRadiantProportion = tbdIC.GetHeatingEmitter().radiantProportion

			End If

		Catch ex As Exception
			' Errors are shown and swallowed, so the caller carries on with a partly updated zone.
			MsgBox("Error: " & ex.Message, vbOKOnly, "Error")
		End Try

	End Sub

End Class
