' Computes the notional-building energy, area and CO2 figures for one result file set and writes
' them into the BRUKL or EPC notional building data, as part of the partial Project class. Zone
' areas from the project's source sets are rolled up by activity code into total floor areas and a
' rounded area list. Fabric averages, monthly auxiliary fan and pump arrays, and annual fuel and
' end-use totals are then read from the template and result set and divided down to
' per-square-metre values. The notional CO2 per square metre, scaled by a modular correction
' factor, then becomes the target on the BRUKL check or the EPC record.
Imports TPDx
Imports TPDx.tpdxEnums
Imports System.Xml.Serialization
Imports SpreadsheetLight
Imports System.Windows.Forms

Partial Public Class Project
    Implements IXmlSerialise


    ''' <summary>
    ''' Fills the notional block of either the BRUKL data (isbrukl True, the default) or the EPC
    ''' data (isbrukl False); when activeRun is given, that run's BRUKL and EPC objects replace the
    ''' project's own, but only where they are not Nothing. fs supplies the template, its parent
    ''' run's actual file set and the result set, whose FloorArea, ShellAndCoreFloorArea,
    ''' AnnualNotionalPV and SBEM auxiliary arrays are overwritten here.
    ''' </summary>
    Public Sub UpdateNotionalRegsData(fs As FileSet, Optional isbrukl As Boolean = True, Optional activeRun As Run = Nothing)

        ' Sums every in-range zone with a system that is not excluded from export; it divides
        ' every per-square-metre value below, so a zero area gives Infinity or NaN rather than an
        ' error.
        Dim totalnotionalfloorarea As Double = 0
        ' Sums the same zones as the notional area but also counts those excluded from export; it
        ' is the divisor for the notional PV figure.
        Dim shellandcorefloorarea As Double = 0

        ' These default to the project's own objects and are swapped only field by field, so a
        ' supplied run with no EPC data still writes into the project's EPC data.
        Dim LocalBRUKL As BRUKL = Me.BRUKLData
        Dim LocalEPC As EPC = Me.EPCData
        Dim LocalRun As Run = Me.CurrentRun
        If Not (activeRun Is Nothing) Then
            LocalRun = activeRun
            If Not (LocalRun.BRUKLData Is Nothing) Then
                LocalBRUKL = LocalRun.BRUKLData
            End If
            If Not (LocalRun.EPCData Is Nothing) Then
                LocalEPC = LocalRun.EPCData
            End If
        End If


        ' The target block is picked once here; its consumption fields are written from bd near
        ' the end, while the area and fabric fields go through LocalCopy.
        Dim bd As BRUKL_BUILDING_DATA
        If isbrukl = True Then
            bd = LocalBRUKL.Building_DataNotional
        Else
            bd = LocalEPC.Building_DataNotional
        End If

        Dim GasConsumption As Single = 0
        Dim LPGConsumption As Single = 0
        Dim BiogasConsumption As Single = 0
        Dim OilConsumption As Single = 0
        Dim CoalConsumption As Single = 0
        Dim AnthraciteConsumption As Single = 0
        Dim SmokelessConsumption As Single = 0
        Dim DualFuelConsumption As Single = 0
        Dim BiomassConsumption As Single = 0
        Dim ElectricityConsumption As Single = 0
        Dim DisplacedElecConsumption As Single = 0
        Dim WasteHeatConsumption As Single = 0
        Dim DistrictHeatingConsumption As Single = 0
        Dim HeatingEnergyDemand As Single = 0
        Dim CoolingEnergyDemand As Single = 0
        Dim DHWConsumption As Single = 0
        Dim LightingConsumption As Single = 0
        Dim AuxConsumption As Single = 0
        Dim DisplacedElectricity As Single = 0
        Dim EquipmentConsumption As Single = 0
        Dim HeatingDemand As Single = 0
        Dim CoolingDemand As Single = 0

        Dim DistrictHeatingPrimaryEnergyFactor As Double = 0

        ' Sets a fixed power factor correction on every grid-electricity fuel source in the
        ' template before any consumption is read from the result set.
        For Each f In fs.TPDxTemplate.Plantroom.FuelSources
            Select Case f.Type
                Case FuelType.Supply_Electricity_From_Grid
                    f.PowerFactorCorrection = 0.975
            End Select
        Next

        'BRUKL Building Data Notional

        Dim LocalCopy As BRUKL_BUILDING_DATA = bd
        ' Holds the sum of the per-zone rounded areas, so it can be compared with the rounded
        ' total to find the rounding error.
        Dim TotalLightingArea As Double = 0
        Dim TotalStoreys As Integer = 1
        ' Indices 0 to 316 map to activity codes 1000 to 1316 by subtracting 1000, so code 1042
        ' lands in element 42; the range test on ActivityID below keeps the index inside the
        ' array.
        Dim NotionalAreaByType(316) As Double


        'Add the lighting area
        For Each sset As SourceSet In Me.Building.SourceSets
            For Each z In sset.Zones
                ' Zones with activity codes outside 1000 to 1316, or whose template zone has no
                ' system, add nothing to any area.
                If z.ActivityID >= 1000 And z.ActivityID <= 1316 Then
                    If Not fs.TPDxTemplate.ZoneByGUID(z.GUID).System Is Nothing Then


                        'Use the multiplicity of the zone's system as the number of storeys
                        TotalStoreys = fs.TPDxTemplate.ZoneByGUID(z.GUID).System.Multiplicity

                        'Add the areas onto the elements of the array (the array index
                        'should correspond to the activity code - 1000
                        shellandcorefloorarea += (z.Area * TotalStoreys)
                        ' Each zone's area is multiplied by its system's multiplicity, so a 120 m2
                        ' zone on a system with multiplicity 3 adds 360 m2; the per-type values
                        ' are rounded with Math.Round, which rounds halves to the nearest even
                        ' number.
                        If fs.TPDxTemplate.ZoneByGUID(z.GUID).System.ExcludeFromExport = False Then
                            totalnotionalfloorarea += (z.Area * TotalStoreys)
                            NotionalAreaByType(z.ActivityID - 1000) += Math.Round(z.Area * TotalStoreys)
                            TotalLightingArea += Math.Round(z.Area * TotalStoreys)
                        End If
                    End If
                End If
            Next
        Next

        ' The result set gets the unrounded totals; only the activity area list below uses rounded
        ' values.
        fs.ResultSet.FloorArea = totalnotionalfloorarea
        fs.ResultSet.ShellAndCoreFloorArea = shellandcorefloorarea

        'Obtain the rounding error

        Dim roundingerror = Math.Round(totalnotionalfloorarea) - TotalLightingArea
        ' Pushes the whole difference into the largest bucket so the area list adds up to the
        ' rounded total. For example, zones of 10.4 and 20.4 m2 give a total of 30.8, which rounds
        ' to 31, while the rounded buckets 10 and 20 sum to 30; the error of 1 goes to the 20
        ' bucket, making it 21. On a tie the lowest index wins, and if every bucket rounded to
        ' zero, index 0 (code 1000) takes the error.
        If roundingerror <> 0 Then
            Dim Maxarea As Double = 0
            Dim MaxAreaIndex As Integer = 0
            'increase the value at this location by theroundingerror
            For i = 0 To 316 Step 1
                If NotionalAreaByType(i) > 0 Then
                    If NotionalAreaByType(i) > Maxarea Then
                        Maxarea = NotionalAreaByType(i)
                        MaxAreaIndex = i
                    End If
                End If
            Next
            'Now we know which index is the biggest and worth applying the rounding error to - just increase
            NotionalAreaByType(MaxAreaIndex) += roundingerror
        End If
        ' Builds a flat list of code and area pairs such as "{1042, 360, 1101, 80}", with buckets
        ' of zero or less left out; an empty building gives "{}".
        LocalCopy.ACT_AREA = "{"
        For i = 0 To 316 Step 1
            If NotionalAreaByType(i) > 0 Then
                ' A comma separator is added only when something already follows the opening
                ' brace.
                If LocalCopy.ACT_AREA.Last <> "{" Then
                    LocalCopy.ACT_AREA += ", "
                End If
                ' The plus binds tighter than the ampersand, so the code is computed as a number
                ' before being joined, and CInt rounds the area to a whole number.
                LocalCopy.ACT_AREA += 1000 + i & ", " & CInt(NotionalAreaByType(i))
            End If
        Next
        LocalCopy.ACT_AREA += "}"


        LocalCopy.ANALYSIS = epcAnalysis.NOTIONAL

        Dim AreaExt As Double = 0
        Dim HeatWLoss As Double = 0
        Dim BldWPerk As Double = 0
        Dim BldAlpha As Double = 0
        Dim AirPermeability As Double = 0
        Dim VolExtArea As Double = 0
        Dim Q50vol As Double = 0

        ' Heat loss, W/m2K and alpha are each weighted by the source set's notional external area,
        ' so a set with twice the external area counts twice as much in the averages below.
        For Each sset In Me.Building.SourceSets
            AreaExt += sset.NotionalAreaExt
            HeatWLoss += sset.NotionalAreaExt * sset.NotionalWPerK
            BldWPerk += sset.NotionalAreaExt * sset.NotionalWPerM2K
            BldAlpha += sset.NotionalAreaExt * sset.NotionalAlpha

            'First get the notional q50 value for all sourcesets Weighted by EXTERNAL Volume

            AirPermeability = sset.GetAirPermeability(BuildFileType.Notional)

            ' The q50 average is weighted by volume divided by external area; sets with ratios of
            ' 2 and 6 and q50 values of 3 and 5 give (3*2 + 5*6) / 8 = 4.5. Sets with no external
            ' area are skipped, and if every set is skipped the q50 read from the last set in the
            ' loop is kept.
            If sset.NotionalAreaExt <> 0 Then
                VolExtArea += sset.TotalVolume / sset.NotionalAreaExt
                Q50vol += sset.GetAirPermeability(BuildFileType.Notional) * (sset.TotalVolume / sset.NotionalAreaExt)
            End If
        Next

        ' A building with no external area gets 0 for all three.
        Dim AverageWkm2k As Double = If(AreaExt = 0, 0.0, HeatWLoss / AreaExt)
        ' As with the first average, a zero external area gives 0 here instead of a division by
        ' zero.
        Dim AverageWPerm2k As Double = If(AreaExt = 0, 0.0, BldWPerk / AreaExt)
        Dim AverageAlpha As Double
        If AreaExt = 0 Then
            AverageAlpha = 0
        Else
            AverageAlpha = BldAlpha / AreaExt
        End If

        If VolExtArea <> 0 Then
            AirPermeability = Q50vol / VolExtArea
        End If


        ' The floor area written to the data block is the unrounded notional total, which leaves
        ' out systems excluded from export.
        LocalCopy.AREA = totalnotionalfloorarea
        LocalCopy.AREA_EXT = AreaExt

        LocalCopy.WEATHER = Me.Building.WeatherFile
        LocalCopy.Q50_INF = AirPermeability
        LocalCopy.BUILDING_WPerK = AverageWkm2k
        LocalCopy.BUILDING_WPerM2K = AverageWPerm2k
        LocalCopy.BUILDING_ALPHA = AverageAlpha

        'Set the consumption values here
        LocalCopy.KWHPerM2_HEAT = 0
        ' Every consumption field starts at zero, so those the code below does not set (wind, CHP
        ' and the like) end up at zero.
        LocalCopy.KWHPerM2_COOL = 0
        LocalCopy.KWHPerM2_AUX = 0
        LocalCopy.KWHPerM2_LIGHT = 0
        LocalCopy.KWHPerM2_DHW = 0
        LocalCopy.KWHPerM2_EQUP = 0
        LocalCopy.KWHPerM2_NATGAS = 0
        LocalCopy.KWHPerM2_LPG = 0
        LocalCopy.KWHPerM2_BIOGAS = 0
        LocalCopy.KWHPerM2_OIL = 0
        LocalCopy.KWHPerM2_COAL = 0
        LocalCopy.KWHPerM2_ANTHRACITE = 0
        LocalCopy.KWHPerM2_SMOKELESS = 0
        LocalCopy.KWHPerM2_DUELFUEL = 0
        LocalCopy.KWHPerM2_BIOMASS = 0
        LocalCopy.KWHPerM2_SUPELEC = 0
        LocalCopy.KWHPerM2_WASTEHEAT = 0
        LocalCopy.KWHPerM2_DISTRICT_HEATING = 0
        LocalCopy.DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR = 0
        LocalCopy.KWHPerM2_DISP = 0
        LocalCopy.KWHPerM2_PVS = 0
        LocalCopy.KWHPerM2_WIND = 0
        LocalCopy.KWHPerM2_CHP = 0
        LocalCopy.KWHPerM2_SES = 0
        LocalCopy.KWHPerM2_HEAT_PUMP = 0
        LocalCopy.KWHPerM2_HEAT_DEMAND = 0
        LocalCopy.KWHPerM2_COOL_DEMAND = 0
        LocalCopy.KWHPerM2_DEMAND_ALL = 0
        LocalCopy.KWHPerM2_CONSUM_ALL = 0
        LocalCopy.KGPerM2_CO2 = 0


        ' Both arrays have 24 slots, and only slots 12 to 23 are filled from the twelve bb values
        ' of the activity lookup, so slots 0 to 11 are passed on as zeros.
        Dim nAuxFan() As Single = New Single(23) {}
        Dim nAuxPump() As Single = New Single(23) {}

        'TPDx Systems and Fuel Source Energy

        For Each s In fs.TPDxTemplate.Systems
            ' Systems excluded from export add nothing to the auxiliary arrays, which matches
            ' their leaving the floor area.
            If Not s.ExcludeFromExport Then
                Dim tSP As Double = 0
                Select Case s.Type

                    'Local   systems

                    Case SystemType.Heating_Only_top_lit_upwards, SystemType.Heating_Only_top_lit_updraft, SystemType.Local_cooling_and_or_humidifiers_only, SystemType.Local_ventilation_only, SystemType.Local_warm_air_heating
                        'not required for those systems - the pumping will be zero for the system type because the HVAC type is zero (or will be)

                    Case SystemType.Extract_ventilation
                        ' For extract systems the pump factor comes from the HVAC type of the
                        ' zone's system in the parent run's actual file set, not from this
                        ' template: None gives 0, Low 0.3, High 0.9, and any other value leaves 0.
                        For Each mem As TPDx.sysExtractOnlyMember In s.Members

                            tSP = 0
                            Dim VFANZoneBC As TPDx.Zone = mem.Zone

                            Dim VFANRunSystem As TPDx.HVACSystem = fs.ParentRun.ActualFileSet.TPDxTemplate.ZoneByGUID(VFANZoneBC.GUID).System

                            If Not VFANRunSystem Is Nothing Then

                                Dim fpt = CType(VFANRunSystem.RegsObject, TPDx.BRUKL_System).HVACType.GetPumpPowerType

                                Select Case fpt
                                    Case enumPumpPower.None
                                        tSP = 0
                                    Case enumPumpPower.LinearWattage_Low
                                        tSP = 0.3
                                    Case enumPumpPower.LinearWattage_High
                                        tSP = 0.9
                                End Select

                            Else
                                ' If the actual zone has no system, only a console warning is
                                ' written and the pump factor stays 0, while the fan part is still
                                ' added.
                                Console.WriteLine("Warning: system not found for zone " & VFANZoneBC.Name)

                            End If

                            Dim VFANNZ As Zone = Me.Building.GetZoneByGUID(VFANZoneBC.GUID)

                            'Get the per m2
                            Dim NotionalFPLM2 As Double = VFANNZ.NotionalFPS
                            Dim ZoneArea As Double = VFANNZ.Area

                            ' Runs after the pump factor is picked and before it is used, with the
                            ' system type and activity code.
                            HeatingOnlyTopLitException(s.Type, VFANNZ.ActivityID, tSP)

                            ' If no lookup exists for the activity code, the zone adds nothing to
                            ' either array.
                            Dim sysperiodlu = Sys_Heat_T_HoursLookupv5_2(VFANNZ.ActivityID)

                            If Not sysperiodlu Is Nothing Then
                                For i = 0 To 11
                                    Dim ftherm As Integer = sysperiodlu.bb(i)
                                    ' Fan energy is the bb value times the zone's notional FPS
                                    ' times the member's multiplicity, while pump energy also uses
                                    ' the zone area; for example 100 * 50 m2 * 0.3 * 2 = 3000 is
                                    ' added to the pump slot for that month.
                                    Dim faux As Double = ftherm * NotionalFPLM2 * mem.Multiplicity
                                    Dim ftpump As Double = (ftherm * ZoneArea) * tSP * mem.Multiplicity
                                    nAuxFan(i + 12) += faux
                                    nAuxPump(i + 12) += ftpump

                                Next


                            End If

                        Next


                    Case SystemType.HVAC_Centralised_Heating_and_or_Cooling, SystemType.HVAC_CV_ReheatDouble_duct_or_Dual_duct, SystemType.HVAC_CV_Single_duct, _
                         SystemType.HVAC_VAV_with_reheat_or_recool

                        ' For the centralised and duct HVAC types, both contributions are scaled
                        ' by the system's multiplicity rather than the member's.
                        For Each mem In s.Members

                            tSP = 0
                            'Get the floor area of the zone
                            Dim VFANZoneBC As TPDx.Zone = mem.Zone

                            Dim VFANNZ As Zone = Me.Building.GetZoneByGUID(VFANZoneBC.GUID)
                            Dim ZoneArea As Double = VFANNZ.Area

                            'Get the per m2
                            Dim NotionalFPLM2 As Double = VFANNZ.NotionalFPS


                            Dim VFANRunSystem As TPDx.HVACSystem = fs.ParentRun.ActualFileSet.TPDxTemplate.ZoneByGUID(VFANZoneBC.GUID).System


                            If Not VFANRunSystem Is Nothing Then

                                ' If the actual zone is served by a single-room or multi-room MVHR
                                ' system, the pump factor is 0 and its regulations object is not
                                ' read.
                                Dim fpt = VFANRunSystem.Type
                                'Handle the IEC special cases first

                                Select Case fpt
                                    Case SystemType.MVHR_multi_rooms,
                                        SystemType.MVHR_single_room
                                        tSP = 0
                                    Case Else
                                        Dim fpt2 = CType(VFANRunSystem.RegsObject, TPDx.BRUKL_System).HVACType.GetPumpPowerType

                                        Select Case fpt2
                                            Case enumPumpPower.None
                                                tSP = 0
                                            Case enumPumpPower.LinearWattage_Low
                                                tSP = 0.3
                                            Case enumPumpPower.LinearWattage_High
                                                tSP = 0.9

                                        End Select
                                End Select

                            Else
                                Console.WriteLine("Warning: system not found for zone " & VFANZoneBC.Name)

                            End If

                            'calculate the energy for a single system member 
                            'Get the perArea value i.e. the T value

                            HeatingOnlyTopLitException(s.Type, VFANNZ.ActivityID, tSP)

                            Dim sysperiodlu = Sys_Heat_T_HoursLookupv5_2(VFANNZ.ActivityID)

                            If Not sysperiodlu Is Nothing Then
                                For i = 0 To 11
                                    Dim ftherm As Integer = sysperiodlu.bb(i)
                                    Dim faux As Double = ftherm * NotionalFPLM2 * s.Multiplicity
                                    Dim ftpump As Double = (ftherm * ZoneArea) * tSP * s.Multiplicity

                                    nAuxPump(i + 12) += ftpump
                                    nAuxFan(i + 12) += faux

                                Next


                            End If


                        Next
                    ' For natural ventilation with fans, only pump energy is added; the fan array
                    ' gets nothing from these zones.
                    Case SystemType.Natural_Ventilation_With_Fans
                        'Loop through the system zones - can be multiple zones
                        For Each mem As TPDx.sysNatVentMember In s.Members

                            tSP = 0
                            'Get the floor area of the zone
                            Dim VFANZoneBC As TPDx.Zone = mem.Zone
                            Dim VFANNZ As Zone = Me.Building.GetZoneByGUID(VFANZoneBC.GUID)
                            Dim ZoneArea As Double = VFANNZ.Area

                            Dim VFANRunSystem As TPDx.HVACSystem = fs.ParentRun.ActualFileSet.TPDxTemplate.ZoneByGUID(VFANZoneBC.GUID).System

                            If Not VFANRunSystem Is Nothing Then


                                Dim fpt As enumPumpPower = CType(VFANRunSystem.RegsObject, TPDx.BRUKL_System).HVACType.GetPumpPowerType


                                Select Case fpt
                                    Case enumPumpPower.None
                                        tSP = 0
                                    Case enumPumpPower.LinearWattage_Low
                                        tSP = 0.3
                                    Case enumPumpPower.LinearWattage_High
                                        tSP = 0.9
                                End Select


                            Else
                                Console.WriteLine("Warning: system not found for zone " & VFANZoneBC.Name)

                            End If

                            'calculate the energy for a single system member 
                            'Get the perArea value i.e. the T value

                            Dim totalT As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv5_2(VFANNZ.ActivityID)

                            HeatingOnlyTopLitException(s.Type, VFANNZ.ActivityID, tSP)

                            If Not totalT Is Nothing Then
                                For i = 0 To 11
                                    ' The factors are the same as in the other branches, bb value
                                    ' times zone area times pump factor times member multiplicity,
                                    ' with each month's value added to the slot i + 12.
                                    Dim ftherm As Double = (totalT.bb(i) * ZoneArea) * tSP * mem.Multiplicity

                                    nAuxPump(i + 12) += ftherm
                                Next
                            End If

                        Next

                End Select
            End If
        Next

        ' The result set receives the full 24-slot arrays built above.
        fs.ResultSet.SetSBEMAuxFan(nAuxFan)
        fs.ResultSet.SetSBEMAuxPump(nAuxPump)


        'Now get the fans and pumps from Line 140.  Recorded separately for the SBEM and FabricCO2 table
        fs.ResultSet.AncillaryFanLoad = 0
        ' Both ancillary loads are cleared here and are not set again in this method.
        fs.ResultSet.AncillaryPumpLoad = 0

        'Go through the fuel sources now.
        For i As Integer = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1
            ' Each fuel adds element 0 of its annual consumption series, so several sources of one
            ' fuel type are summed, and fuel types not listed are ignored.
            Dim fsrc As TPDx.FuelSource = fs.TPDxTemplate.Plantroom.FuelSources(i)
            Select Case fsrc.Type
                Case FuelType.Natural_gas
                    'This is the gas consumption
                    GasConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                Case FuelType.LPG_Bottled
                    LPGConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                Case FuelType.Biogas
                    BiogasConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                Case FuelType.Oil
                    OilConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                Case FuelType.Coal
                    CoalConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                Case FuelType.Anthracite
                    AnthraciteConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                Case FuelType.Smokeless
                    SmokelessConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                Case FuelType.Dual_fuel
                    DualFuelConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                Case FuelType.Biomass
                    BiomassConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                Case FuelType.Displaced_Electricity
                    DisplacedElecConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                Case FuelType.Supply_Electricity_From_Grid
                    ElectricityConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                Case FuelType.Waste_heat
                    WasteHeatConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                Case FuelType.District_Heating
                    ' If there are several district-heating sources, the factor from the last one
                    ' in the list is kept.
                    DistrictHeatingConsumption += fs.ResultSet.ConsumptionByFuelSource(fsrc, ResultTimeStepType.Annual)(0)
                    'Get the primary energy factor for Scotland
                    DistrictHeatingPrimaryEnergyFactor = GetDistrictHeatingPrimaryEnergyFactor(fsrc)
            End Select

        Next

        'Get the Heating and cooling dmeands (Regs)
        Dim fh As Double = 0
        ' fh collects the annual pump values and fc the annual fan values from the auxiliary
        ' results.
        Dim fc As Double = 0
        For Each f In fs.ResultSet.Heating
            HeatingEnergyDemand += f.AnnualValue
        Next
        For Each f In fs.ResultSet.Cooling
            CoolingEnergyDemand += f.AnnualValue
        Next
        For Each f In fs.ResultSet.DHW
            DHWConsumption += f.AnnualValue
        Next

        'Get the lighting energies
        For Each r In fs.ResultSet.Lighting
            LightingConsumption += r.AnnualValue
        Next

        'get the fans and pumps


        For Each re In fs.ResultSet.Auxiliary
            Select Case re.ComponentType
                Case ResultComponentType.Pump
                    fh += re.AnnualValue
                Case ResultComponentType.Fan

                    fc += re.AnnualValue
            End Select
        Next

        'Displaced Electricity
        For Each de In fs.ResultSet.DisplacedElectricity
            DisplacedElectricity += de.AnnualValue
        Next

        'equipment
        For Each de In fs.ResultSet.Equipment
            EquipmentConsumption += de.AnnualValue
        Next

        ' Only heating and cooling demand entries are counted; other demand types are skipped.
        For Each demandObj In fs.ResultSet.Demand
            Select Case demandObj.type
                Case DemandType.Heating
                    HeatingDemand += demandObj.AnnualValue
                Case DemandType.Cooling
                    CoolingDemand += demandObj.AnnualValue
            End Select
        Next

        'small  kluge here
        'Check the number of fans and pump (this will
        'have been set when the run was assessed.  Needs to equal the number
        'in line 140

        Dim fancalc = Application.UserAppDataRegistry.GetValue("FanCalc", False)
        ' The FanCalc and PumpCalc settings in the user registry choose, one at a time, between
        ' the fan and pump totals from the auxiliary results and the SBEM totals (monitored plus
        ' not monitored) held on the result set; a missing value reads as False, which picks the
        ' SBEM totals.
        If fancalc Then
            AuxConsumption += fc
        Else
            AuxConsumption += fs.ResultSet.SBEMAuxFanMon + fs.ResultSet.SBEMAuxFanNoMon
        End If
        Dim pumpcalc = Application.UserAppDataRegistry.GetValue("PumpCalc", False)
        If pumpcalc Then
            AuxConsumption += fh
        Else
            AuxConsumption += fs.ResultSet.SBEMAuxPumpMon + fs.ResultSet.SBEMAuxPumpNoMon

        End If

        ' Every total is divided by 1000 and by the notional floor area; 5,000,000 over 1000 m2
        ' becomes 5.
        GasConsumption = GasConsumption / 1000 / totalnotionalfloorarea
        LPGConsumption = LPGConsumption / 1000 / totalnotionalfloorarea
        BiogasConsumption = BiogasConsumption / 1000 / totalnotionalfloorarea
        OilConsumption = OilConsumption / 1000 / totalnotionalfloorarea
        CoalConsumption = CoalConsumption / 1000 / totalnotionalfloorarea
        AnthraciteConsumption = AnthraciteConsumption / 1000 / totalnotionalfloorarea
        SmokelessConsumption = SmokelessConsumption / 1000 / totalnotionalfloorarea
        DualFuelConsumption = DualFuelConsumption / 1000 / totalnotionalfloorarea
        BiomassConsumption = BiomassConsumption / 1000 / totalnotionalfloorarea
        ElectricityConsumption = ElectricityConsumption / 1000 / totalnotionalfloorarea
        DisplacedElecConsumption = DisplacedElecConsumption / 1000 / totalnotionalfloorarea
        WasteHeatConsumption = WasteHeatConsumption / 1000 / totalnotionalfloorarea
        DistrictHeatingConsumption = DistrictHeatingConsumption / 1000 / totalnotionalfloorarea
        HeatingEnergyDemand = HeatingEnergyDemand / 1000 / totalnotionalfloorarea
        CoolingEnergyDemand = CoolingEnergyDemand / 1000 / totalnotionalfloorarea
        DHWConsumption = DHWConsumption / 1000 / totalnotionalfloorarea
        LightingConsumption = LightingConsumption / 1000 / totalnotionalfloorarea
        AuxConsumption = AuxConsumption / 1000 / totalnotionalfloorarea
        DisplacedElectricity = DisplacedElectricity / 1000 / totalnotionalfloorarea
        EquipmentConsumption = EquipmentConsumption / 1000 / totalnotionalfloorarea
        Dim PVTotal As Single = 0
        fs.ResultSet.AnnualNotionalPV = 0
        ' Notional PV is worked out only for Wales and Scotland; in every other country both the
        ' stored annual PV and its per-area value stay 0.
        If Me.Building.Country = CountryType.Wales Or Me.Building.Country = CountryType.Scotland Then
            Dim grossinternalarea As Single = Me.Building.GrossInternalArea
            Dim RoofArea As Single = Me.Building.RoofArea
            PVTotal = Me.Building.GetNotOnSiteElecGen(grossinternalarea, RoofArea, Me.Building.Country)
            fs.ResultSet.AnnualNotionalPV = PVTotal
            ' The annual PV is saved on the result set first, and only the local value is then
            ' turned into a per-area figure using the shell-and-core area.
            PVTotal = PVTotal / shellandcorefloorarea
        End If
        HeatingDemand = HeatingDemand / 1000 / totalnotionalfloorarea
        CoolingDemand = CoolingDemand / 1000 / totalnotionalfloorarea
        ' Demand-all is heating plus cooling demand, while consumption-all adds the heating,
        ' cooling, hot water, lighting and auxiliary energies, leaving equipment out.
        Dim heatcools As Double = HeatingDemand + CoolingDemand
        Dim servicetotal As Double = HeatingEnergyDemand + CoolingEnergyDemand + DHWConsumption + LightingConsumption + AuxConsumption

        'Vital. Stick these values back is the BRUKL data class because they are used to generate tthe graph
        bd.KWHPerM2_HEAT = HeatingEnergyDemand
        ' These per-area values go onto bd, the block chosen by isbrukl, which is where the rest
        ' of the program reads them.
        bd.KWHPerM2_COOL = CoolingEnergyDemand
        bd.KWHPerM2_AUX = AuxConsumption
        bd.KWHPerM2_LIGHT = LightingConsumption
        bd.KWHPerM2_DHW = DHWConsumption
        bd.KWHPerM2_EQUP = EquipmentConsumption

        bd.KWHPerM2_NATGAS = GasConsumption
        bd.KWHPerM2_LPG = LPGConsumption
        bd.KWHPerM2_BIOGAS = BiogasConsumption
        bd.KWHPerM2_OIL = OilConsumption
        bd.KWHPerM2_COAL = CoalConsumption
        bd.KWHPerM2_ANTHRACITE = AnthraciteConsumption
        bd.KWHPerM2_SMOKELESS = SmokelessConsumption
        bd.KWHPerM2_DUELFUEL = DualFuelConsumption
        bd.KWHPerM2_BIOMASS = BiomassConsumption
        bd.KWHPerM2_SUPELEC = ElectricityConsumption
        bd.KWHPerM2_WASTEHEAT = WasteHeatConsumption
        bd.KWHPerM2_DISTRICT_HEATING = DistrictHeatingConsumption
        bd.DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR = DistrictHeatingPrimaryEnergyFactor
        ' The notional PV per area is counted both as displaced electricity and on its own PV
        ' field.
        bd.KWHPerM2_DISP = DisplacedElecConsumption + PVTotal
        bd.KWHPerM2_PVS = PVTotal
        bd.KWHPerM2_WIND = 0
        bd.KWHPerM2_CHP = 0
        bd.KWHPerM2_SES = 0
        bd.KWHPerM2_HEAT_PUMP = 0
        bd.KWHPerM2_HEAT_DEMAND = HeatingDemand
        bd.KWHPerM2_COOL_DEMAND = CoolingDemand
        bd.KWHPerM2_DEMAND_ALL = heatcools
        bd.KWHPerM2_CONSUM_ALL = servicetotal


        Dim KgCO2PerM2 As Single = 0
        ' Total notional CO2 from the result set is shared over the notional floor area, not the
        ' shell-and-core area.
        KgCO2PerM2 = fs.ResultSet.TotalC02(epcAnalysis.NOTIONAL) / totalnotionalfloorarea

        ' For Wales and Scotland the per-area PV times the displaced-electricity CO2 factor is
        ' taken off the CO2, which can lower the target.
        If Me.Building.Country = CountryType.Wales Or Me.Building.Country = CountryType.Scotland Then
            KgCO2PerM2 -= (PVTotal * TPDx.FuelSource.DisplacedElectricityCO2Factor)
        End If

        ' The regulation type is written onto LocalBRUKL. The switch below reads the same
        ' LocalBRUKL object.
        If Not (LocalBRUKL Is Nothing) Then
            ' The regulation type comes from the building's country, and the modular factor switch
            ' below reads it back from the same object.
            LocalBRUKL.Compliance.TYPE = CountryToBuildingRegsType(Me.Building.Country)
        End If
        'Capture the modular correction factor
        Dim ModularCorrectionFactorv2 As Double = 1.0

        ' The factor stays 1.0 unless the building is marked modular or portable; regulation types
        ' not handled below also leave it at 1.0.
        If LocalBRUKL.Compliance.MODULAR_PORTABLE Then
            Dim date_selected As enumModularADL3_T3 = LocalBRUKL.Compliance.MODULAR_ADL2_T3
            ' Each regulation type has its own factor table by period; for the oldest period in
            ' England and Wales, the years option picks the lower factor only when it is more than
            ' two years.
            Select Case LocalBRUKL.Compliance.TYPE
                Case BuildingRegulationType.EnglandBuildingRegulationsPartL
                    Select Case date_selected
                        Case enumModularADL3_T3.postSeptember2015,
                                enumModularADL3_T3.july2014ToSeptember2015,
                                enumModularADL3_T3.april2014ToJuly2014
                            'After or during
                            ModularCorrectionFactorv2 = 1.0
                        Case enumModularADL3_T3.october2010ToApril2014
                            ModularCorrectionFactorv2 = 1.1
                        Case enumModularADL3_T3.april2006ToSeptember2010
                            ModularCorrectionFactorv2 = 1.47
                        Case enumModularADL3_T3.april2002ToMarch2006
                            ModularCorrectionFactorv2 = 1.93

                        Case enumModularADL3_T3.preApril2002
                            If LocalBRUKL.Compliance.MODULAR_YEARS = enumModularYears.moreThanTwoYears Then
                                ModularCorrectionFactorv2 = 1.93
                            Else
                                ModularCorrectionFactorv2 = 2.59
                            End If

                    End Select
                Case BuildingRegulationType.WalesBuildingRegulationsPartL2014
                    Select Case date_selected
                        Case enumModularADL3_T3.postSeptember2015,
                                enumModularADL3_T3.july2014ToSeptember2015
                            'After or during
                            ModularCorrectionFactorv2 = 1.0
                        Case enumModularADL3_T3.october2010ToApril2014,
                            enumModularADL3_T3.april2014ToJuly2014
                            ModularCorrectionFactorv2 = 1.25
                        Case enumModularADL3_T3.april2006ToSeptember2010
                            ModularCorrectionFactorv2 = 1.67
                        Case enumModularADL3_T3.april2002ToMarch2006
                            ModularCorrectionFactorv2 = 2.2

                        Case enumModularADL3_T3.preApril2002
                            If LocalBRUKL.Compliance.MODULAR_YEARS = enumModularYears.moreThanTwoYears Then
                                ModularCorrectionFactorv2 = 2.2
                            Else
                                ModularCorrectionFactorv2 = 2.95
                            End If

                    End Select

                ' For Scotland the period is read straight from the compliance record, and the
                ' years option plays no part.
                Case BuildingRegulationType.ScottishBuildingRegulations
                    Select Case LocalBRUKL.Compliance.MODULAR_ADL2_T3
                        Case enumModularADL3_T3.postSeptember2015
                            ModularCorrectionFactorv2 = 1.0
                        Case enumModularADL3_T3.october2010ToApril2014,
                            enumModularADL3_T3.april2014ToJuly2014,
                            enumModularADL3_T3.july2014ToSeptember2015
                            ModularCorrectionFactorv2 = 1.75

                        Case enumModularADL3_T3.april2006ToSeptember2010,
                            enumModularADL3_T3.april2002ToMarch2006,
                            enumModularADL3_T3.preApril2002
                            'From 2007 the corrrection factor is always 2.5
                            ModularCorrectionFactorv2 = 2.5
                    End Select
            End Select
        End If

        ' The correction flag is True only when a factor other than 1.0 was chosen.
        If ModularCorrectionFactorv2 = 1.0 Then
            LocalBRUKL.Compliance.MODULAR_CORRECTION = False
        Else
            LocalBRUKL.Compliance.MODULAR_CORRECTION = True
        End If

        ' Both branches store the uncorrected CO2 per area on the notional block and use the
        ' corrected value, CO2 times the modular factor, as the target; 20 kg/m2 at 1.47 gives
        ' 29.4.
        If isbrukl = True Then

            'Set the value (excluding pv/wind etc)
            LocalBRUKL.Building_DataNotional.KGPerM2_CO2 = KgCO2PerM2

            Dim c1 As BRUKL_CHECK1 = LocalBRUKL.Check1
            c1.KG_CO2_NOT_per_M2 = KgCO2PerM2
            ' The target on the BRUKL check is scaled, while KG_CO2_NOT_per_M2 keeps the
            ' uncorrected figure.
            c1.TER = KgCO2PerM2 * ModularCorrectionFactorv2
            c1.MODULAR_TER_FACTOR = ModularCorrectionFactorv2

        Else

            'Set the value (excluding pv/wind etc)
            LocalEPC.Building_DataNotional.KGPerM2_CO2 = KgCO2PerM2

            Dim ftera As Double = KgCO2PerM2 * ModularCorrectionFactorv2
            LocalEPC.bo.TER = ftera

            ' The EPC rating is derived from the target alone: TER times 2 divided by 0.6825, so a
            ' TER of 20 gives about 58.61.
            LocalEPC.bo.TYR = LocalEPC.bo.TER * 2 / 0.6825

        End If


    End Sub


End Class
