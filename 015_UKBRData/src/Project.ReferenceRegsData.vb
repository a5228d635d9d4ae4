' Fills the reference-building record of the EPC data from one file set's zone model and
' simulation results. It first adds up zone floor areas per activity ID from 1000 to 1316,
' weighted by system multiplicity, and writes them as a text list. It then sets area-weighted
' envelope values, builds a monthly auxiliary profile that is stored in the result set and read
' back, and turns annual fuel, end-use and demand totals into values per square metre of that
' floor area. It finishes with CO2 per square metre and the SER value. UpdateActualBRUKLData only
' passes its file set on to UpdateActualRegsData with True.
Imports System.Xml.XPath
Imports TPDx
Imports System.Math
Imports UKBRData.HelperClasses


Partial Public Class Project


    ''' <summary>
    ''' Every reference field is written from the same actArea, so the area loop must run before any
    ''' per-square-metre division below.
    ''' </summary>
    Sub UpdateReferenceRegsData(ByVal fs As FileSet)

        Dim buildingRef As BRUKL_BUILDING_DATA = EPCData.Building_DataReference

        ' Index is ActivityID minus 1000, so the 317 slots cover IDs 1000 to 1316 inclusive.
        Dim actDistribution(316) As Double 'zone groups 1000 .. 1316

        Dim actArea As Double = 0
        Dim totalHeatArea As Double = 0
        Dim multiplier As Integer = 1
        For Each ss As SourceSet In Building.SourceSets
            For Each z As Zone In ss.Zones
                ' Zones with an activity outside this range add nothing to actArea, the
                ' distribution or later divisions.
                If z.ActivityID >= 1000 And z.ActivityID <= 1316 Then
                    ' Zones whose template zone has no system fall into this empty branch and are
                    ' skipped, as are zones of excluded systems.
                    If fs.TPDxTemplate.ZoneByGUID(z.GUID).System Is Nothing Then

                    ElseIf Not fs.TPDxTemplate.ZoneByGUID(z.GUID).System.ExcludeFromExport Then

                        ' The zone's area is counted once per unit of its system's multiplicity.
                        multiplier = fs.TPDxTemplate.ZoneByGUID(z.GUID).System.Multiplicity

                        actArea += z.Area * multiplier

                        ' Each zone is rounded on its own, while actArea keeps the exact sum; for
                        ' example three zones of 10.4 m2 give buckets totalling 30 but Round(31.2)
                        ' = 31.
                        actDistribution(z.ActivityID - 1000) += Round(z.Area * multiplier)
                        totalHeatArea += Round(z.Area * multiplier)

                    End If
                End If

            Next
        Next
        ' Rounding residual from the per-zone rounding above; with the example it is 31 - 30 = 1.
        Dim extraArea As Double = Round(actArea) - totalHeatArea

        If extraArea <> 0 Then
            Dim itemAllocated As Double = 0
            Dim biggestZone As Integer = 0
            ' Finds the largest bucket; the strict comparison keeps the first of equal buckets,
            ' and if every bucket is zero, index 0 (activity 1000) gets the residual.
            For index As Integer = 0 To 316
                If actDistribution(index) > 0 Then
                    If actDistribution(index) > itemAllocated Then
                        itemAllocated = actDistribution(index)
                        biggestZone = index
                    End If
                End If
            Next
            ' After this the buckets add up exactly to Round(actArea).
            actDistribution(biggestZone) += extraArea
        End If

        ' Builds a list of activity ID and area pairs, e.g. "{1000, 120, 1005, 40}"; empty buckets
        ' are left out, so with none the result is "{}".
        buildingRef.ACT_AREA = "{"
        For index As Integer = 0 To 316
            If actDistribution(index) > 0 Then
                ' Last returns the final character, so a separator is added only after the first
                ' pair.
                If buildingRef.ACT_AREA.Last <> "{" Then
                    buildingRef.ACT_AREA &= ", "
                End If
                ' Buckets hold sums of rounded values plus a whole residual, so CInt does not
                ' change them.
                buildingRef.ACT_AREA &= (index + 1000) & ", " & CInt(actDistribution(index))
            End If

        Next

        buildingRef.ACT_AREA &= "}"

        buildingRef.ANALYSIS = epcAnalysis.REFERENCE
        ' The numerators are weighted by each set's notional external area, but the divisor is the
        ' sum of actual external areas; e.g. notional areas 100 and 300 with WPerK 2 and 4 give
        ' 1400, divided by an actual total of 400 this gives 3.5.
        Dim totalExtArea = 0.0
        Dim notionalWPerK = 0.0
        Dim notionalWPerM2K = 0.0
        Dim notionalAlpha = 0.0
        For Each ss As SourceSet In Building.SourceSets

            totalExtArea += ss.ActualAreaExt
            notionalWPerK += ss.NotionalAreaExt * ss.NotionalWPerK
            notionalWPerM2K += ss.NotionalAreaExt * ss.NotionalWPerM2K
            notionalAlpha += ss.NotionalAreaExt * ss.NotionalAlpha
        Next

        ' Zero external area yields 0 instead of a division by zero.
        Dim bldWPerK As Double = If(totalExtArea = 0, 0.0, notionalWPerK / totalExtArea)
        Dim bldWpPerM2K As Double = If(totalExtArea = 0, 0.0, notionalWPerM2K / totalExtArea)
        Dim bldAlpha As Double
        If totalExtArea = 0 Then
            bldAlpha = 0
        Else
            bldAlpha = notionalAlpha / totalExtArea
        End If
        buildingRef.AREA = actArea
        buildingRef.AREA_EXT = totalExtArea
        buildingRef.WEATHER = Building.WeatherFile
        ' The infiltration value is written as the fixed text "5".
        buildingRef.Q50_INF = CStr(5)

        buildingRef.BUILDING_WPerK = bldWPerK
        buildingRef.BUILDING_WPerM2K = bldWpPerM2K
        buildingRef.BUILDING_ALPHA = bldAlpha

        ' All energy fields are cleared first; most are overwritten below, but district heating,
        ' PVS, wind, CHP, SES and heat pump stay zero.
        buildingRef.KWHPerM2_HEAT = 0
        buildingRef.KWHPerM2_COOL = 0
        buildingRef.KWHPerM2_AUX = 0
        buildingRef.KWHPerM2_LIGHT = 0
        buildingRef.KWHPerM2_DHW = 0
        buildingRef.KWHPerM2_EQUP = 0
        buildingRef.KWHPerM2_NATGAS = 0
        buildingRef.KWHPerM2_LPG = 0
        buildingRef.KWHPerM2_BIOGAS = 0
        buildingRef.KWHPerM2_OIL = 0
        buildingRef.KWHPerM2_COAL = 0
        buildingRef.KWHPerM2_ANTHRACITE = 0
        buildingRef.KWHPerM2_SMOKELESS = 0
        buildingRef.KWHPerM2_DUELFUEL = 0
        buildingRef.KWHPerM2_BIOMASS = 0
        buildingRef.KWHPerM2_SUPELEC = 0
        buildingRef.KWHPerM2_WASTEHEAT = 0
        buildingRef.KWHPerM2_DISTRICT_HEATING = 0
        buildingRef.KWHPerM2_DISP = 0
        buildingRef.KWHPerM2_PVS = 0
        buildingRef.KWHPerM2_WIND = 0
        buildingRef.KWHPerM2_CHP = 0
        buildingRef.KWHPerM2_SES = 0
        buildingRef.KWHPerM2_HEAT_PUMP = 0

        buildingRef.KWHPerM2_HEAT_DEMAND = 0
        buildingRef.KWHPerM2_COOL_DEMAND = 0
        buildingRef.KWHPerM2_DEMAND_ALL = 0
        buildingRef.KWHPerM2_CONSUM_ALL = 0

        buildingRef.KGPerM2_CO2 = 0


        ' Singles start at zero, so each one accumulates from zero.
        Dim annConsElecHeating As Single
        Dim annConsElecCooling As Single
        Dim annConsBiogas As Single
        Dim annConsBiomass As Single
        Dim annConsOil As Single
        Dim annConsAuxOil As Single
        Dim annConsLPG As Single
        Dim annConsCoal As Single

        Dim annConsNaturalGas As Single

        Dim annConsAnthracite As Single
        Dim annConsSmokeless As Single
        Dim annConsDualFuel As Single
        Dim annConsTotal As Single
        Dim annConsHeating As Single
        Dim annConsCooling As Single
        Dim annConsDHW As Single
        Dim annConsLighting As Single
        Dim annConsDisplacedElec As Single
        Dim annDisplacedElec As Single
        Dim annConsElecEquip As Single
        ' One slot per month, index 0 to 11.
        Dim monthlyTrySBEMAuxRef(11) As Single
        Dim annDemandHeat As Single
        Dim annDemandCool As Single
        Dim annDemandBoth As Single

        ' Only members of systems that are not excluded contribute; each member's area comes from
        ' the building zone with the same GUID.
        For Each syst As TPDx.HVACSystem In fs.TPDxTemplate.Systems

            If Not syst.ExcludeFromExport Then
                For Each member As TPDx.HVACSystemMember In syst.Members
                    Dim memberTriangulationZone = member.Zone
                    Dim memberAuxData = Building.GetZoneByGUID(memberTriangulationZone.GUID)
                    Dim hwa As Double = memberAuxData.Area

                    ' A lookup returning Nothing for the activity adds nothing for that member.
                    Dim hoursVal = Sys_Heat_T_HoursLookupv4_1d(memberAuxData.ActivityID)
                    If Not hoursVal Is Nothing Then
                        For index As Integer = 0 To 11
                            ' E.g. a month value of 100, an area of 50 and multiplicity 2 give 100
                            ' * 50 * 0.6 * 2 = 6000.
                            Dim ConsummptionVal As Double = hoursVal.az(index) * hwa * 0.6 * syst.Multiplicity
                            monthlyTrySBEMAuxRef(index) += ConsummptionVal

                        Next
                    End If


                Next
            End If

        Next

        ' The monthly profile is stored in the result set and read back as SBEMAuxRef further
        ' down.
        fs.ResultSet.SetSBEMAuxRef((monthlyTrySBEMAuxRef))

        ' Sums the first annual value of each fuel source into a total per fuel type; sources of
        ' the same type add up, and types with no case here are ignored.
        For fCounter As Integer = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1
            Dim dFSource = fs.TPDxTemplate.Plantroom.FuelSources(fCounter)

            Select Case dFSource.Type
                Case tpdxEnums.FuelType.BioGas
                    annConsBiogas += fs.ResultSet.ConsumptionByFuelSource(dFSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.GridDisplacedElectricity
                    annConsDisplacedElec += fs.ResultSet.ConsumptionByFuelSource(dFSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.Biomass
                    annConsBiomass += fs.ResultSet.ConsumptionByFuelSource(dFSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.FuelOil
                    annConsOil += fs.ResultSet.ConsumptionByFuelSource(dFSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.LPG
                    annConsLPG += fs.ResultSet.ConsumptionByFuelSource(dFSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.Coal
                    annConsCoal += fs.ResultSet.ConsumptionByFuelSource(dFSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.GridSuppliedElectricity
                    annConsElecHeating += fs.ResultSet.ConsumptionByFuelSource(dFSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.WasteHeat
                    annConsElecCooling += fs.ResultSet.ConsumptionByFuelSource(dFSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.NaturalGas
                    annConsNaturalGas += fs.ResultSet.ConsumptionByFuelSource(dFSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.Anthracite
                    annConsAnthracite += fs.ResultSet.ConsumptionByFuelSource(dFSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.ManufacturedSmokelessFuel
                    annConsSmokeless += fs.ResultSet.ConsumptionByFuelSource(dFSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.MineralWood
                    annConsDualFuel += fs.ResultSet.ConsumptionByFuelSource(dFSource, ResultTimeStepType.Annual).GetValue(0)

            End Select


        Next

        ' End-use totals are summed over every result item in each collection.
        For Each dhtr As ResultItem In fs.ResultSet.Heating
            annConsHeating += dhtr.AnnualValue
        Next
        For Each dctr As ResultItem In fs.ResultSet.Cooling
            annConsCooling += dctr.AnnualValue
        Next

        For Each ddhw As ResultItem In fs.ResultSet.DHW
            annConsDHW += ddhw.AnnualValue
        Next
        For Each dlight As ResultItem In fs.ResultSet.Lighting
            annConsLighting += dlight.AnnualValue
        Next
        For Each ddisplE As ResultItem In fs.ResultSet.DisplacedElectricity
            annDisplacedElec += ddisplE.AnnualValue
        Next
        For Each dequip As ResultItem In fs.ResultSet.Equipment
            annConsElecEquip += dequip.AnnualValue
        Next
        ' Only heating and cooling demand items are counted; other demand types are ignored.
        For Each dd As DemandItem In fs.ResultSet.Demand
            Select Case dd.type
                Case DemandType.Heating
                    annDemandHeat += dd.AnnualValue
                Case DemandType.Cooling
                    annDemandCool += dd.AnnualValue
            End Select
        Next

        annConsAuxOil += fs.ResultSet.SBEMAuxRef


        ' The unrounded floor area is stored in the result set before the CO2 call below.
        fs.ResultSet.FloorArea = actArea


        ' Each total is divided by 1000 and by the floor area to match the per-square-metre
        ' fields; a zero actArea gives infinity or NaN here rather than an exception.
        annConsElecHeating = annConsElecHeating / 1000 / actArea
        annConsElecCooling = annConsElecCooling / 1000 / actArea
        annConsBiogas = annConsBiogas / 1000 / actArea
        annConsBiomass = annConsBiomass / 1000 / actArea
        annConsOil = annConsOil / 1000 / actArea
        annConsLPG = annConsLPG / 1000 / actArea
        annConsCoal = annConsCoal / 1000 / actArea
        annConsDisplacedElec = annConsDisplacedElec / 1000 / actArea
        annConsNaturalGas = annConsNaturalGas / 1000 / actArea
        annConsAnthracite = annConsAnthracite / 1000 / actArea
        annConsSmokeless = annConsSmokeless / 1000 / actArea
        annConsDualFuel = annConsDualFuel / 1000 / actArea

        annConsHeating = annConsHeating / 1000 / actArea
        annConsCooling = annConsCooling / 1000 / actArea
        annConsDHW = annConsDHW / 1000 / actArea
        annConsLighting = annConsLighting / 1000 / actArea
        annDisplacedElec = annDisplacedElec / 1000 / actArea
        annConsElecEquip = annConsElecEquip / 1000 / actArea
        annConsAuxOil = annConsAuxOil / 1000 / actArea
        annDemandHeat = annDemandHeat / 1000 / actArea
        annDemandCool = annDemandCool / 1000 / actArea
        ' Summed after normalising, so both parts are already per square metre.
        annDemandBoth = annDemandHeat + annDemandCool

        ' Equipment and displaced electricity are left out of this total.
        annConsTotal = annConsHeating + annConsCooling + annConsDHW + annConsLighting + annConsAuxOil


        'LIVE TABLE

        buildingRef.KWHPerM2_HEAT = annConsHeating
        buildingRef.KWHPerM2_COOL = annConsCooling
        buildingRef.KWHPerM2_AUX = annConsAuxOil
        buildingRef.KWHPerM2_LIGHT = annConsLighting
        buildingRef.KWHPerM2_DHW = annConsDHW
        buildingRef.KWHPerM2_EQUP = annConsElecEquip
        buildingRef.KWHPerM2_NATGAS = annConsNaturalGas
        buildingRef.KWHPerM2_LPG = annConsLPG
        buildingRef.KWHPerM2_BIOGAS = annConsBiogas
        buildingRef.KWHPerM2_OIL = annConsOil
        buildingRef.KWHPerM2_COAL = annConsCoal
        buildingRef.KWHPerM2_ANTHRACITE = annConsAnthracite
        buildingRef.KWHPerM2_SMOKELESS = annConsSmokeless
        buildingRef.KWHPerM2_DUELFUEL = annConsDualFuel
        buildingRef.KWHPerM2_BIOMASS = annConsBiomass
        buildingRef.KWHPerM2_SUPELEC = annConsElecHeating
        buildingRef.KWHPerM2_WASTEHEAT = annConsElecCooling
        ' These sources have no total computed here, so they stay zero.
        buildingRef.KWHPerM2_DISTRICT_HEATING = 0
        buildingRef.KWHPerM2_DISP = annConsDisplacedElec
        buildingRef.KWHPerM2_PVS = 0
        buildingRef.KWHPerM2_WIND = 0
        buildingRef.KWHPerM2_CHP = 0
        buildingRef.KWHPerM2_SES = 0
        buildingRef.KWHPerM2_HEAT_PUMP = 0

        buildingRef.KWHPerM2_HEAT_DEMAND = annDemandHeat
        buildingRef.KWHPerM2_COOL_DEMAND = annDemandCool
        buildingRef.KWHPerM2_DEMAND_ALL = annDemandBoth
        buildingRef.KWHPerM2_CONSUM_ALL = annConsTotal

        ' calculate C02
        Dim c02Tonnes As Single = 0
        ' Reference CO2 from the result set divided by the same floor area as the energy figures.
        c02Tonnes = fs.ResultSet.TotalC02(epcAnalysis.REFERENCE, Nothing) / actArea
        EPCData.Building_DataReference.KGPerM2_CO2 = c02Tonnes

        Dim notionalSerValue As Single = c02Tonnes
        ' SER is the per-square-metre CO2 value scaled by 0.765.
        EPCData.EPC.SER = notionalSerValue * 0.765

    End Sub

    ''' <summary>
    ''' Only passes the file set on to UpdateActualRegsData with the flag set to True.
    ''' </summary>
    Sub UpdateActualBRUKLData(ByVal fs As FileSet)
        UpdateActualRegsData(fs, True)

    End Sub


End Class
