' Fills the actual-building results block of either the BRUKL or the EPC data held by the project,
' using a simulated FileSet, its TPDx template and the project's source sets and zones.
' UpdateActualRegsData first picks which BRUKL and EPC objects to write: the project's own, or
' those of an optional run. It then builds envelope averages and floor areas, and totals auxiliary
' fan and pump energy per HVAC system and month into 24-slot arrays that it stores on the result
' set. Next it reads annual consumption by fuel and by end use back from fs.ResultSet and scales
' it to per-area figures. Last, the BRUKL path rebuilds its per-zone Check3 and Check2 collections
' and the EPC path fills its summary fields. fs.ResultSet is read as holding finished results, and
' its floor areas and SBEM auxiliary arrays are written here before they are read back.
Partial Public Class Project
    Implements TPDx.IXmlSerialise


    ''' <summary>
    ''' Writes actual-building figures into the BRUKL objects when isbrukl is True and into the EPC
    ''' objects when it is False. Besides the regs objects, it changes fs: electricity fuel sources
    ''' get a power-factor correction, and the result set gets FloorArea, ShellAndCoreFloorArea, the
    ''' SBEM fan and pump arrays and the ancillary loads. Every per-area result is divided by floor
    ''' areas computed inside this method. If no served zone falls in the counted activity range,
    ''' that area is 0 and the floating-point divisions give Infinity or NaN rather than raising.
    ''' </summary>
    Public Sub UpdateActualRegsData(ByVal fs As FileSet,
                              Optional ByVal isbrukl As Boolean = True, Optional activeRun As Run = Nothing)

        ' These defaults are the project's own regs objects. The activeRun block below may replace
        ' either of them.
        Dim regsBRUKL As BRUKL = Me.BRUKLData
        Dim regsEPC As EPC = Me.EPCData

        ' When activeRun is supplied it takes the place of CurrentRun. Each of its BRUKL and EPC
        ' objects replaces the project's only if that object is non-null, so a run with BRUKL data
        ' but no EPC data pairs the run's BRUKL with the project's EPC.
        Dim EPC_InputData As Run = Me.CurrentRun
        If Not activeRun Is Nothing Then
            EPC_InputData = activeRun
            If EPC_InputData.BRUKLData IsNot Nothing Then
                regsBRUKL = EPC_InputData.BRUKLData
            End If
            If EPC_InputData.EPCData IsNot Nothing Then
                regsEPC = EPC_InputData.EPCData
            End If
        End If

        ' The header and compliance fields are written only in BRUKL mode. The EPC counterpart,
        ' the EPC type, is set in the EPC branch at the end of the method.
        If isbrukl Then 'This is for the BRUKL

            regsBRUKL.strComment1 = "Created by CYDAFEN Tas UKBR Studio 2013"
            regsBRUKL.strComment2 = "Do not manually edit this file"

            ' The compliance type comes from the building's country through
            ' Functions.CountryToBuildingRegsType. The other two values are fixed strings.
            With regsBRUKL.Compliance
                .COMPLIANCE = "TAS"
                .TYPE = Functions.CountryToBuildingRegsType(Me.Building.Country)
                .SOLAR_GAIN_CHECK = "YES"
            End With

        End If

        ' A series of data that we can initialise now
        Dim AreaExt As Double = 0.0#
        Dim dBuildingWPerK As Double = 0.0#
        Dim dBuildingWPerM2K As Double = 0.0#
        Dim dBuildingAlpha As Double = 0.0#
        Dim dBuildingPermeability As Double = 0.0#
        Dim dBuildingVolume As Double = 0.0#
        Dim dVolume As Double = 0.0#
        Dim dUncoveredArea As Double = 0.0
        Dim dShellAndCoreArea As Double = 0.0

        ' brBuilding is the actual-building block that receives the area, envelope and energy
        ' figures below. Some BRUKL-only fields, such as the Check2 and Check4 permeability, are
        ' still written to regsBRUKL directly.
        Dim brBuilding = If(isbrukl, regsBRUKL.Building_DataActual, regsEPC.Building_DataActual)

        Dim fuelSource As TPDx.FuelSource
        ' Before any results are read, every electricity fuel source in the template gets the
        ' building's power-factor correction factor. Other fuel types are left unchanged.
        For iFuel = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1
            fuelSource = fs.TPDxTemplate.Plantroom.FuelSources(iFuel)
            Select Case fuelSource.Type
                Case TPDx.tpdxEnums.FuelType.Electricity
                    fuelSource.PowerFactorCorrection = Me.Building.CalcPowerFactionManagementFactor
                Case Else

            End Select

        Next

        With brBuilding

            ' Marks this block as describing the actual building.
            .ANALYSIS = epcAnalysis.ACTUAL


            ' Each source set adds its external area and its area-weighted thermal figures. For
            ' example, sources with ActualAreaExt 100 and 300 and ActualWPerK 2 and 4 accumulate
            ' 200 + 1200 = 1400, which the division below turns into 1400 / 400 = 3.5.
            For Each source As SourceSet In Me.Building.SourceSets
                AreaExt += source.ActualAreaExt
                dBuildingWPerK += source.ActualAreaExt * source.ActualWPerK
                dBuildingWPerM2K += source.ActualAreaExt * source.ActualWPerM2K
                dBuildingAlpha += source.ActualAreaExt * source.ActualAlpha
                ' This is overwritten on every pass, so it ends as the last source set's design
                ' permeability. It matters only as the fallback used when no source set has
                ' external area.
                dBuildingPermeability = source.GetAirPermeability(BuildFileType.Design)
                ' Source sets with no external area are left out of the volume weighting so that
                ' nothing is divided by zero. Each weight is TotalVolume / ActualAreaExt, so
                ' dVolume / dBuildingVolume is a weighted mean permeability. For example, weights
                ' 3 and 1 with permeabilities 5 and 9 give (15 + 9) / 4 = 6.
                If source.ActualAreaExt <> 0 Then
                    dBuildingVolume = dBuildingVolume + (source.TotalVolume / source.ActualAreaExt)
                    dVolume = dVolume + (source.GetAirPermeability(BuildFileType.Design) * (source.TotalVolume / source.ActualAreaExt))

                End If
            Next

            Dim dBuildingWPerK_Check4 As Double
            Dim dBuildingWPerM2K_Check4 As Double

            ' With no external area at all, both averages keep the Double default of 0.
            If AreaExt <> 0 Then
                dBuildingWPerK_Check4 = dBuildingWPerK / AreaExt
                dBuildingWPerM2K_Check4 = dBuildingWPerM2K / AreaExt
            End If

            Dim dBuildingAlpha_Check4 As Double
            ' Same guard as above for the solar absorptance-style average. With zero external area
            ' the average is set to 0 explicitly.
            If AreaExt = 0 Then
                dBuildingAlpha_Check4 = 0
            Else
                dBuildingAlpha_Check4 = dBuildingAlpha / AreaExt
            End If


            ' Starts from the last source set's permeability and replaces it with the
            ' volume-weighted mean whenever any source set had external area.
            Dim dBuildingPermeability_Check4 As Double = dBuildingPermeability
            If dBuildingVolume <> 0 Then

                dBuildingPermeability_Check4 = dVolume / dBuildingVolume
            End If


            ' Both BRUKL checks receive the permeability as text through CStr, in either mode.
            regsBRUKL.Check2.Q50_INF = CStr(dBuildingPermeability_Check4)
            regsBRUKL.Check4.Q50_INF = CStr(dBuildingPermeability_Check4)

            ' Area calculation, including the uncovered area; spaces not required to be displayed
            ' are excluded from the display area calculation.
            Dim dNumZonesTotal As Double = 0.0
            ' One slot per activity ID from 1000 to 1316 (index = ID - 1000, 317 slots). Zones
            ' with any other activity ID add nothing to these sums, to the uncovered area or to
            ' the shell-and-core area.
            Dim DisplayedAreas(316) As Double
            For Each source As SourceSet In Me.Building.SourceSets
                For Each zone As Zone In source.Zones
                    If zone.ActivityID >= 1000 And zone.ActivityID <= 1316 Then
                        ' Zones whose template zone has no system are left out of every total.
                        ' Zone area is scaled by the system multiplicity, so a 50 m² zone on a
                        ' system with Multiplicity 3 counts as 150 m².
                        If fs.TPDxTemplate.ZoneByGUID(zone.GUID).System IsNot Nothing Then
                            Dim dSystemMultiplicity As Integer = fs.TPDxTemplate.ZoneByGUID(zone.GUID).System.Multiplicity
                            ' Shell-and-core area counts every served zone. The uncovered area and
                            ' the display buckets below skip zones whose system is marked
                            ' ExcludeFromExport.
                            dShellAndCoreArea += zone.Area * dSystemMultiplicity
                            If fs.TPDxTemplate.ZoneByGUID(zone.GUID).System.ExcludeFromExport = False Then
                                dUncoveredArea += zone.Area * dSystemMultiplicity
                                ' Each zone is rounded on its own with Math.Round, which rounds
                                ' half to even, so the sum of the buckets can drift from the
                                ' rounded total. The step below removes that drift.
                                DisplayedAreas(zone.ActivityID - 1000) += System.Math.Round(zone.Area * dSystemMultiplicity)
                                dNumZonesTotal += System.Math.Round(zone.Area * dSystemMultiplicity)
                            End If
                        End If
                    End If
                Next
            Next
            ' These two areas are stored on the result set. They are also the divisors for every
            ' per-area energy figure later in this method.
            fs.ResultSet.FloorArea = dUncoveredArea
            fs.ResultSet.ShellAndCoreFloorArea = dShellAndCoreArea

            ' dNumZonesTotal is the sum of the rounded bucket values. For example, zones of 10.4
            ' m² and 20.4 m² in two activities round to 10 and 20, a total of 30, while
            ' round(30.8) is 31, so the difference is 1.
            Dim dAreaDifference As Double = System.Math.Round(dUncoveredArea) - dNumZonesTotal
            If dAreaDifference <> 0 Then
                Dim dMaxDisplayedArea As Double = 0.0
                Dim iTemp As Integer = 0
                ' Finds the largest bucket. Strict > keeps the first index on ties. If no bucket
                ' is positive, iTemp stays 0 and the difference goes into activity 1000's slot.
                For i As Integer = 0 To 316
                    If DisplayedAreas(i) > 0 Then
                        If DisplayedAreas(i) > dMaxDisplayedArea Then
                            dMaxDisplayedArea = DisplayedAreas(i)
                            iTemp = i
                        End If
                    End If
                Next
                ' The whole rounding difference goes to the largest bucket. In the example above,
                ' 20 becomes 21, so the listed areas add up to the rounded total of 31.
                DisplayedAreas(iTemp) += dAreaDifference
            End If
            ' Builds a brace-delimited list of activity-ID and rounded-area pairs for positive
            ' buckets only, such as {1000, 10, 1001, 21}. The Last() check puts a ", " before
            ' every pair except the first.
            .ACT_AREA = "{"
            For i = 0 To 316
                If DisplayedAreas(i) > 0 Then
                    If .ACT_AREA.Last() <> "{" Then
                        .ACT_AREA += ", "
                    End If
                    .ACT_AREA += CStr(i + 1000) + ", " + CStr(CInt(DisplayedAreas(i)))
                End If
            Next
            .ACT_AREA += "}"

            ' AREA holds the unrounded uncovered area, while AREA_EXT is stored as text.
            .AREA = dUncoveredArea
            ' The EPC general floor area is written only for EPC runs, and only when
            ' myProject.Building has DoEPCCalcs set.
            If isbrukl = False AndAlso myProject.Building.DoEPCCalcs = True Then
                regsEPC.GENERAL.BUILDING_AREA = dUncoveredArea
            End If
            .AREA_EXT = CStr(AreaExt)
            .WEATHER = Me.Building.WeatherFile
            ' These are the permeability and the area-weighted envelope averages worked out above.
            .Q50_INF = dBuildingPermeability_Check4
            .BUILDING_WPerK = dBuildingWPerK_Check4
            .BUILDING_WPerM2K = dBuildingWPerM2K_Check4
            .BUILDING_ALPHA = dBuildingAlpha_Check4

            ' All energy and carbon outputs are reset to zero here. The computed totals are
            ' assigned to the same fields after the fuel and end-use loops below.
            .KWHPerM2_HEAT = 0#
            .KWHPerM2_COOL = 0#
            .KWHPerM2_AUX = 0#
            .KWHPerM2_LIGHT = 0#
            .KWHPerM2_DHW = 0#
            .KWHPerM2_EQUP = 0#

            .KWHPerM2_NATGAS = 0#
            .KWHPerM2_LPG = 0#
            .KWHPerM2_BIOGAS = 0#
            .KWHPerM2_OIL = 0#
            .KWHPerM2_COAL = 0#
            .KWHPerM2_ANTHRACITE = 0#
            .KWHPerM2_SMOKELESS = 0#
            .KWHPerM2_DUELFUEL = 0#
            .KWHPerM2_BIOMASS = 0#
            .KWHPerM2_SUPELEC = 0#
            .KWHPerM2_WASTEHEAT = 0#
            .KWHPerM2_DISTRICT_HEATING = 0#
            .DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR = 0#

            .KWHPerM2_DISP = 0#

            .KWHPerM2_PVS = 0#
            .KWHPerM2_WIND = 0#
            .KWHPerM2_CHP = 0#
            .KWHPerM2_SES = 0#
            .KWHPerM2_HEAT_PUMP = 0#

            .KWHPerM2_HEAT_DEMAND = 0#
            .KWHPerM2_COOL_DEMAND = 0#
            .KWHPerM2_DEMAND_ALL = 0#
            .KWHPerM2_CONSUM_ALL = 0#

            .KGPerM2_CO2 = 0#

        End With

        ' Now the calculation of the data

        ' Start counters for fuels to zero

        Dim t_natGas_KWH_M2 As Single = 0.0#
        ' These accumulators are Single. They first hold raw annual totals read from the result
        ' set and become per-area values only in the scaling block further down; the _KWH_M2
        ' suffix describes the final value.
        Dim t_biogas_KWH_M2 As Single = 0.0#
        Dim t_anthraciteCoal_KWH_M2 As Single = 0.0#
        Dim t_coal_KWH_M2 As Single = 0.0#
        Dim t_smokeCoal_KWH_M2 As Single = 0.0#
        Dim t_LPGas_KWH_M2 As Single = 0.0#
        Dim t_oil_KWH_M2 As Single = 0.0#
        Dim t_dualFuel_KWH_M2 As Single = 0.0#
        Dim t_biomass_KWH_M2 As Single = 0.0#
        Dim t_elect_KWH_M2 As Single = 0.0#
        Dim t_heat_KWH_M2 As Single = 0.0#
        Dim t_cool_KWH_M2 As Single = 0.0#
        Dim t_aux_KWH_M2 As Single = 0.0#
        Dim t_light_KWH_M2 As Single = 0.0#
        Dim t_DHW_KWH_M2 As Single = 0.0#
        Dim t_Equipment_KWH_M2 As Single = 0.0#
        Dim t_disp_KWH_M2 As Single = 0.0#
        Dim t_displacedElec_KWh_M2 As Single = 0.0#
        Dim t_wasteHeat_KWH_M2 As Single = 0.0#
        Dim t_districtHeat_KWh_M2 As Single = 0.0#
        Dim districtHeat_PrimaryEnergyFactor As Single = 0.0#

        ' Renewable contributions: PV, solar-panel, wind and CHP. These three are later divided by
        ' the shell-and-core area, unlike most other totals.
        Dim t_pv_KWh_M2 As Single = 0.0#
        Dim t_ses_KWh_M2 As Single = 0.0#
        Dim t_wind_KWh_M2 As Single = 0.0#
        Dim t_chp_KWh_M2 As Single = 0.0#

        ' Sum of heating and cooling demand, formed after both are scaled.
        Dim t_NetDemand_KWh_M2 As Single = 0.0#

        Dim t_DemandHeat_KWh_M2 As Single = 0.0#
        Dim t_DemandCool_KWh_M2 As Single = 0.0#

        ' Total consumption, built from heat, cooling, DHW, lighting and auxiliary after scaling.
        Dim t_Consum_All_KWh_M2 As Single = 0.0#

        ' Tally fan power 
        ' For the values used in SBEM:
        ' Thermafuser zones exported to SBEM (floors 0..11 with supplementary heating)
        ' Thermafuser zones excluded from SBEM (floors 12..23 and floors 0..11 without supplementary heating)
        ' Fans not associated with Thermafuser (Supply, Extract, Recirculation and Exhaust)
        Dim ancillaryFanEnergy(23) As Single
        ' Slots 0..11 take the twelve months, with slot i holding month i + 1, for systems without
        ' HVACMonitoring. Slots 12..23 take the same months for systems with it. Both arrays are
        ' handed whole to the result set after the loop.
        Dim ancillaryPumpEnergy(23) As Single

        ' This bit below is a very rough and ready calcultion of the aux fan power
        For Each hvacSystem In fs.TPDxTemplate.Systems

            ' Exclude systems that aren't used for the BREEAM calc.
            ' This is the convention that we currently have, and will revisit in a future release.
            If hvacSystem.ExcludeFromExport = True Then Continue For

            ' The system's regs object supplies the HVAC type, the pump configuration and the
            ' HVACMonitoring flag used for every figure below.
            Dim RegsSystem As TPDx.BRUKL_System = hvacSystem.RegsObject

            ' Mixed Mode and Natural Ventilation systems add their monthly integral fan energy.
            If RegsSystem.HVACType.Type = TPDx.hvacType.MixedMode Or RegsSystem.HVACType.Type = TPDx.hvacType.NaturalVentilation Then
                ' This runs before the switch on system type, and it tests the regs HVAC type, not
                ' the system class. A sysMixedMode system with a MixedMode HVAC type therefore
                ' gets both its integral fan energy here and the hours-based per-zone figure
                ' below.
                For Each hvacSystemMember In hvacSystem.Members
                    ' Month i + 1 goes to slot i, or to slot i + 12 for a monitored system. Each
                    ' member's figure is scaled by that member's multiplicity.
                    For i = 0 To 11
                        If RegsSystem.HVACMonitoring = True Then
                            ancillaryFanEnergy(i + 12) += hvacSystemMember.CaclculateMonthlyIntegralFanEnergy(i + 1) * hvacSystemMember.Multiplicity
                        Else
                            ancillaryFanEnergy(i) += hvacSystemMember.CaclculateMonthlyIntegralFanEnergy(i + 1) * hvacSystemMember.Multiplicity
                        End If


                    Next
                Next

            End If

            ' The cases follow one of two patterns. Per-zone cases compute hours, fan and pump
            ' energy for each member and use member multiplicity. Averaged cases (CAVTerminal,
            ' CAVReheat, FATVAV, MechVentRecirc, VAV) average hours over members, take one FPS
            ' value and apply the system multiplicity.
            Select Case hvacSystem.Type


                Case TPDx.tpdxEnums.SystemType.sysCAVRooftop
                    With CType(hvacSystem, TPDx.sysCAVRooftop)
                        RegsSystem = hvacSystem.RegsObject


                        ' Pump power density comes from the pump configuration type and the HVAC
                        ' type's pump data lookup. It multiplies zone area and hours to give pump
                        ' energy.
                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))

                        ' Each member is matched to its building zone by GUID. A member whose
                        ' activity has no entry in Sys_Heat_T_HoursLookupv5_2 is skipped entirely
                        ' and adds neither fan nor pump energy.
                        For Each zoneMember As TPDx.sysCAVRooftopMember In hvacSystem.Members
                            Dim zone = zoneMember.Zone
                            Dim z As Zone = Me.Building.GetZoneByGUID(zone.GUID)
                            Dim dArea As Double = z.Area
                            Dim dFPS As Double = z.ActualFPS
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                            If aux Is Nothing Then Continue For

                            For i = 0 To 11
                                Dim dWorkHours As Integer = aux.bb(i)
                                ' Fan energy = hours × zone ActualFPS × member multiplicity, and
                                ' pump energy = hours × area × pump power density × multiplicity.
                                ' For example, 200 hours, FPS 0.5, area 40, density 0.01 and
                                ' multiplicity 2 give 200 for the fan and 160 for the pump in that
                                ' month.
                                Dim fanTE_KWH_YR As Double = dWorkHours * dFPS * zoneMember.Multiplicity
                                Dim fanTE_KWH_M2_YR As Double = dWorkHours * dArea * dPumpPowerDensity * zoneMember.Multiplicity
                                ' HVACMonitoring decides which half of each 24-slot array receives
                                ' the month.
                                If RegsSystem.HVACMonitoring = True Then
                                    ancillaryFanEnergy(i + 12) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i + 12) += fanTE_KWH_M2_YR
                                Else
                                    ancillaryFanEnergy(i) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i) += fanTE_KWH_M2_YR
                                End If

                            Next

                        Next

                    End With

                ' Averaged pattern: each member's lookup hours are summed, then divided by the
                ' member count. One system-level fan and pump figure per month follows.
                Case TPDx.tpdxEnums.SystemType.sysCAVTerminal
                    With CType(hvacSystem, TPDx.sysCAVTerminal)
                        RegsSystem = hvacSystem.RegsObject


                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))

                        ' dFPS takes the first non-zero ActualFPS met among the members. dTotArea
                        ' sums the area of every member, including members whose activity has no
                        ' lookup hours.
                        Dim dFPS As Double = 0.0
                        Dim dTotArea As Double = 0.0
                        Dim dWorkHours(11) As Double
                        For Each zoneMember As TPDx.sysCAVTerminalMember In hvacSystem.Members
                            Dim z As Zone = Me.Building.GetZoneByGUID(zoneMember.Zone.GUID)
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                            If aux IsNot Nothing Then

                                For i As Integer = 0 To 11

                                    dWorkHours(i) += aux.bb(i)


                                Next
                            End If
                            dTotArea += z.Area
                            If dFPS = 0 Then dFPS = z.ActualFPS
                        Next
                        ' Divide hours by candidate terminals to get average number of hours in zone
                        For i = 0 To 11

                            ' Dividing by the full member count, including members with no lookup
                            ' hours, gives the averaged hours. For example, members with 200, 220
                            ' and none give 420 / 3 = 140. CInt then rounds half to even. An empty
                            ' system leaves all hours at 0.
                            If hvacSystem.Members.Count > 0 Then dWorkHours(i) /= hvacSystem.Members.Count
                            Dim hours As Integer = CInt(dWorkHours(i))
                            ' These use the system multiplicity, not each member's. Pump energy
                            ' uses the summed area of all members.
                            Dim fanEnergy As Double = hours * dFPS * hvacSystem.Multiplicity
                            Dim fanPower As Double = hours * dTotArea * dPumpPowerDensity * hvacSystem.Multiplicity
                            If RegsSystem.HVACMonitoring = True Then
                                ancillaryFanEnergy(i + 12) += fanEnergy
                                ancillaryPumpEnergy(i + 12) += fanPower
                            Else
                                ancillaryFanEnergy(i) += fanEnergy
                                ancillaryPumpEnergy(i) += fanPower
                            End If

                        Next

                    End With
                ' Same averaged pattern as sysCAVTerminal: summed hours divided by member count,
                ' the first non-zero FPS, total member area and the system multiplicity.
                Case TPDx.tpdxEnums.SystemType.sysCAVReheat
                    With CType(hvacSystem, TPDx.sysCAVReheat)
                        RegsSystem = hvacSystem.RegsObject


                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))
                        Dim dFPS As Double = 0.0
                        Dim dTotArea As Double = 0.0
                        Dim dWorkHours(11) As Double


                        For Each zoneMember As TPDx.sysCAVReheatMember In hvacSystem.Members
                            Dim z As Zone = Me.Building.GetZoneByGUID(zoneMember.Zone.GUID)
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)

                            If aux IsNot Nothing Then

                                For i As Integer = 0 To 11

                                    dWorkHours(i) += aux.bb(i)


                                Next
                            End If

                            dTotArea += z.Area
                            If dFPS = 0 Then dFPS = z.ActualFPS
                        Next
                        ' Divide hours by candidate terminals to get average number of hours in zone
                        For i = 0 To 11

                            ' As for CAV terminals: averaged, CInt-rounded hours drive both the
                            ' fan and pump figures for each month.
                            If hvacSystem.Members.Count > 0 Then dWorkHours(i) /= hvacSystem.Members.Count
                            Dim hours As Integer = CInt(dWorkHours(i))
                            Dim fanEnergy As Double = hours * dFPS * hvacSystem.Multiplicity
                            Dim fanPower As Double = hours * dTotArea * dPumpPowerDensity * hvacSystem.Multiplicity
                            If RegsSystem.HVACMonitoring = True Then
                                ancillaryFanEnergy(i + 12) += fanEnergy
                                ancillaryPumpEnergy(i + 12) += fanPower
                            Else
                                ancillaryFanEnergy(i) += fanEnergy
                                ancillaryPumpEnergy(i) += fanPower
                            End If

                        Next

                    End With


                ' Per-zone pattern: each member with lookup hours adds fan and pump energy for
                ' every month, scaled by its own multiplicity.
                Case TPDx.tpdxEnums.SystemType.sysChilledCeilingChilledBeam
                    With CType(hvacSystem, TPDx.sysChilledCeilingChilledBeam)
                        RegsSystem = hvacSystem.RegsObject


                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))


                        For Each zoneMember As TPDx.sysChilledCeilingChilledBeamMember In hvacSystem.Members


                            Dim zone = zoneMember.Zone
                            Dim z As Zone = Me.Building.GetZoneByGUID(zone.GUID)
                            Dim dArea As Double = z.Area
                            Dim dFPS As Double = z.ActualFPS
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                            If aux Is Nothing Then Continue For

                            For i = 0 To 11
                                Dim dWorkHours As Integer = aux.bb(i)
                                Dim fanTE_KWH_YR As Double = dWorkHours * dFPS * zoneMember.Multiplicity
                                Dim fanTE_KWH_M2_YR As Double = dWorkHours * dArea * dPumpPowerDensity * zoneMember.Multiplicity
                                If RegsSystem.HVACMonitoring = True Then
                                    ancillaryFanEnergy(i + 12) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i + 12) += fanTE_KWH_M2_YR
                                Else
                                    ancillaryFanEnergy(i) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i) += fanTE_KWH_M2_YR
                                End If

                            Next

                        Next

                    End With

                ' Per-zone pattern, identical to the chilled ceiling case: hours × FPS for fan
                ' energy and hours × area × pump density for pump energy.
                Case TPDx.tpdxEnums.SystemType.sysDisplacementVent

                    With CType(hvacSystem, TPDx.sysDisplacementVent)
                        RegsSystem = hvacSystem.RegsObject


                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))


                        For Each zoneMember As TPDx.sysDisplacementVentMember In hvacSystem.Members


                            Dim zone = zoneMember.Zone
                            Dim z As Zone = Me.Building.GetZoneByGUID(zone.GUID)
                            Dim dArea As Double = z.Area
                            Dim dFPS As Double = z.ActualFPS
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                            If aux Is Nothing Then Continue For

                            For i = 0 To 11
                                Dim dWorkHours As Integer = aux.bb(i)
                                Dim fanTE_KWH_YR As Double = dWorkHours * dFPS * zoneMember.Multiplicity
                                Dim fanTE_KWH_M2_YR As Double = dWorkHours * dArea * dPumpPowerDensity * zoneMember.Multiplicity
                                If RegsSystem.HVACMonitoring = True Then
                                    ancillaryFanEnergy(i + 12) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i + 12) += fanTE_KWH_M2_YR
                                Else
                                    ancillaryFanEnergy(i) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i) += fanTE_KWH_M2_YR
                                End If

                            Next

                        Next

                    End With

                ' Unlike the other cases, this one uses no With/CType block. Fan energy counts for
                ' every member with lookup hours, but pump energy counts only for members whose
                ' zone heating component is a Thermafuser.
                Case TPDx.tpdxEnums.SystemType.sysExtractOnly
                    RegsSystem = hvacSystem.RegsObject
                    Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))

                    For Each zoneMember As TPDx.sysExtractOnlyMember In hvacSystem.Members

                        Dim zone = zoneMember.Zone
                        Dim z As Zone = Me.Building.GetZoneByGUID(zone.GUID)

                        ' Project aircon requirement to times when zone is actually occupied - use same schedule as System
                        Dim dArea As Double = z.Area
                        Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                        If aux Is Nothing Then Continue For
                        For i = 0 To 11

                            ' Monthly calculations
                            Dim dWorkHours As Integer = aux.bb(i)
                            ' Reads ActualFPS directly from the zone instead of caching it first.
                            ' The result is the same hours × FPS × multiplicity product used in
                            ' the other per-zone cases.
                            Dim fanTE_KWH_YR As Double = dWorkHours * z.ActualFPS * zoneMember.Multiplicity
                            Dim fanTE_KWH_M2_YR As Double = dWorkHours * dArea * dPumpPowerDensity * zoneMember.Multiplicity
                            If RegsSystem.HVACMonitoring = True Then
                                ancillaryFanEnergy(i + 12) += fanTE_KWH_YR
                                ' Only Thermafuser-heated members add pump energy. Other heating
                                ' components leave the pump array unchanged for this member.
                                If zoneMember.ZoneHeating.ComponentType = TPDx.tpdxEnums.ComponentType.cmpThermafuser Then
                                    ancillaryPumpEnergy(i + 12) += fanTE_KWH_M2_YR
                                End If
                            Else
                                ancillaryFanEnergy(i) += fanTE_KWH_YR
                                If zoneMember.ZoneHeating.ComponentType = TPDx.tpdxEnums.ComponentType.cmpThermafuser Then
                                    ancillaryPumpEnergy(i) += fanTE_KWH_M2_YR
                                End If
                            End If
                        Next
                    Next


                ' Per-zone pattern: fan and pump energy for every member that has lookup hours.
                Case TPDx.tpdxEnums.SystemType.sysFancoil
                    With CType(hvacSystem, TPDx.sysFancoil)

                        RegsSystem = hvacSystem.RegsObject

                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))

                        For Each zoneMember As TPDx.sysFancoilMember In hvacSystem.Members


                            Dim zone = zoneMember.Zone
                            Dim z As Zone = Me.Building.GetZoneByGUID(zone.GUID)
                            Dim dArea As Double = z.Area
                            Dim dFPS As Double = z.ActualFPS
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                            If aux Is Nothing Then Continue For

                            For i = 0 To 11
                                Dim dWorkHours As Integer = aux.bb(i)
                                Dim fanTE_KWH_YR As Double = dWorkHours * dFPS * zoneMember.Multiplicity
                                Dim fanTE_KWH_M2_YR As Double = dWorkHours * dArea * dPumpPowerDensity * zoneMember.Multiplicity
                                If RegsSystem.HVACMonitoring = True Then
                                    ancillaryFanEnergy(i + 12) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i + 12) += fanTE_KWH_M2_YR
                                Else
                                    ancillaryFanEnergy(i) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i) += fanTE_KWH_M2_YR
                                End If

                            Next

                        Next

                    End With

                ' Per-zone pattern, identical in arithmetic to sysFancoil.
                Case TPDx.tpdxEnums.SystemType.sysFancoilHeatingOnly
                    With CType(hvacSystem, TPDx.sysFancoilHeatingOnly)


                        RegsSystem = hvacSystem.RegsObject


                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))


                        For Each zoneMember As TPDx.sysFancoilHeatingOnlyMember In hvacSystem.Members

                            Dim zone = zoneMember.Zone
                            Dim z As Zone = Me.Building.GetZoneByGUID(zone.GUID)
                            Dim dArea As Double = z.Area
                            Dim dFPS As Double = z.ActualFPS
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                            If aux Is Nothing Then Continue For

                            For i = 0 To 11
                                Dim dWorkHours As Integer = aux.bb(i)
                                Dim fanTE_KWH_YR As Double = dWorkHours * dFPS * zoneMember.Multiplicity
                                Dim fanTE_KWH_M2_YR As Double = dWorkHours * dArea * dPumpPowerDensity * zoneMember.Multiplicity
                                If RegsSystem.HVACMonitoring = True Then
                                    ancillaryFanEnergy(i + 12) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i + 12) += fanTE_KWH_M2_YR
                                Else
                                    ancillaryFanEnergy(i) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i) += fanTE_KWH_M2_YR
                                End If

                            Next

                        Next

                    End With

                ' Averaged pattern: summed hours divided by member count, the first non-zero FPS,
                ' total member area and the system multiplicity.
                Case TPDx.tpdxEnums.SystemType.sysFATVAV

                    With CType(hvacSystem, TPDx.sysFATVAV)
                        RegsSystem = hvacSystem.RegsObject


                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))
                        Dim dFPS As Double = 0.0
                        Dim dTotArea As Double = 0.0
                        Dim dWorkHours(11) As Double
                        For Each zoneMember As TPDx.sysFATVAVMember In hvacSystem.Members
                            Dim zone = zoneMember.Zone
                            Dim z As Zone = Me.Building.GetZoneByGUID(zone.GUID)
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                            If aux IsNot Nothing Then
                                For i As Integer = 0 To 11
                                    dWorkHours(i) += aux.bb(i)
                                Next
                            End If
                            dTotArea += z.Area
                            If dFPS = 0 Then dFPS = z.ActualFPS
                        Next
                        ' Divide hours by candidate terminals to get average number of hours in zone
                        For i = 0 To 11

                            ' Averaged, CInt-rounded hours. With 0 members the division is skipped
                            ' and the hours stay 0.
                            If hvacSystem.Members.Count > 0 Then dWorkHours(i) /= hvacSystem.Members.Count
                            Dim hours As Integer = CInt(dWorkHours(i))
                            Dim fanEnergy As Double = hours * dFPS * hvacSystem.Multiplicity
                            Dim fanPower As Double = hours * dTotArea * dPumpPowerDensity * hvacSystem.Multiplicity
                            If RegsSystem.HVACMonitoring = True Then
                                ancillaryFanEnergy(i + 12) += fanEnergy
                                ancillaryPumpEnergy(i + 12) += fanPower
                            Else
                                ancillaryFanEnergy(i) += fanEnergy
                                ancillaryPumpEnergy(i) += fanPower
                            End If

                        Next

                    End With


                ' Per-zone pattern: fan and pump energy from each member's own hours, FPS, area
                ' and multiplicity.
                Case TPDx.tpdxEnums.SystemType.sysMechVent
                    With CType(hvacSystem, TPDx.sysMechVent)

                        RegsSystem = hvacSystem.RegsObject
                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))


                        For Each zoneMember As TPDx.sysMechVentMember In hvacSystem.Members


                            Dim zone = zoneMember.Zone
                            Dim z As Zone = Me.Building.GetZoneByGUID(zone.GUID)
                            Dim dArea As Double = z.Area
                            Dim dFPS As Double = z.ActualFPS
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                            If aux Is Nothing Then Continue For

                            For i = 0 To 11
                                Dim dWorkHours As Integer = aux.bb(i)
                                Dim fanTE_KWH_YR As Double = dWorkHours * dFPS * zoneMember.Multiplicity
                                Dim fanTE_KWH_M2_YR As Double = dWorkHours * dArea * dPumpPowerDensity * zoneMember.Multiplicity
                                If RegsSystem.HVACMonitoring = True Then
                                    ancillaryFanEnergy(i + 12) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i + 12) += fanTE_KWH_M2_YR
                                Else
                                    ancillaryFanEnergy(i) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i) += fanTE_KWH_M2_YR
                                End If

                            Next

                        Next

                    End With

                ' Averaged pattern, the same as sysVAV and sysFATVAV.
                Case TPDx.tpdxEnums.SystemType.sysMechVentRecirc
                    With CType(hvacSystem, TPDx.sysMechVentRecirc)
                        RegsSystem = hvacSystem.RegsObject


                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))
                        Dim dFPS As Double = 0.0
                        Dim dTotArea As Double = 0.0
                        Dim dWorkHours(11) As Double
                        For Each zoneMember As TPDx.sysMechVentRecircMember In hvacSystem.Members
                            Dim z As Zone = Me.Building.GetZoneByGUID(zoneMember.Zone.GUID)
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                            If aux IsNot Nothing Then
                                For i As Integer = 0 To 11
                                    dWorkHours(i) += aux.bb(i)
                                Next
                            End If
                            dTotArea += z.Area
                            If dFPS = 0 Then dFPS = z.ActualFPS
                        Next
                        ' Divide hours by candidate terminals to get average number of hours in zone
                        For i = 0 To 11

                            If hvacSystem.Members.Count > 0 Then dWorkHours(i) /= hvacSystem.Members.Count
                            Dim hours As Integer = CInt(dWorkHours(i))
                            Dim fanEnergy As Double = hours * dFPS * hvacSystem.Multiplicity
                            Dim fanPower As Double = hours * dTotArea * dPumpPowerDensity * hvacSystem.Multiplicity
                            If RegsSystem.HVACMonitoring = True Then
                                ancillaryFanEnergy(i + 12) += fanEnergy
                                ancillaryPumpEnergy(i + 12) += fanPower
                            Else
                                ancillaryFanEnergy(i) += fanEnergy
                                ancillaryPumpEnergy(i) += fanPower
                            End If

                        Next

                    End With

                ' Per-zone pattern. This adds to any integral fan energy already counted above
                ' when the regs HVAC type is MixedMode or NaturalVentilation.
                Case TPDx.tpdxEnums.SystemType.sysMixedMode


                    With CType(hvacSystem, TPDx.sysMixedMode)
                        RegsSystem = hvacSystem.RegsObject


                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))

                        For Each zoneMember As TPDx.sysMixedModeMember In hvacSystem.Members

                            Dim zone = zoneMember.Zone
                            Dim z As Zone = Me.Building.GetZoneByGUID(zone.GUID)
                            Dim dArea As Double = z.Area
                            Dim dFPS As Double = z.ActualFPS
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                            If aux Is Nothing Then Continue For

                            For i = 0 To 11
                                Dim dWorkHours As Integer = aux.bb(i)
                                Dim fanTE_KWH_YR As Double = dWorkHours * dFPS * zoneMember.Multiplicity
                                Dim fanTE_KWH_M2_YR As Double = dWorkHours * dArea * dPumpPowerDensity * zoneMember.Multiplicity
                                If RegsSystem.HVACMonitoring = True Then
                                    ancillaryFanEnergy(i + 12) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i + 12) += fanTE_KWH_M2_YR
                                Else
                                    ancillaryFanEnergy(i) += fanTE_KWH_YR
                                    ancillaryPumpEnergy(i) += fanTE_KWH_M2_YR
                                End If

                            Next

                        Next
                    End With

                ' Only pump energy is added here, and only when the regs HVAC type is
                ' ControlledNaturalVentilation, MixedMode or FlaggedNaturalVentilation. For other
                ' types no member is visited. Among the visited members, only Thermafuser-heated
                ' ones with lookup hours count.
                Case TPDx.tpdxEnums.SystemType.sysNatVent
                    With CType(hvacSystem, TPDx.sysNatVent)
                        RegsSystem = hvacSystem.RegsObject
                        Dim dPumpPowerDensity As Double = 0.0
                        Select Case RegsSystem.HVACType.Type
                            Case TPDx.hvacType.ControlledNaturalVentilation, TPDx.hvacType.MixedMode, TPDx.hvacType.FlaggedNaturalVentilation
                                dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))

                                For Each zoneMember As TPDx.sysNatVentMember In hvacSystem.Members
                                    If zoneMember.ZoneHeating.ComponentType <> TPDx.tpdxEnums.ComponentType.cmpThermafuser Then Continue For
                                    Dim zone = zoneMember.Zone
                                    Dim z As Zone = Me.Building.GetZoneByGUID(zone.GUID)
                                    Dim dArea As Double = z.Area
                                    Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                                    If aux Is Nothing Then Continue For

                                    For i = 0 To 11
                                        Dim dWorkHours As Integer = aux.bb(i)
                                        Dim fanTE_KWH_M2_YR As Double = dWorkHours * dArea * dPumpPowerDensity * zoneMember.Multiplicity
                                        If RegsSystem.HVACMonitoring = True Then
                                            ancillaryPumpEnergy(i + 12) += fanTE_KWH_M2_YR
                                        Else
                                            ancillaryPumpEnergy(i) += fanTE_KWH_M2_YR
                                        End If

                                    Next
                                Next

                        End Select
                    End With

                ' Averaged pattern: summed hours divided by member count, the first non-zero FPS,
                ' total member area and the system multiplicity.
                Case TPDx.tpdxEnums.SystemType.sysVAV
                    With CType(hvacSystem, TPDx.sysVAV)
                        RegsSystem = hvacSystem.RegsObject


                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))
                        Dim dFPS As Double = 0.0
                        Dim dTotArea As Double = 0.0
                        Dim dWorkHours(11) As Double
                        For Each zoneMember As TPDx.sysVAVMember In hvacSystem.Members
                            Dim z As Zone = Me.Building.GetZoneByGUID(zoneMember.Zone.GUID)
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                            If aux IsNot Nothing Then

                                For i As Integer = 0 To 11
                                    dWorkHours(i) += aux.bb(i)
                                Next
                            End If
                            dTotArea += z.Area
                            If dFPS = 0 Then dFPS = z.ActualFPS
                        Next
                        ' Divide hours by candidate terminals to get average number of hours in zone
                        For i = 0 To 11
                            If hvacSystem.Members.Count > 0 Then dWorkHours(i) /= hvacSystem.Members.Count
                            Dim hours As Integer = CInt(dWorkHours(i))
                            Dim fanEnergy As Double = hours * dFPS * hvacSystem.Multiplicity
                            Dim fanPower As Double = hours * dTotArea * dPumpPowerDensity * hvacSystem.Multiplicity
                            If RegsSystem.HVACMonitoring = True Then
                                ancillaryFanEnergy(i + 12) += fanEnergy
                                ancillaryPumpEnergy(i + 12) += fanPower
                            Else
                                ancillaryFanEnergy(i) += fanEnergy
                                ancillaryPumpEnergy(i) += fanPower
                            End If
                        Next

                    End With
                Case TPDx.tpdxEnums.SystemType.sysVRF

                    With CType(hvacSystem, TPDx.sysVRF)
                        RegsSystem = hvacSystem.RegsObject
                        Dim dPumpPowerDensity = RegsSystem.PumpConfigType.PumpPowerDensity(RegsSystem.PumpConfigType.Type, RegsSystem.HVACType.PumpPowerDataLookup(RegsSystem.HVACType.Type))

                        For Each zoneMember As TPDx.sysVRFMember In hvacSystem.Members


                            Dim zone = zoneMember.Zone

                            Dim z As Zone = Me.Building.GetZoneByGUID(zone.GUID)
                            Dim dArea As Double = z.Area


                        Next

                    End With
                ' Fan energy only. No pump power density is looked up for this type, so the pump
                ' arrays are not touched.
                Case TPDx.tpdxEnums.SystemType.sysVRFMechVent

                    With CType(hvacSystem, TPDx.sysVRFMechVent)
                        RegsSystem = hvacSystem.RegsObject


                        For Each zoneMember As TPDx.sysVRFMechVentMember In hvacSystem.Members


                            Dim zone = zoneMember.Zone
                            Dim z As Zone = Me.Building.GetZoneByGUID(zone.GUID)
                            Dim dArea As Double = z.Area
                            Dim dFPS As Double = z.ActualFPS
                            Dim aux = Sys_Heat_T_HoursLookupv5_2(z.ActivityID)
                            If aux Is Nothing Then Continue For

                            For i = 0 To 11
                                Dim dWorkHours As Integer = aux.bb(i)
                                Dim fanTE_KWH_YR As Double = dWorkHours * dFPS * zoneMember.Multiplicity

                                If RegsSystem.HVACMonitoring = True Then
                                    ancillaryFanEnergy(i + 12) += fanTE_KWH_YR
                                Else
                                    ancillaryFanEnergy(i) += fanTE_KWH_YR
                                End If

                            Next

                        Next

                    End With

            End Select
        Next

        ' The full 24-slot arrays are stored on the result set. The SBEMAuxFanMon/NoMon and
        ' SBEMAuxPumpMon/NoMon totals read further down come back from the result set after these
        ' calls.
        fs.ResultSet.SetSBEMAuxFan(ancillaryFanEnergy)
        fs.ResultSet.SetSBEMAuxPump(ancillaryPumpEnergy)
        ' The building's ancillary fan and pump loads are copied across. They are later multiplied
        ' by 1000 and the uncovered area before being added to the auxiliary total.
        fs.ResultSet.AncillaryFanLoad = Me.Building.AncillaryFanLoad
        fs.ResultSet.AncillaryPumpLoad = Me.Building.AncillaryPumpLoad

        Dim totalFanElecGJ As Double = 0.0#
        Dim totalPumpElecGJ As Double = 0.0#

        ' Annual consumption for each template fuel source is taken as element 0 of its Annual
        ' series. Sources of the same type add together, and fuel types not listed are ignored.
        ' supplyElectricity goes to the displaced total and Electricity to the
        ' supplied-electricity total.
        For iFuel As Integer = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1


            Dim fuel = fs.TPDxTemplate.Plantroom.FuelSources(iFuel)
            Select Case fuel.Type
                Case TPDx.tpdxEnums.FuelType.Anthracite
                    t_anthraciteCoal_KWH_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                Case TPDx.tpdxEnums.FuelType.Biogas
                    t_biogas_KWH_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                Case TPDx.tpdxEnums.FuelType.Biomass
                    t_biomass_KWH_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                Case TPDx.tpdxEnums.FuelType.Coal
                    t_coal_KWH_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                Case TPDx.tpdxEnums.FuelType.Oil
                    t_oil_KWH_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                Case TPDx.tpdxEnums.FuelType.supplyElectricity
                    t_disp_KWH_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                Case TPDx.tpdxEnums.FuelType.Electricity
                    t_elect_KWH_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                Case TPDx.tpdxEnums.FuelType.LPG
                    t_LPGas_KWH_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                Case TPDx.tpdxEnums.FuelType.smokelessCoal
                    t_smokeCoal_KWH_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                Case TPDx.tpdxEnums.FuelType.dualFuelMineral
                    t_dualFuel_KWH_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                Case TPDx.tpdxEnums.FuelType.Natgas
                    t_natGas_KWH_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                Case TPDx.tpdxEnums.FuelType.WasteHeat
                    t_wasteHeat_KWH_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                Case TPDx.tpdxEnums.FuelType.WasteHeat_EC_scheme_heat
                    t_districtHeat_KWh_M2 += fs.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual).GetValue(0)
                    ' If there are several district-heat sources, the last one's primary energy
                    ' factor wins. The factor is stored unscaled and is not divided by area below.
                    districtHeat_PrimaryEnergyFactor = GetDistrictHeatingPrimaryEnergyFactor(fuel)

            End Select

        Next


        ' Tally heating and cooling - excludes pumps, humidifiers and the CHPs.
        For Each result As ResultItem In fs.ResultSet.Heating


            t_heat_KWH_M2 += result.AnnualValue
        Next

        For Each result As ResultItem In fs.ResultSet.Cooling

            t_cool_KWH_M2 += result.AnnualValue
        Next

        For Each result As ResultItem In fs.ResultSet.DHW

            t_DHW_KWH_M2 += result.AnnualValue
        Next

        For Each result As ResultItem In fs.ResultSet.Lighting

            t_light_KWH_M2 += result.AnnualValue
        Next

        ' Simulated fan and pump results are kept apart. They replace the SBEM hours-based figures
        ' only when the matching registry switch below is set.
        For Each result As ResultItem In fs.ResultSet.Auxiliary


            Select Case result.ComponentType
                Case ResultComponentType.Pump
                    totalPumpElecGJ += result.AnnualValue
                Case ResultComponentType.Fan
                    totalFanElecGJ += result.AnnualValue
            End Select

        Next

        ' Renewables, treated as negative consumption
        For Each result As ResultItem In fs.ResultSet.DisplacedElectricity

            ' Every displaced-electricity item adds to the overall total. PV, turbine and CHP
            ' items are also added to their own totals.
            t_displacedElec_KWh_M2 += result.AnnualValue

            Select Case result.ComponentType
                Case ResultComponentType.PVPanel
                    t_pv_KWh_M2 += result.AnnualValue
                Case ResultComponentType.Turbine
                    t_wind_KWh_M2 += result.AnnualValue
                Case ResultComponentType.CHP
                    t_chp_KWh_M2 += result.AnnualValue
            End Select
        Next

        For Each result As ResultItem In fs.ResultSet.Equipment

            ' Equipment is tallied and written out, but it is not part of the total consumption
            ' below.
            t_Equipment_KWH_M2 += result.AnnualValue
        Next

        ' Totals for monthly loads used for display
        For Each result As ResultItem In fs.ResultSet.SolarPanel

            ' Solar panel output is tallied here. It is later scaled by the shell-and-core area,
            ' like PV and wind.
            t_ses_KWh_M2 += result.AnnualValue
        Next

        ' Only Heating and Cooling demand types are counted. Any other demand type is ignored.
        For Each result As DemandItem In fs.ResultSet.Demand

            Select Case result.type
                Case DemandType.Heating
                    t_DemandHeat_KWh_M2 += result.AnnualValue
                Case DemandType.Cooling
                    t_DemandCool_KWh_M2 += result.AnnualValue
            End Select
        Next


        ' UserAppDataRegistry reads a per-user setting that defaults to False when missing. Unless
        ' FanCalc is set, the hours-based SBEM fan totals built above feed auxiliary energy. When
        ' it is set, the simulated fan results replace them.
        If CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("FanCalc", False)) Then
            t_aux_KWH_M2 = t_aux_KWH_M2 + totalFanElecGJ
        Else
            t_aux_KWH_M2 = t_aux_KWH_M2 + (fs.ResultSet.SBEMAuxFanMon + fs.ResultSet.SBEMAuxFanNoMon)
        End If

        ' Same switch for pumps: PumpCalc chooses between the simulated pump results and the SBEM
        ' hours-based pump totals.
        If CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("PumpCalc", False)) Then
            t_aux_KWH_M2 = t_aux_KWH_M2 + totalPumpElecGJ
        Else
            t_aux_KWH_M2 = t_aux_KWH_M2 + (fs.ResultSet.SBEMAuxPumpMon + fs.ResultSet.SBEMAuxPumpNoMon)
        End If
        ' Ancillary loads are scaled up by 1000 and by the area, so the division below turns them
        ' back into a per-area value. For example, a combined load of 0.5 adds 500 × area here and
        ' contributes exactly 0.5 after scaling.
        t_aux_KWH_M2 = t_aux_KWH_M2 + (fs.ResultSet.AncillaryFanLoad + fs.ResultSet.AncillaryPumpLoad) * 1000 * dUncoveredArea


        ' Monthly load intensity is per total area 
        t_anthraciteCoal_KWH_M2 = t_anthraciteCoal_KWH_M2 / 1000.0F / dUncoveredArea
        ' Each total is divided by 1000 and by the uncovered area. For example, 2,500,000 over
        ' 1,000 m² gives 2.5. Single / Single gives Single, dividing that by Double gives Double,
        ' and the result is narrowed back to Single on assignment. With an uncovered area of 0 the
        ' results become Infinity or NaN.
        t_biogas_KWH_M2 = t_biogas_KWH_M2 / 1000.0F / dUncoveredArea
        t_biomass_KWH_M2 = t_biomass_KWH_M2 / 1000.0F / dUncoveredArea
        t_coal_KWH_M2 = t_coal_KWH_M2 / 1000.0F / dUncoveredArea
        t_oil_KWH_M2 = t_oil_KWH_M2 / 1000.0F / dUncoveredArea
        t_disp_KWH_M2 = t_disp_KWH_M2 / 1000.0F / dUncoveredArea
        t_elect_KWH_M2 = t_elect_KWH_M2 / 1000.0F / dUncoveredArea
        t_LPGas_KWH_M2 = t_LPGas_KWH_M2 / 1000.0F / dUncoveredArea
        t_smokeCoal_KWH_M2 = t_smokeCoal_KWH_M2 / 1000.0F / dUncoveredArea
        t_dualFuel_KWH_M2 = t_dualFuel_KWH_M2 / 1000.0F / dUncoveredArea
        t_natGas_KWH_M2 = t_natGas_KWH_M2 / 1000.0F / dUncoveredArea
        t_wasteHeat_KWH_M2 = t_wasteHeat_KWH_M2 / 1000.0F / dUncoveredArea
        t_districtHeat_KWh_M2 = t_districtHeat_KWh_M2 / 1000.0F / dUncoveredArea
        t_heat_KWH_M2 = t_heat_KWH_M2 / 1000.0F / dUncoveredArea
        t_cool_KWH_M2 = t_cool_KWH_M2 / 1000.0F / dUncoveredArea
        t_DHW_KWH_M2 = t_DHW_KWH_M2 / 1000.0F / dUncoveredArea
        t_light_KWH_M2 = t_light_KWH_M2 / 1000.0F / dUncoveredArea
        t_aux_KWH_M2 = t_aux_KWH_M2 / 1000.0F / dUncoveredArea
        t_displacedElec_KWh_M2 = t_displacedElec_KWh_M2 / 1000.0F / dUncoveredArea
        t_Equipment_KWH_M2 = t_Equipment_KWH_M2 / 1000.0F / dUncoveredArea
        t_chp_KWh_M2 = t_chp_KWh_M2 / 1000.0F / dUncoveredArea

        ' Monthly load intensity is for entire area 
        t_pv_KWh_M2 = t_pv_KWh_M2 / 1000.0F / dShellAndCoreArea
        ' PV, solar-panel and wind totals use the shell-and-core area, which also counts zones on
        ' systems excluded from export. The same output therefore gives a smaller or equal
        ' per-area figure than it would over the uncovered area.
        t_ses_KWh_M2 = t_ses_KWh_M2 / 1000.0F / dShellAndCoreArea
        t_wind_KWh_M2 = t_wind_KWh_M2 / 1000.0F / dShellAndCoreArea

        ' Demand is scaled over the uncovered area, like consumption.
        t_DemandHeat_KWh_M2 = t_DemandHeat_KWh_M2 / 1000.0F / dUncoveredArea
        t_DemandCool_KWh_M2 = t_DemandCool_KWh_M2 / 1000.0F / dUncoveredArea

        ' This is the very old NetDemand, not used in SBEM
        t_NetDemand_KWh_M2 = t_DemandHeat_KWh_M2 + t_DemandCool_KWh_M2

        ' Total consumption is heat + cooling + DHW + lighting + auxiliary. Equipment, renewables
        ' and the per-fuel figures are left out. For example, 60 + 20 + 10 + 30 + 15 gives 135.
        t_Consum_All_KWh_M2 = t_heat_KWH_M2 + t_cool_KWH_M2 + t_DHW_KWH_M2 + t_light_KWH_M2 + t_aux_KWH_M2

        ' Scaled values are copied into the actual-building block, replacing the zeros written
        ' earlier.
        brBuilding.KWHPerM2_HEAT = t_heat_KWH_M2
        brBuilding.KWHPerM2_COOL = t_cool_KWH_M2
        brBuilding.KWHPerM2_AUX = t_aux_KWH_M2
        brBuilding.KWHPerM2_LIGHT = t_light_KWH_M2
        brBuilding.KWHPerM2_DHW = t_DHW_KWH_M2
        brBuilding.KWHPerM2_EQUP = t_Equipment_KWH_M2
        brBuilding.KWHPerM2_NATGAS = t_natGas_KWH_M2
        brBuilding.KWHPerM2_LPG = t_LPGas_KWH_M2
        brBuilding.KWHPerM2_BIOGAS = t_biogas_KWH_M2
        brBuilding.KWHPerM2_OIL = t_oil_KWH_M2
        brBuilding.KWHPerM2_COAL = t_coal_KWH_M2
        brBuilding.KWHPerM2_ANTHRACITE = t_anthraciteCoal_KWH_M2
        brBuilding.KWHPerM2_SMOKELESS = t_smokeCoal_KWH_M2
        brBuilding.KWHPerM2_DUELFUEL = t_dualFuel_KWH_M2
        brBuilding.KWHPerM2_BIOMASS = t_biomass_KWH_M2
        ' SUPELEC takes the Electricity fuel-type total, while DISP takes the supplyElectricity
        ' total.
        brBuilding.KWHPerM2_SUPELEC = t_elect_KWH_M2
        brBuilding.KWHPerM2_WASTEHEAT = t_wasteHeat_KWH_M2
        brBuilding.KWHPerM2_DISTRICT_HEATING = t_districtHeat_KWh_M2
        brBuilding.KWHPerM2_DISP = t_disp_KWH_M2

        ' Renewables, treated as negative consumption

        brBuilding.KWHPerM2_PVS = t_pv_KWh_M2
        ' These renewable values are stored as positive figures. Only the EPC summary below
        ' subtracts CHP from total consumption.
        brBuilding.KWHPerM2_WIND = t_wind_KWh_M2
        brBuilding.KWHPerM2_CHP = t_chp_KWh_M2
        brBuilding.KWHPerM2_SES = t_ses_KWh_M2

        ' Break down of Secondary heating provision
        brBuilding.KWHPerM2_HEAT_PUMP = 0#

        ' New BREEAM heating/cooling totals for UKBR - including math and office front end fan
        ' But do not include auxiliary fans or CHP generation at this point
        brBuilding.KWHPerM2_HEAT_DEMAND = t_DemandHeat_KWh_M2
        ' Demand totals are heating plus cooling demand only, as tallied from the result set's
        ' demand items.
        brBuilding.KWHPerM2_COOL_DEMAND = t_DemandCool_KWh_M2

        brBuilding.KWHPerM2_DEMAND_ALL = t_NetDemand_KWh_M2
        brBuilding.KWHPerM2_CONSUM_ALL = t_Consum_All_KWh_M2

        ' This is the last district-heat factor found in the fuel loop, or 0 when there is no such
        ' fuel source.
        brBuilding.DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR = districtHeat_PrimaryEnergyFactor


        ' Add KGPerM2_CO2
        Dim dCO2Factor As Single = 0.0
        ' Calculate CO2PerM2 based on uncovered area, as this cannot be different from the Check 1/ER figure.
        dCO2Factor = fs.ResultSet.TotalC02(epcAnalysis.ACTUAL, Me.Building) / dUncoveredArea
        ' The carbon figure is the result set's total actual-building CO2 divided by the uncovered
        ' area. In BRUKL mode it fills the actual block and Check1. The EPC branch below uses the
        ' same value.
        If isbrukl = True Then
            regsBRUKL.Building_DataActual.KGPerM2_CO2 = dCO2Factor
            With regsBRUKL.Check1
                .BER = CStr(dCO2Factor)  ' .Check1.BER & reference should actually go inside! 
                ' IF and RB are written as fixed "0.0" strings in this path.
                .strIF = "0.0"
                .RB = "0.0"
            End With

            ' Cleared and rebuilt on each call so repeated runs do not pile up entries. There is
            ' one entry per non-external zone that needs cooling or a solar-gain check.
            regsBRUKL.Check3Col.Clear()
            For Each sourceset As SourceSet In myProject.Building.SourceSets
                For Each zone As Zone In sourceset.Zones

                    If zone.IsExternal = True Then Continue For
                    ' The And evaluates both flags. A zone is skipped only when it needs neither
                    ' cooling nor a solar-gain check.
                    If zone.bCoolingRequired = False And zone.bSolarGainCheck = False Then Continue For

                    Dim CheckColl3 As New BRUKL_CHECK3

                    With CheckColl3

                        .INTERNAL_BLINDS = zone.InternalBlinds


                        .strName = zone.Name


                        ' The percentage is worked out the same way in both branches, so it is
                        ' negative for zones under the limit. For example, a gain of 120 against a
                        ' limit of 100 gives 20, and 80 against 100 gives -20.
                        If zone.ActualSolarGain > zone.SolarLimit Then
                            .SOLAR_GAIN_OVER_LIMIT = True
                            .OVER_LIMIT_PERC = CSng((zone.ActualSolarGain - zone.SolarLimit) / zone.SolarLimit * 100)
                        Else
                            .SOLAR_GAIN_OVER_LIMIT = False
                            .OVER_LIMIT_PERC = CSng((zone.ActualSolarGain - zone.SolarLimit) / zone.SolarLimit * 100)
                        End If


                    End With

                    regsBRUKL.Check3Col.Add(CheckColl3)
                Next
            Next


            ' Also cleared and rebuilt. Check2 gets one entry for every non-external zone, whether
            ' or not it needs cooling.
            regsBRUKL.Check2_ZoneCol.Clear()
            For Each sourceset As SourceSet In myProject.Building.SourceSets
                For Each zone As Zone In sourceset.Zones
                    If zone.IsExternal = True Then Continue For

                    Dim Check As New BRUKL_CHECK2_ZONE
                    Check.strName = zone.Name

                    ' The zone is looked up in the building's TPDxSource. If there is no matching
                    ' zone or no system, the HVAC fields keep the BRUKL_CHECK2_ZONE defaults, but
                    ' lighting is still filled in below.
                    Dim tpdxZone = myProject.Building.TPDxSource.ZoneByGUID(zone.GUID)
                    If tpdxZone IsNot Nothing Then
                        If tpdxZone.System IsNot Nothing Then
                            With tpdxZone.System
                                ' Zones on excluded systems get -6666 in both SFP fields and are
                                ' marked as assumed shell. None of their member data is read.
                                If .ExcludeFromExport Then
                                    Check.VENT_SFP = -6666
                                    Check.EXH_SFP = -6666
                                    Check.SHELL_ASSUMED = TPDx.ShellAssumedType.Assumed
                                Else
                                ' Each case scans the system's members for the one whose zone GUID
                                ' matches this zone and stops at the first match. SFP = (fresh-air
                                ' + extract fan pressure) / 1000, so pressures of 800 and 400 give
                                ' 1.2.
                                Select Case .Type
                                    Case TPDx.tpdxEnums.SystemType.sysCAVRooftop
                                        With CType(tpdxZone.System, TPDx.sysCAVRooftop)
                                            For Each member As TPDx.sysCAVRooftopMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type

                                                    ' With no supply/extract fan type, VENT_SFP and the
                                                    ' SFP list are left as they were. Shell and
                                                    ' heat-recovery types are still set.
                                                    If member.ZoneFanTypeSupplyExtract.Type <> TPDx.hvacTypeZoneFan.undefined Then

                                                        Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Check.HVACGUIDE_SFPCol.Clear()
                                                        Dim HVA2 As New HVACGUIDE_SFP
                                                        HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                        HVA2.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Check.HVACGUIDE_SFPCol.Add(HVA2)

                                                    End If

                                                    Exit For
                                                End If
                                            Next
                                        End With

                                    ' Two-entry pattern. If neither fan type is defined, the loop
                                    ' ends with the SFP fields untouched. Otherwise the list is
                                    ' cleared, gets a supply/extract entry if that type is
                                    ' defined, and then a terminal entry (terminal pressure /
                                    ' 1000, so 150 gives 0.15) if the terminal type is defined.
                                    Case TPDx.tpdxEnums.SystemType.sysCAVTerminal

                                        With CType(tpdxZone.System, TPDx.sysCAVTerminal)

                                            For Each member As TPDx.sysCAVTerminalMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type

                                                    If member.ZoneFanTypeSupplyExtract.Type = TPDx.hvacTypeZoneFan.undefined And member.ZoneFanTypeTerminal.Type = TPDx.hvacTypeZoneFan.undefined Then
                                                        Exit For
                                                    End If
                                                    Check.HVACGUIDE_SFPCol.Clear()

                                                    If member.ZoneFanTypeSupplyExtract.Type <> TPDx.hvacTypeZoneFan.undefined Then
                                                        Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Dim HVA2 As New HVACGUIDE_SFP
                                                        HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                        HVA2.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)
                                                        Check.HVACGUIDE_SFPCol.Add(HVA2)
                                                    End If

                                                    ' An undefined terminal fan type ends the search
                                                    ' here, keeping any supply/extract entry already
                                                    ' added.
                                                    If member.ZoneFanTypeTerminal.Type = TPDx.hvacTypeZoneFan.undefined Then
                                                        Exit For
                                                    End If
                                                    Dim HVA3 As New HVACGUIDE_SFP
                                                    HVA3.ID = member.ZoneFanTypeTerminal.Type
                                                    HVA3.SFP = CSng(member.TerminalFan.Pressure / 1000)
                                                    Check.HVACGUIDE_SFPCol.Add(HVA3)
                                                    Exit For
                                                End If
                                            Next
                                        End With

                                    ' Single-entry pattern, the same as sysCAVRooftop: one
                                    ' supply/extract SFP entry when that fan type is defined.
                                    Case TPDx.tpdxEnums.SystemType.sysCAVReheat
                                        With CType(tpdxZone.System, TPDx.sysCAVReheat)
                                            For Each member As TPDx.sysCAVReheatMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type


                                                    If member.ZoneFanTypeSupplyExtract.Type <> TPDx.hvacTypeZoneFan.undefined Then

                                                        Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Check.HVACGUIDE_SFPCol.Clear()
                                                        Dim HVA2 As New HVACGUIDE_SFP
                                                        HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                        HVA2.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Check.HVACGUIDE_SFPCol.Add(HVA2)

                                                    End If

                                                    Exit For
                                                End If
                                            Next
                                        End With

                                    ' Single-entry pattern, the same as sysCAVRooftop.
                                    Case TPDx.tpdxEnums.SystemType.sysChilledCeilingChilledBeam
                                        With CType(tpdxZone.System, TPDx.sysChilledCeilingChilledBeam)
                                            For Each member As TPDx.sysChilledCeilingChilledBeamMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type


                                                    If member.ZoneFanTypeSupplyExtract.Type <> TPDx.hvacTypeZoneFan.undefined Then

                                                        Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Check.HVACGUIDE_SFPCol.Clear()
                                                        Dim HVA2 As New HVACGUIDE_SFP
                                                        HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                        HVA2.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Check.HVACGUIDE_SFPCol.Add(HVA2)

                                                    End If

                                                    Exit For
                                                End If
                                            Next
                                        End With

                                    ' Single-entry pattern, the same as sysCAVRooftop.
                                    Case TPDx.tpdxEnums.SystemType.sysDisplacementVent
                                        With CType(tpdxZone.System, TPDx.sysDisplacementVent)
                                            For Each member As TPDx.sysDisplacementVentMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type


                                                    If member.ZoneFanTypeSupplyExtract.Type <> TPDx.hvacTypeZoneFan.undefined Then

                                                        Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Check.HVACGUIDE_SFPCol.Clear()
                                                        Dim HVA2 As New HVACGUIDE_SFP
                                                        HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                        HVA2.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Check.HVACGUIDE_SFPCol.Add(HVA2)

                                                    End If

                                                    Exit For
                                                End If
                                            Next
                                        End With

                                    ' Only the extract fan counts. EXH_SFP and the single list
                                    ' entry use extract pressure / 1000, and no heat-recovery type
                                    ' is set for this system type.
                                    Case TPDx.tpdxEnums.SystemType.sysExtractOnly
                                        With CType(tpdxZone.System, TPDx.sysExtractOnly)
                                            For Each member As TPDx.sysExtractOnlyMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type


                                                    If member.ZoneFanTypeSupplyExtract.Type <> TPDx.hvacTypeZoneFan.undefined Then

                                                        Check.EXH_SFP = CSng(member.ExtractFan.Pressure / 1000)

                                                        Check.HVACGUIDE_SFPCol.Clear()
                                                        Dim HVA2 As New HVACGUIDE_SFP
                                                        HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                        HVA2.SFP = CSng(member.ExtractFan.Pressure / 1000)

                                                        Check.HVACGUIDE_SFPCol.Add(HVA2)

                                                    End If

                                                    Exit For
                                                End If
                                            Next
                                        End With

                                    ' Two-entry pattern, the same as sysCAVTerminal: an optional
                                    ' supply/extract SFP, then an optional terminal fan SFP.
                                    Case TPDx.tpdxEnums.SystemType.sysFancoil
                                        With CType(tpdxZone.System, TPDx.sysFancoil)
                                            For Each member As TPDx.sysFancoilMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type

                                                    If member.ZoneFanTypeSupplyExtract.Type = TPDx.hvacTypeZoneFan.undefined And member.ZoneFanTypeTerminal.Type = TPDx.hvacTypeZoneFan.undefined Then
                                                        Exit For
                                                    End If
                                                    Check.HVACGUIDE_SFPCol.Clear()


                                                    If member.ZoneFanTypeSupplyExtract.Type <> TPDx.hvacTypeZoneFan.undefined Then

                                                        Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Dim HVA2 As New HVACGUIDE_SFP
                                                        HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                        HVA2.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)
                                                        Check.HVACGUIDE_SFPCol.Add(HVA2)

                                                    End If

                                                    If member.ZoneFanTypeTerminal.Type = TPDx.hvacTypeZoneFan.undefined Then
                                                        Exit For
                                                    End If


                                                    Dim HVA3 As New HVACGUIDE_SFP
                                                    HVA3.ID = member.ZoneFanTypeTerminal.Type
                                                    HVA3.SFP = CSng(member.TerminalFan.Pressure / 1000)
                                                    Check.HVACGUIDE_SFPCol.Add(HVA3)


                                                    Exit For
                                                End If
                                            Next
                                        End With

                                    ' Two-entry pattern, the same as sysFancoil.
                                    Case TPDx.tpdxEnums.SystemType.sysFancoilHeatingOnly
                                        With CType(tpdxZone.System, TPDx.sysFancoilHeatingOnly)
                                            For Each member As TPDx.sysFancoilHeatingOnlyMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type

                                                    If member.ZoneFanTypeSupplyExtract.Type = TPDx.hvacTypeZoneFan.undefined And member.ZoneFanTypeTerminal.Type = TPDx.hvacTypeZoneFan.undefined Then
                                                        Exit For
                                                    End If
                                                    Check.HVACGUIDE_SFPCol.Clear()
                                                    If member.ZoneFanTypeSupplyExtract.Type <> TPDx.hvacTypeZoneFan.undefined Then

                                                        Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Dim HVA2 As New HVACGUIDE_SFP
                                                        HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                        HVA2.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)
                                                        Check.HVACGUIDE_SFPCol.Add(HVA2)
                                                    End If


                                                    If member.ZoneFanTypeTerminal.Type = TPDx.hvacTypeZoneFan.undefined Then

                                                        Exit For
                                                    End If

                                                    Dim HVA3 As New HVACGUIDE_SFP
                                                    HVA3.ID = member.ZoneFanTypeTerminal.Type
                                                    HVA3.SFP = CSng(member.TerminalFan.Pressure / 1000)
                                                    Check.HVACGUIDE_SFPCol.Add(HVA3)

                                                    Exit For
                                                End If
                                            Next

                                        End With

                                    ' Two-entry pattern, the same as sysCAVTerminal.
                                    Case TPDx.tpdxEnums.SystemType.sysFATVAV
                                        With CType(tpdxZone.System, TPDx.sysFATVAV)
                                            For Each member As TPDx.sysFATVAVMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type

                                                    If member.ZoneFanTypeSupplyExtract.Type = TPDx.hvacTypeZoneFan.undefined And member.ZoneFanTypeTerminal.Type = TPDx.hvacTypeZoneFan.undefined Then
                                                        Exit For
                                                    End If
                                                    Check.HVACGUIDE_SFPCol.Clear()
                                                    If member.ZoneFanTypeSupplyExtract.Type <> TPDx.hvacTypeZoneFan.undefined Then

                                                        Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Dim HVA2 As New HVACGUIDE_SFP
                                                        HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                        HVA2.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)
                                                        Check.HVACGUIDE_SFPCol.Add(HVA2)

                                                    End If

                                                    If member.ZoneFanTypeTerminal.Type = TPDx.hvacTypeZoneFan.undefined Then
                                                        Exit For
                                                    End If


                                                    Dim HVA3 As New HVACGUIDE_SFP
                                                    HVA3.ID = member.ZoneFanTypeTerminal.Type
                                                    HVA3.SFP = CSng(member.TerminalFan.Pressure / 1000)
                                                    Check.HVACGUIDE_SFPCol.Add(HVA3)
                                                    Exit For
                                                End If
                                            Next
                                        End With

                                    ' Single-entry pattern, but an undefined supply/extract type
                                    ' exits before VENT_SFP is set.
                                    Case TPDx.tpdxEnums.SystemType.sysMechVent
                                        With CType(tpdxZone.System, TPDx.sysMechVent)

                                            For Each member As TPDx.sysMechVentMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type

                                                    If member.ZoneFanTypeSupplyExtract.Type = TPDx.hvacTypeZoneFan.undefined Then
                                                        Exit For
                                                    End If
                                                    Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                    Check.HVACGUIDE_SFPCol.Clear()
                                                    Dim HVA2 As New HVACGUIDE_SFP
                                                    HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                    HVA2.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)
                                                    Check.HVACGUIDE_SFPCol.Add(HVA2)
                                                    Exit For
                                                End If
                                            Next
                                        End With

                                    ' Same as sysMechVent: exits early when no supply/extract fan
                                    ' type is defined.
                                    Case TPDx.tpdxEnums.SystemType.sysMechVentRecirc
                                        With CType(tpdxZone.System, TPDx.sysMechVentRecirc)

                                            For Each member As TPDx.sysMechVentRecircMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type
                                                    If member.ZoneFanTypeSupplyExtract.Type = TPDx.hvacTypeZoneFan.undefined Then
                                                        Exit For
                                                    End If
                                                    Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                    Check.HVACGUIDE_SFPCol.Clear()
                                                    Dim HVA2 As New HVACGUIDE_SFP
                                                    HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                    HVA2.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)
                                                    Check.HVACGUIDE_SFPCol.Add(HVA2)
                                                    Exit For
                                                End If
                                            Next
                                        End With

                                    ' Uses a local variable instead of With, but follows the same
                                    ' two-entry logic as sysCAVTerminal.
                                    Case TPDx.tpdxEnums.SystemType.sysMixedMode
                                        Dim mixedModeSystem = CType(tpdxZone.System, TPDx.sysMixedMode)
                                        For Each member As TPDx.sysMixedModeMember In mixedModeSystem.Members
                                            If zone.GUID = member.Zone.GUID Then
                                                Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type

                                                If member.ZoneFanTypeSupplyExtract.Type = TPDx.hvacTypeZoneFan.undefined And member.ZoneFanTypeTerminal.Type = TPDx.hvacTypeZoneFan.undefined Then
                                                    Exit For
                                                End If
                                                Check.HVACGUIDE_SFPCol.Clear()

                                                If member.ZoneFanTypeSupplyExtract.Type <> TPDx.hvacTypeZoneFan.undefined Then
                                                    Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                    Dim hvacGuideSFP As New HVACGUIDE_SFP
                                                    hvacGuideSFP.ID = member.ZoneFanTypeSupplyExtract.Type
                                                    hvacGuideSFP.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                    Check.HVACGUIDE_SFPCol.Add(hvacGuideSFP)


                                                End If

                                                If member.ZoneFanTypeTerminal.Type = TPDx.hvacTypeZoneFan.undefined Then
                                                    Exit For
                                                End If

                                                Dim zoneFanTypeTerminal As New HVACGUIDE_SFP
                                                zoneFanTypeTerminal.ID = member.ZoneFanTypeTerminal.Type
                                                zoneFanTypeTerminal.SFP = CSng(member.TerminalFan.Pressure / 1000)
                                                Check.HVACGUIDE_SFPCol.Add(zoneFanTypeTerminal)

                                                Exit For
                                            End If
                                        Next

                                    ' Natural ventilation records only the shell-assumed type. No
                                    ' SFP or heat-recovery data is set.
                                    Case TPDx.tpdxEnums.SystemType.sysNatVent
                                        With CType(tpdxZone.System, TPDx.sysNatVent)
                                            For Each member As TPDx.sysNatVentMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Exit For
                                                End If
                                            Next
                                        End With

                                    ' Same as sysMechVent: exits early without a supply/extract
                                    ' fan type, otherwise records one SFP entry.
                                    Case TPDx.tpdxEnums.SystemType.sysVAV
                                        With CType(tpdxZone.System, TPDx.sysVAV)
                                            For Each member As TPDx.sysVAVMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type

                                                    If member.ZoneFanTypeSupplyExtract.Type = TPDx.hvacTypeZoneFan.undefined Then
                                                        Exit For
                                                    End If
                                                    Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                    Check.HVACGUIDE_SFPCol.Clear()
                                                    Dim HVA2 As New HVACGUIDE_SFP
                                                    HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                    HVA2.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)
                                                    Check.HVACGUIDE_SFPCol.Add(HVA2)
                                                    Exit For
                                                End If
                                            Next
                                        End With

                                    ' Only the shell-assumed type is recorded for VRF members.
                                    Case TPDx.tpdxEnums.SystemType.sysVRF
                                        With CType(tpdxZone.System, TPDx.sysVRF)
                                            For Each member As TPDx.sysVRFMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    Exit For
                                                End If
                                            Next
                                        End With
                                    ' Single SFP entry when a supply/extract fan type is defined.
                                    ' The heat-recovery type is set afterwards, whether or not
                                    ' that entry was added.
                                    Case TPDx.tpdxEnums.SystemType.sysVRFMechVent
                                        With CType(tpdxZone.System, TPDx.sysVRFMechVent)
                                            For Each member As TPDx.sysVRFMechVentMember In .Members
                                                If zone.GUID = member.Zone.GUID Then
                                                    Check.SHELL_ASSUMED = member.ShellAssumedType.Type
                                                    If member.ZoneFanTypeSupplyExtract.Type <> TPDx.hvacTypeZoneFan.undefined Then
                                                        Check.VENT_SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)

                                                        Check.HVACGUIDE_SFPCol.Clear()
                                                        Dim HVA2 As New HVACGUIDE_SFP
                                                        HVA2.ID = member.ZoneFanTypeSupplyExtract.Type
                                                        HVA2.SFP = CSng((member.FreshAirFan.Pressure + member.ExtractFan.Pressure) / 1000)
                                                        Check.HVACGUIDE_SFPCol.Add(HVA2)

                                                    End If

                                                    Check.HVACGUIDE_HEAT_REC = member.HeatRecType.Type
                                                    Exit For
                                                End If
                                            Next
                                        End With

                                End Select
                                End If

                            End With
                        End If
                    End If

                    ' Defaults to 1 when the zone has no template zone or no system, so lighting
                    ' wattage is then not scaled.
                    Dim Multiplicity As Double = 1
                    If tpdxZone IsNot Nothing AndAlso tpdxZone.System IsNot Nothing Then Multiplicity = tpdxZone.System.Multiplicity

                    ' And evaluates both operands, so the activity lookup runs even when the
                    ' zone's display efficacy is 0. Both values must be positive for display
                    ' lighting to be recorded; otherwise the efficacy gets -6666 and the guide
                    ' value 0.
                    If zone.CurrentLights.DisplayLightingLampEfficacy > 0 And ActivityLookupv5_2(zone.ActivityID).DisplayLighting > 0 Then
                        Check.LAMP_BALLAST_EFF_DL = zone.CurrentLights.DisplayLightingLampEfficacy
                        Check.HVACGUIDE_DSP_LIGHT = 84
                    Else
                        Check.LAMP_BALLAST_EFF_DL = -6666
                        Check.HVACGUIDE_DSP_LIGHT = 0
                    End If

                    ' The lighting guide constant depends only on whether the zone is office
                    ' storage space.
                    If zone.IsOfficeStorageSpace = True Then
                        Check.HVACGUIDE_LIGHT = 82
                    Else
                        Check.HVACGUIDE_LIGHT = 83
                    End If

                    ' This path derives wattage from an efficacy-based function of the
                    ' wall-to-floor area ratio. The other path scales the zone's general lighting
                    ' power density.
                    If zone.CurrentLights.bEfficacyLightingFunc = True Then

                        ' For a ratio of 1 and a maintenance factor of 0.8: (1.93 + 0.007 + 0.063)
                        ' / 0.8 = 2.5. Multiplying by 60 then gives 150.
                        Dim W_M2_LUX = (1.93 + 0.007 * zone.WallFloorAreaRatio + 0.063 * zone.WallFloorAreaRatio * zone.WallFloorAreaRatio) / zone.CurrentLights.MaintenanceFactor

                        W_M2_LUX = CType(W_M2_LUX, Double) * 60.0

                        Dim dEfficacy As Double
                        ' An undefined lamp type falls back to the zone's own LampEfficacy.
                        ' Otherwise Functions.LampTypeEfficacyLookup chooses it from the zone.
                        If zone.CurrentLights.LampType = TPDx.tpdxEnums.LuminaireType.Undefined Then
                            dEfficacy = zone.CurrentLights.LampEfficacy
                        Else
                            dEfficacy = Functions.LampTypeEfficacyLookup(zone)

                        End If

                        ' Continuing the example, 150 / an efficacy of 60 = 2.5. An efficacy of 0
                        ' gives Infinity in this Double division.
                        W_M2_LUX = CType(W_M2_LUX, Double) / dEfficacy

                        ' Office storage reports the efficacy as luminaire efficacy and other
                        ' zones as lamp efficacy. The field not used gets -6666.
                        If zone.IsOfficeStorageSpace = True Then
                            Check.LIGHT_EFF_LAMP = -6666
                            Check.LIGHT_EFF_LUMIN = dEfficacy
                        Else
                            Check.LIGHT_EFF_LAMP = dEfficacy
                            Check.LIGHT_EFF_LUMIN = -6666
                        End If

                        ' Continuing the example, 2.5 × 100 m² × (500 lux / 100) × multiplicity 1
                        ' = 1250.
                        Check.LIGHT_WATT = W_M2_LUX * zone.Area * CType(zone.CurrentLights.GetZoneIlluminance / 100, Double) * Multiplicity

                    Else

                        ' The ratio stays 1 unless the zone illuminance exceeds the design
                        ' illuminance. In that case it becomes target / design.
                        Dim dValueDIVbySIX As Double = 1
                        If zone.CurrentLights.GetZoneIlluminance > zone.CurrentLights.DesignIlluminance Then
                            dValueDIVbySIX = zone.CurrentLights.TargetIlluminance / zone.CurrentLights.DesignIlluminance
                        End If

                        ' For example, a density of 10, an area of 50, zone illuminance 600 above
                        ' a design of 500 and a target of 400 give a ratio of 0.8, so 10 × 50 ×
                        ' 0.8 × 1 = 400.
                        Check.LIGHT_WATT = CType(zone.CurrentLights.LampGeneralPowerDensity * zone.Area * dValueDIVbySIX * Multiplicity, Double)

                    End If
                    ' Each zone's entry is added after all its HVAC and lighting fields are set,
                    ' in source-set and zone order.
                    regsBRUKL.Check2_ZoneCol.Add(Check)
                Next
            Next
        Else
            ' EPC branch: the EPC type comes from the country, and the CO2 per area fills both the
            ' actual block and the summary BER.
            regsEPC.bo.TYPE = Functions.CountryToEPCType(Me.Building.Country)
            regsEPC.Building_DataActual.KGPerM2_CO2 = dCO2Factor
            regsEPC.bo.BER = dCO2Factor
            ' EPC energy is total consumption per area minus CHP per area. For example, 150 − 5
            ' gives 145.
            regsEPC.bo.S_KWH_M2 = brBuilding.KWHPerM2_CONSUM_ALL - brBuilding.KWHPerM2_CHP

        End If

    End Sub


End Class
