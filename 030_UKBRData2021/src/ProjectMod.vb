' Builds the per-system HVAC rows of the BRUKL or EPC data for one analysis type (actual, notional
' or reference) from TPD simulation results, plus thin wrappers that fix the type or the BRUKL/EPC
' choice. UpdateRegsDataFromTPD first drops the old rows of that type. For each system of the
' actual file set's template, it gathers the matching systems of the chosen file set, takes a
' summary per served zone from GetAnnualSummary scaled to that zone's area, and merges them with
' CombineAnnualSummary. The merged first summary supplies the row's area, per-area energy figures
' and efficiencies, while the first contributing template system supplies its HVAC type, heat
' source and fuels. Notional and reference rows replace simulated fan and pump energy with figures
' built from power densities and activity hours, and two user registry flags choose which of the
' two reaches the auxiliary total.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports TPDx2021

Partial Public Class Project
    Implements IXmlSerialise

#Region "Other Variables"


#Region "SBEM Shared Variables"
#End Region

#End Region

#Region "Actual"



    ''' <summary>
    ''' Rebuilds the actual, notional or reference HVAC rows for BRUKL or EPC from simulation results.
    ''' Existing rows of the same building type are replaced.
    ''' </summary>
    Public Sub UpdateRegsDataFromTPD(type As EPCAnalysis, ByRef tpddoc As TPD.TPDDoc, isbrukl As Boolean, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer)), Optional activeRun As Run = Nothing)

        ' Targets default to the project's own BRUKL and EPC data. An activeRun replaces
        ' CurrentRun and, where it holds its own BRUKL or EPC object, replaces that target too.
        Dim brukl = BRUKLData
        Dim epc = EPCData

        Dim run = CurrentRun

        If activeRun IsNot Nothing Then
            run = activeRun

            If run.BRUKLData IsNot Nothing Then
                brukl = run.BRUKLData
            End If

            If run.EPCData IsNot Nothing Then
                epc = run.EPCData
            End If
        End If

        ' Maps GUID to TPD system for the systems of plant room 1 only; a repeated GUID makes
        ' Dictionary.Add throw. Later lookups key on either a template system's GUID or a member's
        ' GUID, depending on the system type.
        Dim tpdsysdict As New Dictionary(Of String, TPD.System)

        Dim plantroom = tpddoc.EnergyCentre.GetPlantRoom(1)

        For i = 1 To plantroom.GetSystemCount
            Dim system = plantroom.GetSystem(i)

            tpdsysdict.Add(system.GUID, system)
        Next

        Dim tpdsys As TPD.System = Nothing


        Dim syscol As Collection(Of BRUKL_HVAC_SYSTEM_DATA)

        If isbrukl Then
            syscol = brukl.HVAC_SYSTEM_DATACol
        Else
            syscol = epc.HVAC_SYSTEM_DATACol
        End If

        ' Walks backwards so that RemoveAt does not shift entries still to be checked. Only rows
        ' of this analysis type are dropped, so rebuilding notional rows keeps the actual and
        ' reference ones.
        For i = syscol.Count - 1 To 0 Step -1
            If syscol(i).buildingType = type Then
                syscol.RemoveAt(i)
            End If
        Next

        'get annual summary for each zone
        Dim systemannsummary As New Collection(Of HelperClasses.UKBRAnnualSummary)

        Dim fileSet As FileSet = Nothing

        ' type must be Actual, Notional or Reference, because fileSet is only assigned for these and is
        ' used below without a check.
        Select Case type
            Case EPCAnalysis.Actual
                fileSet = run.ActualFileSet
            Case EPCAnalysis.Notional
                fileSet = run.NotionalFileSet
            Case EPCAnalysis.Reference
                fileSet = run.ReferenceFileSet
        End Select

        ' Zone lookup by GUID across every source set of the building; a zone GUID found in two
        ' source sets makes Add throw.
        Dim zonedict As New Dictionary(Of String, Zone)

        For Each ss In myProject.Building.SourceSets
            For Each zone In ss.Zones
                zonedict.Add(zone.GUID, zone)
            Next
        Next

        ' One output row per system of the actual file set's template, whatever the analysis type.
        ' The chosen file set's systems are matched to it through the zones it serves, so notional
        ' and reference results are grouped the same way as the actual design.
        For Each sys In run.ActualFileSet.TPDxTemplate.Systems

            Dim zonecoll As New Collection(Of String)

            For Each z In sys.Zones
                zonecoll.Add(z.GUID)
            Next

            ' acts holds rounded floor area per activity, indexed by ActivityID minus
            ' FirstActivityID, with NoOfActivites as upper bound. totalarea sums the same rounded
            ' areas so they can be reconciled with the merged summary later.
            Dim acts(NoOfActivites) As Double

            Dim totalarea As Double = 0

            ' The collection is shared across outer systems, so it is emptied before each
            ' gathering pass.
            systemannsummary.Clear()

            ' sysTest becomes the first template system that contributes a summary. Its RegsObject
            ' later gives the row's HVAC type, heat source and fuels.
            Dim sysTest As HVACSystem = Nothing

            For Each tempsys In fileSet.TPDxTemplate.Systems

                If Not tempsys.ExcludeFromExport Then

                    Select Case tempsys.Type
                        Case tpdxEnums.SystemType.UnventedCavityTransfer

                            For Each member In tempsys.Members
                                ' Cavity-transfer systems are looked up by the template system's
                                ' GUID, and each matching member takes its area share of the
                                ' whole-system summary.
                                If zonecoll.Contains(member.Zone.GUID) AndAlso tpdsysdict.ContainsKey(tempsys.GUID) Then

                                    If sysTest Is Nothing Then
                                        sysTest = tempsys
                                    End If

                                    tpdsys = tpdsysdict(tempsys.GUID)

                                    Dim zne = zonedict(member.Zone.GUID)

                                    ' Cavity-transfer areas count toward acts but not toward
                                    ' totalarea. The area reconciliation further down is switched
                                    ' off for this system type to match.
                                    acts(zne.ActivityID - FirstActivityID) += Math.Round(zne.Area * tempsys.Multiplicity)

                                    Dim sysannsumm = GetAnnualSummary(tempsys, tpdsys, tpddoc, False, resDict)

                                    ' Example: a summary serving 500 m² and a 100 m² zone with
                                    ' multiplicity 2 give share 200 / 500 = 0.4. Each energy
                                    ' figure, including the SBEM fan and pump values, is cut to
                                    ' 40%, and AreaServed becomes 200.
                                    Dim share = zne.Area * tempsys.Multiplicity / sysannsumm.AreaServed
                                    sysannsumm.AreaServed = zne.Area * tempsys.Multiplicity

                                    With sysannsumm
                                        .AnnualAuxiliaryConsumption *= share
                                        .AnnualFanConsumption *= share
                                        .AnnualPumpConsumption *= share
                                        .AnnualCoolingConsumption *= share
                                        .AnnualHeatingConsumption *= share
                                        .AnnualCoolingDemand *= share
                                        .AnnualHeatingDemand *= share
                                        .SBEMFans *= share
                                        .SBEMPumps *= share
                                    End With

                                    systemannsummary.Add(sysannsumm)

                                End If
                            Next
                        Case tpdxEnums.SystemType.OnSiteFans,
                             tpdxEnums.SystemType.Cooling,
                             tpdxEnums.SystemType.Heating_e310,
                             tpdxEnums.SystemType.Heating_e340,
                             tpdxEnums.SystemType.LocalCooling,
                             tpdxEnums.SystemType.LocalHeating,
                             tpdxEnums.SystemType.DHWeDHW,
                             tpdxEnums.SystemType.DHWeTWF,
                             tpdxEnums.SystemType.DirectData

                            For Each member In tempsys.Members
                                ' For these zonal types each member has its own TPD system, keyed
                                ' by the member's GUID. The member's summary is therefore added
                                ' without area scaling.
                                If zonecoll.Contains(member.Zone.GUID) AndAlso tpdsysdict.ContainsKey(member.GUID) Then

                                    If sysTest Is Nothing Then
                                        sysTest = tempsys
                                    End If

                                    tpdsys = tpdsysdict(member.GUID)

                                    Dim zne = zonedict(member.Zone.GUID)

                                    acts(zne.ActivityID - FirstActivityID) += Math.Round(zne.Area * tempsys.Multiplicity)

                                    totalarea = totalarea + Math.Round(zne.Area * tempsys.Multiplicity)

                                    Dim sysannsumm = GetAnnualSummary(member, tpdsys, tpddoc, True, resDict)

                                    Select Case type
                                        Case EPCAnalysis.Notional

                                            ' The pump power density is read from the HVAC type of
                                            ' the actual system's member for this zone, found
                                            ' through sys, not from the notional member.
                                            Dim actzone = zonedict(member.Zone.GUID)

                                            Dim ukbrsys = CType(sys.FindMemberByGUID(member.Zone.GUID).RegsObject, BRUKL_System)
                                            Dim pumppwr As Double = 0
                                            Select Case ukbrsys.HVACType.GetPumpPowerType
                                                Case enumPumpPower.None
                                                    pumppwr = 0
                                                Case enumPumpPower.DCV_NV
                                                    pumppwr = 0.3
                                                Case enumPumpPower.BATHS_CATA
                                                    pumppwr = 0.9
                                            End Select

                                            HeatingOnlyTopLitException(tempsys.Type, actzone.ActivityID, pumppwr)

                                            ' SBEM fan energy is the zone's NotionalFPS times
                                            ' annual hours times multiplicity, with no area
                                            ' factor. Pump energy also multiplies by zone area,
                                            ' for example 0.3 × 100 m² × 2,000 h × 1 = 60,000.
                                            ' Without an hours entry for the activity, the
                                            ' simulated values from GetAnnualSummary stay.
                                            Dim fullpumppwr = pumppwr * actzone.Area

                                            Dim sysHrs = Sys_Heat_T_HoursLookupv2021(actzone.ActivityID)

                                            If sysHrs IsNot Nothing Then
                                                sysannsumm.SBEMFans = actzone.NotionalFPS * sysHrs.GetAnnualHours * tempsys.Multiplicity
                                                sysannsumm.SBEMPumps = fullpumppwr * sysHrs.GetAnnualHours * tempsys.Multiplicity
                                            End If

                                        Case EPCAnalysis.Reference

                                            Dim actzone = zonedict(member.Zone.GUID)

                                            Dim ukbrsys = CType(member.RegsObject, BRUKL_System)

                                            ' Reference rows use one fixed pump power density for
                                            ' every zone, whatever its HVAC type, and ReferenceFPS
                                            ' for fans.
                                            Dim pumppwr = 0.61

                                            Dim sysHrs = Sys_Heat_T_HoursLookupv2021(actzone.ActivityID)

                                            If sysHrs IsNot Nothing Then
                                                sysannsumm.SBEMFans = actzone.ReferenceFPS * sysHrs.GetAnnualHours * tempsys.Multiplicity
                                                sysannsumm.SBEMPumps = pumppwr * actzone.Area * sysHrs.GetAnnualHours * tempsys.Multiplicity
                                            End If

                                    End Select

                                    systemannsummary.Add(sysannsumm)

                                End If
                            Next

                        Case tpdxEnums.SystemType.TowersAndRecoolers,
                             tpdxEnums.SystemType.Pumps,
                             tpdxEnums.SystemType.Dishwasher,
                             tpdxEnums.SystemType.Heat_Rejection,
                             tpdxEnums.SystemType.CT,
                             tpdxEnums.SystemType.Lighting,
                             tpdxEnums.SystemType.DataElements

                            ' Plant-level types have one TPD system per template system, keyed by
                            ' its GUID. Its whole-system summary is fetched again for every served
                            ' zone and cut down to that zone's share.
                            If tpdsysdict.ContainsKey(tempsys.GUID) Then
                                tpdsys = tpdsysdict(tempsys.GUID)

                                For Each member In tempsys.Zones

                                    If zonecoll.Contains(member.GUID) Then

                                        If sysTest Is Nothing Then
                                            sysTest = tempsys
                                        End If

                                        Dim annsumm = GetAnnualSummary(tempsys, tpdsys, tpddoc, False, resDict)


                                        Dim zne = zonedict(member.GUID)
                                        acts(zne.ActivityID - FirstActivityID) += Math.Round(zne.Area * tempsys.Multiplicity)
                                        totalarea = totalarea + Math.Round(zne.Area * tempsys.Multiplicity)

                                        ' The share is the zone's area times multiplicity over the
                                        ' summary's original AreaServed. Unlike the
                                        ' cavity-transfer case, SBEMFans and SBEMPumps are not
                                        ' scaled here.
                                        Dim oldarea = annsumm.AreaServed
                                        annsumm.AreaServed = zne.Area * tempsys.Multiplicity

                                        With annsumm

                                            .AnnualAuxiliaryConsumption *= (zne.Area * tempsys.Multiplicity / oldarea)
                                            .AnnualFanConsumption *= (zne.Area * tempsys.Multiplicity / oldarea)
                                            .AnnualPumpConsumption *= (zne.Area * tempsys.Multiplicity / oldarea)
                                            .AnnualCoolingConsumption *= (zne.Area * tempsys.Multiplicity / oldarea)
                                            .AnnualHeatingConsumption *= (zne.Area * tempsys.Multiplicity / oldarea)
                                            .AnnualCoolingDemand *= (zne.Area * tempsys.Multiplicity / oldarea)
                                            .AnnualHeatingDemand *= (zne.Area * tempsys.Multiplicity / oldarea)

                                        End With


                                        Select Case type
                                            Case EPCAnalysis.Notional

                                                ' Several members of tempsys may sit in the same
                                                ' zone. The pump power density comes from the first
                                                ' match only, because combinefanpower is cleared
                                                ' after it. Zone area and annual hours are summed
                                                ' over all matches, and FanSpec keeps the last
                                                ' match's NotionalFPS.
                                                Dim combinefanpower As Boolean = True
                                                Dim fanpower As Double = 0
                                                Dim totalzonearea As Double = 0

                                                Dim FanSpec As Double = 0
                                                Dim TotalNOH As Double = 0

                                                For Each zsys In tempsys.Members
                                                    If zsys.Zone.GUID = member.GUID Then

                                                        Dim ukbrsys = CType(sys.FindMemberByGUID(zsys.Zone.GUID).RegsObject, BRUKL_System)
                                                        Dim actzone = zonedict(zsys.Zone.GUID)
                                                        If combinefanpower Then

                                                            Select Case ukbrsys.HVACType.GetPumpPowerType
                                                                Case enumPumpPower.None
                                                                    fanpower = 0
                                                                Case enumPumpPower.DCV_NV
                                                                    fanpower = 0.3
                                                                Case enumPumpPower.BATHS_CATA
                                                                    fanpower = 0.9
                                                            End Select

                                                        End If

                                                        HeatingOnlyTopLitException(tempsys.Type, actzone.ActivityID, fanpower)


                                                        totalzonearea += actzone.Area

                                                        FanSpec = actzone.NotionalFPS

                                                        Dim sht = Sys_Heat_T_HoursLookupv2021(actzone.ActivityID)
                                                        If sht IsNot Nothing Then
                                                            TotalNOH += sht.GetAnnualHours
                                                        End If

                                                        combinefanpower = False
                                                    End If
                                                Next

                                                ' With one match this equals the zonal formula. With
                                                ' two matches of 100 m² and 2,000 h each, pumps use
                                                ' 200 m² × 4,000 h. CInt rounds the hours half to
                                                ' even for the fan figure only.
                                                annsumm.SBEMPumps = fanpower * totalzonearea * TotalNOH * tempsys.Multiplicity
                                                annsumm.SBEMFans = FanSpec * CInt(TotalNOH) * tempsys.Multiplicity


                                            ' Reference rows keep the area-scaled simulated fan
                                            ' and pump figures for these plant types.
                                            Case EPCAnalysis.Reference


                                        End Select

                                        systemannsummary.Add(annsumm)
                                    End If
                                Next

                            End If
                    End Select

                End If

            Next


            ' CombineAnnualSummary always returns True, so only an empty collection skips the row;
            ' a system with no matching contributions writes nothing.
            If CombineAnnualSummary(systemannsummary) AndAlso systemannsummary.Count > 0 Then


                Dim regsSys As New BRUKL_HVAC_SYSTEM_DATA

                With regsSys
                    ' Example: zones of 10.4 m² and 20.4 m² round to 10 + 20 = 30, while the
                    ' merged 30.8 m² rounds to 31. The difference of 1 goes to the activity
                    ' holding 20, so the activity areas add up to the row area.
                    Dim areadiff = Math.Round(systemannsummary(0).AreaServed) - totalarea

                    If sys.Type = tpdxEnums.SystemType.UnventedCavityTransfer Then
                        areadiff = 0
                    End If

                    If areadiff <> 0 Then
                        Dim maxarea As Double = 0
                        Dim maxact = 0

                        ' Picks the activity with the largest rounded area. On a tie the lowest
                        ' index wins because the test is strictly greater; if all are zero, index
                        ' 0 gets the difference.
                        For i = 0 To NoOfActivites
                            If acts(i) > 0 Then
                                If acts(i) > maxarea Then
                                    maxarea = acts(i)
                                    maxact = i
                                End If
                            End If
                        Next

                        acts(maxact) += areadiff

                    End If

                    ' Builds a brace list of code and area pairs such as {1003, 20, 1005, 11}. The
                    ' code is the acts index plus 1000, and the area is rounded by CInt. The Last
                    ' check puts a separator before every pair but the first.
                    .ACT_AREA = "{"

                    For i = 0 To NoOfActivites
                        If acts(i) > 0 Then

                            If .ACT_AREA.Last <> "{" Then
                                .ACT_AREA += ", "
                            End If

                            .ACT_AREA += (i + 1000) & ", " & CInt(acts(i))

                        End If

                    Next

                    .ACT_AREA += "}"

                    ' sysTest is set whenever a summary was added, so it is not Nothing once the
                    ' Count check has passed.
                    Dim HVACSystem = CType(sysTest.RegsObject, BRUKL_System)

                    .strName = "Name"

                    ' AREA keeps the unrounded merged area, while ACT_AREA uses the rounded and
                    ' reconciled figures.
                    .AREA = systemannsummary(0).AreaServed

                    .TYPE = HVACSystem.HVACType.Type.ToFullString
                    .HEAT_SOURCE = hvacHeatSourceToString(HVACSystem.BRUKL_HeatCirc.HeatSource.Type)


                    Dim sysFuel As String
                    ' An empty fuel string falls back to grid-supplied electricity. Heating uses
                    ' the BRUKL-specific converter, while cooling below uses the general one.
                    sysFuel = tpdxFuelTypeToStringBRUKL(GetFirstHeatingFuelType(sysTest))

                    If sysFuel = "" Then
                        sysFuel = tpdxFuelTypeToString(tpdxEnums.FuelType.GridSuppliedElectricity)
                    End If

                    .FUEL_TYPE = sysFuel


                    Dim sysCoolingFuel As String
                    sysCoolingFuel = tpdxFuelTypeToString(GetFirstCoolingFuelType(sysTest))

                    If sysCoolingFuel = "" Then
                        sysCoolingFuel = tpdxFuelTypeToString(tpdxEnums.FuelType.GridSuppliedElectricity)
                    End If

                    .FUEL_TYPE_COOL = sysCoolingFuel

                    ' The factor 3.6/1000 and the divisor 1000 turn Wh totals into MJ and kWh, so
                    ' the summary values are taken as Wh before they are divided by the served
                    ' area.
                    .MJPerM2_HEAT_DEM = systemannsummary(0).AnnualHeatingDemand * 3.6 / 1000 / systemannsummary(0).AreaServed
                    .MJPerM2_COOL_DEM = systemannsummary(0).AnnualCoolingDemand * 3.6 / 1000 / systemannsummary(0).AreaServed

                    .KWHPerM2_HEAT = systemannsummary(0).AnnualHeatingConsumption / 1000 / systemannsummary(0).AreaServed
                    .KWHPerM2_COOL = systemannsummary(0).AnnualCoolingConsumption / 1000 / systemannsummary(0).AreaServed

                    Dim KWHPerM2_AUX As Double = 0


                    ' Both registry flags default to False, which selects the SBEM fan and pump
                    ' figures. FanCalc set to True uses simulated fan energy, and PumpCalc set to
                    ' True uses simulated pump energy.
                    Dim combinefanpower As Boolean = CBool(Application.UserAppDataRegistry.GetValue("PumpCalc", False))

                    If CBool(Application.UserAppDataRegistry.GetValue("FanCalc", False)) Then
                        KWHPerM2_AUX += systemannsummary(0).AnnualFanConsumption
                    Else
                        KWHPerM2_AUX += systemannsummary(0).SBEMFans
                    End If

                    If combinefanpower Then
                        KWHPerM2_AUX += systemannsummary(0).AnnualPumpConsumption
                    Else
                        KWHPerM2_AUX += systemannsummary(0).SBEMPumps
                    End If

                    .KWHPerM2_AUX = KWHPerM2_AUX / 1000 / systemannsummary(0).AreaServed
                    ' These efficiencies are the merged values from CombineAnnualSummary, weighted
                    ' across all contributing zones.
                    .HEAT_SSEFF = systemannsummary(0).SeasonalHeatingSystemEfficiency
                    .COOL_SSEER = systemannsummary(0).SeasonalCoolingSystemEfficiency
                    .HEAT_GEN_SEFF = systemannsummary(0).HeatingGeneratorEfficiency
                    .COOL_GEN_SEER = systemannsummary(0).CoolingGeneratorEfficiency
                    .buildingType = type

                End With

                syscol.Add(regsSys)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Fixes the analysis type to Actual; isbrukl still chooses between the BRUKL and EPC rows.
    ''' </summary>
    Public Sub UpdateActualRegsDataFromTPD(ByRef tpddoc As TPD.TPDDoc, isbrukl As Boolean, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer)), Optional activeRun As Run = Nothing)
        UpdateRegsDataFromTPD(EPCAnalysis.Actual, tpddoc, isbrukl, resDict, activeRun)
    End Sub

    ''' <summary>
    ''' Writes actual results into the BRUKL rows.
    ''' </summary>
    Public Sub UpdateActualBRUKLDataFromTPD(ByRef tpddoc As TPD.TPDDoc, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer)), Optional activeRun As Run = Nothing)
        UpdateActualRegsDataFromTPD(tpddoc, True, resDict, activeRun)
    End Sub

    ''' <summary>
    ''' Passes False to target EPC rather than BRUKL data.
    ''' </summary>
    Public Sub UpdateActualEPCData(fs As FileSet, Optional activeRun As Run = Nothing)
        UpdateActualRegsData(fs, False, activeRun)
    End Sub

    ''' <summary>
    ''' Writes actual results into the EPC rows.
    ''' </summary>
    Public Sub UpdateActualEPCDataFromTPD(ByRef tpddoc As TPD.TPDDoc, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer)), Optional activeRun As Run = Nothing)
        UpdateActualRegsDataFromTPD(tpddoc, False, resDict, activeRun)
    End Sub


    ''' <summary>
    ''' Writes the given analysis type into the EPC rows.
    ''' </summary>
    Public Sub UpdateEPCDataFromTPD(type As EPCAnalysis, ByRef tpddoc As TPD.TPDDoc, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer)), Optional activeRun As Run = Nothing)
        UpdateRegsDataFromTPD(type, tpddoc, False, resDict, activeRun)
    End Sub

    ''' <summary>
    ''' Writes the given analysis type into the BRUKL rows.
    ''' </summary>
    Public Sub UpdateBRUKLDataFromTPD(type As EPCAnalysis, ByRef tpddoc As TPD.TPDDoc, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer)), Optional activeRun As Run = Nothing)
        UpdateRegsDataFromTPD(type, tpddoc, True, resDict, activeRun)
    End Sub


#End Region


#Region "UKBR Updates"

    ''' <summary>
    ''' Passes False so the notional data goes to EPC rather than BRUKL.
    ''' </summary>
    Public Sub UpdateNotionalEPCData(fs As FileSet, Optional activeRun As Run = Nothing)
        UpdateNotionalRegsData(fs, False, activeRun)
    End Sub

    ''' <summary>
    ''' Reference updates take no BRUKL flag and no active run.
    ''' </summary>
    Public Sub UpdateReferenceEPCData(fs As FileSet)
        UpdateReferenceRegsData(fs)
    End Sub

    ''' <summary>
    ''' Passes True so the notional data goes to BRUKL.
    ''' </summary>
    Public Sub UpdateNotionalBRUKLData(fs As FileSet, Optional activeRun As Run = Nothing)
        UpdateNotionalRegsData(fs, True, activeRun)
    End Sub


    ''' <summary>
    ''' Folds entries 1 onward into annsum, taken from the first entry, which the caller then reads
    ''' as the totals. Energies, demands, areas and SBEM figures are summed, and seasonal efficiency
    ''' is rebuilt as demand over consumption. Generator efficiency is recovered through a
    ''' consumption-weighted ratio of seasonal to generator efficiency. With zero or one entries the
    ''' loop does not run.
    ''' </summary>
    Private Function CombineAnnualSummary(ByRef toCombineCol As Collection(Of HelperClasses.UKBRAnnualSummary)) As Boolean

        Dim annsum As HelperClasses.UKBRAnnualSummary


        For i = 1 To toCombineCol.Count - 1

            Dim tocombinesum = toCombineCol(i)

            ' annsum is re-read from the first entry on each pass, so every later entry merges
            ' into the running total built so far.
            annsum = toCombineCol(0)

            annsum.SBEMFans += tocombinesum.SBEMFans
            annsum.SBEMPumps += tocombinesum.SBEMPumps

            Dim sysHeatRatio As Single = 0
            Dim sysCoolRatio As Single = 0
            Dim prevHeatRatio As Single = 0
            Dim prevCoolRatio As Single = 0

            ' Each ratio is seasonal efficiency over generator efficiency. A generator efficiency
            ' of zero leaves the ratio at 0 instead of dividing by it.
            If annsum.HeatingGeneratorEfficiency <> 0 Then
                sysHeatRatio = annsum.SeasonalHeatingSystemEfficiency / annsum.HeatingGeneratorEfficiency
            End If

            If annsum.CoolingGeneratorEfficiency <> 0 Then
                sysCoolRatio = annsum.SeasonalCoolingSystemEfficiency / annsum.CoolingGeneratorEfficiency
            End If

            If tocombinesum.HeatingGeneratorEfficiency <> 0 Then
                prevHeatRatio = tocombinesum.SeasonalHeatingSystemEfficiency / tocombinesum.HeatingGeneratorEfficiency
            End If

            If tocombinesum.CoolingGeneratorEfficiency <> 0 Then
                prevCoolRatio = tocombinesum.SeasonalCoolingSystemEfficiency / tocombinesum.CoolingGeneratorEfficiency
            End If

            ' Both default to 1, so when no ratio exists or the combined consumption is zero, the
            ' generator efficiency is set equal to the seasonal efficiency.
            Dim combCMpER As Single = 1
            Dim combCoolMpER As Single = 1

            If (sysHeatRatio <> 0 OrElse prevHeatRatio <> 0) AndAlso (annsum.AnnualHeatingConsumption + tocombinesum.AnnualHeatingConsumption) <> 0 Then
                ' Example: ratios of 0.8 at 100 and 0.9 at 300 consumption give (80 + 270) / 400 =
                ' 0.875. With demands of 200 and 540, the seasonal efficiency becomes 740 / 400 =
                ' 1.85, and the generator efficiency becomes 1.85 / 0.875 ≈ 2.11.
                combCMpER = (sysHeatRatio * annsum.AnnualHeatingConsumption + prevHeatRatio * tocombinesum.AnnualHeatingConsumption) / (annsum.AnnualHeatingConsumption + tocombinesum.AnnualHeatingConsumption)
            End If

            If (sysCoolRatio <> 0 OrElse prevCoolRatio <> 0) AndAlso (annsum.AnnualCoolingConsumption + tocombinesum.AnnualCoolingConsumption) <> 0 Then
                combCoolMpER = (sysCoolRatio * annsum.AnnualCoolingConsumption + prevCoolRatio * tocombinesum.AnnualCoolingConsumption) / (annsum.AnnualCoolingConsumption + tocombinesum.AnnualCoolingConsumption)
            End If

            annsum.AnnualHeatingDemand += tocombinesum.AnnualHeatingDemand


            annsum.AnnualCoolingDemand += tocombinesum.AnnualCoolingDemand


            annsum.AnnualHeatingConsumption += tocombinesum.AnnualHeatingConsumption

            annsum.AnnualCoolingConsumption += tocombinesum.AnnualCoolingConsumption

            annsum.AnnualAuxiliaryConsumption += tocombinesum.AnnualAuxiliaryConsumption

            annsum.AnnualFanConsumption += tocombinesum.AnnualFanConsumption

            annsum.AnnualPumpConsumption += tocombinesum.AnnualPumpConsumption
            annsum.AreaServed += tocombinesum.AreaServed

            ' When the combined consumption is zero, the earlier seasonal efficiency is kept
            ' rather than divided by zero.
            If annsum.AnnualHeatingConsumption <> 0 Then
                annsum.SeasonalHeatingSystemEfficiency = annsum.AnnualHeatingDemand / annsum.AnnualHeatingConsumption
            End If

            If annsum.AnnualCoolingConsumption <> 0 Then
                annsum.SeasonalCoolingSystemEfficiency = annsum.AnnualCoolingDemand / annsum.AnnualCoolingConsumption
            End If

            annsum.HeatingGeneratorEfficiency = annsum.SeasonalHeatingSystemEfficiency / combCMpER
            annsum.CoolingGeneratorEfficiency = annsum.SeasonalCoolingSystemEfficiency / combCoolMpER


        Next

        ' Always True; callers rely on the Count check to skip empty groups.
        Return True

    End Function


#End Region

End Class
