' Builds the per-system HVAC rows of the UK regulations data (BRUKL or EPC) for a notional or
' reference analysis from TPD simulation results. UpdateRegsDataFromTPD picks the target
' collection on the active run or the project and deletes that analysis type's old rows. It
' indexes TPD systems and model zones by GUID, then walks every system of the actual file set's
' template. For each one it gathers an annual summary from each notional or reference section
' serving its zones, folds them into one through CombineAnnualSummary, and appends one row. The
' short public Subs only route BRUKL/EPC and analysis-type choices into the shared routines; the
' rest of the class merges compliance check rows, sets modular-building globals and records the
' project path.
Imports System.IO
Imports SpreadsheetLight

Imports TPD
Imports TPDx
Imports System.Xml.Serialization

Imports System.Runtime.InteropServices
Imports TPDx.BRUKLFuncs

Partial Public Class Project
    ''' <summary>
    ''' Bounds are inclusive in VB, so this array holds 100 by 6 AirPermPair entries.
    ''' </summary>
    Private LookupTable(99, 5) As AirPermPair
    Public DoReImport As Boolean = False

    Private ProjectFileField As New FileDetails

    Private BuildingField As New Building

    Private LastErrorField As New HelperClasses.UKBRDataError()

    Private RunsField As New Collection(Of Run)


    Private BRUKLDataField As New BRUKL
    Private EPCDataField As New EPC


    ''' <summary>
    '''     Update the regulations data in the main project from the tpd based on the type of data
    ''' </summary>
    ''' <param name="type"></param>
    ''' <param name="tpddoc"></param>
    ''' <param name="isbrukl"></param>
    ''' <param name="resDict"></param>
    ''' <param name="activeRun"></param>
    ''' <remarks></remarks>
    Public Sub UpdateRegsDataFromTPD(type As epcAnalysis, ByRef tpddoc As TPD.TPDDoc, isbrukl As Boolean, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer)), Optional activeRun As Run = Nothing)
        ' The project-level data and CurrentRun are the defaults. An explicit activeRun replaces
        ' the run, but its BRUKL or EPC data replace the project's only where they are non-null,
        ' so a run without EPCData still writes into the project's EPC data.
        Dim myBrukl As BRUKL = BRUKLData
        Dim myEPC As EPC = EPCData
        Dim myRun As Run = CurrentRun
        If activeRun IsNot Nothing Then
            myRun = activeRun
            If myRun.BRUKLData IsNot Nothing Then
                myBrukl = myRun.BRUKLData
            End If
            If myRun.EPCData IsNot Nothing Then
                myEPC = myRun.EPCData
            End If
        End If

        ' Create a library of all the TPD systems
        Dim SysDic As New Dictionary(Of String, TPD.System)
        ' Only plant room 1 is indexed, and the TPD collection is walked 1-based. A member or
        ' section whose system lives in another plant room is absent from SysDic and is skipped
        ' below, area included.
        Dim plantRoom As TPD.PlantRoom = tpddoc.EnergyCentre.GetPlantRoom(1)
        Dim counter As Integer

        For counter = 1 To plantRoom.GetSystemCount
            Dim loopsys As TPD.System = plantRoom.GetSystem(counter)
            ' Dictionary.Add throws ArgumentException if two systems share a GUID.
            SysDic.Add(loopsys.GUID, loopsys)
        Next counter

        Dim currSystem As TPD.System = Nothing


        Dim LocalBrukl As Collection(Of BRUKL_HVAC_SYSTEM_DATA)
        ' isbrukl decides which HVAC_SYSTEM_DATACol is rebuilt; everything after this works on
        ' that one collection only.
        If isbrukl Then
            LocalBrukl = myBrukl.HVAC_SYSTEM_DATACol
        Else
            LocalBrukl = myEPC.HVAC_SYSTEM_DATACol
        End If

        ' Delete all the existing =type data
        For rowcount As Integer = LocalBrukl.Count - 1 To 0 Step -1
            If LocalBrukl(rowcount).buildingType = type Then
                LocalBrukl.RemoveAt(rowcount)
            End If
        Next

        ' Reused for every actual system and cleared at the start of each; after
        ' CombineAnnualSummary its first element holds that system's totals.
        Dim AnnAreaCol As New Collection(Of HelperClasses.UKBRAnnualSummary)

        ' Determine which annual data to use
        Dim myFileSet As FileSet = Nothing
        ' Only NOTIONAL and REFERENCE pick a file set; for any other type myFileSet stays Nothing,
        ' so callers pass one of these two.
        Select Case type
            Case epcAnalysis.NOTIONAL
                myFileSet = myRun.NotionalFileSet
            Case epcAnalysis.REFERENCE
                myFileSet = myRun.ReferenceFileSet
        End Select

        ' Create a quick lookup dictionary for all the zones in the model
        Dim LocalZoneDic As New Dictionary(Of String, Zone)

        ' First do the source sets
        For Each sset As SourceSet In myProject.Building.SourceSets
            For Each zn As Zone In sset.Zones
                LocalZoneDic.Add(zn.GUID, zn)
            Next
        Next

        ' Each actual-model system fixes a set of zones; every notional or reference section
        ' serving any of them feeds one output row for this actual system.
        For Each localTPDxSystem As HVACSystem In myRun.ActualFileSet.TPDxTemplate.Systems
            Dim ZoneGUIDCol As New Collection(Of String)
            For Each zn As TPDx.Zone In localTPDxSystem.Zones
                ZoneGUIDCol.Add(zn.GUID) ' caches data rather than asking each time
            Next
            ' Rounded area per activity, indexed by ActivityID - 1000, so IDs 1000 to 1316 fit in
            ' slots 0 to 316; e.g. activity 1005 lands in slot 5, and an ID outside that range
            ' throws IndexOutOfRangeException.
            Dim ActAreaCountArray(316) As Double
            ' Sum of the same rounded areas, compared later with the combined served area to find
            ' any shortfall.
            Dim TotalArea As Double = 0
            AnnAreaCol.Clear()

            ' Stays Nothing only if no section contributes, and then AnnAreaCol is empty and no
            ' row is written, so it is set whenever it is read below.
            Dim FirstSection As HVACSystem = Nothing
            For Each currSection As HVACSystem In myFileSet.TPDxTemplate.Systems
                If Not currSection.ExcludeFromExport Then
                    ' The first non-excluded section that serves this system's zones supplies
                    ' TYPE, HEAT_SOURCE and the fuels.
                    Select Case currSection.Type
                        ' For these types each member maps to its own TPD system through the
                        ' member GUID and yields one summary per member.
                        Case CType(3, tpdxEnums.SystemType), CType(4, tpdxEnums.SystemType), CType(5, tpdxEnums.SystemType), CType(6, tpdxEnums.SystemType), CType(8, tpdxEnums.SystemType), CType(11, tpdxEnums.SystemType), CType(14, tpdxEnums.SystemType), CType(15, tpdxEnums.SystemType), CType(17, tpdxEnums.SystemType)
                            For Each currmember As HVACSystemMember In currSection.Members
                                ' Members serving zones outside this actual system are ignored, as
                                ' are members with no TPD system in plant room 1.
                                If (ZoneGUIDCol.Contains(currmember.Zone.GUID)) Then
                                    If SysDic.ContainsKey(currmember.GUID) Then
                                        currSystem = SysDic(currmember.GUID)
                                        Dim currZone As Zone = LocalZoneDic(currmember.Zone.GUID)
                                        ' Math.Round uses banker's rounding: a 12.4 m² zone with
                                        ' multiplicity 2 adds Round(24.8) = 25, while 24.5 would
                                        ' add 24.
                                        ActAreaCountArray(currZone.ActivityID - 1000) += System.Math.Round(currZone.Area * currSection.Multiplicity)
                                        TotalArea += System.Math.Round(currZone.Area * currSection.Multiplicity)

                                        ' Member-level summaries pass True here; the section-level
                                        ' path below passes False.
                                        Dim currAnnSum As HelperClasses.UKBRAnnualSummary = GetAnnualSummary(currmember, currSystem, tpddoc, True, resDict)

                                        Select Case type
                                            Case epcAnalysis.NOTIONAL
                                                Dim compzone As Zone = LocalZoneDic(currmember.Zone.GUID)
                                                ' The notional pump factor is chosen from the
                                                ' pump-power type of the actual system's member for
                                                ' this zone, not from the notional section; any type
                                                ' outside the three cases leaves it at 0.
                                                Dim currSys As BRUKL_System = localTPDxSystem.FindMemberByGUID(currmember.Zone.GUID).RegsObject
                                                Dim fanpower As Double = 0
                                                Select Case currSys.HVACType.GetPumpPowerType
                                                    Case enumPumpPower.None
                                                        fanpower = 0
                                                    Case enumPumpPower.WarmAir
                                                        fanpower = 0.3
                                                    Case enumPumpPower.Other
                                                        fanpower = 0.9
                                                End Select
                                                HeatingOnlyTopLitException(currSection.Type, compzone.ActivityID, fanpower)
                                                ' When the activity has no hours entry, SBEMFans and
                                                ' SBEMPumps keep the values GetAnnualSummary
                                                ' returned.
                                                Dim hoursforzone As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv5_2(compzone.ActivityID)
                                                If (hoursforzone IsNot Nothing) Then
                                                    ' Example: NotionalFPS 2, 3000 annual hours,
                                                    ' multiplicity 1 gives SBEMFans 6000; with factor
                                                    ' 0.9 and 100 m² SBEMPumps is 0.9 × 100 × 3000 =
                                                    ' 270000.
                                                    currAnnSum.SBEMFans = compzone.NotionalFPS * hoursforzone.GetAnnualHours * currSection.Multiplicity
                                                    currAnnSum.SBEMPumps = fanpower * compzone.Area * hoursforzone.GetAnnualHours * currSection.Multiplicity
                                                End If
                                            Case epcAnalysis.REFERENCE
                                                Dim compzone As Zone = LocalZoneDic(currmember.Zone.GUID)
                                                Dim currSys As BRUKL_System = currmember.RegsObject
                                                ' The reference case uses this fixed factor whatever
                                                ' the HVAC type, together with the zone's
                                                ' ReferenceFPS.
                                                Dim fanpower As Double = 0.61
                                                Dim hoursforzone As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv5_2(compzone.ActivityID)
                                                If (hoursforzone IsNot Nothing) Then
                                                    currAnnSum.SBEMFans = compzone.ReferenceFPS * hoursforzone.GetAnnualHours * currSection.Multiplicity
                                                    currAnnSum.SBEMPumps = fanpower * compzone.Area * hoursforzone.GetAnnualHours * currSection.Multiplicity
                                                End If
                                        End Select
                                        If FirstSection Is Nothing Then FirstSection = currSection
                                        AnnAreaCol.Add(currAnnSum)
                                    End If
                                End If
                            Next
                        ' For these types one TPD system, keyed by the section GUID, serves
                        ' several zones, so its summary is fetched for each matching zone and
                        ' scaled down to that zone's share.
                        Case tpdxEnums.SystemType.DHW, tpdxEnums.SystemType.Humidifier, tpdxEnums.SystemType.Lighting, tpdxEnums.SystemType.LocalHeating, tpdxEnums.SystemType.LocalAHU, tpdxEnums.SystemType.MVHR, tpdxEnums.SystemType.LtHumidifier
                            If (SysDic.ContainsKey(currSection.GUID)) Then
                                currSystem = SysDic(currSection.GUID)
                                For Each zn As TPDx.Zone In currSection.Zones
                                    If (ZoneGUIDCol.Contains(zn.GUID)) Then
                                        Dim currAnnSum As HelperClasses.UKBRAnnualSummary = GetAnnualSummary(currSection, currSystem, tpddoc, False, resDict)
                                        Dim currZone As Zone = LocalZoneDic(zn.GUID)
                                        ActAreaCountArray(currZone.ActivityID - 1000) += System.Math.Round(currZone.Area * currSection.Multiplicity)
                                        TotalArea += System.Math.Round(currZone.Area * currSection.Multiplicity)
                                        ' prevArea is the area of the whole summary before
                                        ' scaling. Example: summary area 300 m², heating
                                        ' consumption 9000, zone 100 m² at multiplicity 1 gives
                                        ' ratio 1/3 and consumption 3000. Efficiencies are left
                                        ' unscaled because they are ratios.
                                        Dim prevArea As Double = currAnnSum.AreaServed
                                        currAnnSum.AreaServed = currZone.Area * currSection.Multiplicity
                                        'multiply by resulting multiplier - to share results for each zone (multiplied for multiple zones) appropriately
                                        With currAnnSum
                                            .AnnualAuxiliaryConsumption *= (currZone.Area * currSection.Multiplicity / prevArea)
                                            .AnnualFanConsumption *= (currZone.Area * currSection.Multiplicity / prevArea)
                                            .AnnualPumpConsumption *= (currZone.Area * currSection.Multiplicity / prevArea)
                                            .AnnualCoolingConsumption *= (currZone.Area * currSection.Multiplicity / prevArea)
                                            .AnnualHeatingConsumption *= (currZone.Area * currSection.Multiplicity / prevArea)
                                            .AnnualCoolingDemand *= (currZone.Area * currSection.Multiplicity / prevArea)
                                            .AnnualHeatingDemand *= (currZone.Area * currSection.Multiplicity / prevArea)
                                        End With
                                        Select Case type
                                            Case epcAnalysis.NOTIONAL
                                                ' first makes the pump factor come from the first
                                                ' matching member only. fanspeccifiepower ends as
                                                ' the last matching member's NotionalFPS, while area
                                                ' and spechours add up over all matching members, so
                                                ' two members with 3000 hours each give 6000.
                                                Dim first As Boolean = True
                                                Dim fanpower As Double = 0
                                                Dim fanspeccifiepower As Double = 0
                                                Dim area As Double = 0
                                                Dim spechours As Double = 0
                                                For Each member As TPDx.HVACSystemMember In currSection.Members
                                                    If member.Zone.GUID = zn.GUID Then
                                                        Dim currSys As BRUKL_System = localTPDxSystem.FindMemberByGUID(member.Zone.GUID).RegsObject
                                                        Dim compzone As Zone = LocalZoneDic(member.Zone.GUID)
                                                        If first Then
                                                            Select Case currSys.HVACType.GetPumpPowerType
                                                                Case enumPumpPower.None
                                                                    fanpower = 0
                                                                Case enumPumpPower.WarmAir
                                                                    fanpower = 0.3
                                                                Case enumPumpPower.Other
                                                                    fanpower = 0.9
                                                            End Select
                                                        End If
                                                        HeatingOnlyTopLitException(currSection.Type, compzone.ActivityID, fanpower)
                                                        area += compzone.Area
                                                        fanspeccifiepower = compzone.NotionalFPS
                                                        Dim hoursforzone As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv5_2(compzone.ActivityID)
                                                        If (hoursforzone IsNot Nothing) Then
                                                            spechours += hoursforzone.GetAnnualHours
                                                        End If
                                                        first = False
                                                    End If
                                                Next
                                                currAnnSum.SBEMPumps = fanpower * area * spechours * currSection.Multiplicity
                                                ' CInt rounds spechours to the nearest integer,
                                                ' halves to even, before the multiplication.
                                                currAnnSum.SBEMFans = fanspeccifiepower * CInt(spechours) * currSection.Multiplicity
                                            ' For REFERENCE the section-level SBEM values stay as
                                            ' GetAnnualSummary returned them.
                                            Case epcAnalysis.REFERENCE
                                        End Select
                                        If FirstSection Is Nothing Then FirstSection = currSection
                                        AnnAreaCol.Add(currAnnSum)
                                    End If
                                Next

                            End If
                        Case Else
                            ' Continue For moves on to the next section of the notional or
                            ' reference template.
                            Continue For
                    End Select
                End If

            Next

            ' In the code shown CombineAnnualSummary always returns True; all summaries are folded
            ' into AnnAreaCol(0), which the row below reads.
            If CombineAnnualSummary(AnnAreaCol) Then
                If AnnAreaCol.Count > 0 Then
                    ' Create a element
                    Dim BC As New BRUKL_HVAC_SYSTEM_DATA

                    With BC
                        ' The shortfall between the rounded combined area and the sum of rounded
                        ' zone areas goes to the activity with the largest area, so ACT_AREA adds
                        ' up to AREA. Example: served 1003.4 rounds to 1003 against a total of
                        ' 1000, so 3 is added; a negative difference is subtracted. Ties keep the
                        ' lowest slot, and if every slot is zero slot 0 (activity 1000) takes it.
                        Dim unknownArea As Double = System.Math.Round(AnnAreaCol(0).AreaServed) - TotalArea
                        If unknownArea <> 0 Then
                            Dim maxArea As Double = 0
                            Dim maxAreaIndex As Integer = 0
                            For chkcount As Integer = 0 To 316
                                If ActAreaCountArray(chkcount) > 0 Then
                                    If ActAreaCountArray(chkcount) > maxArea Then
                                        maxArea = ActAreaCountArray(chkcount)
                                        maxAreaIndex = chkcount
                                    End If
                                End If
                            Next
                            ActAreaCountArray(maxAreaIndex) += unknownArea
                        End If

                        ' Produces pairs of activity ID and whole area, e.g. "{1005, 25, 1012,
                        ' 40}"; slots at zero or below are left out, and a comma separator is
                        ' added before every pair except the first.
                        .ACT_AREA = "{"
                        For ActAreaCount As Integer = 0 To 316
                            If ActAreaCountArray(ActAreaCount) > 0 Then
                                If .ACT_AREA.Last <> "{"c Then
                                    .ACT_AREA &= ", "
                                End If
                                .ACT_AREA &= CStr(ActAreaCount + 1000) & ", " & CStr(CInt(ActAreaCountArray(ActAreaCount)))
                            End If
                        Next
                        .ACT_AREA &= "}"

                        ' Put the current data in it
                        Dim sys As BRUKL_System = FirstSection.RegsObject
                        ' Every row gets the same fixed name.
                        .strName = "Name"
                        .AREA = AnnAreaCol(0).AreaServed
                        .TYPE = hvacTypeToString(sys.HVACType.Type)
                        .HEAT_SOURCE = hvacHeatSourceToString(sys.BRUKL_HeatCirc.HeatSource.Type)
                        Dim heatfuel As String = tpdxFuelTypeToString(GetFirstHeatingFuelType(FirstSection))
                        ' An empty fuel text falls back to the text for FuelType.None, so
                        ' FUEL_TYPE is never blank; cooling fuel below does the same.
                        If heatfuel = "" Then heatfuel = tpdxFuelTypeToString(tpdxEnums.FuelType.None)
                        .FUEL_TYPE = heatfuel
                        Dim coolfuel As String = tpdxFuelTypeToString(GetFirstCoolingFuelType(FirstSection))
                        If coolfuel = "" Then coolfuel = tpdxFuelTypeToString(tpdxEnums.FuelType.None)
                        .FUEL_TYPE_COOL = coolfuel
                        ' Example: heating demand 360000 over 100 m² gives 360000 × 3.6 / 1000 /
                        ' 100 = 12.96.
                        .MJPerM2_HEAT_DEM = AnnAreaCol(0).AnnualHeatingDemand * 3.6 / 1000 / AnnAreaCol(0).AreaServed
                        .MJPerM2_COOL_DEM = AnnAreaCol(0).AnnualCoolingDemand * 3.6 / 1000 / AnnAreaCol(0).AreaServed
                        .KWHPerM2_HEAT = AnnAreaCol(0).AnnualHeatingConsumption / 1000 / AnnAreaCol(0).AreaServed
                        .KWHPerM2_COOL = AnnAreaCol(0).AnnualCoolingConsumption / 1000 / AnnAreaCol(0).AreaServed
                        Dim KwhPerM2_Aux As Double = 0
                        ' Read from the user's application registry key, defaulting to False, and
                        ' implicitly converted from Object to Boolean. While a flag is False the
                        ' SBEM fan or pump estimate is used instead of the simulated consumption.
                        Dim PumpCalculation As Boolean = System.Windows.Forms.Application.UserAppDataRegistry.GetValue("PumpCalc", False)
                        Dim FanCalculation As Boolean = System.Windows.Forms.Application.UserAppDataRegistry.GetValue("FanCalc", False)
                        If FanCalculation Then
                            KwhPerM2_Aux += AnnAreaCol(0).AnnualFanConsumption
                        Else
                            KwhPerM2_Aux += AnnAreaCol(0).SBEMFans
                        End If
                        If PumpCalculation Then
                            KwhPerM2_Aux += AnnAreaCol(0).AnnualPumpConsumption
                        Else
                            KwhPerM2_Aux += AnnAreaCol(0).SBEMPumps
                        End If
                        ' Continuing the example above, with both flags False: (6000 + 270000) /
                        ' 1000 / 100 m² = 2.76.
                        .KWHPerM2_AUX = KwhPerM2_Aux / 1000 / AnnAreaCol(0).AreaServed
                        ' The efficiencies are the combined values CombineAnnualSummary
                        ' recomputed, not those of any single section.
                        .HEAT_SSEFF = AnnAreaCol(0).SeasonalHeatingSystemEfficiency
                        .COOL_SSEER = AnnAreaCol(0).SeasonalCoolingSystemEfficiency
                        .HEAT_GEN_SEFF = AnnAreaCol(0).HeatingGeneratorEfficiency
                        .COOL_GEN_SEER = AnnAreaCol(0).CoolingGeneratorEfficiency

                        .buildingType = type
                    End With
                    ' One row is appended per actual system that had at least one contributing
                    ' section; systems with none get no row.
                    LocalBrukl.Add(BC)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Update the actual runtype from the TPD
    ''' </summary>
    ''' <param name="tpddoc"></param>
    ''' <param name="activeRun"></param>
    ''' <remarks></remarks>
    Public Sub UpdateActualBRUKLDataFromTPD(ByRef tpddoc As TPD.TPDDoc, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer)), Optional activeRun As Run = Nothing)
        ' True routes to the BRUKL collections; UpdateActualEPCDataFromTPD makes the same call
        ' with False.
        UpdateActualRegsDataFromTPD(tpddoc, True, resDict, activeRun)
    End Sub

    Public Sub UpdateActualEPCData(fs As FileSet, Optional activeRun As Run = Nothing)
        UpdateActualRegsData(fs, False, activeRun)
    End Sub

    ''' <summary>
    ''' Update the actual runtype from the TPD
    ''' </summary>
    ''' <param name="tpddoc"></param>
    ''' <param name="activeRun"></param>
    ''' <remarks></remarks>
    Public Sub UpdateActualEPCDataFromTPD(ByRef tpddoc As TPD.TPDDoc, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer)), Optional activeRun As Run = Nothing)
        UpdateActualRegsDataFromTPD(tpddoc, False, resDict, activeRun)
    End Sub

    Public Sub UpdateEPCDataFromTPD(type As epcAnalysis, ByRef tpddoc As TPD.TPDDoc, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer)), Optional activeRun As Run = Nothing)
        ' False makes UpdateRegsDataFromTPD rebuild the EPC collection; UpdateBRUKLDataFromTPD
        ' below passes True for the same work on BRUKL data.
        UpdateRegsDataFromTPD(type, tpddoc, False, resDict, activeRun)
    End Sub

    Public Sub UpdateBRUKLDataFromTPD(type As epcAnalysis, ByRef tpddoc As TPD.TPDDoc, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer)), Optional activeRun As Run = Nothing)
        UpdateRegsDataFromTPD(type, tpddoc, True, resDict, activeRun)
    End Sub


    Public Sub UpdateNotionalEPCData(fs As FileSet, Optional activeRun As Run = Nothing)
        UpdateNotionalRegsData(fs, False, activeRun)
    End Sub

    ''' <summary>
    ''' Unlike the notional wrappers, this passes neither a BRUKL flag nor a run.
    ''' </summary>
    Public Sub UpdateReferenceEPCData(fs As FileSet)
        UpdateReferenceRegsData(fs)
    End Sub

    Public Sub UpdateNotionalBRUKLData(fs As FileSet, Optional activeRun As Run = Nothing)
        UpdateNotionalRegsData(fs, True, activeRun)
    End Sub

    ''' <summary>
    ''' Folds every summary into toCombineCol(0) in place, one at a time; the other elements stay as
    ''' they were, and an empty or single-element collection is left unchanged.
    ''' </summary>
    Private Function CombineAnnualSummary(ByRef toCombineCol As Collection(Of HelperClasses.UKBRAnnualSummary)) As Boolean
        For loopCounter As Integer = 1 To toCombineCol.Count - 1
            Dim sum1 As HelperClasses.UKBRAnnualSummary = toCombineCol(0)
            Dim sum2 As HelperClasses.UKBRAnnualSummary = toCombineCol(loopCounter)
            sum1.SBEMFans += sum2.SBEMFans
            sum1.SBEMPumps += sum2.SBEMPumps
            ' hGenEff1 and hGenEff2 hold the heating ratio of seasonal system efficiency to
            ' generator efficiency, and hSysEff1 and hSysEff2 the cooling one; each stays 0 when
            ' its generator efficiency is 0.
            Dim hGenEff1 As Single = 0, hSysEff1 As Single = 0, hGenEff2 As Single = 0, hSysEff2 As Single = 0
            If sum1.HeatingGeneratorEfficiency <> 0 Then
                hGenEff1 = sum1.SeasonalHeatingSystemEfficiency / sum1.HeatingGeneratorEfficiency
            End If
            If sum1.CoolingGeneratorEfficiency <> 0 Then
                hSysEff1 = sum1.SeasonalCoolingSystemEfficiency / sum1.CoolingGeneratorEfficiency
            End If
            If sum2.HeatingGeneratorEfficiency <> 0 Then
                hGenEff2 = sum2.SeasonalHeatingSystemEfficiency / sum2.HeatingGeneratorEfficiency
            End If
            If sum2.CoolingGeneratorEfficiency <> 0 Then
                hSysEff2 = sum2.SeasonalCoolingSystemEfficiency / sum2.CoolingGeneratorEfficiency
            End If
            ' Each ratio is averaged, weighted by consumption; it stays 1 when both ratios or both
            ' consumptions are 0. Example: heating ratios 0.9 and 0.8 with consumptions 100 and
            ' 300 give (90 + 240) / 400 = 0.825.
            Dim hGen As Single = 1, hSys As Single = 1
            If (hGenEff1 <> 0 OrElse hGenEff2 <> 0) AndAlso (sum1.AnnualHeatingConsumption + sum2.AnnualHeatingConsumption) <> 0 Then
                hGen = (hGenEff1 * sum1.AnnualHeatingConsumption + hGenEff2 * sum2.AnnualHeatingConsumption) / (sum1.AnnualHeatingConsumption + sum2.AnnualHeatingConsumption)
            End If
            If (hSysEff1 <> 0 OrElse hSysEff2 <> 0) AndAlso (sum1.AnnualCoolingConsumption + sum2.AnnualCoolingConsumption) <> 0 Then
                hSys = (hSysEff1 * sum1.AnnualCoolingConsumption + hSysEff2 * sum2.AnnualCoolingConsumption) / (sum1.AnnualCoolingConsumption + sum2.AnnualCoolingConsumption)
            End If

            sum1.AnnualHeatingDemand += sum2.AnnualHeatingDemand
            sum1.AnnualCoolingDemand += sum2.AnnualCoolingDemand
            sum1.AnnualHeatingConsumption += sum2.AnnualHeatingConsumption
            sum1.AnnualCoolingConsumption += sum2.AnnualCoolingConsumption
            sum1.AnnualAuxiliaryConsumption += sum2.AnnualAuxiliaryConsumption
            sum1.AnnualFanConsumption += sum2.AnnualFanConsumption
            sum1.AnnualPumpConsumption += sum2.AnnualPumpConsumption
            sum1.AreaServed += sum2.AreaServed
            ' Seasonal efficiencies are recomputed as total demand over total consumption; with
            ' zero consumption sum1 keeps its earlier value.
            If sum1.AnnualHeatingConsumption <> 0 Then
                sum1.SeasonalHeatingSystemEfficiency = sum1.AnnualHeatingDemand / sum1.AnnualHeatingConsumption
            End If
            If sum1.AnnualCoolingConsumption <> 0 Then
                sum1.SeasonalCoolingSystemEfficiency = sum1.AnnualCoolingDemand / sum1.AnnualCoolingConsumption
            End If
            ' Generator efficiency is then the new system efficiency divided by the weighted
            ' ratio, so the system-to-generator relation of the inputs carries over.
            sum1.HeatingGeneratorEfficiency = sum1.SeasonalHeatingSystemEfficiency / hGen
            sum1.CoolingGeneratorEfficiency = sum1.SeasonalCoolingSystemEfficiency / hSys
        Next
        Return True
    End Function

    ''' <summary>
    ''' Merges check rows whose SFP_ACT, HEAT_REC_SEFF and COOL_GEN_EER are exactly equal. A row
    ''' seen once keeps the name "system (zone)"; a repeated group's name becomes a running count,
    ''' and the last loop turns it into "system (n Zones)", e.g. three matching rows give "Sys (3
    ''' Zones)".
    ''' </summary>
    Private Function CombineBruklCheck211Col(ByVal strSysName As String, ByVal colChk As Collection(Of BRUKL_CHECK2_11)) As Collection(Of BRUKL_CHECK2_11)
        Dim combinedSysCol As New Collection(Of BRUKL_CHECK2_11)
        For Each chk211 As BRUKL_CHECK2_11 In colChk
            Dim foundSys As Boolean = False

            For Each combinedSys As BRUKL_CHECK2_11 In combinedSysCol
                If (chk211.SFP_ACT = combinedSys.SFP_ACT) AndAlso (chk211.HEAT_REC_SEFF = combinedSys.HEAT_REC_SEFF) AndAlso (chk211.COOL_GEN_EER = combinedSys.COOL_GEN_EER) Then
                    foundSys = True
                    Dim currZoneCount As Integer = 1
                    ' The first match finds a non-numeric "system (zone)" name, so the count
                    ' starts at 1 and becomes "2"; later matches parse and increment it.
                    If Not Integer.TryParse(combinedSys.strName, currZoneCount) Then
                        currZoneCount = 1
                    End If
                    combinedSys.strName = String.Format("{0}", currZoneCount + 1)

                    ' A group's generator efficiency is taken from a later row only while the
                    ' group's own value is still zero.
                    If combinedSys.HEAT_GEN_SEFF = 0 Then combinedSys.HEAT_GEN_SEFF = chk211.HEAT_GEN_SEFF
                    If (combinedSys.COOL_GEN_EER = 0) Then combinedSys.COOL_GEN_EER = chk211.COOL_GEN_EER
                    Exit For
                End If
            Next
            If Not foundSys Then
                ' Only the listed fields are copied into the new group row; all others keep their
                ' defaults.
                Dim newCombinedsys As New BRUKL_CHECK2_11
                newCombinedsys.strName = strSysName & " (" & chk211.strName & ")"
                newCombinedsys.HEAT_GEN_SEFF = chk211.HEAT_GEN_SEFF
                newCombinedsys.COOL_GEN_EER = chk211.COOL_GEN_EER
                newCombinedsys.RADIANT_EFF = chk211.RADIANT_EFF
                newCombinedsys.SFP_ACT = chk211.SFP_ACT
                newCombinedsys.METERING = chk211.METERING
                newCombinedsys.HEAT_REC_SEFF = chk211.HEAT_REC_SEFF
                newCombinedsys.HVACGUIDE_HEAT = chk211.HVACGUIDE_HEAT
                newCombinedsys.HVACGUIDE_COOL = chk211.HVACGUIDE_COOL
                newCombinedsys.HVACGUIDE_SFP = chk211.HVACGUIDE_SFP
                newCombinedsys.HVACGUIDE_HEAT_REC = chk211.HVACGUIDE_HEAT_REC

                combinedSysCol.Add(newCombinedsys)
            End If
        Next
        For Each combinedSys As BRUKL_CHECK2_11 In combinedSysCol
            Dim currZoneCount As Integer = 1
            If (Integer.TryParse(combinedSys.strName, currZoneCount)) Then
                combinedSys.strName = strSysName & " (" & currZoneCount & " Zones)"
            End If
        Next

        Return combinedSysCol
    End Function


    ''' <summary>
    ''' Sets shared state from a project: bModular mirrors the MODULAR_PORTABLE flag, and
    ''' bOldModular is True only for a modular building whose MODULAR_ADL2_T3 value is not a listed
    ''' later choice. Scotland accepts only postSeptember2015, other countries accept the three
    ''' values listed; the empty Case branches mean "not old". Country is always copied from the
    ''' building.
    ''' </summary>
    Public Shared Sub SetModularGlobals(_project As Project)
        bModular = _project.BRUKLData.Compliance.MODULAR_PORTABLE
        bOldModular = False
        If bModular Then
            If _project.Building.Country = CountryType.Scotland Then
                Select Case _project.BRUKLData.Compliance.MODULAR_ADL2_T3
                    Case enumModularADL3_T3.postSeptember2015
                    Case Else
                        bOldModular = True
                End Select
            Else
                Select Case _project.BRUKLData.Compliance.MODULAR_ADL2_T3
                    Case enumModularADL3_T3.postOct2015,
                         enumModularADL3_T3.postApril2016,
                         enumModularADL3_T3.postOct2017
                    Case Else
                        bOldModular = True
                End Select
            End If
        End If
        Country = _project.Building.Country
    End Sub

    ''' <summary>
    ''' Field initialisers such as BuildingField run before this body, so the building already
    ''' exists when its back-reference to this project is set.
    ''' </summary>
    Public Sub New()
        Me.Building.Project = Me
    End Sub

    ''' <summary>
    ''' The directory is stored with a trailing backslash, and any exception returns False.
    ''' ProjectDirectory may already be changed if assigning myProject's file path then fails.
    ''' </summary>
    Public Function SetFullProjectPath(strPath As String) As Boolean
        Try
            FileDetails.ProjectDirectory = System.IO.Path.GetDirectoryName(strPath) & "\"
            myProject.ProjectFile.FilePath = strPath
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    Private fileWarningShown As Boolean = False

End Class
