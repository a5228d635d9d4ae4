' Turns one simulation result set into per-square-metre annual consumption figures for a building
' compliance record, and adds up monthly fan and pump energy for HVAC members.
' CopyBuildingDataToBRUKLBuildingData fills a building record with fixed values and resets every
' consumption total to zero so they can be filled in later.
' CalculateConsumptionByFuelSourceAndCategory reads a FileSet's results into a ByRef results
' holder, scales them by 1/1000 and by floor area, and then applies country rules.
' TallyUpFanAndPumpEnergy adds monthly values into 24-slot arrays that the caller owns.
Imports CYDAFEN.ReportGenerator
Imports TPDx2021
Imports SpreadsheetLight
Imports UKBRData2021.ZoneReports

Partial Public Class Project
    Implements IXmlSerialise

#Region "Calculate Consumption"

    ''' <summary>
    ''' Contains code from Runner.vb on line 7125
    ''' </summary>
    Private Sub CopyBuildingDataToBRUKLBuildingData(ByRef bdata As BRUKL_BUILDING_DATA,
                                                    ByVal totalFloorArea As Double,
                                                    ByVal dAirPermeability As Double,
                                                    ByVal dAreaExtSum As Double,
                                                    ByVal dBuildingWPerK As Double,
                                                    ByVal dBuildingWPerM2K As Double,
                                                    ByVal dAlpha As Double,
                                                    ByVal arrActivityArea() As Double,
                                                    ByVal analysis As EPCAnalysis)
        ' Copies the geometry, fabric and weather inputs into the record as they are, except the
        ' activity areas, which are packed into a single string.
        With bdata
            .ANALYSIS = analysis
            ' BuildActivityAreaString turns the per-activity area array into the single text field
            ' the record stores.
            .ACT_AREA = BuildActivityAreaString(arrActivityArea)
            .AREA = totalFloorArea
            ' The external area is turned into text and back again, so the stored value is
            ' whatever that text parses to under the current culture.
            .AREA_EXT = CDbl(CStr(dAreaExtSum))
            ' The weather file is taken from the project's Building, not from a parameter, so
            ' Building must be set before this call.
            .WEATHER = Building.WeatherFile
            .Q50_INF = dAirPermeability
            .BUILDING_WPerK = dBuildingWPerK
            .BUILDING_WPerM2K = dBuildingWPerM2K
            .BUILDING_ALPHA = dAlpha

            'Set everything equal to zero.  We will fill them up
            .KWHPerM2_HEAT = 0
            ' Each per-area field starts at zero, so a field that no later step writes still reads
            ' as zero rather than keeping a value from an earlier run.
            .KWHPerM2_COOL = 0
            .KWHPerM2_AUX = 0
            .KWHPerM2_LIGHT = 0
            .KWHPerM2_DHW = 0
            .KWHPerM2_EQUP = 0
            .KWHPerM2_NATGAS = 0
            .KWHPerM2_LPG = 0
            .KWHPerM2_BIOGAS = 0
            .KWHPerM2_OIL = 0
            .KWHPerM2_COAL = 0
            .KWHPerM2_ANTHRACITE = 0
            .KWHPerM2_SMOKELESS = 0
            .KWHPerM2_DualFUEL = 0
            .KWHPerM2_BIOMASS = 0
            .KWHPerM2_SUPELEC = 0
            .KWHPerM2_WASTEHEAT = 0
            .KWHPerM2_DISTRICT_HEATING = 0
            ' The district heating primary energy factor is reset as well, even though it is a
            ' factor and not a per-area amount.
            .DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR = 0
            .KWHPerM2_DISP = 0
            .KWHPerM2_PVS = 0
            .KWHPerM2_WIND = 0
            .KWHPerM2_CHP = 0

            .KWHPerM2_SES = 0
            .KWHPerM2_HEAT_PUMP = 0

            .KWHPerM2_HEAT_DEMAND = 0
            .KWHPerM2_COOL_DEMAND = 0

            ' The overall demand, consumption and CO2 totals also start at zero and are expected
            ' to be filled in by other code.
            .KWHPerM2_DEMAND_ALL = 0
            .KWHPerM2_CONSUM_ALL = 0
            .KGPerM2_CO2 = 0
        End With
    End Sub

    ''' <summary>
    ''' Contains code from Runner.vb on line 7076
    ''' </summary>
    Private Sub CalculateConsumptionByFuelSourceAndCategory(fs As FileSet,
                                                            totalFloorArea As Double,
                                                            shellAndCoreFloorArea As Double,
                                                            ByRef resultsHolder As UpdateRegulationsResultsHolder,
                                                            analysis As EPCAnalysis)
        ' Each array holds twelve months, indexed 0 to 11. The Scotland correction below uses
        ' these arrays to rebuild the annual displaced, PV, turbine and CHP totals.
        Dim monthlyElectricity(11) As Double
        Dim monthlyElecSuppliedForPumpAndFan(11) As Double
        Dim monthlyLimitedDisplacedElectricity(11) As Double
        Dim monthlyPV(11) As Double
        Dim monthlyTurbine(11) As Double
        Dim monthlyHVACCHPCorrection(11) As Double
        Dim monthlyCHP(11) As Double

        'Fuel sources
        For i = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1
            ' Each fuel source in the plantroom adds its consumption to the matching total. The
            ' Annual time step returns a series whose element 0 is the yearly value.
            Dim fuelSource As IFuelSource = fs.TPDxTemplate.Plantroom.FuelSources(i)

            ' A fuel type with no case here adds nothing in this Select. Kerosene and mineral oil
            ' are added to DualFuelResult.
            Select Case fuelSource.Type
                Case tpdxEnums.FuelType.Anthracite : resultsHolder.AnthraciteResult +=
                        fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.Biogas : resultsHolder.BiogasResult +=
                        fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.Biomass : resultsHolder.BiomassResult +=
                        fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.Coal : resultsHolder.CoalResult +=
                        fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.FuelOil : resultsHolder.FuelOilResult +=
                        fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.GridDisplacedElectricity
                    ' Displaced electricity is added to both the limited and the unlimited totals.
                    ' Only the limited total can be scaled down later by the Scotland correction.
                    resultsHolder.GridDisplacedElectricityLimitedResult +=
                        fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                    resultsHolder.GridDisplacedElectricityUnlimitedResult +=
                        fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                    ' Monthly displaced electricity is summed so that the Scotland step can
                    ' compare it month by month against supplied electricity.
                    For monthCount = 0 To 11
                        monthlyLimitedDisplacedElectricity(monthCount) +=
                            fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Monthly)(monthCount)

                        monthlyElecSuppliedForPumpAndFan(monthCount) +=
                            fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Monthly)(monthCount)
                    Next
                Case tpdxEnums.FuelType.GridSuppliedElectricity
                    resultsHolder.GridSuppliedElectricityResult +=
                        fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                    ' Monthly grid-supplied electricity is the first part of the monthly cap used
                    ' in the Scotland correction.
                    For monthCount = 0 To 11
                        monthlyElectricity(monthCount) +=
                            fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Monthly)(monthCount)
                    Next
                Case tpdxEnums.FuelType.LPG : resultsHolder.LPGResult +=
                        fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.ManufacturedSmokelessFuel
                    resultsHolder.ManufacturedSmokelessFuelResult +=
                    fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.MineralOilGasOil_Kerosene : resultsHolder.DualFuelResult +=
                        fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.NaturalGas : resultsHolder.NaturalGasResult +=
                        fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                Case tpdxEnums.FuelType.WasteHeat : resultsHolder.WasteHeatResult +=
                        fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
            End Select

            ' District heating is tested outside the Select, so a type can count here as well as
            ' in a case above. When there are several district sources, the factor from the last
            ' one is kept.
            If (tpdxEnums.FuelIsDistrictHeating(fuelSource.Type)) Then
                resultsHolder.DistrictHeatingResult +=
                    fs.ResultSet.GetConsumptionByFuelSource(fuelSource, ResultTimeStepType.Annual).GetValue(0)
                resultsHolder.DistrictHeatingPrimaryEnergyFactor = fuelSource.AnnualPEFactor
            End If
        Next

        ' These end-use totals are assigned with "=", not added with "+=", so they show only this
        ' FileSet, while the fuel totals above add onto what the holder already contains.
        resultsHolder.HeatResult =
            fs.ResultSet.Heating.SumResults(ResultTimeStepType.Annual)(0)
        resultsHolder.CoolResult =
            fs.ResultSet.Cooling.SumResults(ResultTimeStepType.Annual)(0)
        resultsHolder.DHWResult =
            fs.ResultSet.DHW.SumResults(ResultTimeStepType.Annual)(0)
        resultsHolder.LightResult =
            fs.ResultSet.Lighting.SumResults(ResultTimeStepType.Annual)(0)
        resultsHolder.EquipResult =
            fs.ResultSet.Equipment.SumResults(ResultTimeStepType.Annual)(0)
        ' Monthly equipment consumption is kept as the second part of the Scotland monthly cap.
        For i = 0 To 11
            monthlyHVACCHPCorrection(i) =
            fs.ResultSet.Equipment.SumResults(ResultTimeStepType.Monthly)(i)
        Next

        'Changes to auxillary for RIP17 - need to select different case for reference model
        'RIP17 AdjustAuxForNewSolarPhotovoltaicGuidance
        If analysis = EPCAnalysis.Reference Then
            ' A Reference analysis reads the separate AuxiliaryReference series. Every other
            ' analysis reads Auxiliary.
            resultsHolder.AuxResult =
                fs.ResultSet.AuxiliaryReference.SumResults(ResultTimeStepType.Annual)(0)
        Else
            resultsHolder.AuxResult =
                fs.ResultSet.Auxiliary.SumResults(ResultTimeStepType.Annual)(0)
        End If

        Dim item As DemandItem

        ' Only heating and cooling demand items are added up. Any other demand type is ignored.
        For Each item In fs.ResultSet.Demand
            Select Case item.Type
                Case DemandType.Heating : resultsHolder.HeatDemandResult += item.AnnualValue
                Case DemandType.Cooling : resultsHolder.CoolDemandResult += item.AnnualValue
            End Select
        Next

        resultsHolder.SHWResult +=
            fs.ResultSet.SolarPanel.SumResults(ResultTimeStepType.Annual)(0)

        Dim ri As ResultItem

        'Changes to the electrical consumption
        'This is done here so that we can combine the Electricity so that we
        'only process it once.  This solves a issue where the electricity could be adjusted
        'multiple times.  Once for each FileSet.

        For Each ri In fs.ResultSet.DisplacedElectricity.Collection
            ' Each displaced-electricity item is added by component type to both the annual total
            ' and the monthly array. Components other than PV, turbine and CHP are skipped.
            Select Case ri.ComponentType
                Case ResultComponentType.PVPanel
                    resultsHolder.PVResult += ri.AnnualValue
                    'RIP18 Calculate PV by month
                    For monthCount = 0 To 11
                        monthlyPV(monthCount) += ri.MonthlyValues(monthCount)
                    Next
                Case ResultComponentType.Turbine
                    resultsHolder.TurbineResult += ri.AnnualValue
                    'RIP18 Calculate Turbine by month
                    For monthCount = 0 To 11
                        monthlyTurbine(monthCount) += ri.MonthlyValues(monthCount)
                    Next


                    'Code to calculate CHP in BRUKL file, using bruklCHPIntegration marked V values multiplied by the Configurable constant
                Case ResultComponentType.CHP
                    resultsHolder.CHPResult += ri.AnnualValue
                    For monthCount = 0 To 11
                        monthlyCHP(monthCount) += ri.MonthlyValues(monthCount)
                    Next

            End Select
        Next

        ' Heat pump heating and hot water consumption is added onto any value the holder already
        ' has.
        resultsHolder.HeatPumpResult +=
            fs.ResultSet.GetHeatPumpHeatingDHWConsumption()

        'Divide all the reults by the total floor area
        'Following in the Appendix of 2013 guide
        resultsHolder.AnthraciteResult = resultsHolder.AnthraciteResult / 1000 / totalFloorArea
        ' Each total becomes value / 1000 / area. For example, 50000 over 100 m² gives 0.5.
        ' Because these are Double values, a zero area gives Infinity or NaN rather than an
        ' exception.
        resultsHolder.BiogasResult = resultsHolder.BiogasResult / 1000 / totalFloorArea
        resultsHolder.BiomassResult = resultsHolder.BiomassResult / 1000 / totalFloorArea
        resultsHolder.CoalResult = resultsHolder.CoalResult / 1000 / totalFloorArea
        resultsHolder.FuelOilResult = resultsHolder.FuelOilResult / 1000 / totalFloorArea
        resultsHolder.GridDisplacedElectricityLimitedResult = resultsHolder.GridDisplacedElectricityLimitedResult / 1000 / totalFloorArea
        resultsHolder.GridDisplacedElectricityUnlimitedResult = resultsHolder.GridDisplacedElectricityUnlimitedResult / 1000 / totalFloorArea
        resultsHolder.GridSuppliedElectricityResult = resultsHolder.GridSuppliedElectricityResult / 1000 / totalFloorArea
        resultsHolder.LPGResult = resultsHolder.LPGResult / 1000 / totalFloorArea
        resultsHolder.ManufacturedSmokelessFuelResult = resultsHolder.ManufacturedSmokelessFuelResult / 1000 / totalFloorArea
        resultsHolder.DualFuelResult = resultsHolder.DualFuelResult / 1000 / totalFloorArea
        resultsHolder.NaturalGasResult = resultsHolder.NaturalGasResult / 1000 / totalFloorArea
        resultsHolder.WasteHeatResult = resultsHolder.WasteHeatResult / 1000 / totalFloorArea
        resultsHolder.DistrictHeatingResult = resultsHolder.DistrictHeatingResult / 1000 / totalFloorArea
        resultsHolder.HeatPumpResult = resultsHolder.HeatPumpResult / 1000 / totalFloorArea
        resultsHolder.HeatResult = resultsHolder.HeatResult / 1000 / totalFloorArea
        resultsHolder.CoolResult = resultsHolder.CoolResult / 1000 / totalFloorArea
        resultsHolder.DHWResult = resultsHolder.DHWResult / 1000 / totalFloorArea
        resultsHolder.LightResult = resultsHolder.LightResult / 1000 / totalFloorArea
        resultsHolder.AuxResult = resultsHolder.AuxResult / 1000 / totalFloorArea
        resultsHolder.EquipResult = resultsHolder.EquipResult / 1000 / totalFloorArea
        resultsHolder.HeatDemandResult = resultsHolder.HeatDemandResult / 1000 / totalFloorArea
        resultsHolder.CoolDemandResult = resultsHolder.CoolDemandResult / 1000 / totalFloorArea
        resultsHolder.CHPResult = resultsHolder.CHPResult / 1000 / totalFloorArea
        'Divide the PV and SHW and wind by the totalfloorarea - shellAndCoreFloorarea since this is zero in NRIA
        resultsHolder.PVResult = resultsHolder.PVResult / 1000 / shellAndCoreFloorArea
        ' If shellAndCoreFloorArea is zero, these three become Infinity, or NaN when their sums
        ' are also zero.
        resultsHolder.SHWResult = resultsHolder.SHWResult / 1000 / shellAndCoreFloorArea
        resultsHolder.TurbineResult = resultsHolder.TurbineResult / 1000 / shellAndCoreFloorArea

        'Logic depending on the country
        Select Case Country
            ' In Scotland, limited displaced electricity in a month may not be more than grid
            ' electricity plus equipment for that month. For example, displaced 300 against 200 +
            ' 50 gives a factor of 250/300 ≈ 0.833, so the month drops to 250.
            Case CountryType.Scotland
                'Following the NRIA issue 29.09.2015
                'C12.2 Correction of Sct electricity
                For monthCount = 0 To 11
                    If monthlyLimitedDisplacedElectricity(monthCount) > (monthlyElectricity(monthCount) + monthlyHVACCHPCorrection(monthCount)) Then
                        Dim correctionFactor =
                            (monthlyElectricity(monthCount) _
                            + monthlyHVACCHPCorrection(monthCount)) _
                            / monthlyLimitedDisplacedElectricity(monthCount)
                        monthlyLimitedDisplacedElectricity(monthCount) *= correctionFactor
                        For Each ri In fs.ResultSet.DisplacedElectricityLimited.Collection
                            ' The scaled value is written into each limited item's MonthlySum for
                            ' that month. MonthlyValues is left as it was.
                            ri.MonthlySum(monthCount) = ri.MonthlyValues(monthCount) * correctionFactor
                        Next
                    End If
                Next
                ' The four annual totals are reset and then rebuilt from the monthly arrays. This
                ' replaces the values already divided above, so the arrays here still hold
                ' unscaled raw sums.
                resultsHolder.GridDisplacedElectricityLimitedResult = 0
                resultsHolder.PVResult = 0
                resultsHolder.TurbineResult = 0
                resultsHolder.CHPResult = 0

                ' PV, turbine and CHP are rebuilt from their monthly sums, which the correction
                ' does not scale. Only the displaced-electricity total takes the capped months.
                For monthCount = 0 To 11
                    resultsHolder.GridDisplacedElectricityLimitedResult += monthlyLimitedDisplacedElectricity(monthCount)
                    resultsHolder.PVResult += monthlyPV(monthCount)
                    resultsHolder.TurbineResult += monthlyTurbine(monthCount)
                    resultsHolder.CHPResult += monthlyCHP(monthCount)
                Next

                ' The rebuilt raw sums need the same 1/1000 and area scaling again. Displaced
                ' electricity and CHP use total floor area, while PV and turbine use
                ' shellAndCoreFloorArea.
                resultsHolder.GridDisplacedElectricityLimitedResult = resultsHolder.GridDisplacedElectricityLimitedResult / 1000 / totalFloorArea
                resultsHolder.CHPResult = resultsHolder.CHPResult / 1000 / totalFloorArea
                resultsHolder.PVResult = resultsHolder.PVResult / 1000 / shellAndCoreFloorArea
                resultsHolder.TurbineResult = resultsHolder.TurbineResult / 1000 / shellAndCoreFloorArea
            ' England and Wales keep the values from the general scaling step with no further
            ' change.
            Case CountryType.England, CountryType.Wales
            Case Else
                ' Any other country stops the calculation with an exception instead of returning
                ' unadjusted figures.
                Throw New NotImplementedException
        End Select
    End Sub

    ''' <summary>
    ''' Adds one HVAC member's monthly fan and pump energy for a zone. Slots 0 to 11 hold the
    ''' unmonitored months and slots 12 to 23 the monitored ones, so both arrays need at least 24
    ''' elements.
    ''' </summary>
    Private Sub TallyUpFanAndPumpEnergy(ByRef fAuxFan() As Double,
                                        ByRef fAuxPump() As Double,
                                        HVACMonitoring As Boolean,
                                        ppd As Double,
                                        _member As HVACSystemMember,
                                        ukZone As Zone)

        Dim dActFloorArea = ukZone.Area
        Dim dActFPS = ukZone.ActualFPS

        'HelperClasses.Sys_Heat_T_Hours
        'Returns hours that are based on the active usage
        Dim sht = Sys_Heat_T_HoursLookupv2021(ukZone.ActivityID)
        Dim iActiveHrs As Integer

        If Not sht Is Nothing Then

            For m = 0 To 11
                'Number of active hours
                iActiveHrs = sht.bl(m)

                ' Fan energy is hours × the zone's ActualFPS × multiplicity. For example, 200 h ×
                ' 1.5 × 2 = 600. Pump energy also multiplies by zone area and ppd.
                Dim dFanEnergy = iActiveHrs * dActFPS * _member.Multiplicity
                Dim dPumpEnergy = iActiveHrs * dActFloorArea * ppd * _member.Multiplicity

                ' The monitoring flag only decides which half of each array receives the values.
                ' The amounts are the same in both cases.
                If HVACMonitoring Then
                    fAuxFan(m + 12) += dFanEnergy
                    fAuxPump(m + 12) += dPumpEnergy
                Else
                    'Adjust the fan and pump value based on HVAC = No
                    fAuxFan(m) += dFanEnergy
                    fAuxPump(m) += dPumpEnergy
                End If
            Next
        End If
    End Sub

#End Region

End Class
