' Fills the actual-building section of either the BRUKL data or the EPC data from the project's
' source sets and zones and from the FileSet's template and result set, with isbrukl choosing
' which one. It first derives area-weighted envelope figures and per-activity floor areas from the
' zones. It then builds twenty-four-slot auxiliary fan and pump arrays by walking each exported
' HVAC system, and hands those arrays to fs.ResultSet. Next it sums annual results by fuel and by
' end use, reads the fan and pump totals back from the same result set, and divides everything by
' floor area. On the BRUKL path it also writes the CO2 figure to Check1 and rebuilds the Check3
' solar-gain and Check2 zone collections; on the EPC path it writes the EPC type and CO2 instead.
Imports TPDxEnums = TPDx.tpdxEnums
Imports TPDx

Partial Public Class Project

    ''' <summary>
    ''' fs supplies the template zones and systems (fs.TPDxTemplate) and the simulation results
    ''' (fs.ResultSet). With the default isbrukl = True every write goes to BRUKLData; with False
    ''' the building figures go to EPCData. Either way, BRUKLData.Check2 and Check4 still receive
    ''' Q50_INF, and fs.ResultSet receives the floor areas and the auxiliary arrays as side effects.
    ''' </summary>
    Public Sub UpdateActualRegsData(ByVal fs As FileSet, Optional ByVal isbrukl As Boolean = True)

        ' The comment strings and the compliance block are set only on the BRUKL path, so an EPC
        ' run leaves whatever header BRUKLData already held.
        If isbrukl Then
            BRUKLData.strComment1 = "Created by Contoso Tas UKBR Studio 2010"
            BRUKLData.strComment2 = "Do not manually edit this file"
            With BRUKLData.Compliance
                .COMPLIANCE = "TAS"
                ' TYPE is not fixed. It is derived from the building's country through
                ' Functions.CountryToBuildingRegsType, so the same project can yield a different
                ' TYPE if Building.Country changes.
                .TYPE = Functions.CountryToBuildingRegsType(Building.Country)
                .SOLAR_GAIN_CHECK = "YES"
            End With
        End If

        'Setup variables to hold actuals data
        Dim BRUKLDataTemp As BRUKL_BUILDING_DATA

        ' actualTotalFloorArea counts only zones whose system is not excluded from export, while
        ' the NonHTMExcluded total also counts the excluded ones. Both are scaled by system
        ' multiplicity. The first is the divisor for most per-area figures below; the second is
        ' used for PV, solar and wind, and becomes ShellAndCoreFloorArea.
        Dim actualTotalFloorArea As Double = 0
        Dim actualTotalFloorAreaNonHTMExcluded As Double = 0

        ' Choosing the target here means every BRUKLDataTemp write below lands in either
        ' BRUKLData.Building_DataActual or EPCData.Building_DataActual, never both.
        If isbrukl Then
            BRUKLDataTemp = BRUKLData.Building_DataActual
        Else
            BRUKLDataTemp = EPCData.Building_DataActual
        End If


        With BRUKLDataTemp
            ' The record is tagged as the actual analysis before any of its figures are filled in.
            .ANALYSIS = epcAnalysis.ACTUAL
        End With


        'Get zone floor areas
        Dim actualZoneFloorAreas(316) As Double


        'Overall values
        Dim totalExtArea As Double

        ' These sums hold each source set's value multiplied by its external area, so that
        ' dividing by the total external area after the loop gives area-weighted averages.
        Dim totalExtWperKmultiArea As Double
        Dim totalExtWperM2KperArea As Double
        Dim totalExtADpHperArea As Double
        Dim totalExtPerm3perHperArea As Double
        Dim totalExtVolperArea As Double
        Dim totalExtPerm3perHperVolumeTimesVolPerArea As Double

        Dim buildingWperK As Double
        Dim buildingWperM2K As Double
        Dim buildingAlpha As Double

        ' Example: set A has external area 100 and ActualWPerK 0.3, and set B has area 300 and
        ' WPerK 0.5. The sum is 100×0.3 + 300×0.5 = 180, and 180 / 400 gives a building WperK of
        ' 0.45. WPerM2K and alpha are weighted the same way.
        For Each s As SourceSet In Building.SourceSets
            totalExtArea += s.ActualAreaExt
            totalExtWperKmultiArea += s.ActualAreaExt * s.ActualWPerK
            totalExtWperM2KperArea += s.ActualAreaExt * s.ActualWPerM2K
            totalExtADpHperArea += s.ActualAreaExt * s.ActualAlpha
            totalExtPerm3perHperArea = s.AirPermeability
            If s.ActualAreaExt <> 0 Then
                ' A set with zero external area is skipped here, which avoids a division by zero
                ' and gives that set no weight in the permeability average.
                totalExtVolperArea += (s.TotalVolume / s.ActualAreaExt)
                totalExtPerm3perHperVolumeTimesVolPerArea += s.AirPermeability * (s.TotalVolume / s.ActualAreaExt)
            End If
        Next

        ' With no external area at all, the W/K and W/m²K figures keep their default of 0 instead
        ' of dividing by zero; alpha gets the same treatment on the next line.
        If totalExtArea <> 0 Then
            buildingWperK = totalExtWperKmultiArea / totalExtArea
            buildingWperM2K = totalExtWperM2KperArea / totalExtArea
        End If
        If totalExtArea = 0 Then buildingAlpha = 0 Else buildingAlpha = totalExtADpHperArea / totalExtArea

        ' Permeability is weighted by each set's volume-to-area ratio. Example: set A has volume
        ' 1000, area 100 (ratio 10) and permeability 5; set B has volume 600, area 300 (ratio 2)
        ' and permeability 10. The result is (5×10 + 10×2) / (10 + 2) = 70 / 12 ≈ 5.83.
        If totalExtVolperArea <> 0 Then totalExtPerm3perHperArea = totalExtPerm3perHperVolumeTimesVolPerArea / totalExtVolperArea
        ' Both check records receive the building permeability on the BRUKL and the EPC path
        ' alike, because these writes sit outside any isbrukl test.
        BRUKLData.Check2.Q50_INF = totalExtPerm3perHperArea
        BRUKLData.Check4.Q50_INF = totalExtPerm3perHperArea

        Dim totalLimitedArea As Double = 0
        Dim totalActivityMultiplier As Integer = 1

        For Each seSet In Building.SourceSets
            For Each z In seSet.Zones
                ' Only activity IDs 1000 to 1316 count, and ID − 1000 indexes the 317-slot array
                ' (0 to 316). A zone outside that range, or with no system in the template, adds
                ' nothing to any floor-area total, including the NonHTMExcluded one.
                If 1000 <= z.ActivityID And z.ActivityID <= 1316 Then
                    If fs.TPDxTemplate.ZoneByGUID(z.GUID).System IsNot Nothing Then

                        ' The multiplier is replaced for every zone by its own system's
                        ' Multiplicity; the initial value of 1 is never used in a product.
                        ' ZoneByGUID is looked up again on each of these lines rather than kept in
                        ' a variable.
                        totalActivityMultiplier = fs.TPDxTemplate.ZoneByGUID(z.GUID).System.Multiplicity
                        actualTotalFloorAreaNonHTMExcluded += (z.Area * totalActivityMultiplier)

                        If fs.TPDxTemplate.ZoneByGUID(z.GUID).System.ExcludeFromExport = False Then
                            actualTotalFloorArea += (z.Area * totalActivityMultiplier)
                            ' System.Math.Round with no mode rounds halves to even, so a zone of
                            ' 12.5 m² adds 12 to its activity bucket and a zone of 13.5 m² adds
                            ' 14.
                            actualZoneFloorAreas(z.ActivityID - 1000) += System.Math.Round(z.Area * totalActivityMultiplier)

                            totalLimitedArea += System.Math.Round(z.Area * totalActivityMultiplier)
                        End If

                    End If
                End If
            Next
        Next
        ' This is the drift between rounding the total and summing rounded zone areas. Example:
        ' two zones of 10.4 m² give a total of 20.8, which rounds to 21, but each zone rounds to
        ' 10 for a sum of 20, so the difference is 1.
        Dim zoneAreasForIgnoredSystems As Double = System.Math.Round(actualTotalFloorArea) - totalLimitedArea

        'foundSystem
        If Not zoneAreasForIgnoredSystems = 0 Then
            ' The drift is added to the activity bucket with the largest rounded area, so that the
            ' ACT_AREA entries add up to the rounded building total.
            Dim clArea As Double = 0
            Dim clZoneId As Integer = 0
            ' Because the comparison is strictly greater, a tie keeps the lowest index. If every
            ' bucket is zero (for example two zones of 0.3 m², whose total rounds to 1 while each
            ' rounds to 0), the difference lands on index 0, which is activity 1000, even when no
            ' zone has that activity.
            For i As Integer = 0 To 316
                If actualZoneFloorAreas(i) > 0 Then
                    If actualZoneFloorAreas(i) > clArea Then
                        clArea = actualZoneFloorAreas(i)
                        clZoneId = i
                    End If
                End If
            Next

            ' The difference can be negative. Three zones of 10.6 m² total 31.8, which rounds to
            ' 32, but each zone rounds to 11 for a sum of 33. The difference of −1 is then taken
            ' off the largest bucket.
            actualZoneFloorAreas(clZoneId) += zoneAreasForIgnoredSystems
        End If
        'End foundSystem

        BRUKLDataTemp.ACT_AREA = "{"

        For j As Integer = 0 To 316
            If actualZoneFloorAreas(j) > 0 Then
                ' The string starts as "{", so the first entry gets no separator. Every later
                ' entry is preceded by ", " because the last character is then a digit.
                If CStr(BRUKLDataTemp.ACT_AREA.Last) <> "{" Then
                    BRUKLDataTemp.ACT_AREA &= ", "
                End If
                ' Each non-empty bucket adds an activity ID and an area pair, e.g. "{1001, 250,
                ' 1005, 120}". The buckets already hold whole numbers (sums of rounded areas plus
                ' an integer difference), so CInt only changes the type.
                BRUKLDataTemp.ACT_AREA &= j + 1000 & ", " & CInt(actualZoneFloorAreas(j))
            End If
        Next
        BRUKLDataTemp.ACT_AREA &= "}"

        ' AREA takes the unrounded total, so it can differ by a fraction from the rounded sum
        ' shown in ACT_AREA.
        BRUKLDataTemp.AREA = actualTotalFloorArea
        ' The EPC general building area is written only on an EPC run and only when the building's
        ' DoEPCCalcs flag is set. It is reached through myProject rather than this instance's own
        ' members.
        If Not isbrukl Then If myProject.Building.DoEPCCalcs Then myProject.EPCData.GENERAL.BUILDING_AREA = actualTotalFloorArea
        BRUKLDataTemp.AREA_EXT = totalExtArea
        BRUKLDataTemp.WEATHER = Building.WeatherFile
        BRUKLDataTemp.Q50_INF = totalExtPerm3perHperArea
        BRUKLDataTemp.BUILDING_WPerK = buildingWperK
        BRUKLDataTemp.BUILDING_WPerM2K = buildingWperM2K
        BRUKLDataTemp.BUILDING_ALPHA = buildingAlpha

        ' Every energy field is reset to zero before the results are read, so a run that stops
        ' partway leaves zeros rather than the figures of an earlier run. The KGPerM2_CO2 value is
        ' written later through the project's data objects directly.
        BRUKLDataTemp.KWHPerM2_HEAT = 0
        BRUKLDataTemp.KWHPerM2_COOL = 0
        BRUKLDataTemp.KWHPerM2_AUX = 0
        BRUKLDataTemp.KWHPerM2_LIGHT = 0
        BRUKLDataTemp.KWHPerM2_DHW = 0
        BRUKLDataTemp.KWHPerM2_EQUP = 0
        BRUKLDataTemp.KWHPerM2_NATGAS = 0
        BRUKLDataTemp.KWHPerM2_LPG = 0
        BRUKLDataTemp.KWHPerM2_BIOGAS = 0
        BRUKLDataTemp.KWHPerM2_OIL = 0
        BRUKLDataTemp.KWHPerM2_COAL = 0
        BRUKLDataTemp.KWHPerM2_ANTHRACITE = 0
        BRUKLDataTemp.KWHPerM2_SMOKELESS = 0
        BRUKLDataTemp.KWHPerM2_DUELFUEL = 0
        BRUKLDataTemp.KWHPerM2_BIOMASS = 0
        BRUKLDataTemp.KWHPerM2_SUPELEC = 0
        BRUKLDataTemp.KWHPerM2_WASTEHEAT = 0
        BRUKLDataTemp.KWHPerM2_DISTRICT_HEATING = 0
        BRUKLDataTemp.KWHPerM2_DISP = 0
        BRUKLDataTemp.KWHPerM2_PVS = 0
        BRUKLDataTemp.KWHPerM2_WIND = 0
        BRUKLDataTemp.KWHPerM2_CHP = 0
        BRUKLDataTemp.KWHPerM2_SES = 0
        BRUKLDataTemp.KWHPerM2_HEAT_PUMP = 0
        BRUKLDataTemp.KWHPerM2_HEAT_DEMAND = 0
        BRUKLDataTemp.KWHPerM2_COOL_DEMAND = 0
        BRUKLDataTemp.KWHPerM2_DEMAND_ALL = 0
        BRUKLDataTemp.KWHPerM2_CONSUM_ALL = 0
        BRUKLDataTemp.KGPerM2_CO2 = 0


        'Get SystemA chilled, heating, aux and equipment DATA
        'Initialise variables to hold actuals data in

        Dim kWhPerM2Anth As Single = Nothing
        ' These accumulators are Single, and assigning Nothing to a Single gives 0. Totals are
        ' therefore summed and divided in single precision when stored, although intermediate
        ' divisions by a Double area are done in Double.
        Dim kWhPerM2Biomass As Single = Nothing
        Dim kWhPerM2Biogas As Single = Nothing
        Dim kWhPerM2Coal As Single = Nothing
        Dim kWhPerM2DualFuel As Single = Nothing
        Dim kWhPerM2DisplacedCHP As Single = Nothing
        Dim kWhPerM2DisplacedPetrol As Single = Nothing

        Dim kWhPerM2Gas As Single = Nothing
        Dim kWhPerM2LPG As Single = Nothing
        Dim kWhPerM2Oil As Single = Nothing
        Dim kWhPerM2Smokeless As Single = Nothing
        Dim kWhPerM2Elect As Single = Nothing
        Dim kWhPerM2WasteHeat As Single = Nothing
        Dim kWhPerM2DistrictHeat As Single = Nothing
        Dim kWhPerM2Cooling As Single = Nothing
        Dim kWhPerM2Aux As Single = Nothing

        Dim kWhPerM2Lighting As Single = Nothing
        Dim kWhPerM2DHW As Single = Nothing
        Dim kWhPerM2ElectDisplaced As Single = Nothing
        Dim kWhPerM2DisplacedPV As Single = Nothing
        Dim kWhPerM2DisplacedWind As Single = Nothing
        Dim kWhPerM2SolElect As Single = Nothing
        Dim kWhPerM2Equipment As Single = Nothing

        Dim kWhPerM2Heating As Single = Nothing

        Dim kWhPerM2CoolingDemand As Single = Nothing
        Dim kWhPerM2HeatingDemand As Single = Nothing
        Dim kWhPerM2TotalDemand As Single = Nothing
        Dim kWhPerM2TotalConsum As Single = Nothing

        ' Each array has 24 slots. Slots 0–11 collect systems whose BRUKL_System has
        ' HVACMonitoring off, and slots 12–23 collect those with it on, with the same az index
        ' offset by 12.
        Dim sbemAuxFanKWhPerM2(23) As Single
        Dim sbemAuxPumpKWhPerM2(23) As Single


        ' Systems flagged ExcludeFromExport add nothing. Of the rest, only the system types named
        ' in the Select Case contribute, and each type uses either the per-zone pattern or the
        ' per-system averaged pattern below.
        For Each hvacSys In fs.TPDxTemplate.Systems
            If Not hvacSys.ExcludeFromExport Then
                Select Case hvacSys.Type
                    Case TPDxEnums.SystemType.sysCAVRooftop
                        Dim newsys As sysCAVRooftop = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        ' The pump power density is computed once per system, from its pump
                        ' configuration and the ePumpPower entry that its HVAC type looks up, and
                        ' it is reused for every member zone.
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)

                        ' In the per-zone pattern each member contributes on its own: fan = az ×
                        ' zone FPS × member multiplicity, and pump = az × zone area × pump density
                        ' × member multiplicity.
                        For Each zs As sysCAVRooftopMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)
                            Dim zoneArea As Double = actualZone.Area
                            Dim zoneFPS As Double = actualZone.ActualFPS
                            ' The lookup is keyed by the actual zone's activity ID. When it
                            ' returns Nothing, that zone adds nothing to either array.
                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For i As Integer = 0 To 11
                                    ' Example: az(i) = 3, ActualFPS = 1.5 and member multiplicity
                                    ' 2 give a fan figure of 9. With a zone area of 50 and a pump
                                    ' density of 0.02, the pump figure is 3 × 50 × 0.02 × 2 = 6.
                                    Dim zoneAuxFanKWhPerM2 As Double = W_min.az(i) * zoneFPS * zs.Multiplicity
                                    Dim zoneAuxPumpKWhPerM2 As Double = W_min.az(i) * zoneArea * newsys_hvacsystem_pumppower * zs.Multiplicity

                                    ' The monitoring flag belongs to the system's regs object, so
                                    ' all members of one system land in the same half of each
                                    ' array.
                                    If newsys_hvacsystem.HVACMonitoring Then
                                        sbemAuxFanKWhPerM2(i + 12) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i + 12) += zoneAuxPumpKWhPerM2
                                    Else
                                        sbemAuxFanKWhPerM2(i) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i) += zoneAuxPumpKWhPerM2
                                    End If
                                Next
                            End If
                        Next

                    ' In the averaged pattern the az values are summed over all members and
                    ' divided by the member count. That average is then applied once per system,
                    ' using the summed member area, one FPS value, and the system's own
                    ' multiplicity rather than each member's.
                    Case TPDxEnums.SystemType.sysCAVTerminal
                        Dim newsys As sysCAVTerminal = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)

                        Dim system_zoneFPS As Double = 0.0
                        Dim totalSystemArea As Double = 0.0

                        ' Per-system totals across the twelve az entries; they start at zero for
                        ' each system because the array is declared inside this Case.
                        Dim temp_zone_min(11) As Double

                        For Each zs As sysCAVTerminalMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)

                            'Get WMins

                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For p As Integer = 0 To 11
                                    temp_zone_min(p) += W_min.az(p)
                                Next
                            End If

                            totalSystemArea += actualZone.Area

                            ' The first member with a non-zero ActualFPS sets the system's FPS. If
                            ' every member reports zero, the fan contribution of the whole system
                            ' is zero.
                            If system_zoneFPS = 0.0 Then system_zoneFPS = actualZone.ActualFPS

                        Next

                        'We want the average W_min values
                        For q As Integer = 0 To 11
                            ' The divisor counts every member, including those whose lookup
                            ' returned Nothing, so such members pull the average down. A system
                            ' with no members skips the division and adds nothing.
                            If newsys.Members.Count > 0 Then temp_zone_min(q) /= newsys.Members.Count
                            ' Converting the averaged Double to Integer rounds to the nearest
                            ' whole number with halves going to even. An average of 3.5 becomes 4,
                            ' 2.5 becomes 2, and 0.4 becomes 0, which removes that entry's
                            ' contribution entirely.
                            Dim sysMinFLow As Integer = temp_zone_min(q)

                            ' Example: a rounded average of 4, FPS 1.2 and system multiplicity 2
                            ' give a fan figure of 9.6.
                            Dim systemAuxFanKWhPerM2 As Double = sysMinFLow * system_zoneFPS * newsys.Multiplicity
                            ' Example: a rounded average of 4, total member area 200, pump density
                            ' 0.05 and system multiplicity 2 give a pump figure of 80.
                            Dim systemAuxPumpKWhPerM2 As Double = sysMinFLow * totalSystemArea * newsys_hvacsystem_pumppower * newsys.Multiplicity

                            If newsys_hvacsystem.HVACMonitoring Then
                                sbemAuxFanKWhPerM2(q + 12) += systemAuxFanKWhPerM2
                                sbemAuxPumpKWhPerM2(q + 12) += systemAuxPumpKWhPerM2
                            Else
                                sbemAuxFanKWhPerM2(q) += systemAuxFanKWhPerM2
                                sbemAuxPumpKWhPerM2(q) += systemAuxPumpKWhPerM2
                            End If
                        Next


                    ' Uses the same averaged pattern as the CAV terminal case: member az values
                    ' are averaged, the area is summed, and the first non-zero FPS is taken.
                    Case TPDxEnums.SystemType.sysCAVReheat
                        Dim newsys As sysCAVReheat = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)


                        Dim system_zoneFPS As Double = 0.0
                        Dim totalSystemArea As Double = 0.0
                        Dim temp_zone_min(11) As Double

                        For Each zs As sysCAVReheatMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)

                            'Get WMins

                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For p As Integer = 0 To 11
                                    temp_zone_min(p) += W_min.az(p)
                                Next
                            End If

                            totalSystemArea += actualZone.Area

                            If system_zoneFPS = 0.0 Then system_zoneFPS = actualZone.ActualFPS
                        Next

                        For q As Integer = 0 To 11
                            ' With no members the sums stay zero and the division is skipped, so
                            ' the system contributes nothing.
                            If newsys.Members.Count > 0 Then temp_zone_min(q) /= newsys.Members.Count

                            Dim sysMinFLow As Integer = temp_zone_min(q)
                            Dim systemAuxFanKWhPerM2 As Double = sysMinFLow * system_zoneFPS * newsys.Multiplicity
                            Dim systemAuxPumpKWhPerM2 As Double = sysMinFLow * totalSystemArea * newsys_hvacsystem_pumppower * newsys.Multiplicity

                            If newsys_hvacsystem.HVACMonitoring Then
                                sbemAuxFanKWhPerM2(q + 12) += systemAuxFanKWhPerM2
                                sbemAuxPumpKWhPerM2(q + 12) += systemAuxPumpKWhPerM2
                            Else
                                sbemAuxFanKWhPerM2(q) += systemAuxFanKWhPerM2
                                sbemAuxPumpKWhPerM2(q) += systemAuxPumpKWhPerM2
                            End If
                        Next


                    ' Uses the per-zone pattern: each member is scaled by its own multiplicity.
                    Case TPDxEnums.SystemType.sysChilledCeilingChilledBeam
                        Dim newsys As sysChilledCeilingChilledBeam = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)


                        For Each zs As sysChilledCeilingChilledBeamMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)
                            Dim zoneArea As Double = actualZone.Area
                            Dim zoneFPS As Double = actualZone.ActualFPS
                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For i As Integer = 0 To 11
                                    Dim zoneAuxFanKWhPerM2 As Double = W_min.az(i) * zoneFPS * zs.Multiplicity
                                    Dim zoneAuxPumpKWhPerM2 As Double = W_min.az(i) * zoneArea * newsys_hvacsystem_pumppower * zs.Multiplicity

                                    If newsys_hvacsystem.HVACMonitoring Then
                                        sbemAuxFanKWhPerM2(i + 12) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i + 12) += zoneAuxPumpKWhPerM2
                                    Else
                                        sbemAuxFanKWhPerM2(i) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i) += zoneAuxPumpKWhPerM2
                                    End If
                                Next
                            End If
                        Next

                    ' Uses the per-zone pattern, with the same fan and pump formulas as the
                    ' rooftop case.
                    Case TPDxEnums.SystemType.sysDisplacementVent
                        Dim newsys As sysDisplacementVent = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)

                        For Each zs As sysDisplacementVentMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)
                            Dim zoneArea As Double = actualZone.Area
                            Dim zoneFPS As Double = actualZone.ActualFPS
                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For i As Integer = 0 To 11
                                    Dim zoneAuxFanKWhPerM2 As Double = W_min.az(i) * zoneFPS * zs.Multiplicity
                                    Dim zoneAuxPumpKWhPerM2 As Double = W_min.az(i) * zoneArea * newsys_hvacsystem_pumppower * zs.Multiplicity

                                    If newsys_hvacsystem.HVACMonitoring Then
                                        sbemAuxFanKWhPerM2(i + 12) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i + 12) += zoneAuxPumpKWhPerM2
                                    Else
                                        sbemAuxFanKWhPerM2(i) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i) += zoneAuxPumpKWhPerM2
                                    End If
                                Next
                            End If
                        Next

                    ' This case reads RegsObject and Members straight from hvacSys instead of
                    ' first assigning the system to a typed variable, as the other cases do.
                    Case TPDxEnums.SystemType.sysExtractOnly
                        Dim extract_hvacsystem As BRUKL_System = hvacSys.RegsObject
                        Dim extract_hvacsystem_pumppower As Double = extract_hvacsystem.PumpConfigType.PumpPowerDensity(extract_hvacsystem.PumpConfigType.Type, extract_hvacsystem.HVACType.PumpPowerDataLookup(extract_hvacsystem.HVACType.Type).ePumpPower)

                        For Each zs As sysExtractOnlyMember In hvacSys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)
                            Dim zoneArea As Double = actualZone.Area
                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For i As Integer = 0 To 11
                                    ' Every member with a lookup result adds fan energy, whatever
                                    ' its heating component.
                                    Dim zoneAuxFanKWhPerM2 As Double = W_min.az(i) * actualZone.ActualFPS * zs.Multiplicity
                                    Dim zoneAuxPumpKWhPerM2 As Double = W_min.az(i) * zoneArea * extract_hvacsystem_pumppower * zs.Multiplicity

                                    If extract_hvacsystem.HVACMonitoring Then
                                        sbemAuxFanKWhPerM2(i + 12) += zoneAuxFanKWhPerM2
                                        ' Pump energy is added only for members whose zone heating
                                        ' component is a radiator; other members contribute fan
                                        ' energy only.
                                        If zs.ZoneHeating.ComponentType = TPDxEnums.ComponentType.Radiator Then
                                            sbemAuxPumpKWhPerM2(i + 12) += zoneAuxPumpKWhPerM2
                                        End If
                                    Else
                                        sbemAuxFanKWhPerM2(i) += zoneAuxFanKWhPerM2
                                        If zs.ZoneHeating.ComponentType = TPDxEnums.ComponentType.Radiator Then
                                            sbemAuxPumpKWhPerM2(i) += zoneAuxPumpKWhPerM2
                                        End If
                                    End If
                                Next
                            End If
                        Next

                    ' Uses the per-zone pattern.
                    Case TPDxEnums.SystemType.sysFancoil
                        Dim newsys As sysFancoil = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)


                        For Each zs As sysFancoilMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)
                            Dim zoneArea As Double = actualZone.Area
                            Dim zoneFPS As Double = actualZone.ActualFPS
                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For i As Integer = 0 To 11
                                    Dim zoneAuxFanKWhPerM2 As Double = W_min.az(i) * zoneFPS * zs.Multiplicity
                                    Dim zoneAuxPumpKWhPerM2 As Double = W_min.az(i) * zoneArea * newsys_hvacsystem_pumppower * zs.Multiplicity

                                    If newsys_hvacsystem.HVACMonitoring Then
                                        sbemAuxFanKWhPerM2(i + 12) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i + 12) += zoneAuxPumpKWhPerM2
                                    Else
                                        sbemAuxFanKWhPerM2(i) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i) += zoneAuxPumpKWhPerM2
                                    End If
                                Next
                            End If
                        Next

                    ' Uses the per-zone pattern, with the same formulas as the fan-coil case.
                    Case TPDxEnums.SystemType.sysFancoilHeatingOnly
                        Dim newsys As sysFancoilHeatingOnly = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)


                        For Each zs As sysFancoilHeatingOnlyMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)
                            Dim zoneArea As Double = actualZone.Area
                            Dim zoneFPS As Double = actualZone.ActualFPS
                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For i As Integer = 0 To 11
                                    Dim zoneAuxFanKWhPerM2 As Double = W_min.az(i) * zoneFPS * zs.Multiplicity
                                    Dim zoneAuxPumpKWhPerM2 As Double = W_min.az(i) * zoneArea * newsys_hvacsystem_pumppower * zs.Multiplicity

                                    If newsys_hvacsystem.HVACMonitoring Then
                                        sbemAuxFanKWhPerM2(i + 12) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i + 12) += zoneAuxPumpKWhPerM2
                                    Else
                                        sbemAuxFanKWhPerM2(i) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i) += zoneAuxPumpKWhPerM2
                                    End If
                                Next
                            End If
                        Next

                    ' Uses the averaged pattern: a rounded mean of the az values, summed member
                    ' area, the first non-zero FPS, and the system multiplicity.
                    Case TPDxEnums.SystemType.sysFATVAV
                        Dim newsys As sysFATVAV = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)


                        Dim system_zoneFPS As Double = 0.0
                        Dim totalSystemArea As Double = 0.0
                        Dim temp_zone_min(11) As Double

                        For Each zs As sysFATVAVMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)

                            'Get WMins

                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For p As Integer = 0 To 11
                                    temp_zone_min(p) += W_min.az(p)
                                Next
                            End If

                            totalSystemArea += actualZone.Area

                            If system_zoneFPS = 0.0 Then system_zoneFPS = actualZone.ActualFPS
                        Next

                        For q As Integer = 0 To 11
                            If newsys.Members.Count > 0 Then temp_zone_min(q) /= newsys.Members.Count

                            Dim sysMinFLow As Integer = temp_zone_min(q)
                            Dim systemAuxFanKWhPerM2 As Double = sysMinFLow * system_zoneFPS * newsys.Multiplicity
                            Dim systemAuxPumpKWhPerM2 As Double = sysMinFLow * totalSystemArea * newsys_hvacsystem_pumppower * newsys.Multiplicity

                            If newsys_hvacsystem.HVACMonitoring Then
                                sbemAuxFanKWhPerM2(q + 12) += systemAuxFanKWhPerM2
                                sbemAuxPumpKWhPerM2(q + 12) += systemAuxPumpKWhPerM2
                            Else
                                sbemAuxFanKWhPerM2(q) += systemAuxFanKWhPerM2
                                sbemAuxPumpKWhPerM2(q) += systemAuxPumpKWhPerM2
                            End If
                        Next

                    ' Uses the per-zone pattern.
                    Case TPDxEnums.SystemType.sysMechVent
                        Dim newsys As sysMechVent = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)


                        For Each zs As sysMechVentMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)
                            Dim zoneArea As Double = actualZone.Area
                            Dim zoneFPS As Double = actualZone.ActualFPS
                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For i As Integer = 0 To 11
                                    Dim zoneAuxFanKWhPerM2 As Double = W_min.az(i) * zoneFPS * zs.Multiplicity
                                    Dim zoneAuxPumpKWhPerM2 As Double = W_min.az(i) * zoneArea * newsys_hvacsystem_pumppower * zs.Multiplicity

                                    If newsys_hvacsystem.HVACMonitoring Then
                                        sbemAuxFanKWhPerM2(i + 12) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i + 12) += zoneAuxPumpKWhPerM2
                                    Else
                                        sbemAuxFanKWhPerM2(i) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i) += zoneAuxPumpKWhPerM2
                                    End If
                                Next
                            End If
                        Next

                    ' Uses the averaged pattern, identical to the VAV and CAV terminal cases.
                    Case TPDxEnums.SystemType.sysMechVentRecirc
                        Dim newsys As sysMechVentRecirc = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)


                        Dim system_zoneFPS As Double = 0.0
                        Dim totalSystemArea As Double = 0.0
                        Dim temp_zone_min(11) As Double

                        For Each zs As sysMechVentRecircMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)

                            'Get WMins

                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For p As Integer = 0 To 11
                                    temp_zone_min(p) += W_min.az(p)
                                Next
                            End If

                            totalSystemArea += actualZone.Area

                            If system_zoneFPS = 0.0 Then system_zoneFPS = actualZone.ActualFPS
                        Next

                        For q As Integer = 0 To 11
                            If newsys.Members.Count > 0 Then temp_zone_min(q) /= newsys.Members.Count

                            Dim sysMinFLow As Integer = temp_zone_min(q)
                            Dim systemAuxFanKWhPerM2 As Double = sysMinFLow * system_zoneFPS * newsys.Multiplicity
                            Dim systemAuxPumpKWhPerM2 As Double = sysMinFLow * totalSystemArea * newsys_hvacsystem_pumppower * newsys.Multiplicity

                            If newsys_hvacsystem.HVACMonitoring Then
                                sbemAuxFanKWhPerM2(q + 12) += systemAuxFanKWhPerM2
                                sbemAuxPumpKWhPerM2(q + 12) += systemAuxPumpKWhPerM2
                            Else
                                sbemAuxFanKWhPerM2(q) += systemAuxFanKWhPerM2
                                sbemAuxPumpKWhPerM2(q) += systemAuxPumpKWhPerM2
                            End If
                        Next

                    ' Uses the per-zone pattern.
                    Case TPDxEnums.SystemType.sysMixedMode
                        Dim newsys As sysMixedMode = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)


                        For Each zs As sysMixedModeMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)
                            Dim zoneArea As Double = actualZone.Area
                            Dim zoneFPS As Double = actualZone.ActualFPS
                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For i As Integer = 0 To 11
                                    Dim zoneAuxFanKWhPerM2 As Double = W_min.az(i) * zoneFPS * zs.Multiplicity
                                    Dim zoneAuxPumpKWhPerM2 As Double = W_min.az(i) * zoneArea * newsys_hvacsystem_pumppower * zs.Multiplicity

                                    If newsys_hvacsystem.HVACMonitoring Then
                                        sbemAuxFanKWhPerM2(i + 12) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i + 12) += zoneAuxPumpKWhPerM2
                                    Else
                                        sbemAuxFanKWhPerM2(i) += zoneAuxFanKWhPerM2
                                        sbemAuxPumpKWhPerM2(i) += zoneAuxPumpKWhPerM2
                                    End If
                                Next
                            End If
                        Next

                    Case TPDxEnums.SystemType.sysNatVent
                        Dim newsys As sysNatVent = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject

                        Select Case newsys_hvacsystem.HVACType.Type
                            ' Only these three natural-ventilation HVAC types contribute. Any
                            ' other type of sysNatVent adds nothing to either array.
                            Case TPDx.hvacType.NVType1, TPDx.hvacType.NVType2, TPDx.hvacType.NVType4
                                Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)

                                For Each zs As sysNatVentMember In newsys.Members
                                    ' Natural ventilation adds pump energy only, and only for
                                    ' radiator-heated members; it never touches the fan array.
                                    If zs.ZoneHeating.ComponentType = TPDxEnums.ComponentType.Radiator Then

                                        Dim templateZone As TPDx.Zone = zs.Zone
                                        Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)
                                        Dim zoneArea As Double = actualZone.Area
                                        Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                                        If W_min IsNot Nothing Then
                                            For i As Integer = 0 To 11
                                                Dim zoneAuxPumpKWhPerM2 As Double = W_min.az(i) * zoneArea * newsys_hvacsystem_pumppower * zs.Multiplicity

                                                If newsys_hvacsystem.HVACMonitoring Then
                                                    sbemAuxPumpKWhPerM2(i + 12) += zoneAuxPumpKWhPerM2
                                                Else
                                                    sbemAuxPumpKWhPerM2(i) += zoneAuxPumpKWhPerM2
                                                End If
                                            Next
                                        End If
                                    End If
                                Next

                        End Select

                    ' Uses the averaged pattern.
                    Case TPDxEnums.SystemType.sysVAV
                        Dim newsys As sysVAV = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)


                        Dim system_zoneFPS As Double = 0.0
                        Dim totalSystemArea As Double = 0.0

                        Dim temp_zone_min(11) As Double

                        For Each zs As sysVAVMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)

                            'Get WMins
                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For p As Integer = 0 To 11
                                    temp_zone_min(p) += W_min.az(p)
                                Next
                            End If

                            totalSystemArea += actualZone.Area

                            If system_zoneFPS = 0.0 Then system_zoneFPS = actualZone.ActualFPS
                        Next

                        For q As Integer = 0 To 11
                            If newsys.Members.Count > 0 Then temp_zone_min(q) /= newsys.Members.Count

                            Dim sysMinFLow As Integer = temp_zone_min(q)
                            Dim systemAuxFanKWhPerM2 As Double = sysMinFLow * system_zoneFPS * newsys.Multiplicity
                            Dim systemAuxPumpKWhPerM2 As Double = sysMinFLow * totalSystemArea * newsys_hvacsystem_pumppower * newsys.Multiplicity

                            If newsys_hvacsystem.HVACMonitoring Then
                                sbemAuxFanKWhPerM2(q + 12) += systemAuxFanKWhPerM2
                                sbemAuxPumpKWhPerM2(q + 12) += systemAuxPumpKWhPerM2
                            Else
                                sbemAuxFanKWhPerM2(q) += systemAuxFanKWhPerM2
                                sbemAuxPumpKWhPerM2(q) += systemAuxPumpKWhPerM2
                            End If
                        Next

                    Case TPDxEnums.SystemType.sysVRF
                        Dim newsys As sysVRF = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        Dim newsys_hvacsystem_pumppower As Double = newsys_hvacsystem.PumpConfigType.PumpPowerDensity(newsys_hvacsystem.PumpConfigType.Type, newsys_hvacsystem.HVACType.PumpPowerDataLookup(newsys_hvacsystem.HVACType.Type).ePumpPower)

                        For Each zs As sysVRFMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)
                            Dim zoneArea As Double = actualZone.Area
                        Next
                    ' Adds fan energy only, per member; no pump density is computed and the pump
                    ' array is untouched.
                    Case TPDxEnums.SystemType.sysVRFMechVent
                        Dim newsys As sysVRFMechVent = hvacSys
                        Dim newsys_hvacsystem As BRUKL_System = newsys.RegsObject
                        For Each zs As sysVRFMechVentMember In newsys.Members
                            Dim templateZone As TPDx.Zone = zs.Zone
                            Dim actualZone As Zone = Building.GetZoneByGUID(templateZone.GUID)
                            Dim zoneArea As Double = actualZone.Area
                            Dim zoneFPS As Double = actualZone.ActualFPS
                            Dim W_min As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(actualZone.ActivityID)

                            If W_min IsNot Nothing Then
                                For i As Integer = 0 To 11
                                    Dim zoneAuxFanKWhPerM2 As Double = W_min.az(i) * zoneFPS * zs.Multiplicity
                                    If newsys_hvacsystem.HVACMonitoring Then
                                        sbemAuxFanKWhPerM2(i + 12) += zoneAuxFanKWhPerM2
                                    Else
                                        sbemAuxFanKWhPerM2(i) += zoneAuxFanKWhPerM2
                                    End If
                                Next
                            End If
                        Next
                End Select
            End If
        Next


        ' Both 24-slot arrays are handed to the result set before the annual section below reads
        ' SBEMAuxFanMon/NoMon and SBEMAuxPumpMon/NoMon from the same result set.
        fs.ResultSet.SetSBEMAuxFan(sbemAuxFanKWhPerM2)
        fs.ResultSet.SetSBEMAuxPump(sbemAuxPumpKWhPerM2)

        'Annual results
        Dim fansTotalAux As Double = 0
        Dim pumpsTotalAux As Double = 0
        ' Each fuel source's consumption is routed into the accumulator for its fuel type, so
        ' several sources of the same type add together.
        For fs_i As Integer = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1
            Dim tempFuelSource As FuelSource = fs.TPDxTemplate.Plantroom.FuelSources(fs_i)

            ' GridDisplacedElectricity feeds the figure written to KWHPerM2_DISP. Any fuel type not
            ' listed is dropped. Only index 0 of each annual series is taken.
            Select Case tempFuelSource.Type
                Case TPDxEnums.FuelType.Anthracite
                    kWhPerM2Anth += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case TPDxEnums.FuelType.Biogas
                    kWhPerM2Biogas += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case TPDxEnums.FuelType.Biomass
                    kWhPerM2Biomass += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case TPDxEnums.FuelType.Coal
                    kWhPerM2Coal += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case TPDxEnums.FuelType.MineralWood
                    ' MineralWood consumption is summed into the dual-fuel accumulator, which is
                    ' written to KWHPerM2_DUELFUEL.
                    kWhPerM2DualFuel += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case TPDxEnums.FuelType.GridDisplacedElectricity
                    kWhPerM2DisplacedPetrol += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case TPDxEnums.FuelType.FuelOil
                    kWhPerM2Oil += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case TPDxEnums.FuelType.LPG
                    kWhPerM2LPG += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case TPDxEnums.FuelType.ManufacturedSmokelessFuel
                    kWhPerM2Smokeless += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case TPDxEnums.FuelType.NaturalGas
                    kWhPerM2Gas += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case TPDxEnums.FuelType.GridSuppliedElectricity
                    kWhPerM2Elect += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case TPDxEnums.FuelType.DistrictHeating
                    kWhPerM2DistrictHeat += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case TPDxEnums.FuelType.WasteHeat
                    kWhPerM2WasteHeat += fs.ResultSet.ConsumptionByFuelSource(tempFuelSource, ResultTimeStepType.Annual)(0)
                Case Else
            End Select
        Next
        'Heating
        For Each heatingItem As ResultItem In fs.ResultSet.Heating
            ' Every heating result item is summed, whatever its component type; cooling, DHW,
            ' lighting, equipment and solar panel below work the same way.
            kWhPerM2Heating += heatingItem.AnnualValue
        Next

        'Cooling 
        For Each coolingItem As ResultItem In fs.ResultSet.Cooling
            kWhPerM2Cooling += coolingItem.AnnualValue
        Next

        'DHW

        For Each dhwItem As ResultItem In fs.ResultSet.DHW
            kWhPerM2DHW += dhwItem.AnnualValue
        Next

        'Lighting

        For Each lightingItem As ResultItem In fs.ResultSet.Lighting
            kWhPerM2Lighting += lightingItem.AnnualValue
        Next

        'Used for EPC sheet instead of results on checks worksheet
        'Auxiliary
        For Each auxItem As ResultItem In fs.ResultSet.Auxiliary
            ' Only pump and fan components are totalled. These totals replace the SBEM figures
            ' only when the registry flags below are set.
            Select Case auxItem.ComponentType
                Case ResultComponentType.Pump
                    pumpsTotalAux += auxItem.AnnualValue
                Case ResultComponentType.Fan
                    fansTotalAux += auxItem.AnnualValue
            End Select
        Next

        'Displaced Electricity
        'CHP will include CHP from boilers too.
        'As CHP from boiler not currently included due to TM30 level this currently shouldn't happen.
        For Each displacedItem As ResultItem In fs.ResultSet.DisplacedElectricity
            ' PV, turbine and CHP items each go into their own accumulator, which feed
            ' KWHPerM2_PVS, KWHPerM2_WIND and KWHPerM2_CHP.
            Select Case displacedItem.ComponentType
                Case ResultComponentType.PVPanel
                    kWhPerM2DisplacedPV += displacedItem.AnnualValue
                Case ResultComponentType.Turbine
                    kWhPerM2DisplacedWind += displacedItem.AnnualValue
                Case ResultComponentType.CHP
                    kWhPerM2DisplacedCHP += displacedItem.AnnualValue
            End Select
            kWhPerM2ElectDisplaced += displacedItem.AnnualValue
        Next

        'Equipment
        For Each equipmentItem As ResultItem In fs.ResultSet.Equipment
            kWhPerM2Equipment += equipmentItem.AnnualValue
        Next

        'Solar panel
        For Each solarItem As ResultItem In fs.ResultSet.SolarPanel
            kWhPerM2SolElect += solarItem.AnnualValue
        Next

        'Building level demands
        For Each demandItem As DemandItem In fs.ResultSet.Demand

            ' Only heating and cooling demand types are summed; other demand types are ignored.
            Select Case demandItem.type

                Case DemandType.Heating
                    kWhPerM2HeatingDemand += demandItem.AnnualValue
                Case DemandType.Cooling
                    kWhPerM2CoolingDemand += demandItem.AnnualValue
            End Select

        Next

        'If user is running special calcs for fans/pumps then use data from these
        'rather than the checks worksheet.
        If CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("FanCalc", False)) Then
            ' The FanCalc value is read from the per-user application registry and defaults to
            ' False when it is absent. When it is set, the result-set fan items replace the SBEM
            ' fan totals; the pump choice below is made separately.
            kWhPerM2Aux += fansTotalAux
        Else
            kWhPerM2Aux += fs.ResultSet.SBEMAuxFanMon + fs.ResultSet.SBEMAuxFanNoMon
        End If

        If CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("PumpCalc", False)) Then
            ' PumpCalc works the same way: either the summed pump items or the SBEM monitored plus
            ' unmonitored pump totals are added to the auxiliary figure.
            kWhPerM2Aux += pumpsTotalAux
        Else
            kWhPerM2Aux += fs.ResultSet.SBEMAuxPumpMon + fs.ResultSet.SBEMAuxPumpNoMon
        End If

        ' Both floor areas are stored on the result set before the per-area divisions, so they are
        ' available even if the later figures come out non-finite.
        fs.ResultSet.FloorArea = actualTotalFloorArea
        fs.ResultSet.ShellAndCoreFloorArea = actualTotalFloorAreaNonHTMExcluded

        ' Each total is divided by 1000 and then by floor area. Example: 250000 / 1000 / 500 =
        ' 0.5. A zero area does not throw; floating-point division gives infinity or NaN, which is
        ' then stored.
        kWhPerM2Anth = kWhPerM2Anth / 1000 / actualTotalFloorArea
        kWhPerM2Biogas = kWhPerM2Biogas / 1000 / actualTotalFloorArea
        kWhPerM2Biomass = kWhPerM2Biomass / 1000 / actualTotalFloorArea
        kWhPerM2Coal = kWhPerM2Coal / 1000 / actualTotalFloorArea
        kWhPerM2DualFuel = kWhPerM2DualFuel / 1000 / actualTotalFloorArea
        kWhPerM2DisplacedCHP = kWhPerM2DisplacedCHP / 1000 / actualTotalFloorArea
        ' PV, solar electricity and wind are divided by the area that includes zones whose systems
        ' are excluded from export, while every other figure uses actualTotalFloorArea.
        kWhPerM2DisplacedPV = kWhPerM2DisplacedPV / 1000 / actualTotalFloorAreaNonHTMExcluded
        kWhPerM2SolElect = kWhPerM2SolElect / 1000 / actualTotalFloorAreaNonHTMExcluded
        kWhPerM2DisplacedWind = kWhPerM2DisplacedWind / 1000 / actualTotalFloorAreaNonHTMExcluded
        kWhPerM2DisplacedPetrol = kWhPerM2DisplacedPetrol / 1000 / actualTotalFloorArea
        kWhPerM2Oil = kWhPerM2Oil / 1000 / actualTotalFloorArea
        kWhPerM2LPG = kWhPerM2LPG / 1000 / actualTotalFloorArea
        kWhPerM2Gas = kWhPerM2Gas / 1000 / actualTotalFloorArea
        kWhPerM2Elect = kWhPerM2Elect / 1000 / actualTotalFloorArea
        kWhPerM2ElectDisplaced = kWhPerM2ElectDisplaced / 1000 / actualTotalFloorArea
        kWhPerM2Smokeless = kWhPerM2Smokeless / 1000 / actualTotalFloorArea
        kWhPerM2WasteHeat = kWhPerM2WasteHeat / 1000 / actualTotalFloorArea
        kWhPerM2DistrictHeat = kWhPerM2DistrictHeat / 1000 / actualTotalFloorArea

        kWhPerM2Heating = kWhPerM2Heating / 1000 / actualTotalFloorArea
        kWhPerM2Cooling = kWhPerM2Cooling / 1000 / actualTotalFloorArea

        kWhPerM2Lighting = kWhPerM2Lighting / 1000 / actualTotalFloorArea
        kWhPerM2DHW = kWhPerM2DHW / 1000 / actualTotalFloorArea
        kWhPerM2Equipment = kWhPerM2Equipment / 1000 / actualTotalFloorArea
        kWhPerM2Aux = kWhPerM2Aux / 1000 / actualTotalFloorArea

        kWhPerM2HeatingDemand = kWhPerM2HeatingDemand / 1000 / actualTotalFloorArea
        kWhPerM2CoolingDemand = kWhPerM2CoolingDemand / 1000 / actualTotalFloorArea
        ' Total demand is heating plus cooling demand, both already per area.
        kWhPerM2TotalDemand = kWhPerM2HeatingDemand + kWhPerM2CoolingDemand
        ' Total consumption adds heating, cooling, DHW, lighting and auxiliary, but leaves out
        ' equipment, which is reported only in KWHPerM2_EQUP.
        kWhPerM2TotalConsum = kWhPerM2Heating + kWhPerM2Cooling + kWhPerM2DHW + kWhPerM2Lighting + kWhPerM2Aux

        ' These writes overwrite the zeros set earlier. For fields such as PVS or SES, a value of
        ' zero here means no matching result items were found.
        BRUKLDataTemp.KWHPerM2_HEAT = kWhPerM2Heating
        BRUKLDataTemp.KWHPerM2_COOL = kWhPerM2Cooling
        BRUKLDataTemp.KWHPerM2_AUX = kWhPerM2Aux
        BRUKLDataTemp.KWHPerM2_LIGHT = kWhPerM2Lighting
        BRUKLDataTemp.KWHPerM2_DHW = kWhPerM2DHW
        BRUKLDataTemp.KWHPerM2_EQUP = kWhPerM2Equipment
        BRUKLDataTemp.KWHPerM2_NATGAS = kWhPerM2Gas
        BRUKLDataTemp.KWHPerM2_LPG = kWhPerM2LPG
        BRUKLDataTemp.KWHPerM2_BIOGAS = kWhPerM2Biogas
        BRUKLDataTemp.KWHPerM2_OIL = kWhPerM2Oil
        BRUKLDataTemp.KWHPerM2_COAL = kWhPerM2Coal
        BRUKLDataTemp.KWHPerM2_ANTHRACITE = kWhPerM2Anth
        BRUKLDataTemp.KWHPerM2_SMOKELESS = kWhPerM2Smokeless
        BRUKLDataTemp.KWHPerM2_DUELFUEL = kWhPerM2DualFuel
        BRUKLDataTemp.KWHPerM2_BIOMASS = kWhPerM2Biomass
        BRUKLDataTemp.KWHPerM2_SUPELEC = kWhPerM2Elect
        BRUKLDataTemp.KWHPerM2_WASTEHEAT = kWhPerM2WasteHeat
        BRUKLDataTemp.KWHPerM2_DISTRICT_HEATING = kWhPerM2DistrictHeat
        BRUKLDataTemp.KWHPerM2_DISP = kWhPerM2DisplacedPetrol
        BRUKLDataTemp.KWHPerM2_PVS = kWhPerM2DisplacedPV
        BRUKLDataTemp.KWHPerM2_WIND = kWhPerM2DisplacedWind
        BRUKLDataTemp.KWHPerM2_CHP = kWhPerM2DisplacedCHP
        BRUKLDataTemp.KWHPerM2_SES = kWhPerM2SolElect
        ' The heat pump figure is always written as 0; nothing in this method accumulates a value
        ' for it.
        BRUKLDataTemp.KWHPerM2_HEAT_PUMP = 0
        BRUKLDataTemp.KWHPerM2_HEAT_DEMAND = kWhPerM2HeatingDemand
        BRUKLDataTemp.KWHPerM2_COOL_DEMAND = kWhPerM2CoolingDemand
        BRUKLDataTemp.KWHPerM2_DEMAND_ALL = kWhPerM2TotalDemand
        BRUKLDataTemp.KWHPerM2_CONSUM_ALL = kWhPerM2TotalConsum

        Dim result_co2 As Single = 0

        ' The CO2 figure comes from the result set's actual-analysis total for this building,
        ' divided by the export floor area, and is stored as Single.
        result_co2 = fs.ResultSet.TotalC02(epcAnalysis.ACTUAL, Building) / actualTotalFloorArea


        ' On the BRUKL path, the CO2 per area becomes both the actual building's KGPerM2_CO2 and
        ' Check1's BER.
        If isbrukl Then
            'Update the values on the check1 worksheet
            BRUKLData.Building_DataActual.KGPerM2_CO2 = result_co2
            With BRUKLData.Check1
                .BER = result_co2
                ' strIF and RB are written as the fixed text "0.0" on every run.
                .strIF = "0.0"
                .RB = "0.0"
            End With

            'Spaces with HTMs (and solar gain)
            BRUKLData.Check3Col.Clear()
            ' The collection is cleared first, so repeated calls rebuild it instead of appending
            ' duplicates. Only non-external zones that require cooling or have the solar gain
            ' check set get an entry.
            For Each s In myProject.Building.SourceSets
                For Each z In s.Zones
                    If Not z.IsExternal Then
                        If z.bCoolingRequired Or z.bSolarGainCheck Then
                            Dim check3 As New BRUKL_CHECK3
                            check3.INTERNAL_BLINDS = z.InternalBlinds
                            check3.strName = z.Name
                            If z.ActualSolarGain > z.SolarLimit Then
                                check3.SOLAR_GAIN_OVER_LIMIT = True
                                ' The percentage is measured against the limit, so it is positive
                                ' when over and negative when under. A gain of 120 against a limit
                                ' of 100 gives 20, and a gain of 80 gives −20. A zero limit gives
                                ' infinity or NaN through floating-point division.
                                check3.OVER_LIMIT_PERC = CSng(((z.ActualSolarGain - z.SolarLimit) / z.SolarLimit) * 100)
                            Else
                                check3.SOLAR_GAIN_OVER_LIMIT = False
                                check3.OVER_LIMIT_PERC = CSng(((z.ActualSolarGain - z.SolarLimit) / z.SolarLimit) * 100)
                            End If
                            BRUKLData.Check3Col.Add(check3)
                        End If
                    End If
                Next
            Next

            'Check2 worksheet - Zone data

            BRUKLData.Check2_ZoneCol.Clear()

            ' Cleared and rebuilt on each call. Every non-external zone gets an entry, including
            ' those with no system, which keep the default SFP and shell values.
            For Each s In myProject.Building.SourceSets
                For Each z In s.Zones
                    If Not z.IsExternal Then
                        Dim check2zone As New BRUKL_CHECK2_ZONE
                        check2zone.strName = z.Name
                        ' This lookup uses the building's TPDxSource, while the floor-area and
                        ' auxiliary sections above look zones up through fs.TPDxTemplate.
                        Dim zTmp = myProject.Building.TPDxSource.ZoneByGUID(z.GUID)
                        If zTmp IsNot Nothing Then

                            If zTmp.System IsNot Nothing Then
                                With zTmp.System
                                    ' A zone on a system excluded from export gets the fixed value
                                    ' −6666.0 for both SFP fields and shell type 1, and skips the
                                    ' member search.
                                    If .ExcludeFromExport Then
                                        check2zone.VENT_SFP = -6666.0
                                        check2zone.EXH_SFP = -6666.0
                                        check2zone.SHELL_ASSUMED = CInt(ShellAssumedType.Type1)
                                        GoTo gotsys
                                    End If
                                    ' Each case searches the system's members for the one whose
                                    ' zone GUID matches. If none matches, control falls out of the
                                    ' Select Case to gotsys with the SFP and shell fields unset.
                                    Select Case .Type
                                        Case TPDxEnums.SystemType.sysCAVRooftop
                                            Dim sys As sysCAVRooftop = zTmp.System
                                            For Each sm As sysCAVRooftopMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    ' VENT_SFP adds the fresh-air and extract fan
                                                    ' pressures and divides by 1000. Example: 600 + 400
                                                    ' gives 1.0.
                                                    check2zone.VENT_SFP = CSng((sm.FreshAirFan.Pressure + sm.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysCAVTerminal
                                            Dim sys As sysCAVTerminal = zTmp.System
                                            For Each sm As sysCAVTerminalMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    check2zone.VENT_SFP = CSng((sm.FreshAirFan.Pressure + sm.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysCAVReheat
                                            Dim sys As sysCAVReheat = zTmp.System
                                            For Each m As sysCAVReheatMember In sys.Members
                                                If z.GUID = m.Zone.GUID Then
                                                    check2zone.VENT_SFP = CSng((m.FreshAirFan.Pressure + m.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(m.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysChilledCeilingChilledBeam
                                            Dim sys As sysChilledCeilingChilledBeam = zTmp.System
                                            For Each sm As sysChilledCeilingChilledBeamMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    check2zone.VENT_SFP = CSng((sm.FreshAirFan.Pressure + sm.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysDisplacementVent
                                            Dim sys As sysDisplacementVent = zTmp.System
                                            For Each sm As sysDisplacementVentMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    check2zone.VENT_SFP = CSng((sm.FreshAirFan.Pressure + sm.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysExtractOnly
                                            Dim sys As sysExtractOnly = zTmp.System
                                            For Each sm As sysExtractOnlyMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    ' Extract-only members set EXH_SFP from the extract
                                                    ' fan alone and leave VENT_SFP at its default.
                                                    check2zone.EXH_SFP = CSng(sm.ExtractFan.Pressure / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysFancoil
                                            Dim sys As sysFancoil = zTmp.System
                                            For Each sm As sysFancoilMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    check2zone.VENT_SFP = CSng((sm.FreshAirFan.Pressure + sm.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next

                                        Case TPDxEnums.SystemType.sysFancoilHeatingOnly
                                            Dim sys As sysFancoilHeatingOnly = zTmp.System
                                            For Each sm As sysFancoilHeatingOnlyMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    check2zone.VENT_SFP = CSng((sm.FreshAirFan.Pressure + sm.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next

                                        Case TPDxEnums.SystemType.sysFATVAV
                                            Dim sys As sysFATVAV = zTmp.System
                                            For Each sm As sysFATVAVMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    check2zone.VENT_SFP = CSng((sm.FreshAirFan.Pressure + sm.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysMechVent
                                            Dim sys As sysMechVent = zTmp.System
                                            For Each sm As sysMechVentMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    check2zone.VENT_SFP = CSng((sm.FreshAirFan.Pressure + sm.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysMechVentRecirc
                                            Dim sys As sysMechVentRecirc = zTmp.System
                                            For Each sm As sysMechVentRecircMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    check2zone.VENT_SFP = CSng((sm.FreshAirFan.Pressure + sm.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysMixedMode
                                            Dim sys As sysMixedMode = zTmp.System
                                            For Each sm As sysMixedModeMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    check2zone.VENT_SFP = CSng((sm.FreshAirFan.Pressure + sm.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysNatVent
                                            Dim sys As sysNatVent = zTmp.System
                                            For Each sm As sysNatVentMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    ' Natural ventilation members set only the shell
                                                    ' type; neither SFP field is written.
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysVAV
                                            Dim sys As sysVAV = zTmp.System
                                            For Each sm As sysVAVMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    check2zone.VENT_SFP = CSng((sm.FreshAirFan.Pressure + sm.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysVRF
                                            Dim sys As sysVRF = zTmp.System
                                            For Each sm As sysVRFMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    ' VRF members without mechanical ventilation set
                                                    ' only the shell type.
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                        Case TPDxEnums.SystemType.sysVRFMechVent
                                            Dim sys As sysVRFMechVent = zTmp.System
                                            For Each sm As sysVRFMechVentMember In sys.Members
                                                If z.GUID = sm.Zone.GUID Then
                                                    check2zone.VENT_SFP = CSng((sm.FreshAirFan.Pressure + sm.ExtractFan.Pressure) / 1000)
                                                    check2zone.SHELL_ASSUMED = CInt(sm.ShellAssumedType.Type)
                                                    GoTo gotsys
                                                End If
                                            Next
                                    End Select
                                End With
                            End If
                        End If
' Every path joins here: a matched member, an excluded system, a system with no matching member,
' and zones with no template zone or no system.
gotsys:
                        Dim systemMultiplicity As Double = 1
                        ' The multiplicity defaults to 1 when the zone has no template entry or no
                        ' system, so lighting watts are never scaled by zero.
                        If zTmp IsNot Nothing AndAlso zTmp.System IsNot Nothing Then systemMultiplicity = zTmp.System.Multiplicity

                        ' And evaluates both sides, so the activity lookup runs even when the
                        ' zone's display lamp efficacy is zero. The display figure is set only
                        ' when both are positive.
                        If z.DisplayLightingLampEfficacy > 0 And ActivityLookupv4_1d(z.ActivityID).DisplayLighting > 0 Then
                            check2zone.LAMP_BALLAST_EFF_DL = z.DisplayLightingLampEfficacy
                        End If
                        If z.bEfficacyLightingFunc Then
                            ' Example: a wall-to-floor ratio of 1 gives 2.11 + 0.008 + 0.069 =
                            ' 2.187. Multiplying by 55 gives 120.285, and dividing by a lamp
                            ' efficacy of 60 gives about 2.005. With an area of 100 and an
                            ' illuminance of 500 (factor 5), LIGHT_WATT is about 1002.4 at
                            ' multiplicity 1.
                            Dim To_Lum As Double = 2.11 + (0.008 * z.WallFloorAreaRatio) + (0.069 * z.WallFloorAreaRatio * z.WallFloorAreaRatio)

                            To_Lum *= 55

                            To_Lum /= z.LampEfficacy

                            check2zone.LIGHT_WATT = To_Lum * z.Area * (z.TargetIlluminance / 100) * systemMultiplicity
                        Else
                            ' Without the efficacy function, the zone's per-100-lux figure is
                            ' scaled directly: for example 2 × 100 × 5 = 1000 at multiplicity 1.
                            check2zone.LIGHT_WATT = z.LampEfficiencyPer100Lux * z.Area * (z.TargetIlluminance / 100) * systemMultiplicity
                        End If

                        BRUKLData.Check2_ZoneCol.Add(check2zone)
                    End If
                Next
            Next

        Else
            ' On the EPC path, only the EPC type, the actual CO2 per area and the BER are written.
            ' The Check1, Check2 and Check3 data in BRUKLData are left as they were.
            EPCData.EPC.TYPE = Functions.CountryToEPCType(Building.Country)
            EPCData.Building_DataActual.KGPerM2_CO2 = result_co2
            EPCData.EPC.BER = result_co2
        End If

    End Sub

End Class
