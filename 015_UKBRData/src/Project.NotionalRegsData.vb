' Computes the notional building's results and writes them into the notional building-data record,
' which is the BRUKL one by default or the EPC one when isbrukl is False. A first pass over the
' project zones adds up floor area, scaled by each zone's system multiplicity, and writes rounded
' per-activity areas into the ACT_AREA string. A second pass over the source sets forms
' area-weighted means of the notional surface values. Monthly auxiliary fan and pump energy is
' then built from the template systems and stored in fs.ResultSet before that result set's annual
' totals are read. Those totals are divided by 1000 and by floor area to give the per-m2 fields,
' and notional CO2 per m2 is scaled by a modular-building factor to set TER, plus TYR in the EPC
' case.
Partial Public Class Project
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Reads zone areas from Building, systems from fs.TPDxTemplate and annual results from
    ''' fs.ResultSet, so the result set must already hold the notional run's results. Every handled
    ''' system member also looks up its zone GUID in fs.ParentRun.ActualFileSet, so that actual
    ''' template must contain the same zones.
    ''' </summary>
    Public Sub UpdateNotionalRegsData(ByVal fs As FileSet, Optional ByVal isbrukl As Boolean = True)

        'Reference the appropriate section in the project which is being asked for
        'THIS IS WHERE YOU HAVE TO GET CAREFUL

        Dim totalArea As Double = 0.0#
        Dim buildingData As BRUKL_BUILDING_DATA
        ' The same flag picks the record that receives KGPerM2_CO2 and TER at the end, so both
        ' ends of the method write to the same dataset.
        If isbrukl = True Then
            buildingData = BRUKLData.Building_DataNotional
        Else
            buildingData = EPCData.Building_DataNotional
        End If

        'Assign all the result variables as singles

        Dim fuelAnthracite, fuelBioGas, fuelBiomass, fuelCoal, fuelOil, fuelDisplaced, fuelSupplyElec, fuelLPG, fuelSmokeless, fuelDualFuel, fuelNaturalGas, fuelWasteHeat, fuelDistrictHeating As Single

        Dim heatConsumption, coolConsumption, dhwConsumption, lightConsumption, auxConsumption As Single

        Dim displacedElectricity, equipConsumption, heatDemand, coolDemand, demandAll, consumptionAll As Single

        ' Running sums of notional external area and of three area-weighted values; as locals
        ' declared without an initialiser they start at zero.
        Dim areaExt, sumWPerK, sumWPerM2K, sumAlpha As Double

        Dim notionalCO2 As Single

        'Calculate the building figures and assign them to the Building_Data section
        With buildingData

            'Zero the sum variables
            Dim anActivity As Double = 0.0#
            Dim se As Integer = 1
            ' Has 317 slots, indices 0 to 316, one for each activity ID from 1000 to 1316;
            ' activity 1042 goes to slot 42.
            Dim actareas(316) As Double

            'Iterate through the zones for the notional results
            For Each ss As SourceSet In Building.SourceSets

                For Each zn As Zone In ss.Zones

                    ' A zone whose activity falls outside 1000 to 1316 adds nothing to either the
                    ' total area or the activity areas.
                    If (zn.ActivityID >= 1000) And (zn.ActivityID <= 1316) Then

                        ' A zone whose template entry has no system, or whose system is excluded
                        ' from export, is also left out of both area sums.
                        If Not fs.TPDxTemplate.ZoneByGUID(zn.GUID).System Is Nothing Then

                            If Not fs.TPDxTemplate.ZoneByGUID(zn.GUID).System.ExcludeFromExport Then
                                'Get the system multiplicity
                                se = fs.TPDxTemplate.ZoneByGUID(zn.GUID).System.Multiplicity

                                ' The total keeps fractions: a 10.4 m2 zone whose system has
                                ' multiplicity 2 adds 20.8.
                                totalArea += zn.Area * se

                                'must do the same for activities as ABC in VBA

                                actareas(zn.ActivityID - 1000) += System.Math.Round(zn.Area * se)

                                ' Rounding is done per zone, so the 20.8 above adds 21. Math.Round
                                ' defaults to round-half-to-even, so 2.5 becomes 2 and 3.5 becomes
                                ' 4.
                                anActivity += System.Math.Round(zn.Area * se)

                            End If

                        End If


                    End If

                Next

            Next

            'To maintain ABC model only ever defined by whole m2, perform some floor area juggling to neutralise effect of rounding up actual zone areas
            'Start by working out difference between sum of floored activity areas and total notional area
            Dim actareascomparison As Double = System.Math.Round(totalArea) - anActivity
            'If this is not zero...
            If actareascomparison <> 0 Then
                'Get name of largest current activity (i.e. the one most likely to be do the function would do the construction calcs)
                Dim maxVal As Double = 0.0#
                ' Example: two 10.4 m2 zones with different activities give a rounded total of 21
                ' but activity areas of 10 + 10 = 20, so the difference of 1 goes to one of them.
                ' If no slot is positive, maxIndex stays 0 and slot 0 (activity 1000) takes the
                ' difference.
                Dim maxIndex As Integer = 0
                For index As Integer = 0 To 316
                    If actareas(index) > 0 Then
                        ' The strict comparison means that when several slots tie for largest, the
                        ' lowest activity ID takes the difference.
                        If actareas(index) > maxVal Then
                            maxVal = actareas(index)
                            maxIndex = index
                        End If
                    End If
                Next
                'Shunt total difference to largest activity area
                actareas(maxIndex) += actareascomparison
            End If

            'Floor areas done, no make string for floor area vars
            .ACT_AREA = "{"

            'Build string variables for activity areas from the array using the comparison
            For index As Integer = 0 To 316
                ' Only positive slots are written, as "ID, area" pairs, which gives a string such
                ' as {1005, 21, 1042, 10}.
                If actareas(index) > 0 Then
                    ' Last() returns the final character, so a separator goes before each pair
                    ' except the first one after the opening brace.
                    If .ACT_AREA.Last() <> "{" Then
                        .ACT_AREA &= ", "
                    End If
                    ' The areas are already whole numbers at this point, so CInt only changes the
                    ' type.
                    .ACT_AREA &= (index + 1000) & ", " & CInt(actareas(index))
                End If
            Next

            'Terminate array string
            .ACT_AREA &= "}"

            'Add in the rest of the bits
            .ANALYSIS = epcAnalysis.NOTIONAL

            'Get the sums and means for the notional surfaces by iterating through the sourcesets

            For Each src As SourceSet In Building.SourceSets

                ' The divisor and the three weighted sums all use NotionalAreaExt.
                areaExt += src.NotionalAreaExt
                ' Each sum is weighted by the source set's notional external area. Example: sets
                ' of 100 m2 at 0.3 and 50 m2 at 0.6 give (30 + 30) / 150 = 0.4.
                sumWPerK += (src.NotionalAreaExt * src.NotionalWPerK)
                sumWPerM2K += (src.NotionalAreaExt * src.NotionalWPerM2K)
                sumAlpha += (src.NotionalAreaExt * src.NotionalAlpha)

            Next

            ' A building with no external area reports 0, as alpha does below.
            Dim buildingWPerK As Double = If(areaExt = 0, 0.0, sumWPerK / areaExt)
            Dim buildingWPerM2K As Double = If(areaExt = 0, 0.0, sumWPerM2K / areaExt)
            Dim buildingAlpha As Double
            If areaExt = 0 Then
                buildingAlpha = 0.0#
            Else
                buildingAlpha = sumAlpha / areaExt
            End If

            ' AREA holds the unrounded total, whereas the pairs in ACT_AREA add up to its rounded
            ' value.
            .AREA = totalArea

            .AREA_EXT = areaExt

            .WEATHER = Building.WeatherFile

            'The q50 ...
            .Q50_INF = 5

            .BUILDING_WPerK = buildingWPerK
            .BUILDING_WPerM2K = buildingWPerM2K
            .BUILDING_ALPHA = buildingAlpha

            ' These per-m2 fields are set to zero here and then overwritten through buildingData
            ' further down, except PVS, WIND, CHP, SES and HEAT_PUMP, which are zeroed again
            ' there. KGPerM2_CO2 is written through BRUKLData or EPCData instead.
            .KWHPerM2_HEAT = 0.0#
            .KWHPerM2_COOL = 0.0#
            .KWHPerM2_AUX = 0.0#
            .KWHPerM2_LIGHT = 0.0#
            .KWHPerM2_DHW = 0.0#
            .KWHPerM2_EQUP = 0.0#
            .KWHPerM2_NATGAS = 0.0#
            .KWHPerM2_LPG = 0.0#
            .KWHPerM2_BIOGAS = 0.0#
            .KWHPerM2_OIL = 0.0#
            .KWHPerM2_COAL = 0.0#
            .KWHPerM2_ANTHRACITE = 0.0#
            .KWHPerM2_SMOKELESS = 0.0#
            .KWHPerM2_DUELFUEL = 0.0#
            .KWHPerM2_BIOMASS = 0.0#
            .KWHPerM2_SUPELEC = 0.0#
            .KWHPerM2_WASTEHEAT = 0.0#
            .KWHPerM2_DISTRICT_HEATING = 0.0#
            .KWHPerM2_DISP = 0.0#
            .KWHPerM2_PVS = 0.0#
            .KWHPerM2_WIND = 0.0#
            .KWHPerM2_CHP = 0.0#
            .KWHPerM2_SES = 0.0#
            .KWHPerM2_HEAT_PUMP = 0.0#
            .KWHPerM2_HEAT_DEMAND = 0.0#
            .KWHPerM2_COOL_DEMAND = 0.0#
            .KWHPerM2_DEMAND_ALL = 0.0#
            .KWHPerM2_CONSUM_ALL = 0.0#
            .KGPerM2_CO2 = 0.0#

        End With

        'Assign all the result variables as singles

        fuelAnthracite = 0.0
        fuelBioGas = 0.0
        fuelBiomass = 0.0
        fuelCoal = 0.0
        fuelOil = 0.0
        fuelDisplaced = 0.0
        fuelSupplyElec = 0.0
        fuelLPG = 0.0
        fuelSmokeless = 0.0
        fuelDualFuel = 0.0
        fuelNaturalGas = 0.0
        fuelWasteHeat = 0.0
        fuelDistrictHeating = 0.0
        heatConsumption = 0.0
        coolConsumption = 0.0
        dhwConsumption = 0.0
        lightConsumption = 0.0
        auxConsumption = 0.0

        ' The loops below write monthly sums into entries 0 to 11, and each whole array is then
        ' passed to the result set.
        Dim auxFanMonthly(23) As Single
        Dim auxPumpMonthly(23) As Single

        displacedElectricity = 0.0
        equipConsumption = 0.0
        heatDemand = 0.0
        coolDemand = 0.0
        demandAll = 0.0
        consumptionAll = 0.0

        'Work out the monthly auxiliary fan and pump energy from the notional systems
        For Each sysItem As TPDx.HVACSystem In fs.TPDxTemplate.Systems

            ' An excluded system adds no auxiliary energy. System types not named in the Select
            ' cases are skipped as well.
            If Not sysItem.ExcludeFromExport Then

                Dim pumpPower As Double = 0.0#

                Select Case sysItem.Type

                    ' For extract-only systems, both fan and pump energy are scaled by the
                    ' member's own multiplicity.
                    Case TPDx.tpdxEnums.SystemType.sysExtractOnly

                        For Each member As TPDx.sysExtractOnlyMember In sysItem.Members

                            pumpPower = 0.0#
                            Dim tpdxZone As TPDx.Zone = member.Zone
                            ' Pump power comes from the system serving the same zone GUID in the
                            ' actual model, while fan power and area come from the notional zone.
                            Dim actualSystem As TPDx.HVACSystem = fs.ParentRun.ActualFileSet.TPDxTemplate.ZoneByGUID(tpdxZone.GUID).System

                            If Not actualSystem Is Nothing Then
                                ' CType throws InvalidCastException if RegsObject is not a
                                ' BRUKL_System. Any pump-power type not listed below leaves
                                ' pumpPower at 0.
                                Select Case CType(actualSystem.RegsObject, TPDx.BRUKL_System).HVACType.GetPumpPowerType()
                                    Case TPDx.enumPumpPower.None
                                        pumpPower = 0.0#
                                    Case TPDx.enumPumpPower.LTHWOnly
                                        pumpPower = 0.3
                                    Case TPDx.enumPumpPower.BothLTHWAndCHW
                                        pumpPower = 0.9
                                End Select
                            Else
                                ' When the actual zone has no system, pumpPower stays 0, so only
                                ' fan energy accrues for this member.
                                Console.WriteLine("Warning: system not found for zone " & tpdxZone.Name)
                            End If

                            Dim notionalZone As Zone = Building.GetZoneByGUID(tpdxZone.GUID)
                            Dim fanPower As Double = notionalZone.NotionalFPS
                            Dim zoneArea As Double = notionalZone.Area
                            ' If no hours are found for the activity, this member adds nothing in
                            ' any month.
                            Dim hours As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(notionalZone.ActivityID)

                            If Not hours Is Nothing Then
                                For month As Integer = 0 To 11
                                    Dim monthHours As Integer = hours.az(month)
                                    ' Example: 200 hours × fan power 1.5 × multiplicity 2 adds
                                    ' 600. For a 50 m2 zone with pump power 0.3, the pump figure
                                    ' is 200 × 50 × 0.3 × 2 = 6000.
                                    Dim fanEnergy As Double = monthHours * fanPower * member.Multiplicity
                                    Dim pumpEnergy As Double = monthHours * zoneArea * pumpPower * member.Multiplicity
                                    auxFanMonthly(month) += fanEnergy
                                    auxPumpMonthly(month) += pumpEnergy
                                Next
                            End If

                        Next

                    ' For these four air-system types, energy is scaled by the system's
                    ' multiplicity rather than the member's.
                    Case TPDx.tpdxEnums.SystemType.SystemFullAir, TPDx.tpdxEnums.SystemType.sysMixedMode, TPDx.tpdxEnums.SystemType.SystemSupplyExtract, TPDx.tpdxEnums.SystemType.sysDisplacementVent

                        For Each member As TPDx.HVACSystemMember In sysItem.Members

                            pumpPower = 0.0#
                            Dim tpdxZone As TPDx.Zone = member.Zone
                            Dim notionalZone As Zone = Building.GetZoneByGUID(tpdxZone.GUID)
                            Dim zoneArea As Double = notionalZone.Area
                            Dim fanPower As Double = notionalZone.NotionalFPS
                            Dim actualSystem As TPDx.HVACSystem = fs.ParentRun.ActualFileSet.TPDxTemplate.ZoneByGUID(tpdxZone.GUID).System

                            If Not actualSystem Is Nothing Then
                                Select Case actualSystem.Type
                                    ' Actual systems of the local-electric or local-fuel type get
                                    ' zero pump power without RegsObject being read.
                                    Case TPDx.tpdxEnums.SystemType.SystemLocalElectric, TPDx.tpdxEnums.SystemType.SystemLocalFuel
                                        pumpPower = 0.0#
                                    Case Else
                                        Select Case CType(actualSystem.RegsObject, TPDx.BRUKL_System).HVACType.GetPumpPowerType()
                                            Case TPDx.enumPumpPower.None
                                                pumpPower = 0.0#
                                            Case TPDx.enumPumpPower.LTHWOnly
                                                pumpPower = 0.3
                                            Case TPDx.enumPumpPower.BothLTHWAndCHW
                                                pumpPower = 0.9
                                        End Select
                                End Select
                            Else
                                Console.WriteLine("Warning: system not found for zone " & tpdxZone.Name)
                            End If

                            Dim hours As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(notionalZone.ActivityID)

                            If Not hours Is Nothing Then
                                For month As Integer = 0 To 11
                                    Dim monthHours As Integer = hours.az(month)
                                    Dim fanEnergy As Double = monthHours * fanPower * sysItem.Multiplicity
                                    Dim pumpEnergy As Double = monthHours * zoneArea * pumpPower * sysItem.Multiplicity
                                    auxPumpMonthly(month) += pumpEnergy
                                    auxFanMonthly(month) += fanEnergy
                                Next
                            End If

                        Next

                    ' Natural-vent members add pump energy only. Fan energy for them is not
                    ' computed.
                    Case TPDx.tpdxEnums.SystemType.sysNatVent

                        For Each member As TPDx.sysNatVentMember In sysItem.Members

                            pumpPower = 0.0#
                            Dim tpdxZone As TPDx.Zone = member.Zone
                            Dim notionalZone As Zone = Building.GetZoneByGUID(tpdxZone.GUID)
                            Dim zoneArea As Double = notionalZone.Area
                            Dim actualSystem As TPDx.HVACSystem = fs.ParentRun.ActualFileSet.TPDxTemplate.ZoneByGUID(tpdxZone.GUID).System

                            If Not actualSystem Is Nothing Then
                                Select Case CType(actualSystem.RegsObject, TPDx.BRUKL_System).HVACType.GetPumpPowerType()
                                    Case TPDx.enumPumpPower.None
                                        pumpPower = 0.0#
                                    Case TPDx.enumPumpPower.LTHWOnly
                                        pumpPower = 0.3
                                    Case TPDx.enumPumpPower.BothLTHWAndCHW
                                        pumpPower = 0.9
                                End Select
                            Else
                                Console.WriteLine("Warning: system not found for zone " & tpdxZone.Name)
                            End If

                            Dim hours As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(notionalZone.ActivityID)

                            If Not hours Is Nothing Then
                                For month As Integer = 0 To 11
                                    Dim pumpEnergy As Double = hours.az(month) * zoneArea * pumpPower * member.Multiplicity
                                    auxPumpMonthly(month) += pumpEnergy
                                Next
                            End If

                        Next

                End Select

            End If

        Next

        ' These arrays are stored before the result set's SBEM auxiliary totals are read further
        ' down.
        fs.ResultSet.SetSBEMAuxFan(auxFanMonthly)
        fs.ResultSet.SetSBEMAuxPump(auxPumpMonthly)

        'Work out fuel totals ....

        For fuelIndex As Integer = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1

            Dim resSource As TPDx.FuelSource = fs.TPDxTemplate.Plantroom.FuelSources(fuelIndex)

            Select Case resSource.Type
                Case TPDx.tpdxEnums.FuelType.Anthracite

                    fuelAnthracite += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)

                Case TPDx.tpdxEnums.FuelType.Biogas

                    fuelBioGas += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)

                Case TPDx.tpdxEnums.FuelType.Biomass

                    fuelBiomass += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)

                Case TPDx.tpdxEnums.FuelType.Coal

                    fuelCoal += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)

                Case TPDx.tpdxEnums.FuelType.FuelOil

                    fuelOil += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)

                Case TPDx.tpdxEnums.FuelType.GridDisplacedElectricity

                    fuelDisplaced += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)

                Case TPDx.tpdxEnums.FuelType.GridSuppliedElectricity

                    fuelSupplyElec += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)

                Case TPDx.tpdxEnums.FuelType.LPG

                    fuelLPG += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)

                Case TPDx.tpdxEnums.FuelType.ManufacturedSmokelessFuel

                    fuelSmokeless += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)

                Case TPDx.tpdxEnums.FuelType.MineralWood

                    ' MineralWood sources accumulate into fuelDualFuel, which is later written to
                    ' KWHPerM2_DUELFUEL.
                    fuelDualFuel += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)

                Case TPDx.tpdxEnums.FuelType.NaturalGas

                    fuelNaturalGas += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)

                Case TPDx.tpdxEnums.FuelType.WasteHeat

                    fuelWasteHeat += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)

                Case TPDx.tpdxEnums.FuelType.DistrictHeating

                    fuelDistrictHeating += fs.ResultSet.ConsumptionByFuelSource(resSource, ResultTimeStepType.Annual)(0)
            End Select
        Next

        Dim auxFan As Double = 0.0#

        Dim auxPump As Double = 0.0#

        ' The heating, cooling, DHW, lighting, displaced-electricity and equipment totals below
        ' are each plain sums of AnnualValue over their collection.
        For Each newResult As ResultItem In fs.ResultSet.Heating

            heatConsumption += newResult.AnnualValue

        Next

        For Each newResult As ResultItem In fs.ResultSet.Cooling

            coolConsumption += newResult.AnnualValue

        Next

        For Each newResult As ResultItem In fs.ResultSet.DHW

            dhwConsumption += newResult.AnnualValue

        Next

        For Each newResult As ResultItem In fs.ResultSet.Lighting

            lightConsumption += newResult.AnnualValue

        Next

        ' Auxiliary items are split into fan and pump totals by component type. Items of any other
        ' type are dropped.
        For Each newResult As ResultItem In fs.ResultSet.Auxiliary

            Select Case newResult.ComponentType

                Case ResultComponentType.Fan

                    auxFan += newResult.AnnualValue

                Case ResultComponentType.Pump

                    auxPump += newResult.AnnualValue

            End Select

        Next

        For Each newResult As ResultItem In fs.ResultSet.DisplacedElectricity

            displacedElectricity += newResult.AnnualValue

        Next

        For Each newResult As ResultItem In fs.ResultSet.Equipment

            equipConsumption += newResult.AnnualValue

        Next

        ' Only heating and cooling demand items are counted.
        For Each newResult As DemandItem In fs.ResultSet.Demand

            Select Case newResult.type

                Case DemandType.Heating

                    heatDemand += newResult.AnnualValue

                Case DemandType.Cooling

                    coolDemand += newResult.AnnualValue

            End Select

        Next

        'Extra feature added to allow user to decide whether to run exceptions on calculation
        If System.Windows.Forms.Application.UserAppDataRegistry.GetValue("FanCalc", False) Then

            ' When the FanCalc value is true, the fan part comes from the summed auxiliary result
            ' items. If the value is absent, GetValue returns the False default.
            auxConsumption += auxFan

        Else

            ' Otherwise the fan part is the result set's SBEM monitored plus unmonitored fan
            ' totals.
            auxConsumption += (fs.ResultSet.SBEMAuxFanMon + fs.ResultSet.SBEMAuxFanNoMon)

        End If
        'Extra feature added to allow user to decide whether to run exceptions on calculation
        If System.Windows.Forms.Application.UserAppDataRegistry.GetValue("PumpCalc", False) Then

            ' The PumpCalc value makes the same choice for pumps, between summed result items and
            ' the SBEM pump totals.
            auxConsumption += auxPump
        Else
            auxConsumption += (fs.ResultSet.SBEMAuxPumpMon + fs.ResultSet.SBEMAuxPumpNoMon)

        End If

        ' The result set receives the same unrounded area that is used as the divisor below.
        fs.ResultSet.FloorArea = totalArea
        'Get the notional values per m2
        fuelAnthracite = fuelAnthracite / 1000 / totalArea
        ' Each total is divided by 1000 and then by floor area. Example: 250000 over 500 m2 gives
        ' 0.5. Results are held as Single.
        fuelBioGas = fuelBioGas / 1000 / totalArea
        fuelBiomass = fuelBiomass / 1000 / totalArea
        fuelCoal = fuelCoal / 1000 / totalArea
        fuelOil = fuelOil / 1000 / totalArea
        fuelDisplaced = fuelDisplaced / 1000 / totalArea
        fuelSupplyElec = fuelSupplyElec / 1000 / totalArea
        fuelLPG = fuelLPG / 1000 / totalArea
        fuelSmokeless = fuelSmokeless / 1000 / totalArea
        fuelDualFuel = fuelDualFuel / 1000 / totalArea
        fuelNaturalGas = fuelNaturalGas / 1000 / totalArea
        fuelWasteHeat = fuelWasteHeat / 1000 / totalArea
        fuelDistrictHeating = fuelDistrictHeating / 1000 / totalArea

        heatConsumption = heatConsumption / 1000 / totalArea
        coolConsumption = coolConsumption / 1000 / totalArea
        dhwConsumption = dhwConsumption / 1000 / totalArea
        lightConsumption = lightConsumption / 1000 / totalArea
        auxConsumption = auxConsumption / 1000 / totalArea

        displacedElectricity = displacedElectricity / 1000 / totalArea
        equipConsumption = equipConsumption / 1000 / totalArea

        heatDemand = heatDemand / 1000 / totalArea
        coolDemand = coolDemand / 1000 / totalArea

        ' Total demand is the sum of the two per-m2 demand values just computed.
        demandAll = heatDemand + coolDemand

        ' Total consumption leaves out equipment and displaced electricity, which are reported in
        ' their own fields.
        consumptionAll = heatConsumption + coolConsumption + dhwConsumption + lightConsumption + auxConsumption

        buildingData.KWHPerM2_HEAT = heatConsumption
        buildingData.KWHPerM2_COOL = coolConsumption
        buildingData.KWHPerM2_AUX = auxConsumption
        buildingData.KWHPerM2_LIGHT = lightConsumption
        buildingData.KWHPerM2_DHW = dhwConsumption
        buildingData.KWHPerM2_EQUP = equipConsumption
        buildingData.KWHPerM2_NATGAS = fuelNaturalGas
        buildingData.KWHPerM2_LPG = fuelLPG
        buildingData.KWHPerM2_BIOGAS = fuelBioGas
        buildingData.KWHPerM2_OIL = fuelOil
        buildingData.KWHPerM2_COAL = fuelCoal
        buildingData.KWHPerM2_ANTHRACITE = fuelAnthracite
        buildingData.KWHPerM2_SMOKELESS = fuelSmokeless
        buildingData.KWHPerM2_DUELFUEL = fuelDualFuel
        buildingData.KWHPerM2_BIOMASS = fuelBiomass
        buildingData.KWHPerM2_SUPELEC = fuelSupplyElec
        buildingData.KWHPerM2_WASTEHEAT = fuelWasteHeat
        buildingData.KWHPerM2_DISTRICT_HEATING = fuelDistrictHeating
        buildingData.KWHPerM2_DISP = fuelDisplaced
        ' These five fields are always written as zero by this method.
        buildingData.KWHPerM2_PVS = 0.0#
        buildingData.KWHPerM2_WIND = 0.0#
        buildingData.KWHPerM2_CHP = 0.0#
        buildingData.KWHPerM2_SES = 0.0#
        buildingData.KWHPerM2_HEAT_PUMP = 0.0#
        buildingData.KWHPerM2_HEAT_DEMAND = heatDemand
        buildingData.KWHPerM2_COOL_DEMAND = coolDemand
        buildingData.KWHPerM2_DEMAND_ALL = demandAll
        buildingData.KWHPerM2_CONSUM_ALL = consumptionAll

        notionalCO2 = 0.0
        ' Notional CO2 per m2 uses the result set's notional total and the same unrounded floor
        ' area.
        notionalCO2 = fs.ResultSet.TotalC02(epcAnalysis.NOTIONAL) / totalArea

        'Factor applied to the notional CO2 for modular and portable buildings
        Dim terMultiplier As Double = 1.0#

        ' The multiplier stays 1 unless the building is flagged modular or portable. Example:
        ' notional CO2 of 20 with factor 1.33 gives a TER of 26.6.
        If BRUKLData.Compliance.MODULAR_PORTABLE Then

            Select Case BRUKLData.Compliance.MODULAR_ADL2_T3

                Case enumModularADL3_T3.postOctober2010

                    terMultiplier = 1.0#

                Case enumModularADL3_T3.april2006ToSeptember2010

                    terMultiplier = 1.33

                Case enumModularADL3_T3.april2002ToMarch2006

                    terMultiplier = 1.75

                Case enumModularADL3_T3.preApril2002

                    ' Only the pre-April-2002 band depends on how many years the building has been
                    ' in use.
                    If BRUKLData.Compliance.MODULAR_YEARS = enumModularYears.moreThanTwoYears Then
                        terMultiplier = 1.75
                    Else
                        terMultiplier = 2.35
                    End If

            End Select

        End If

        If isbrukl Then

            ' The CO2 is written to the record chosen by isbrukl, matching the one buildingData
            ' was taken from.
            BRUKLData.Building_DataNotional.KGPerM2_CO2 = notionalCO2

            With BRUKLData.Check1
                .KG_CO2_NOT_per_M2 = notionalCO2
                ' Check1 keeps both the unscaled notional figure and the scaled TER.
                .TER = notionalCO2 * terMultiplier
            End With

        Else

            EPCData.Building_DataNotional.KGPerM2_CO2 = notionalCO2
            EPCData.EPC.TER = notionalCO2 * terMultiplier
            ' TYR is TER × 2 / 0.75, so a TER of 30 gives a TYR of 80.
            EPCData.EPC.TYR = EPCData.EPC.TER * 2 / 0.75

        End If

    End Sub

End Class
