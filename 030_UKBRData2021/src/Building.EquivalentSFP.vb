' Builds the equivalent specific-fan-power report for the current run by pairing the ventilation
' systems of the TPDx template with the fans simulated in a TPD document. A first pass indexes the
' fan components of the energy centre by GUID. A second pass walks the template systems and looks
' up the supply, extract and terminal fans of each system or zone member in that index. It sums
' their annual electricity from the results, divides by operable hours, and passes the hourly
' figure to the SFP_NCMEquation helpers. The run's EquivalentSFP data set is cleared first, filled
' with SystemData rows that each hold one FanData row, and written to the actual file set last.
#Region "Imports"

Imports System.Collections.Generic
Imports EDSL.Controls
Imports CYDAFEN.ReportGenerator
Imports SpreadsheetLight
Imports TPDx2021

#End Region

Partial Public Class Building
    Implements IXmlSerialise

    ''' <summary>
    ''' Rows follow the template systems, not the TPD objects. A template fan with no GUID match in
    ''' tpdDoc does not stop the calculation; it only leaves that row's DSM energy and equivalent
    ''' SFP unassigned. Results data is read from every matched fan, so tpdDoc should be the
    ''' document whose fan results the report is meant to show.
    ''' </summary>
    Public Sub CalculateEquivalentSFP(ByVal tpdDoc As TPD.TPDDoc)

        ' These counters drive the three nested loops. The loops run from 1 to each count because
        ' the TPD Get methods are indexed from 1 in this code.
        Dim intPlantRoom As Integer
        Dim intElectricalGroup As Integer
        Dim intSysComp As Integer

        ' This GUID-to-fan index is built once, so every system case below can find its simulated
        ' fan directly. It holds only components that converted to TPD.Fan, and for a repeated
        ' GUID only the first fan seen is kept.
        Dim dicFans As Dictionary(Of String, TPD.Fan) = New Dictionary(Of String, TPD.Fan)

        ' ClearData runs before any row is added, so a repeated call rebuilds the set instead of
        ' appending to rows from an earlier calculation. The same object is written out at the
        ' very end.
        Dim equivalentSFPDataSet As EquivalentSFP = Me.Project.CurrentRun.DSMEquvalentSFP
        equivalentSFPDataSet.ClearData()

        ' Both are reassigned with New before each use. Every case adds exactly one fan row to its
        ' system row and then adds that system row to the data set.
        Dim systemRow As SystemData
        Dim fanRow As FanData

        Dim plantRoom As TPD.PlantRoom = Nothing
        Dim electricalGoup As TPD.ElectricalGroup = Nothing
        Dim sysComp As TPD.SystemComponent = Nothing

        ' An energy centre, plant room or group with a count of zero skips its inner loop. If no
        ' fans are found at all, dicFans stays empty and every row below is added without DSM
        ' figures.
        For intPlantRoom = 1 To tpdDoc.EnergyCentre.GetPlantRoomCount
            plantRoom = tpdDoc.EnergyCentre.GetPlantRoom(intPlantRoom)
            For intElectricalGroup = 1 To plantRoom.GetElectricalGroupCount
                electricalGoup = plantRoom.GetElectricalGroup(intElectricalGroup)
                For intSysComp = 1 To electricalGoup.GetComponentCount
                    sysComp = electricalGoup.GetComponent(intSysComp)
                    ' Each component in an electrical group is tried as a fan. A component that
                    ' cannot convert to TPD.Fan throws, and so does Add for a GUID already
                    ' present. Both exceptions are swallowed, so non-fans are skipped and the
                    ' first fan with a given GUID wins.
                    Try
                        Dim fan As TPD.Fan = sysComp
                        dicFans.Add(fan.GUID, fan)
                    Catch ex As Exception

                    End Try
                Next
            Next
        Next

        ' Each template system is matched against dicFans here. A type that is not named in any
        ' Case below adds no row, because the Select has no Case Else.
        For Each BuildingSystem As TPDx2021.HVACSystem In Me.Project.CurrentRun.ActualFileSet.TPDxTemplate.Systems
            If BuildingSystem Is Nothing Then Continue For
            ' RegsObject supplies the DemandControl used by the system-level cases to turn each
            ' zone's FARmax and FARmin into a fresh-air rate. The per-member cases do not use it.
            Dim bruklSystem As TPDx2021.BRUKL_System = BuildingSystem.RegsObject
            Select Case BuildingSystem.Type
                ' These listed types are skipped explicitly. Continue For moves on to the next
                ' system without creating a row.
                Case tpdxEnums.SystemType.HVAC_SYS_DHWHEAT_ONLY, _
                    tpdxEnums.SystemType.HVAC_SYS_FLOORHEAT_ONLY, _
                    tpdxEnums.SystemType.HVAC_SYS_HEATEMITTER_ONLY, _
                    tpdxEnums.SystemType.HVAC_SYS_COOLEMITTER_ONLY, _
                    tpdxEnums.SystemType.HVAC_SYS_WARMAIR_ONLY, _
                    tpdxEnums.SystemType.HVAC_SYS_COLDSTORAGE

                    Continue For
                ' CAV rooftop gives one system row per member zone, with that zone's name and
                ' area, and uses the member's own fans and operable hours.
                Case tpdxEnums.SystemType.sysCAVRooftop
                    For Each member As TPDx2021.sysCAVRooftopMember In BuildingSystem.Members
                        Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                        ' The per-member cases use the zone's ActualSCR. The system-level cases
                        ' use ActualGroupSCR instead.
                        Dim zoneSCR As Double = memberZone.ActualSCR
                        Dim sfpSysCAVRooftop As Double = 0
                        Dim SFPEquivalentCAVRooftop As Double = 0
                        Dim fanFreshAir As TPD.Fan = Nothing
                        Dim fanExtract As TPD.Fan = Nothing
                        systemRow = New SystemData
                        systemRow.Name = BuildingSystem.Name
                        systemRow.Type = "CAV Rooftop"
                        systemRow.Area = memberZone.Area
                        fanRow = New FanData
                        fanRow.ZoneName = memberZone.Name
                        ' CentralFanSFP is the nominal template value, the fresh-air fan SFP plus
                        ' the extract fan SFP. It is shown beside the equivalent value derived
                        ' from the simulation. The dashes fill cells that have no terminal fan.
                        fanRow.CentralFanSFP = member.FreshAirFan.SFP + member.ExtractFan.SFP
                        fanRow.TerminalFanSFP = "-"
                        fanRow.EquivalentTerminalFanSFP = "-"
                        ' Either fan may be missing from dicFans, in which case its local stays
                        ' Nothing. The guarded block below then reads no results, which leaves
                        ' DSMAnnualFanEnergy and EquivalentCentralFanSFP unassigned for this row.
                        If dicFans.ContainsKey(member.FreshAirFan.GUID) Then
                            fanFreshAir = dicFans(member.FreshAirFan.GUID)
                        End If
                        If dicFans.ContainsKey(member.ExtractFan.GUID) Then
                            fanExtract = dicFans(member.ExtractFan.GUID)
                        End If
                        If fanFreshAir IsNot Nothing And fanExtract IsNot Nothing Then
                            ' GetResultsData is called with the same arguments for every fan in
                            ' this method, so the supply, extract and terminal series are on the
                            ' same basis. Each series is wrapped in a ResultContainer so its
                            ' annual value can be read through GetAnnualValue.
                            Dim results_fanSupplyElectricity_system As Array = fanFreshAir.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resFanSupplyElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanSupplyElectricity_system)
                            Dim results_fanExtractElectricity_system As Array = fanExtract.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resfanExtractElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanExtractElectricity_system)

                            ' The supply and extract annual values are summed and divided by the
                            ' member's hours. For example, 30,000 + 20,000 over 2,500 hours gives
                            ' 20.
                            sfpSysCAVRooftop = resFanSupplyElectricity_system.GetAnnualValue + resfanExtractElectricity_system.GetAnnualValue
                            ' The reported energy is the summed annual value divided by 1000 and
                            ' rounded to three places. For example, 50,000 is reported as 50.0.
                            systemRow.DSMAnnualFanEnergy = Math.Round(sfpSysCAVRooftop / 1000, 3)
                            ' This guard avoids dividing by zero hours. With zero hours the DSM
                            ' energy is still reported, but the equivalent central SFP stays
                            ' unassigned.
                            If member.NumOperableHours <> 0 Then
                                SFPEquivalentCAVRooftop = sfpSysCAVRooftop / member.NumOperableHours
                                ' SFP_NCMEquation9 receives the zone's FARmax, its SCR and the
                                ' hourly fan figure. Its result, rounded to three places, becomes
                                ' the equivalent central fan SFP.
                                fanRow.EquivalentCentralFanSFP = Math.Round(SFP_NCMEquation9(memberZone.FARmax, zoneSCR, SFPEquivalentCAVRooftop), 3)
                            End If
                        End If
                        ' The row is added whether or not the fans were found, so every member
                        ' zone of the system appears in the report.
                        systemRow.FanDataCol.Add(fanRow)
                        equivalentSFPDataSet.SystemDataCol.Add(systemRow)
                    Next
                ' CAV terminal collapses all member zones into one system row. Fresh-air rates and
                ' areas accumulate over the members, and each member's terminal fan energy is
                ' added to a running total before the central fans are read.
                Case tpdxEnums.SystemType.sysCAVTerminal
                    Dim sysCAVTerminal As TPDx2021.sysCAVTerminal = BuildingSystem
                    Dim zoneSCR As Double = 0
                    Dim zoneFPS As Double = 0
                    Dim totalFARmax As Double = 0
                    Dim totalArea As Double = 0
                    Dim deamdCOntrolFreshAirRate As Double = 0
                    Dim sfpSysCAVTerminal As Double = 0
                    Dim SFPEquivalentCAVTerminal As Double = 0
                    Dim fanFreshAir As TPD.Fan = Nothing
                    Dim fanExtract As TPD.Fan = Nothing
                    Dim fanTerminal As TPD.Fan = Nothing
                    Dim SFPEquivalentCAVTerminal_CentralFan As Double = 0

                    systemRow = New SystemData
                    systemRow.Name = sysCAVTerminal.Name
                    ' The type text carries the note shown in the report about what SBEM leaves
                    ' out for this system.
                    systemRow.Type = "CAV Terminal, (SBEM ignores the terminal fan energy for this system.)"
                    For Each member As TPDx2021.sysCAVTerminalMember In BuildingSystem.Members
                        Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                        ' Each zone's FARmax and FARmin pass through the system's demand-control
                        ' calculation, and the results are summed. For example, zone rates of 1.2
                        ' and 0.8 give a totalFARmax of 2.0.
                        deamdCOntrolFreshAirRate = bruklSystem.DemandControl.CalculateDemandControlFreshAirRate(memberZone.FARmax, memberZone.FARmin)
                        totalFARmax += deamdCOntrolFreshAirRate

                        ' zoneSCR and zoneFPS are overwritten on every pass, so after the loop
                        ' they hold the last member's ActualGroupSCR and ActualFPS. The area, by
                        ' contrast, is summed.
                        zoneSCR = memberZone.ActualGroupSCR
                        zoneFPS = memberZone.ActualFPS
                        totalArea += memberZone.Area

                        If dicFans.ContainsKey(member.TerminalFan.GUID) Then
                            fanTerminal = dicFans(member.TerminalFan.GUID)
                        End If

                        ' A member whose terminal fan is not in dicFans adds nothing to the
                        ' terminal total and does not stop the loop.
                        If fanTerminal IsNot Nothing Then
                            Dim results_fanTerminal_system As Array = fanTerminal.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resFanTerminal_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanTerminal_system)
                            sfpSysCAVTerminal += resFanTerminal_system.GetAnnualValue
                        End If
                        ' Resetting fanTerminal keeps a member with no match from reusing the
                        ' previous member's fan, which would count that fan's energy twice.
                        fanTerminal = Nothing
                    Next

                    systemRow.Area &= totalArea
                    ' The SBEM-side energy is the last member's ActualFPS times the system's
                    ' hours, divided by 1000. For example, 1.5 × 3,000 / 1000 gives 4.5. It is set
                    ' even when the fans are not found.
                    systemRow.SBEMAnnualFanEnergy = Math.Round(zoneFPS * sysCAVTerminal.NumOperableHours / 1000, 3)
                    fanRow = New FanData
                    ' ZoneName is a dash because this row stands for the whole system rather than
                    ' a single zone.
                    fanRow.ZoneName = "-"
                    fanRow.CentralFanSFP = sysCAVTerminal.FreshAirFan.SFP + sysCAVTerminal.ExtractFan.SFP
                    fanRow.TerminalFanSFP = "-"
                    fanRow.EquivalentTerminalFanSFP = "-"

                    Dim sfpSysCAVTerminalEquivalentFanEnergy As Double = 0
                    ' The central fans come from the system object, not from the members. Both
                    ' must be found before any results are read.
                    If dicFans.ContainsKey(sysCAVTerminal.FreshAirFan.GUID) Then
                        fanFreshAir = dicFans(sysCAVTerminal.FreshAirFan.GUID)
                    End If
                    If dicFans.ContainsKey(sysCAVTerminal.ExtractFan.GUID) Then
                        fanExtract = dicFans(sysCAVTerminal.ExtractFan.GUID)
                    End If
                    ' The accumulated terminal energy is used only inside this block. If either
                    ' central fan is missing, the terminal total is dropped along with the central
                    ' figures.
                    If fanFreshAir IsNot Nothing And fanExtract IsNot Nothing Then
                        Dim results_fanSupplyElectricity_system As Array = fanFreshAir.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                        Dim resFanSupplyElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanSupplyElectricity_system)
                        Dim results_fanExtractElectricity_system As Array = fanExtract.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                        Dim resfanExtractElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanExtractElectricity_system)

                        ' Terminal energy joins the central energy here. For example, terminal
                        ' fans at 5,000 and 3,000, supply at 30,000 and extract at 20,000 give
                        ' 58,000, reported as 58.0. Over 2,900 hours that is 20 per hour.
                        sfpSysCAVTerminalEquivalentFanEnergy = resFanSupplyElectricity_system.GetAnnualValue + resfanExtractElectricity_system.GetAnnualValue + sfpSysCAVTerminal
                        systemRow.DSMAnnualFanEnergy = Math.Round(sfpSysCAVTerminalEquivalentFanEnergy / 1000, 3)


                        If sysCAVTerminal.NumOperableHours <> 0 Then
                            SFPEquivalentCAVTerminal = sfpSysCAVTerminalEquivalentFanEnergy / sysCAVTerminal.NumOperableHours
                            ' Unlike the rooftop case, Equation 9 receives the summed
                            ' demand-controlled fresh-air rate and the last member's group SCR.
                            SFPEquivalentCAVTerminal_CentralFan = SFP_NCMEquation9(totalFARmax, zoneSCR, SFPEquivalentCAVTerminal)
                            fanRow.EquivalentCentralFanSFP = Math.Round(SFPEquivalentCAVTerminal_CentralFan, 3)
                        End If
                    End If
                    systemRow.FanDataCol.Add(fanRow)
                    equivalentSFPDataSet.SystemDataCol.Add(systemRow)

                ' CAV reheat also gives one row per system but has no terminal fans. Members
                ' contribute only fresh-air rate and SCR, and this case sets neither area nor SBEM
                ' energy on the row.
                Case tpdxEnums.SystemType.sysCAVReheat
                    Dim sysCAVReheat As TPDx2021.sysCAVReheat = BuildingSystem
                    Dim zoneSCR As Double = 0
                    Dim totalFARmax As Double = 0
                    Dim deamdCOntrolFreshAirRate As Double = 0
                    Dim sfpSysCAVReheat As Double = 0
                    Dim SFPEquivalentCAVReheat As Double = 0
                    Dim fanFreshAir As TPD.Fan = Nothing
                    Dim fanExtract As TPD.Fan = Nothing
                    systemRow = New SystemData
                    systemRow.Name = sysCAVReheat.Name
                    systemRow.Type = "CAV Reheat"
                    fanRow = New FanData
                    fanRow.ZoneName = "-"
                    fanRow.CentralFanSFP = sysCAVReheat.FreshAirFan.SFP + sysCAVReheat.ExtractFan.SFP
                    fanRow.TerminalFanSFP = "-"
                    fanRow.EquivalentTerminalFanSFP = "-"

                    ' As in the CAV terminal case, the rates are summed and zoneSCR ends up
                    ' holding the last member's ActualGroupSCR.
                    For Each member As TPDx2021.sysCAVReheatMember In BuildingSystem.Members
                        Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                        deamdCOntrolFreshAirRate = bruklSystem.DemandControl.CalculateDemandControlFreshAirRate(memberZone.FARmax, memberZone.FARmin)
                        totalFARmax += deamdCOntrolFreshAirRate

                        zoneSCR = memberZone.ActualGroupSCR
                    Next

                    If dicFans.ContainsKey(sysCAVReheat.FreshAirFan.GUID) Then
                        fanFreshAir = dicFans(sysCAVReheat.FreshAirFan.GUID)
                    End If
                    If dicFans.ContainsKey(sysCAVReheat.ExtractFan.GUID) Then
                        fanExtract = dicFans(sysCAVReheat.ExtractFan.GUID)
                    End If
                    ' From here on, the steps match the rooftop case, except that the system's
                    ' hours and the summed fresh-air rate are used instead of one member's values.
                    If fanFreshAir IsNot Nothing And fanExtract IsNot Nothing Then
                        Dim results_fanSupplyElectricity_system As Array = fanFreshAir.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                        Dim resFanSupplyElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanSupplyElectricity_system)
                        Dim results_fanExtractElectricity_system As Array = fanExtract.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                        Dim resfanExtractElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanExtractElectricity_system)


                        sfpSysCAVReheat = resFanSupplyElectricity_system.GetAnnualValue + resfanExtractElectricity_system.GetAnnualValue
                        systemRow.DSMAnnualFanEnergy = Math.Round(sfpSysCAVReheat / 1000, 3)
                        If sysCAVReheat.NumOperableHours <> 0 Then
                            SFPEquivalentCAVReheat = sfpSysCAVReheat / sysCAVReheat.NumOperableHours
                            fanRow.EquivalentCentralFanSFP = Math.Round(SFP_NCMEquation9(totalFARmax, zoneSCR, SFPEquivalentCAVReheat), 3)
                        End If
                    End If
                    systemRow.FanDataCol.Add(fanRow)
                    equivalentSFPDataSet.SystemDataCol.Add(systemRow)

                ' Fancoil rows are per member zone and include the terminal fan, so all three fans
                ' must be found before any results are read.
                Case tpdxEnums.SystemType.sysFancoil
                    For Each member As TPDx2021.sysFancoilMember In BuildingSystem.Members
                        Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                        Dim zoneSCR As Double = memberZone.ActualSCR
                        ' sfpFCU is the nominal central SFP. It is displayed, used as the starting
                        ' equivalent value, and passed into Equation 8.
                        Dim sfpFCU As Double = member.FreshAirFan.SFP + member.ExtractFan.SFP
                        Dim sfpSysFCU As Double = 0
                        Dim SFPEquivalentFCU As Double = 0
                        Dim fanFreshAir As TPD.Fan = Nothing
                        Dim fanExtract As TPD.Fan = Nothing
                        Dim fanTerminal As TPD.Fan = Nothing
                        Dim totalTermianlFanSysFanSFP As Double = 0
                        Dim CentralFCUSysFCUEquivalentFanSFP As Double = 0

                        systemRow = New SystemData
                        systemRow.Name = BuildingSystem.Name
                        systemRow.Type = "Fancoil, (SBEM ignores the hours the fans are off/turned down.)"
                        systemRow.Area = memberZone.Area
                        ' The SBEM energy is the zone's ActualFPS times the member's hours,
                        ' divided by 1000. It does not depend on whether the fans are found.
                        systemRow.SBEMAnnualFanEnergy = Math.Round(memberZone.ActualFPS * member.NumOperableHours / 1000, 3)
                        fanRow = New FanData
                        fanRow.ZoneName = memberZone.Name
                        fanRow.CentralFanSFP = sfpFCU
                        fanRow.TerminalFanSFP = member.TerminalFan.SFP
                        ' EquivalentCentralFanSFP starts as the nominal central SFP. It is
                        ' replaced below only when Equation 8 returns a negative terminal value.
                        fanRow.EquivalentCentralFanSFP = sfpFCU

                        If dicFans.ContainsKey(member.FreshAirFan.GUID) Then
                            fanFreshAir = dicFans(member.FreshAirFan.GUID)
                        End If
                        If dicFans.ContainsKey(member.ExtractFan.GUID) Then
                            fanExtract = dicFans(member.ExtractFan.GUID)
                        End If
                        If dicFans.ContainsKey(member.TerminalFan.GUID) Then
                            fanTerminal = dicFans(member.TerminalFan.GUID)
                        End If
                        ' If any one of the three fans is missing, the row keeps the nominal
                        ' equivalent central SFP, and neither the DSM energy nor the equivalent
                        ' terminal SFP is assigned.
                        If fanFreshAir IsNot Nothing And fanExtract IsNot Nothing And fanTerminal IsNot Nothing Then
                            Dim results_fanSupplyElectricity_system As Array = fanFreshAir.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resFanSupplyElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanSupplyElectricity_system)
                            Dim results_fanExtractElectricity_system As Array = fanExtract.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resfanExtractElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanExtractElectricity_system)
                            Dim results_fanTerminalElectricity_system As Array = fanTerminal.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resFanTerminalElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanTerminalElectricity_system)

                            ' Supply, extract and terminal annual values are summed. For example,
                            ' 10,000 + 6,000 + 4,000 gives 20,000, reported as 20.0, and over
                            ' 2,000 hours that is 10 per hour for Equation 8.
                            sfpSysFCU = resFanSupplyElectricity_system.GetAnnualValue + resfanExtractElectricity_system.GetAnnualValue + resFanTerminalElectricity_system.GetAnnualValue
                            systemRow.DSMAnnualFanEnergy = Math.Round(sfpSysFCU / 1000, 3)

                            If member.NumOperableHours <> 0 Then
                                SFPEquivalentFCU = sfpSysFCU / member.NumOperableHours
                                ' SFP_NCMEquation8 receives the zone's FARmax, its SCR, the
                                ' nominal central SFP and the hourly equivalent. Its result
                                ' becomes the equivalent terminal fan SFP.
                                totalTermianlFanSysFanSFP = SFP_NCMEquation8(memberZone.FARmax, zoneSCR, sfpFCU, SFPEquivalentFCU)
                                ' A negative terminal value is clamped to 0. The central SFP is
                                ' then recomputed by SFPCentral_NCMEquation8 with that zero
                                ' terminal figure, replacing the nominal value shown for this row.
                                If totalTermianlFanSysFanSFP < 0 Then
                                    totalTermianlFanSysFanSFP = 0
                                    CentralFCUSysFCUEquivalentFanSFP = SFPCentral_NCMEquation8(memberZone.FARmax, zoneSCR, totalTermianlFanSysFanSFP, SFPEquivalentFCU)
                                    fanRow.EquivalentCentralFanSFP = Math.Round(CentralFCUSysFCUEquivalentFanSFP, 3)

                                End If
                                ' This cell is written whenever the hours are non-zero, as 0 when
                                ' the value was clamped.
                                fanRow.EquivalentTerminalFanSFP = Math.Round(totalTermianlFanSysFanSFP, 3)
                            End If
                        End If
                        systemRow.FanDataCol.Add(fanRow)
                        equivalentSFPDataSet.SystemDataCol.Add(systemRow)
                    Next

                ' Fancoil heating-only repeats the fancoil steps exactly; only the type label
                ' differs.
                Case tpdxEnums.SystemType.sysFancoilHeatingOnly
                    For Each member As TPDx2021.sysFancoilHeatingOnlyMember In BuildingSystem.Members
                        Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                        Dim zoneSCR As Double = memberZone.ActualSCR
                        Dim sfpFCU As Double = member.FreshAirFan.SFP + member.ExtractFan.SFP
                        Dim sfpSysFCU As Double = 0
                        Dim SFPEquivalentFCU As Double = 0
                        Dim fanFreshAir As TPD.Fan = Nothing
                        Dim fanExtract As TPD.Fan = Nothing
                        Dim fanTerminal As TPD.Fan = Nothing
                        Dim totalTermianlFanSysFanSFP As Double = 0
                        Dim CentralFCUSysFCUEquivalentFanSFP As Double = 0

                        systemRow = New SystemData
                        systemRow.Name = BuildingSystem.Name
                        systemRow.Type = "Fancoil Heating Only, (SBEM ignores the hours the fans are off/turned down.)"
                        systemRow.Area = memberZone.Area
                        ' The SBEM energy is computed per member, as in the fancoil case.
                        systemRow.SBEMAnnualFanEnergy = Math.Round(memberZone.ActualFPS * member.NumOperableHours / 1000, 3)
                        fanRow = New FanData
                        fanRow.ZoneName = memberZone.Name
                        fanRow.CentralFanSFP = sfpFCU
                        fanRow.TerminalFanSFP = member.TerminalFan.SFP
                        fanRow.EquivalentCentralFanSFP = sfpFCU

                        If dicFans.ContainsKey(member.FreshAirFan.GUID) Then
                            fanFreshAir = dicFans(member.FreshAirFan.GUID)
                        End If
                        If dicFans.ContainsKey(member.ExtractFan.GUID) Then
                            fanExtract = dicFans(member.ExtractFan.GUID)
                        End If
                        If dicFans.ContainsKey(member.TerminalFan.GUID) Then
                            fanTerminal = dicFans(member.TerminalFan.GUID)
                        End If
                        ' All three fans are required here as well; the clamp-and-recompute logic
                        ' below is identical to the fancoil case.
                        If fanFreshAir IsNot Nothing And fanExtract IsNot Nothing And fanTerminal IsNot Nothing Then
                            Dim results_fanSupplyElectricity_system As Array = fanFreshAir.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resFanSupplyElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanSupplyElectricity_system)
                            Dim results_fanExtractElectricity_system As Array = fanExtract.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resfanExtractElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanExtractElectricity_system)
                            Dim results_fanTerminalElectricity_system As Array = fanTerminal.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resFanTerminalElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanTerminalElectricity_system)

                            sfpSysFCU = resFanSupplyElectricity_system.GetAnnualValue + resfanExtractElectricity_system.GetAnnualValue + resFanTerminalElectricity_system.GetAnnualValue
                            systemRow.DSMAnnualFanEnergy = Math.Round(sfpSysFCU / 1000, 3)

                            If member.NumOperableHours <> 0 Then
                                SFPEquivalentFCU = sfpSysFCU / member.NumOperableHours
                                totalTermianlFanSysFanSFP = SFP_NCMEquation8(memberZone.FARmax, zoneSCR, sfpFCU, SFPEquivalentFCU)
                                If totalTermianlFanSysFanSFP < 0 Then
                                    totalTermianlFanSysFanSFP = 0
                                    CentralFCUSysFCUEquivalentFanSFP = SFPCentral_NCMEquation8(memberZone.FARmax, zoneSCR, totalTermianlFanSysFanSFP, SFPEquivalentFCU)
                                    fanRow.EquivalentCentralFanSFP = Math.Round(CentralFCUSysFCUEquivalentFanSFP, 3)

                                End If
                                fanRow.EquivalentTerminalFanSFP = Math.Round(totalTermianlFanSysFanSFP, 3)
                            End If
                        End If
                        systemRow.FanDataCol.Add(fanRow)
                        equivalentSFPDataSet.SystemDataCol.Add(systemRow)
                    Next

                ' FATVAV follows the CAV terminal steps. It produces one row per system,
                ' accumulates terminal fan energy per member, and adds that total to the central
                ' supply and extract energy before dividing by the system's hours.
                Case tpdxEnums.SystemType.sysFATVAV
                    Dim sysFATVAV As TPDx2021.sysFATVAV = BuildingSystem
                    Dim zoneSCR As Double = 0
                    Dim zoneFPS As Double = 0
                    Dim totalFARmax As Double = 0
                    Dim totalArea As Double = 0
                    Dim deamdCOntrolFreshAirRate As Double = 0
                    Dim sfpSysFATVAV As Double = 0
                    Dim SFPEquivalentFATVAV As Double = 0
                    Dim fanFreshAir As TPD.Fan = Nothing
                    Dim fanExtract As TPD.Fan = Nothing
                    Dim fanTerminal As TPD.Fan = Nothing
                    Dim SFPEquivalentFATVAV_CentralFan As Double = 0

                    systemRow = New SystemData
                    systemRow.Name = sysFATVAV.Name
                    systemRow.Type = "FATVAV, (SBEM ignores the variable speed fans energy saving and the terminal fan energy for this system.)"
                    For Each member As TPDx2021.sysFATVAVMember In BuildingSystem.Members
                        Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                        deamdCOntrolFreshAirRate = bruklSystem.DemandControl.CalculateDemandControlFreshAirRate(memberZone.FARmax, memberZone.FARmin)
                        totalFARmax += deamdCOntrolFreshAirRate
                        ' The last member's ActualGroupSCR and ActualFPS remain in these locals
                        ' after the loop, while the area and fresh-air rate are summed.
                        zoneSCR = memberZone.ActualGroupSCR
                        zoneFPS = memberZone.ActualFPS
                        totalArea += memberZone.Area
                        If dicFans.ContainsKey(member.TerminalFan.GUID) Then
                            fanTerminal = dicFans(member.TerminalFan.GUID)
                        End If
                        If fanTerminal IsNot Nothing Then
                            Dim results_fanTerminal_system As Array = fanTerminal.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resFanTerminal_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanTerminal_system)
                            sfpSysFATVAV += resFanTerminal_system.GetAnnualValue
                        End If
                        ' Resetting fanTerminal prevents the previous member's fan from being
                        ' counted again when the next member has no match.
                        fanTerminal = Nothing
                    Next
                    systemRow.Area &= totalArea

                    'fan data
                    systemRow.SBEMAnnualFanEnergy = Math.Round(zoneFPS * sysFATVAV.NumOperableHours / 1000, 3)
                    fanRow = New FanData
                    fanRow.ZoneName = "-"
                    fanRow.CentralFanSFP = sysFATVAV.FreshAirFan.SFP + sysFATVAV.ExtractFan.SFP
                    fanRow.TerminalFanSFP = "-"
                    fanRow.EquivalentTerminalFanSFP = "-"

                    Dim sfpSysFATVAVEquivalentFanEnergy As Double = 0
                    If dicFans.ContainsKey(sysFATVAV.FreshAirFan.GUID) Then
                        fanFreshAir = dicFans(sysFATVAV.FreshAirFan.GUID)
                    End If
                    If dicFans.ContainsKey(sysFATVAV.ExtractFan.GUID) Then
                        fanExtract = dicFans(sysFATVAV.ExtractFan.GUID)
                    End If
                    If fanFreshAir IsNot Nothing And fanExtract IsNot Nothing Then
                        Dim results_fanSupplyElectricity_system As Array = fanFreshAir.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                        Dim resFanSupplyElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanSupplyElectricity_system)
                        Dim results_fanExtractElectricity_system As Array = fanExtract.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                        Dim resfanExtractElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanExtractElectricity_system)

                        ' As in CAV terminal, the terminal total counts only when both central
                        ' fans were found. For example, 30,000 + 20,000 + 8,000 gives 58,000,
                        ' reported as 58.0.
                        sfpSysFATVAVEquivalentFanEnergy = resFanSupplyElectricity_system.GetAnnualValue + resfanExtractElectricity_system.GetAnnualValue + sfpSysFATVAV
                        systemRow.DSMAnnualFanEnergy = Math.Round(sfpSysFATVAVEquivalentFanEnergy / 1000, 3)


                        ' Equation 9 receives the summed demand-controlled fresh-air rate and the
                        ' last member's group SCR, as in the other system-level cases.
                        If sysFATVAV.NumOperableHours <> 0 Then
                            SFPEquivalentFATVAV = sfpSysFATVAVEquivalentFanEnergy / sysFATVAV.NumOperableHours
                            SFPEquivalentFATVAV_CentralFan = SFP_NCMEquation9(totalFARmax, zoneSCR, SFPEquivalentFATVAV)
                            fanRow.EquivalentCentralFanSFP = Math.Round(SFPEquivalentFATVAV_CentralFan, 3)
                        End If
                    End If
                    systemRow.FanDataCol.Add(fanRow)
                    equivalentSFPDataSet.SystemDataCol.Add(systemRow)

                ' Mixed mode repeats the fancoil per-member steps with its own type label,
                ' including the clamp of a negative terminal SFP to 0.
                Case tpdxEnums.SystemType.sysMixedMode
                    For Each member As sysMixedModeMember In BuildingSystem.Members
                        Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                        Dim zoneSCR As Double = memberZone.ActualSCR
                        Dim sfpFCU As Double = member.FreshAirFan.SFP + member.ExtractFan.SFP
                        Dim sfpSysFCU As Double = 0
                        Dim SFPEquivalentFCU As Double = 0
                        Dim fanFreshAir As TPD.Fan = Nothing
                        Dim fanExtract As TPD.Fan = Nothing
                        Dim fanTerminal As TPD.Fan = Nothing
                        Dim totalTermianlFanSysFanSFP As Double = 0
                        Dim CentralFCUSysFCUEquivalentFanSFP As Double = 0

                        systemRow = New SystemData
                        systemRow.Name = BuildingSystem.Name
                        systemRow.Type = "Mixed Mode, (SBEM ignores the hours the fans are off/turned down.)"
                        systemRow.Area = memberZone.Area
                        ' The SBEM energy uses the member's own hours rather than any system-level
                        ' hours.
                        systemRow.SBEMAnnualFanEnergy = Math.Round(memberZone.ActualFPS * member.NumOperableHours / 1000, 3)
                        fanRow = New FanData
                        fanRow.ZoneName = memberZone.Name
                        fanRow.CentralFanSFP = sfpFCU
                        fanRow.TerminalFanSFP = member.TerminalFan.SFP
                        fanRow.EquivalentCentralFanSFP = sfpFCU

                        If dicFans.ContainsKey(member.FreshAirFan.GUID) Then
                            fanFreshAir = dicFans(member.FreshAirFan.GUID)
                        End If
                        If dicFans.ContainsKey(member.ExtractFan.GUID) Then
                            fanExtract = dicFans(member.ExtractFan.GUID)
                        End If
                        If dicFans.ContainsKey(member.TerminalFan.GUID) Then
                            fanTerminal = dicFans(member.TerminalFan.GUID)
                        End If
                        If fanFreshAir IsNot Nothing And fanExtract IsNot Nothing And fanTerminal IsNot Nothing Then
                            Dim results_fanSupplyElectricity_system As Array = fanFreshAir.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resFanSupplyElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanSupplyElectricity_system)
                            Dim results_fanExtractElectricity_system As Array = fanExtract.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resfanExtractElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanExtractElectricity_system)
                            Dim results_fanTerminalElectricity_system As Array = fanTerminal.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                            Dim resFanTerminalElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanTerminalElectricity_system)

                            sfpSysFCU = resFanSupplyElectricity_system.GetAnnualValue + resfanExtractElectricity_system.GetAnnualValue + resFanTerminalElectricity_system.GetAnnualValue
                            systemRow.DSMAnnualFanEnergy = Math.Round(sfpSysFCU / 1000, 3)

                            If member.NumOperableHours <> 0 Then
                                SFPEquivalentFCU = sfpSysFCU / member.NumOperableHours
                                ' The nominal central SFP sfpFCU is fed into Equation 8 alongside
                                ' the hourly equivalent built from all three fans.
                                totalTermianlFanSysFanSFP = SFP_NCMEquation8(memberZone.FARmax, zoneSCR, sfpFCU, SFPEquivalentFCU)
                                If totalTermianlFanSysFanSFP < 0 Then
                                    totalTermianlFanSysFanSFP = 0
                                    CentralFCUSysFCUEquivalentFanSFP = SFPCentral_NCMEquation8(memberZone.FARmax, zoneSCR, totalTermianlFanSysFanSFP, SFPEquivalentFCU)
                                    fanRow.EquivalentCentralFanSFP = Math.Round(CentralFCUSysFCUEquivalentFanSFP, 3)

                                End If
                                fanRow.EquivalentTerminalFanSFP = Math.Round(totalTermianlFanSysFanSFP, 3)
                            End If
                        End If
                        systemRow.FanDataCol.Add(fanRow)
                        equivalentSFPDataSet.SystemDataCol.Add(systemRow)

                    Next


                ' VAV gives one row per system, like CAV terminal, but has no terminal fans, so
                ' only the central supply and extract energy feed Equation 9.
                Case tpdxEnums.SystemType.sysVAV
                    Dim sysVAV As TPDx2021.sysVAV = BuildingSystem
                    Dim zoneSCR As Double = 0
                    Dim zoneFPS As Double = 0
                    Dim totalFARmax As Double = 0
                    Dim totalArea As Double = 0
                    Dim deamdCOntrolFreshAirRate As Double = 0
                    Dim SFPEquivalentVAV As Double = 0
                    Dim fanFreshAir As TPD.Fan = Nothing
                    Dim fanExtract As TPD.Fan = Nothing
                    Dim SFPEquivalentVAV_CentralFan As Double = 0

                    systemRow = New SystemData
                    systemRow.Name = sysVAV.Name
                    systemRow.Type = "VAV, (SBEM ignores the variable speed fans energy saving.)"
                    ' Members contribute only summed fresh-air rate and area, plus the last
                    ' member's SCR and FPS; no fans are read per member.
                    For Each member As TPDx2021.sysVAVMember In BuildingSystem.Members
                        Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                        deamdCOntrolFreshAirRate = bruklSystem.DemandControl.CalculateDemandControlFreshAirRate(memberZone.FARmax, memberZone.FARmin)
                        totalFARmax += deamdCOntrolFreshAirRate
                        zoneSCR = memberZone.ActualGroupSCR
                        zoneFPS = memberZone.ActualFPS
                        totalArea += memberZone.Area
                    Next
                    systemRow.Area &= totalArea

                    'fan data
                    systemRow.SBEMAnnualFanEnergy = Math.Round(zoneFPS * sysVAV.NumOperableHours / 1000, 3)
                    fanRow = New FanData
                    fanRow.ZoneName = "-"
                    fanRow.CentralFanSFP = sysVAV.FreshAirFan.SFP + sysVAV.ExtractFan.SFP
                    fanRow.TerminalFanSFP = "-"
                    fanRow.EquivalentTerminalFanSFP = "-"

                    Dim sfpSysVAVEquivalentFanEnergy As Double = 0
                    If dicFans.ContainsKey(sysVAV.FreshAirFan.GUID) Then
                        fanFreshAir = dicFans(sysVAV.FreshAirFan.GUID)
                    End If
                    If dicFans.ContainsKey(sysVAV.ExtractFan.GUID) Then
                        fanExtract = dicFans(sysVAV.ExtractFan.GUID)
                    End If
                    If fanFreshAir IsNot Nothing And fanExtract IsNot Nothing Then
                        Dim results_fanSupplyElectricity_system As Array = fanFreshAir.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                        Dim resFanSupplyElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanSupplyElectricity_system)
                        Dim results_fanExtractElectricity_system As Array = fanExtract.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 9, 1, 8760)
                        Dim resfanExtractElectricity_system As ResultContainer = New ResultContainer(Me, ResultCategoryType.ResultCatFanElectricity, Nothing, results_fanExtractElectricity_system)

                        ' Only the central fans are summed here. For example, 30,000 + 20,000
                        ' gives 50,000, reported as 50.0.
                        sfpSysVAVEquivalentFanEnergy = resFanSupplyElectricity_system.GetAnnualValue + resfanExtractElectricity_system.GetAnnualValue
                        systemRow.DSMAnnualFanEnergy = Math.Round(sfpSysVAVEquivalentFanEnergy / 1000, 3)

                        ' With zero hours the DSM energy is still reported, but the equivalent
                        ' central SFP stays unassigned.
                        If sysVAV.NumOperableHours <> 0 Then
                            SFPEquivalentVAV = sfpSysVAVEquivalentFanEnergy / sysVAV.NumOperableHours
                            SFPEquivalentVAV_CentralFan = SFP_NCMEquation9(totalFARmax, zoneSCR, SFPEquivalentVAV)
                            fanRow.EquivalentCentralFanSFP = Math.Round(SFPEquivalentVAV_CentralFan, 3)
                        End If
                    End If
                    systemRow.FanDataCol.Add(fanRow)
                    equivalentSFPDataSet.SystemDataCol.Add(systemRow)


            End Select
        Next
        ' WriteFile runs once, after every system has been processed, so the output reflects all
        ' rows built by this call. An exception raised while processing a system propagates before
        ' this line, so nothing is written in that case.
        equivalentSFPDataSet.WriteFile(Me.Project.CurrentRun.ActualFileSet)

    End Sub


End Class
