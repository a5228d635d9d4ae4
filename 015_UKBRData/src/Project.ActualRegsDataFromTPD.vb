' Rebuilds the "actual building" HVAC and DHW records in either the BRUKL or the EPC data set from
' simulation results held in the TPD document and the TPDx template. Plant-room systems and
' building zones are first indexed by GUID. Each non-excluded template system then yields one or
' more annual summaries, per member zone or for the whole system, and SBEM-style fan and pump
' energies are estimated from zone activity hours. Those summaries are combined and written out as
' one BRUKL_HVAC_SYSTEM_DATA record per system. Check 2.11 rows are built along the way, and for
' BRUKL only the DHW groups' boiler efficiency and storage loss rows are rebuilt at the end.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel

Partial Public Class Project
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Reads results through tpddoc and resDict without reassigning either; isbrukl picks the
    ''' target collections and also switches on the Check 2.11 and DHW output, which EPC runs skip
    ''' entirely.
    ''' </summary>
    Public Sub UpdateActualRegsDataFromTPD(ByRef tpddoc As TPD.TPDDoc, isbrukl As Boolean, resDict As Generic.Dictionary(Of TPDx.BaseCircuit, ObjectModel.Collection(Of TPDx.ResultContainer)))

        'Has to be run after UpdateTemplate and Calculate

        'get systems
        Dim systemDict As New Generic.Dictionary(Of String, TPD.System)
        ' Only the first plant room of the energy centre is searched, so systems held in any other
        ' plant room are never found by the GUID lookups below.
        Dim indTPDPlantRoom As TPD.PlantRoom = tpddoc.EnergyCentre.GetPlantRoom(1)
        Dim TPDSystemCount As Integer = indTPDPlantRoom.GetSystemCount
        For newSysCount As Integer = 1 To TPDSystemCount
            Dim TPDSystem As TPD.System = indTPDPlantRoom.GetSystem(newSysCount)
            ' Dictionary.Add throws on a repeated GUID, so each system in the plant room must have
            ' a distinct GUID.
            systemDict.Add(TPDSystem.GUID, TPDSystem)

        Next
        ' Shared by both system branches and overwritten before each GetAnnualSummary call; it is
        ' never read outside those calls.
        Dim indTPDSystem As TPD.System = Nothing

        ' Holds a reference to the live collection, so the removals and the Add below change
        ' BRUKLData or EPCData directly.
        Dim hvaccol As ObjectModel.Collection(Of BRUKL_HVAC_SYSTEM_DATA)
        If isbrukl Then
            hvaccol = BRUKLData.HVAC_SYSTEM_DATACol
        Else
            hvaccol = EPCData.HVAC_SYSTEM_DATACol
        End If
        ' Walks backwards so that RemoveAt does not shift the entries still to be visited; only
        ' the ACTUAL records written by an earlier run are dropped, and records of any other
        ' building type stay.
        For i = hvaccol.Count - 1 To 0 Step -1
            If hvaccol(i).buildingType = epcAnalysis.ACTUAL Then
                hvaccol.RemoveAt(i)
            End If
        Next

        ' Reused for every system: it is cleared at the start of each system and holds the
        ' summaries for that system only.
        Dim SBEM_SUMMS As New Collection(Of HelperClasses.UKBRAnnualSummary)
        Dim myFileSet As FileSet = CurrentRun.ActualFileSet
        ' Check 2.11 rows are rebuilt from scratch on BRUKL runs, while EPC runs leave that
        ' collection as it was.
        If isbrukl Then BRUKLData.Check2_11Col.Clear()

        'add zone dictionary
        Dim zoneDict As New Generic.Dictionary(Of String, Zone)
        ' Zones from every source set share one dictionary, so a zone GUID repeated across source
        ' sets throws here; every later zoneDict.Item call throws KeyNotFoundException for a zone
        ' that is not in it.
        For Each myss In myProject.Building.SourceSets
            For Each myz In myss.Zones
                zoneDict.Add(myz.GUID, myz)
            Next myz
        Next myss

        'Start loop thru systems
        For Each SYS As TPDx.HVACSystem In myFileSet.TPDxTemplate.Systems
            If Not SYS.ExcludeFromExport Then
                ' Floor area per activity, indexed by ActivityID minus 1000, so IDs 1000 to 1316
                ' map to slots 0 to 316; any other ID makes the indexing further down throw.
                Dim areas(0 To 316) As Double
                SBEM_SUMMS.Clear()
                ' Late-bound assignment (Option Strict Off); this regs object supplies the
                ' monitoring flag and the HVAC type and heat source written to the output record.
                Dim mysys As TPDx.BRUKL_System = SYS.RegsObject

                ' The first group of types is summarised per member zone and the second group once
                ' for the whole system; any other type adds no summary, so only its zone areas are
                ' gathered and no record is saved.
                Select Case SYS.Type
                    Case TPDx.tpdxEnums.SystemType.DuctBeam, TPDx.tpdxEnums.SystemType.sysCAVRooftop,
                TPDx.tpdxEnums.SystemType.sysChilledCeilingChilledBeam, TPDx.tpdxEnums.SystemType.sysDisplacementVent,
                TPDx.tpdxEnums.SystemType.sysFancoil, TPDx.tpdxEnums.SystemType.sysMechVent,
                TPDx.tpdxEnums.SystemType.sysMixedMode, TPDx.tpdxEnums.SystemType.sysVRF, TPDx.tpdxEnums.SystemType.sysVRFMechVent

                        'declare check211col for system
                        Dim check211col As New ObjectModel.Collection(Of BRUKL_CHECK2_11)

                        'build check211data
                        '----------------------------------------------------------
                        For Each AllSys As TPDx.HVACSystemMember In SYS.Members
                            ' Members whose GUID is not a system in the first plant room are
                            ' skipped and add neither a summary nor a Check 2.11 row.
                            If systemDict.ContainsKey(AllSys.GUID) Then
                                indTPDSystem = systemDict.Item(AllSys.GUID)

                                'Get APPBK summary
                                'Calculated
                                Dim mysumm As HelperClasses.UKBRAnnualSummary = GetAnnualSummary(AllSys, indTPDSystem, tpddoc, True, resDict)
                                Dim sysSFP As Double = 0
                                Dim sysSeffective As Double = 0

                                'add sys sfp and exch eff
                                Select Case SYS.Type
                                    Case TPDx.tpdxEnums.SystemType.sysFancoil
                                        With CType(AllSys, TPDx.sysFancoilMember)
                                            sysSFP += .FreshAirFan.SFP
                                            sysSFP += .ExtractFan.SFP
                                            sysSeffective += .Exchanger.SensibleEfficiency
                                        End With
                                    Case TPDx.tpdxEnums.SystemType.sysCAVRooftop
                                        With CType(AllSys, TPDx.sysCAVRooftopMember)
                                            sysSFP += .FreshAirFan.SFP
                                            sysSFP += .ExtractFan.SFP
                                            sysSeffective += .Exchanger.SensibleEfficiency
                                        End With
                                    Case TPDx.tpdxEnums.SystemType.sysChilledCeilingChilledBeam
                                        With CType(AllSys, TPDx.sysChilledCeilingChilledBeamMember)
                                            sysSFP += .FreshAirFan.SFP
                                            sysSFP += .ExtractFan.SFP
                                            sysSeffective += .Exchanger.SensibleEfficiency
                                        End With
                                    Case TPDx.tpdxEnums.SystemType.sysMechVent
                                        With CType(AllSys, TPDx.sysMechVentMember)
                                            sysSFP += .FreshAirFan.SFP
                                            sysSFP += .ExtractFan.SFP
                                            sysSeffective += .Exchanger.SensibleEfficiency
                                        End With
                                    Case TPDx.tpdxEnums.SystemType.sysMixedMode
                                        With CType(AllSys, TPDx.sysMixedModeMember)
                                            sysSFP += .FreshAirFan.SFP
                                            sysSFP += .ExtractFan.SFP
                                            sysSeffective += .Exchanger.SensibleEfficiency
                                        End With
                                    Case TPDx.tpdxEnums.SystemType.sysDisplacementVent
                                        With CType(AllSys, TPDx.sysDisplacementVentMember)
                                            sysSFP += .FreshAirFan.SFP
                                            sysSFP += .ExtractFan.SFP
                                            sysSeffective += .Exchanger.SensibleEfficiency
                                        End With
                                    Case TPDx.tpdxEnums.SystemType.sysVRF
                                        With CType(AllSys, TPDx.sysVRFMember)
                                        End With

                                    Case TPDx.tpdxEnums.SystemType.sysVRFMechVent
                                        With CType(AllSys, TPDx.sysVRFMechVentMember)
                                            sysSFP += .FreshAirFan.SFP
                                            sysSFP += .ExtractFan.SFP
                                            sysSeffective += .Exchanger.SensibleEfficiency
                                        End With
                                End Select


                                'Get zone activity id to find t hours
                                Dim indZone As Zone = zoneDict.Item(AllSys.Zone.GUID)

                                'Get pump data
                                Dim indSYSReg = CType(AllSys.RegsObject, TPDx.BRUKL_System)
                                ' Pump power density comes from the member's own regs object, from
                                ' its pump configuration type together with the pump power entry
                                ' looked up for its HVAC type.
                                Dim pumpsfp = indSYSReg.PumpConfigType.PumpPowerDensity(indSYSReg.PumpConfigType.Type, indSYSReg.HVACType.PumpPowerDataLookup(indSYSReg.HVACType.Type).ePumpPower)

                                'Get operating hours
                                Dim indTHours As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(indZone.ActivityID)
                                'Get SBEM fans and pumps from system data
                                If Not indTHours Is Nothing Then
                                    ' Example: ActualFPS 2, 3000 annual hours and multiplicity 2
                                    ' give 2 × 3000 × 2 = 12000; pumps scale the same way, with
                                    ' the zone area as an extra factor.
                                    mysumm.SBEMFans = indZone.ActualFPS * indTHours.GetAnnualHours() * SYS.Multiplicity
                                    mysumm.SBEMPumps = pumpsfp * indZone.Area * indTHours.GetAnnualHours() * SYS.Multiplicity
                                End If

                                'add to collection
                                SBEM_SUMMS.Add(mysumm)

                                'add sys eers
                                If isbrukl Then
                                    ' One row per member zone, named after the zone; rows are only
                                    ' made on BRUKL runs, so check211col stays empty otherwise.
                                    Dim A2_11FanTemp As New BRUKL_CHECK2_11
                                    A2_11FanTemp.strName = AllSys.Zone.Name
                                    A2_11FanTemp.HEAT_GEN_SEFF = mysumm.HeatingGeneratorEfficiency
                                    A2_11FanTemp.COOL_GEN_EER = mysumm.CoolingGeneratorEfficiency
                                    A2_11FanTemp.SFP_ACT = sysSFP
                                    ' The metering factor is 0.95 when the system regs object has
                                    ' HVAC monitoring and 1 when it does not.
                                    If mysys.HVACMonitoring Then
                                        A2_11FanTemp.METERING = 0.95
                                    Else
                                        A2_11FanTemp.METERING = 1
                                    End If
                                    A2_11FanTemp.HEAT_REC_SEFF = sysSeffective / 1
                                    check211col.Add(A2_11FanTemp)
                                End If

                            End If ' for newsyscount - index to correct system
                        Next 'next allsys

                        'Check211 combine identical spaces
                        Dim combinedCheck211Col = CombineBruklCheck211Col(SYS.Name, check211col)
                        For Each itm In combinedCheck211Col
                            BRUKLData.Check2_11Col.Add(itm)
                        Next

                    Case TPDx.tpdxEnums.SystemType.sysVAV, TPDx.tpdxEnums.SystemType.sysCAVTerminal, TPDx.tpdxEnums.SystemType.FanCoilPIU,
                TPDx.tpdxEnums.SystemType.sysCAVReheat, TPDx.tpdxEnums.SystemType.sysFATVAV, TPDx.tpdxEnums.SystemType.sysMechVentRecirc,
                TPDx.tpdxEnums.SystemType.sysExtractOnly
                        ' A system-level type whose GUID is not found in the plant room
                        ' contributes no summary, and so no HVAC record is saved for it.
                        If systemDict.ContainsKey(SYS.GUID) Then
                            indTPDSystem = systemDict.Item(SYS.GUID)

                            'Get APPBK summary
                            'Calculated
                            Dim mysumm As HelperClasses.UKBRAnnualSummary = GetAnnualSummary(SYS, indTPDSystem, tpddoc, False, resDict)

                            'Get SBEM fans and pumps from system data
                            If SYS.Type = TPDx.tpdxEnums.SystemType.sysExtractOnly Then        'extract only we have to look to individual zones
                                Dim SBEMFANS As Double = 0
                                Dim SBEMPUMPS_LIGHTING As Double = 0
                                Dim check211col As New ObjectModel.Collection(Of BRUKL_CHECK2_11)

                                ' The loop variable is typed as the extract-only member class, so
                                ' every member of such a system must be of that class or the
                                ' implicit cast fails.
                                For Each AllSys As TPDx.sysExtractOnlyMember In SYS.Members
                                    Dim indSYSReg = CType(AllSys.RegsObject, TPDx.BRUKL_System)
                                    Dim pumpsfp = indSYSReg.PumpConfigType.PumpPowerDensity(indSYSReg.PumpConfigType.Type, indSYSReg.HVACType.PumpPowerDataLookup(indSYSReg.HVACType.Type).ePumpPower)

                                    'Get zone activity id to find t hours
                                    Dim indZone As Zone = zoneDict.Item(AllSys.Zone.GUID)

                                    'Get operating hours
                                    Dim indTHours As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(indZone.ActivityID)

                                    If Not indTHours Is Nothing Then
                                        ' Pump energy counts only for zones whose zone heating
                                        ' component is a heat pump; fan energy counts for every
                                        ' zone that has operating hours.
                                        If AllSys.ZoneHeating.ComponentType = TPDx.tpdxEnums.ComponentType.bgrHeatPump Then
                                            SBEMPUMPS_LIGHTING += pumpsfp * indZone.Area * indTHours.GetAnnualHours() * SYS.Multiplicity
                                        End If
                                        SBEMFANS += indZone.ActualFPS * indTHours.GetAnnualHours() * SYS.Multiplicity
                                    End If

                                    If isbrukl Then
                                        Dim sysSFP As Double = 0
                                        Dim sysSeffective As Double = 0

                                        With AllSys
                                            ' Only the extract fan contributes to SFP, and the
                                            ' heat recovery efficiency stays 0 for these rows.
                                            sysSFP += .ExtractFan.SFP
                                        End With

                                        Dim A2_11FanTemp As New BRUKL_CHECK2_11
                                        A2_11FanTemp.strName = AllSys.Zone.Name
                                        A2_11FanTemp.HEAT_GEN_SEFF = mysumm.HeatingGeneratorEfficiency
                                        A2_11FanTemp.COOL_GEN_EER = mysumm.CoolingGeneratorEfficiency
                                        A2_11FanTemp.SFP_ACT = sysSFP
                                        If mysys.HVACMonitoring Then
                                            A2_11FanTemp.METERING = 0.95
                                        Else
                                            A2_11FanTemp.METERING = 1
                                        End If
                                        A2_11FanTemp.HEAT_REC_SEFF = sysSeffective / 1
                                        check211col.Add(A2_11FanTemp)
                                    End If

                                Next

                                ' Merged under the system name in the same way as the member-level
                                ' types.
                                Dim combinedCheck211Col = CombineBruklCheck211Col(SYS.Name, check211col)
                                For Each itm In combinedCheck211Col
                                    BRUKLData.Check2_11Col.Add(itm)
                                Next

                                ' These sums replace the summary's own values, so a system with no
                                ' matching hours ends up with 0 fans and 0 pumps.
                                mysumm.SBEMPumps = SBEMPUMPS_LIGHTING
                                mysumm.SBEMFans = SBEMFANS
                            Else
                                ' Other system-level types use one pump density from the system
                                ' regs object, the total served area and hours averaged over the
                                ' member zones.
                                Dim SBEMFANS As Double = 0
                                Dim SBEMPUMPS As Double = 0
                                Dim indSYSReg = CType(SYS.RegsObject, TPDx.BRUKL_System)
                                Dim pumpsfp = indSYSReg.PumpConfigType.PumpPowerDensity(indSYSReg.PumpConfigType.Type, indSYSReg.HVACType.PumpPowerDataLookup(indSYSReg.HVACType.Type).ePumpPower)
                                Dim MAXFPS As Double = 0
                                Dim sumarea As Double = 0
                                Dim avgthours As Double = 0
                                Dim sysSFP As Double = 0
                                Dim sysSeffective As Double = 0


                                'Loop will all zones to get SBEM Fans, pumps
                                For Each AllSys As TPDx.HVACSystemMember In SYS.Members
                                    'Get zone activity id to find t hours
                                    Dim indZone As Zone = zoneDict.Item(AllSys.Zone.GUID)

                                    'Get operating hours
                                    Dim indTHours As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv4_1d(indZone.ActivityID)
                                    ' A zone with no hours entry adds 0 here yet still counts in
                                    ' the division below; for example, 3000, 3000 and no entry
                                    ' average to 2000.
                                    If Not indTHours Is Nothing Then avgthours += indTHours.GetAnnualHours()

                                    sumarea += indZone.Area
                                    ' MAXFPS keeps the first non-zero ActualFPS met in member
                                    ' order, and later zones do not change it.
                                    If MAXFPS = 0 Then MAXFPS = indZone.ActualFPS
                                Next

                                ' With no members this is 0 divided by 0, which gives NaN for a
                                ' Double.
                                avgthours /= SYS.Members.Count
                                'Get SBEM fans and pumps from system data
                                SBEMPUMPS += pumpsfp * sumarea * avgthours * SYS.Multiplicity
                                mysumm.SBEMPumps = SBEMPUMPS
                                ' Fans use the single fan value picked above, not the area; for
                                ' example, 1.8 × 2000 × 1 = 3600.
                                SBEMFANS += MAXFPS * avgthours * SYS.Multiplicity
                                mysumm.SBEMFans = SBEMFANS

                                'add sys sfp and exch eff
                                Select Case SYS.Type
                                    Case TPDx.tpdxEnums.SystemType.sysCAVTerminal
                                        With CType(SYS, TPDx.sysCAVTerminal)
                                            sysSFP += .FreshAirFan.SFP
                                            sysSFP += .ExtractFan.SFP
                                            sysSeffective += .Exchanger.SensibleEfficiency
                                        End With
                                    Case TPDx.tpdxEnums.SystemType.sysCAVReheat
                                        With CType(SYS, TPDx.sysCAVReheat)
                                            sysSFP += .FreshAirFan.SFP
                                            sysSFP += .ExtractFan.SFP
                                            sysSeffective += .Exchanger.SensibleEfficiency
                                        End With
                                    Case TPDx.tpdxEnums.SystemType.sysFATVAV
                                        With CType(SYS, TPDx.sysFATVAV)
                                            sysSFP += .FreshAirFan.SFP
                                            sysSFP += .ExtractFan.SFP
                                            sysSeffective += .Exchanger.SensibleEfficiency
                                        End With
                                    Case TPDx.tpdxEnums.SystemType.sysMechVentRecirc
                                        With CType(SYS, TPDx.sysMechVentRecirc)
                                            sysSFP += .FreshAirFan.SFP
                                            sysSFP += .ExtractFan.SFP
                                            sysSeffective += .Exchanger.SensibleEfficiency
                                        End With
                                    Case TPDx.tpdxEnums.SystemType.sysVAV
                                        With CType(SYS, TPDx.sysVAV)
                                            sysSFP += .FreshAirFan.SFP
                                            sysSFP += .ExtractFan.SFP
                                            sysSeffective += .Exchanger.SensibleEfficiency
                                        End With
                                End Select

                                ' One row per whole system, named after the system and appended
                                ' directly without any merging.
                                If isbrukl Then
                                    Dim A2_11FanTemp As New BRUKL_CHECK2_11
                                    A2_11FanTemp.strName = SYS.Name
                                    A2_11FanTemp.HEAT_GEN_SEFF = mysumm.HeatingGeneratorEfficiency
                                    A2_11FanTemp.COOL_GEN_EER = mysumm.CoolingGeneratorEfficiency
                                    A2_11FanTemp.SFP_ACT = sysSFP
                                    If mysys.HVACMonitoring Then
                                        A2_11FanTemp.METERING = 0.95
                                    Else
                                        A2_11FanTemp.METERING = 1
                                    End If
                                    A2_11FanTemp.HEAT_REC_SEFF = sysSeffective
                                    BRUKLData.Check2_11Col.Add(A2_11FanTemp)
                                End If
                            End If
                            ' The summary is added only after the extract-only branch has replaced
                            ' its fan and pump values.
                            SBEM_SUMMS.Add(mysumm) 'do after extract only
                        End If
                End Select

                ' Areas are gathered for every non-excluded system, including types the Select
                ' Case did not handle, and are scaled by multiplicity.
                For Each ZR As TPDx.Zone In SYS.Zones
                    Dim z As Zone = zoneDict.Item(ZR.GUID)
                    ' Example: a 120 m² zone with ActivityID 1005 in a system of multiplicity 2
                    ' adds 240 to areas(5).
                    areas(z.ActivityID - 1000) += z.Area * SYS.Multiplicity
                Next

                ' Only the first summary is read after this call, and a False result or an empty
                ' collection means no record is saved for this system.
                If CombineAnnualSummary(SBEM_SUMMS) Then
                    If SBEM_SUMMS.Count > 0 Then

                        'Save system
                        Dim temphVAC = New BRUKL_HVAC_SYSTEM_DATA
                        With temphVAC
                            ' Builds a brace list of activity and area pairs; for example,
                            ' areas(5) = 120 and areas(12) = 40 give "{1005, 120, 1012, 40}".
                            .ACT_AREA = "{"
                            For i = 0 To 316
                                If areas(i) > 0 Then
                                    ' A separator is written before every pair except the first,
                                    ' which the code detects by the opening brace still being the
                                    ' last character.
                                    If CStr(.ACT_AREA.Last) <> "{" Then
                                        .ACT_AREA &= ", "
                                    End If
                                    .ACT_AREA &= (i + 1000) & ", " & areas(i)
                                End If
                            Next i
                            .ACT_AREA &= "}"
                            ' The record name is always the literal "Name" and not the system
                            ' name.
                            .strName = "Name"
                            .AREA = CStr(SBEM_SUMMS(0).AreaServed)
                            .TYPE = TPDx.BRUKLFuncs.hvacTypeToString(mysys.HVACType.Type)
                            .HEAT_SOURCE = TPDx.BRUKLFuncs.hvacHeatSourceToString(mysys.BRUKL_HeatCirc.HeatSource.Type)


                            ' An empty fuel string falls back to the string for Unassigned;
                            ' cooling fuel below does the same.
                            Dim heatfuel = tpdxFuelTypeToString(GetFirstHeatingFuelType(SYS))
                            If heatfuel = "" Then heatfuel = tpdxFuelTypeToString(TPDx.tpdxEnums.FuelType.Unassigned)
                            .FUEL_TYPE = heatfuel

                            Dim coolfuel = tpdxFuelTypeToString(GetFirstCoolingFuelType(SYS))
                            If coolfuel = "" Then coolfuel = tpdxFuelTypeToString(TPDx.tpdxEnums.FuelType.Unassigned)
                            .FUEL_TYPE_COOL = coolfuel

                            ' Example: demand 1,000,000 over 100 m² gives 1,000,000 × 3.6 / 1000 /
                            ' 100 = 36; the consumption lines divide by 1000 and the area only, so
                            ' 500,000 over 100 m² gives 5.
                            .MJPerM2_HEAT_DEM = SBEM_SUMMS(0).AnnualHeatingDemand * 3.6 / 1000.0 / SBEM_SUMMS(0).AreaServed
                            .MJPerM2_COOL_DEM = SBEM_SUMMS(0).AnnualCoolingDemand * 3.6 / 1000.0 / SBEM_SUMMS(0).AreaServed
                            .KWHPerM2_HEAT = SBEM_SUMMS(0).AnnualHeatingConsumption / 1000.0 / SBEM_SUMMS(0).AreaServed
                            .KWHPerM2_COOL = SBEM_SUMMS(0).AnnualCoolingConsumption / 1000.0 / SBEM_SUMMS(0).AreaServed


                            Dim aux_cons As Double = 0
                            ' Both flags come from the user's application-data registry, default
                            ' to False, and are read again for each saved system.
                            Dim PumpCalc As Boolean = CBool(System.Windows.Forms.Application _
                            .UserAppDataRegistry.GetValue("PumpCalc", False))
                            ' FanCalc picks the simulated annual fan consumption, otherwise the
                            ' SBEM fan estimate built above; PumpCalc does the same for pumps.
                            If CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("FanCalc", False)) Then
                                aux_cons += SBEM_SUMMS(0).AnnualFanConsumption
                            Else
                                aux_cons += SBEM_SUMMS(0).SBEMFans
                            End If
                            If PumpCalc Then
                                aux_cons += SBEM_SUMMS(0).AnnualPumpConsumption
                            Else
                                aux_cons += SBEM_SUMMS(0).SBEMPumps
                            End If
                            .KWHPerM2_AUX = aux_cons / 1000.0 / SBEM_SUMMS(0).AreaServed
                            .HEAT_SSEFF = SBEM_SUMMS(0).SeasonalHeatingSystemEfficiency
                            .COOL_SSEER = SBEM_SUMMS(0).SeasonalCoolingSystemEfficiency
                            .HEAT_GEN_SEFF = SBEM_SUMMS(0).HeatingGeneratorEfficiency
                            .COOL_GEN_SEER = SBEM_SUMMS(0).CoolingGeneratorEfficiency
                            ' This tag is what lets the next run's removal loop find and replace
                            ' the record.
                            .buildingType = epcAnalysis.ACTUAL
                        End With
                        hvaccol.Add(temphVAC)
                    End If
                End If
            End If
        Next SYS 'next syscount

        'DotnetBrukl DHW regs

        If isbrukl Then
            ' DHW rows are rebuilt only for BRUKL runs, one row per DHW group.
            BRUKLData.Check2_DHWCol.Clear()
            For Each grp In myFileSet.TPDxTemplate.Plantroom.DHWGroups
                Dim boil_eff As Double = 0
                Dim vol_loss As Double = 0
                Dim DemCircuit = grp.Circuit
                ' The type of the parent circuit, when there is one, selects the case, yet each
                ' case still casts grp.Circuit or its parent to the class that case expects.
                If Not DemCircuit.Parent Is Nothing Then DemCircuit = DemCircuit.Parent

                Select Case DemCircuit.Type
                    Case TPDx.tpdxEnums.CircuitType.D_OneBoiler
                        Dim myCirc = CType(grp.Circuit, TPDx.dcircBoilerNoTank)
                        'Boiler Efficiency
                        Dim resC = CType(myCirc.Boiler.GetResults(), Collection(Of TPDx.ResultContainer))
                        ' Fuel is the sum of the annual values of all the boiler's result
                        ' containers, and demand below is summed the same way from its demand
                        ' containers.
                        Dim overallAnnualFuel As Double = 0
                        For containerIndex = 0 To resC.Count - 1

                            overallAnnualFuel += resC.Item(containerIndex).GetAnnualValue

                        Next
                        Dim resCDemand = CType(myCirc.Boiler.GetDemand(), Collection(Of TPDx.ResultContainer))
                        Dim overallAnnualDemand As Double = 0
                        For Each itm In resCDemand
                            overallAnnualDemand += itm.GetAnnualValue()
                        Next

                        If overallAnnualFuel > 0 Then
                            ' Example: demand 8000 against fuel 10000 gives an efficiency of 0.8.
                            boil_eff = (overallAnnualDemand) / overallAnnualFuel
                        Else
                            ' -6666 marks a boiler with no fuel use, the same marker this method
                            ' uses for a missing storage loss.
                            boil_eff = -6666
                        End If

                        'no results - better than showing 0 which confuses the form
                        vol_loss = -6666

                    Case TPDx.tpdxEnums.CircuitType.D_Tank
                        Dim myCirc = CType(grp.Circuit, TPDx.dcircTank)
                        ' The tank circuit's parent must be a boiler-and-tank heating circuit,
                        ' whose boiler supplies the efficiency.
                        Dim myParentCirc = CType(myCirc.Parent, TPDx.hdcircBoilerTank)

                        'Get annual demand for heatgroup
                        Dim hgrp = myParentCirc.HeatingCircuit.HeatGroup
                        Dim resC = CType(myParentCirc.HeatingCircuit.Boiler.GetResults(), Collection(Of TPDx.ResultContainer))
                        Dim overallAnnualFuel As Double = 0
                        For containerIndex = 0 To resC.Count - 1
                            overallAnnualFuel += resC.Item(containerIndex).GetAnnualValue
                        Next
                        Dim resCDemand = CType(myParentCirc.HeatingCircuit.Boiler.GetDemand(), Collection(Of TPDx.ResultContainer))
                        Dim overallAnnualDemand As Double = 0
                        For Each itm In resCDemand
                            overallAnnualDemand += itm.GetAnnualValue()
                        Next

                        If overallAnnualFuel > 0 Then
                            boil_eff = (overallAnnualDemand) / overallAnnualFuel
                        Else
                            boil_eff = -6666
                        End If

                        ' The tank's annual storage loss is divided by 1000 before being
                        ' normalised below.
                        vol_loss = CType(myCirc.Tank.GetResultStorageLoss() _
                            .GetAnnualValue() / 1000, Double)

                        'Standing loss / capacity in litres in kwh
                        Dim tot_dhw_demandkwh As Double

                        'Because DHWindex and TankoutputPowerIndex are the same container
                        tot_dhw_demandkwh = CType(grp.GetResults(), TPDx.ResultContainer).GetAnnualValue() * 3600 / (50 * 4184) 'Losses in kwh
                        'Standing loss / DHW demand in kwh
                        vol_loss = vol_loss / tot_dhw_demandkwh / 365
                    Case TPDx.tpdxEnums.CircuitType.dcircTankSHW
                        Dim myCirc = CType(grp.Circuit, TPDx.dcircTank)
                        ' Same calculation as the tank case, but the parent must be the
                        ' single-tank SHW boiler circuit.
                        Dim myParentCirc = CType(myCirc.Parent, TPDx.hdcircBoiler1TankSHW)

                        'Get annual demand for heatgroup
                        Dim hgrp = myParentCirc.HeatingCircuit.HeatGroup
                        Dim resC = CType(myParentCirc.HeatingCircuit.Boiler.GetResults(), Collection(Of TPDx.ResultContainer))
                        Dim overallAnnualFuel As Double = 0
                        For containerIndex = 0 To resC.Count - 1
                            overallAnnualFuel += resC.Item(containerIndex).GetAnnualValue
                        Next
                        Dim resCDemand = CType(myParentCirc.HeatingCircuit.Boiler.GetDemand(), Collection(Of TPDx.ResultContainer))
                        Dim overallAnnualDemand As Double = 0
                        For Each itm In resCDemand
                            overallAnnualDemand += itm.GetAnnualValue()
                        Next

                        If overallAnnualFuel > 0 Then
                            boil_eff = (overallAnnualDemand) / overallAnnualFuel
                        Else
                            boil_eff = -6666
                        End If

                        vol_loss = CType(myCirc.Tank.GetResultStorageLoss().GetAnnualValue() / 1000, Double)

                        'Standing loss / capacity in litres in kwh
                        Dim tot_dhw_demandkwh As Double

                        'Because DHWindex and TankoutputPowerIndex are the same container
                        tot_dhw_demandkwh = CType(grp.GetResults(), TPDx.ResultContainer).GetAnnualValue() * 3600 / (50 * 4184) 'Losses in kwh
                        'Standing loss / DHW demand in kwh
                        vol_loss = vol_loss / tot_dhw_demandkwh / 365
                    Case TPDx.tpdxEnums.CircuitType.D_2Tank
                        Dim myCirc = CType(grp.Circuit, TPDx.dcirc2Tank)
                        ' The parent must be the two-tank SHW boiler circuit, and the boiler
                        ' figures are computed as in the other tank cases.
                        Dim myParentCirc = CType(myCirc.Parent, TPDx.hdcircBoiler2TankSHW)

                        'Get annual demand for heatgroup
                        Dim hgrp = myParentCirc.HeatingCircuit.HeatGroup
                        Dim resC = CType(myParentCirc.HeatingCircuit.Boiler.GetResults(), Collection(Of TPDx.ResultContainer))
                        Dim overallAnnualFuel As Double = 0
                        For containerIndex = 0 To resC.Count - 1
                            overallAnnualFuel += resC.Item(containerIndex).GetAnnualValue
                        Next
                        Dim resCDemand = CType(myParentCirc.HeatingCircuit.Boiler.GetDemand(), Collection(Of TPDx.ResultContainer))
                        Dim overallAnnualDemand As Double = 0
                        For Each itm In resCDemand
                            overallAnnualDemand += itm.GetAnnualValue()
                        Next

                        If overallAnnualFuel > 0 Then
                            boil_eff = (overallAnnualDemand) / overallAnnualFuel
                        Else
                            boil_eff = -6666
                        End If

                        Dim tank1 = myCirc.PrimaryTank
                        Dim tank2 = myCirc.SecondaryTank
                        Dim tank1loss = CType(tank1.GetResultStorageLoss(), TPDx.ResultContainer)
                        Dim tank2loss = CType(tank2.GetResultStorageLoss(), TPDx.ResultContainer)
                        ' The primary and secondary tank losses are added before the division by
                        ' 1000, so both tanks feed one per-day figure.
                        vol_loss = CType((tank1loss.GetAnnualValue + tank2loss.GetAnnualValue) / 1000, Double)
                        Dim tot_dhw_demandkwh As Double

                        'Because DHWindex and TankoutputPowerIndex are the same container
                        tot_dhw_demandkwh = CType(grp.GetResults(), TPDx.ResultContainer).GetAnnualValue() * 3600 / (50 * 4184) 'Losses in kwh
                        'Standing loss / DHW demand in kwh
                        vol_loss = vol_loss / tot_dhw_demandkwh / 365
                    ' Both plate and exchanger circuits are cast to the boiler-exchanger class;
                    ' with no tank, the storage loss gets the -6666 marker.
                    Case TPDx.tpdxEnums.CircuitType.dcircBoilerPlate, TPDx.tpdxEnums.CircuitType.D_BoilerExch
                        Dim myCirc = CType(grp.Circuit, TPDx.dcircBoilerExch)
                        Dim resC = CType(myCirc.Boiler.GetResults(), Collection(Of TPDx.ResultContainer))
                        Dim overallAnnualFuel As Double = 0
                        For containerIndex = 0 To resC.Count - 1
                            overallAnnualFuel += resC.Item(containerIndex).GetAnnualValue
                        Next
                        Dim resCDemand = CType(myCirc.Boiler.GetDemand(), Collection(Of TPDx.ResultContainer))
                        Dim overallAnnualDemand As Double = 0
                        For Each itm In resCDemand
                            overallAnnualDemand += itm.GetAnnualValue()
                        Next

                        If overallAnnualFuel > 0 Then
                            boil_eff = (overallAnnualDemand) / overallAnnualFuel
                        Else
                            boil_eff = -6666
                        End If

                        vol_loss = -6666
                    ' These three circuit types leave the efficiency and loss at 0, yet a row is
                    ' still added for the group below.
                    Case TPDx.tpdxEnums.CircuitType.dcircPoolEvap
                        'these areas not implemented
                    Case TPDx.tpdxEnums.CircuitType.dcircLocalShower
                    Case TPDx.tpdxEnums.CircuitType.dcircLocalBasin
                End Select

                Dim tempDHW = New BRUKL_CHECK2_DHW
                ' The row takes the group's own circuit name, even when the parent circuit chose
                ' the case.
                tempDHW.strName = grp.Circuit.Name
                tempDHW.DHW_ACT_EFF = boil_eff
                tempDHW.STORE_LOSS_DAY = vol_loss 'volume loss 
                BRUKLData.Check2_DHWCol.Add(tempDHW)
            Next

        End If

    End Sub
End Class
