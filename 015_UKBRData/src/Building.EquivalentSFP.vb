Imports System.Runtime.InteropServices
Imports TPD

Partial Public Class Building
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Builds a map of every fan in tpdDoc, keyed by GUID. It then walks the systems of the current
    ''' run's TPDx template and, for each supported type, sets the simulated annual fan energy
    ''' beside the SBEM figure and an equivalent SFP. Results replace whatever dsmEquivalentSFP held
    ''' and are written once at the end. Template fans are matched to tpdDoc fans only by GUID, so
    ''' tpdDoc must be the document whose results belong to that template.
    ''' </summary>
    Public Sub CalculateEquivalentSFP(ByVal tpdDoc As TPD.TPDDoc)

        Dim f As Integer
        Dim g As Integer
        Dim h As Integer

        ' Keys are fan GUIDs, the same values the template's fans are looked up by below.
        Dim fans As New Dictionary(Of String, TPD.Fan)

        Dim dsmEquivalentSFP As EquivalentSFP = Project.CurrentRun.DSMEquvalentSFP
        ' Cleared first because this object lives on the current run and is written in full at the
        ' end. Without it, rows from an earlier call would be written again with the new ones.
        dsmEquivalentSFP.ClearData()

        Dim rd As SystemData
        Dim fd As FanData
        Dim plantRoom As TPD.PlantRoom = Nothing
        Dim elecGroup As TPD.ElectricalGroup = Nothing
        Dim comp As TPD.SystemComponent = Nothing
        Dim thisFan As TPD.Fan

        'Create a dictionary of all the fans in the building
        For f = 1 To tpdDoc.EnergyCentre.GetPlantRoomCount
            ' TPD collections are read with indexes from 1 to the count inclusive. A count of 0
            ' skips the loop.
            plantRoom = tpdDoc.EnergyCentre.GetPlantRoom(f)
            For g = 1 To plantRoom.GetElectricalGroupCount
                elecGroup = plantRoom.GetElectricalGroup(g)
                For h = 1 To elecGroup.GetComponentCount
                    comp = elecGroup.GetComponent(h)
                    Try
                        ' Every component is tried as a fan. One that does not convert throws here
                        ' and is skipped by the Catch below. Any other exception from these two
                        ' lines is swallowed the same way.
                        thisFan = CType(comp, TPD.Fan)
                        ' Dictionary.Add throws on a GUID that is already present. That exception
                        ' lands in the same Catch as a failed cast, so a fan listed in more than
                        ' one electrical group is kept once, from the first plant room and group
                        ' reached. A fan with a Nothing GUID also throws here and is dropped.
                        fans.Add(thisFan.GUID, thisFan)
                    Catch ex As Exception
                        'This component is not a fan so ignore it
                    End Try
                Next
            Next
        Next

        'For each HVAC system the calculation method varies depending on the system type

        'Process each system in the file
        For Each hvacSystem As TPDx.HVACSystem In Project.CurrentRun.ActualFileSet.TPDxTemplate.Systems

            ' Nothing entries in Systems are skipped and produce no row.
            If Not hvacSystem Is Nothing Then

                'Get the BRUKL regs object
                Dim regs As TPDx.BRUKL_System = hvacSystem.RegsObject
                'Get the system type
                Select Case hvacSystem.Type

                    ' These types create no SystemData, so they never appear in the results file.
                    Case TPDx.tpdxEnums.SystemType.CHW,
                         TPDx.tpdxEnums.SystemType.ChilledBeam,
                         TPDx.tpdxEnums.SystemType.DirectExpansion,
                         TPDx.tpdxEnums.SystemType.EvaporativeCooler,
                         TPDx.tpdxEnums.SystemType.Fan,
                         TPDx.tpdxEnums.SystemType.sysNatVent
                        'ignore

                    Case TPDx.tpdxEnums.SystemType.sysCAVRooftop
                        'For the CAVR system the calculation includes the SCR, flow per area (FPS) and operable hours (OH) of each zone.
                        For Each member As TPDx.sysCAVRooftopMember In hvacSystem.Members

                            ' memberZone is used without a Nothing check, so each member's zone
                            ' GUID must resolve to a zone of this building.
                            Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)

                            'Central fan SFP of roof top = [(FA + EA)/(NH x ?FA)]/(0.00227 approx.) in Pa, where
                            '?FA ? Summation of supply airflow from fresh air branch in m3/s
                            '?EA ?Summation of air flow from extract air branch in m3/s
                            'NH ?Number of operating hours (relevant to the activity)
                            'FA - Fresh air supply in m3/h 
                            'EA - Extract air rate in m3/h
                            'In Pa.

                            Dim zoneSCR As Double = memberZone.ActualSCR
                            Dim centralAnnualFanEnergy As Double = 0.0
                            Dim centralFanAnnualFanEnergy As Double = 0.0

                            'Create a new system data object and populate it with system data
                            rd = New SystemData
                            rd.Name = hvacSystem.Name
                            rd.Type = "CAV Rooftop"
                            rd.Area = memberZone.Area

                            'Create new fan data object and populate it with data
                            fd = New FanData
                            fd.ZoneName = memberZone.Name
                            fd.CentralFanSFP = member.FreshAirFan.SFP + member.ExtractFan.SFP
                            fd.TerminalFanSFP = "-"
                            fd.EquivalentTerminalFanSFP = "-"
                            Dim centralFan As TPD.Fan = Nothing
                            Dim terminalFan As TPD.Fan = Nothing

                            ' A GUID not in the map leaves the fan Nothing, and the energy step
                            ' below is skipped for this member.
                            If fans.ContainsKey(member.FreshAirFan.GUID) = True Then
                                centralFan = fans.Item(member.FreshAirFan.GUID)
                            End If
                            If fans.ContainsKey(member.ExtractFan.GUID) = True Then
                                terminalFan = fans.Item(member.ExtractFan.GUID)
                            End If

                            'Get the central fan annual fan energy by summing the fresh air and extract air fan energies
                            If Not centralFan Is Nothing And Not terminalFan Is Nothing Then
                                ' Every fan in this method is read with the same GetResultsData
                                ' arguments, so the annual values are combined on a like basis.
                                ' 8760 is 365 × 24, the hours of a non-leap year.
                                Dim fanResultsArray As Array = centralFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim fanResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, fanResultsArray)
                                Dim terminalResultsArray As Array = terminalFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim terminalResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, terminalResultsArray)
                                centralAnnualFanEnergy = fanResults.GetAnnualValue + terminalResults.GetAnnualValue
                                rd.DSMAnnualFanEnergy = Math.Round(centralAnnualFanEnergy / 1000, 3)
                                If member.NumOperableHours <> 0 Then
                                    centralFanAnnualFanEnergy = centralAnnualFanEnergy / member.NumOperableHours
                                    fd.EquivalentCentralFanSFP = Math.Round(SFP_NCMEquation9(memberZone.FARmax, zoneSCR, centralFanAnnualFanEnergy), 3)
                                End If
                            End If

                            rd.FanDataCol.Add(fd)
                            'Add the fan details to the system
                            dsmEquivalentSFP.SystemDataCol.Add(rd)
                        Next

                    Case TPDx.tpdxEnums.SystemType.sysCAVTerminal
                        ' This assignment is a runtime cast. It relies on Type agreeing with the
                        ' object's actual class and throws InvalidCastException if they differ.
                        ' The same holds for the other system casts and for each typed For Each
                        ' over Members.
                        Dim cavt As TPDx.sysCAVTerminal = hvacSystem

                        Dim actualSCR As Double = 0.0
                        Dim terminalFanSFP As Double = 0.0
                        Dim terminalFlowTotal As Double = 0.0
                        Dim floorAreaTotal As Double = 0.0
                        Dim centralAnnualFanEnergy As Double = 0.0
                        Dim terminalFanAnnualFanEnergy As Double = 0.0
                        Dim terminalAnnualFanEnergy As Double = 0.0
                        Dim centralFan As TPD.Fan = Nothing
                        Dim terminalFan As TPD.Fan = Nothing
                        Dim terminalUnitFan As TPD.Fan = Nothing
                        Dim centralSFP As Double = 0.0

                        'Create a new system data object and populate it with system data
                        rd = New SystemData
                        rd.Name = cavt.Name
                        rd.Type = "CAV Terminal, (SBEM ignores the terminal fan energy for this system.)"

                        'For the CAVT system the calculation includes the SCR, flow per area (FPS) and operable hours (OH) of each zone.
                        'This formula is used to derive the equivalent terminal fan SFP:
                        'Equivalent terminal fan SFP of CAV terminal system = [?FT/(OH  ?FA  x  ?FA)]/(0.00227 approx.),     where
                        '?FA - Main AHU supply air flow rate in m3/s.
                        '?FT - Sum of individual terminal box supply air flow rate */m3/s
                        'NH - Number of operating hours
                        'The terminal fan SFP is calculated using the NCM SFP <4,9> of the overall system
                        'Terminal fan power consumption (Whr/yr)  E ??(Q x ON x DF x  SCR)
                        'Terminal fan flow rate, Q = FPS x A x [max(FARlower + SCR(FARupper- FARLower), FARlower)];
                        'Terminal fan power consumption (Whr/yr)  E ??(FPS x A x [max(FARlower + SCR(FARupper- FARLower), FARlower)] x ON x DF x  SCR)
                        For Each member As TPDx.sysCAVTerminalMember In hvacSystem.Members

                            ' memberZone is used without a Nothing check, so every member's zone
                            ' GUID must resolve to a zone of this building, or the next line
                            ' throws.
                            Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                            Dim dcvFactor As Double = NCMEquation13(regs.DemandControlType.Coefficient, memberZone.FARlower, memberZone.FARmax)
                            ' The per-zone factor from equation 13 is summed over all members, and
                            ' the sum is the first argument to equation 9 below. With no members
                            ' it stays 0.
                            terminalFlowTotal += dcvFactor
                            ' Both values are overwritten on each pass, so after the loop they
                            ' hold the last member's ActualGroupSCR and ActualFPS, or 0 if there
                            ' are no members.
                            actualSCR = memberZone.ActualGroupSCR
                            terminalFanSFP = memberZone.ActualFPS
                            floorAreaTotal += memberZone.Area

                            ' terminalUnitFan is declared outside the loop and reset at the end of
                            ' each pass. Without that reset, a zone whose terminal fan GUID is not
                            ' in the map would add the previous zone's energy a second time.
                            If fans.ContainsKey(member.TerminalFan.GUID) = True Then
                                terminalUnitFan = fans.Item(member.TerminalFan.GUID)
                            End If
                            'Get the terminal fan annual fan energy
                            If Not terminalUnitFan Is Nothing Then
                                Dim fanResultsArray As Array = terminalUnitFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim fanResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, fanResultsArray)
                                terminalFanAnnualFanEnergy += fanResults.GetAnnualValue
                            End If

                            'Clear working variables
                            terminalUnitFan = Nothing

                        Next

                        'Add another property for information only

                        rd.Area &= floorAreaTotal
                        ' Uses the last member's ActualFPS and the system's operable hours, scaled
                        ' by 1000 and rounded to 3 places like the DSM figure. For example, FPS
                        ' 2.5 and 2600 hours give 6500 / 1000 = 6.5.
                        rd.SBEMAnnualFanEnergy = Math.Round((terminalFanSFP * cavt.NumOperableHours) / 1000, 3)

                        'Create new fan data object and set the zone name property to unknown as not reported for central
                        fd = New FanData
                        ' One FanData row stands for the whole system, so the zone and terminal
                        ' columns carry "-" rather than numbers.
                        fd.ZoneName = "-"
                        ' The nominal central SFP is the fresh-air SFP plus the extract SFP. For
                        ' example, 1.2 + 0.8 gives 2.0.
                        fd.CentralFanSFP = cavt.FreshAirFan.SFP + cavt.ExtractFan.SFP
                        fd.TerminalFanSFP = "-"
                        fd.EquivalentTerminalFanSFP = "-"

                        'Get the fresh air and extract fans
                        If fans.ContainsKey(cavt.FreshAirFan.GUID) = True Then
                            centralFan = fans.Item(cavt.FreshAirFan.GUID)
                        End If
                        If fans.ContainsKey(cavt.ExtractFan.GUID) = True Then
                            terminalFan = fans.Item(cavt.ExtractFan.GUID)
                        End If

                        'Get the central fan annual fan energy by summing the fresh air and extract air fan energies
                        If Not centralFan Is Nothing And Not terminalFan Is Nothing Then
                            Dim fanResultsArray As Array = centralFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                            Dim fanResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, fanResultsArray)
                            Dim centralResultsArray As Array = terminalFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                            Dim centralResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, centralResultsArray)
                            ' The terminal-unit energy summed in the member loop is added here, so
                            ' that loop must run first. Fresh-air, extract and terminal fans all
                            ' count toward the one central figure.
                            centralAnnualFanEnergy = fanResults.GetAnnualValue + centralResults.GetAnnualValue + terminalFanAnnualFanEnergy
                            ' The annual total is divided by 1000 and rounded to 3 decimals. For
                            ' example, 4,567,891.2 becomes 4567.891.
                            rd.DSMAnnualFanEnergy = Math.Round(centralAnnualFanEnergy / 1000, 3)
                            ' Without this guard a zero hour count would give Infinity or NaN for
                            ' a Double rather than throw. With it, the equivalent central SFP is
                            ' left unset.
                            If cavt.NumOperableHours <> 0 Then
                                ' Annual energy is turned into an average per operable hour before
                                ' equation 9. For example, 6,000,000 over 3000 hours gives 2000.
                                terminalAnnualFanEnergy = centralAnnualFanEnergy / cavt.NumOperableHours
                                centralSFP = SFP_NCMEquation9(terminalFlowTotal, actualSCR, terminalAnnualFanEnergy)
                                fd.EquivalentCentralFanSFP = Math.Round(centralSFP, 3)
                            End If
                        End If

                        ' The row is added whether or not both fans were found and the hours were
                        ' non-zero. In those cases DSMAnnualFanEnergy and EquivalentCentralFanSFP
                        ' keep their defaults.
                        rd.FanDataCol.Add(fd)
                        'Add the fan details to the system
                        dsmEquivalentSFP.SystemDataCol.Add(rd)

                    Case TPDx.tpdxEnums.SystemType.sysCAVReheat
                        Dim cavr As TPDx.sysCAVReheat = hvacSystem
                        Dim actualSCR As Double = 0.0
                        Dim dsmAnnualFanEnergy As Double = 0.0
                        Dim centralAnnualFanEnergy As Double = 0.0
                        Dim terminalAnnualFanEnergy As Double = 0.0
                        Dim centralFan As TPD.Fan = Nothing
                        Dim terminalFan As TPD.Fan = Nothing

                        'Create a new system data object and populate it with system data
                        rd = New SystemData
                        rd.Name = cavr.Name
                        rd.Type = "CAV Reheat"

                        'Create new fan data object and set the zone name property to unknown as not reported for central
                        fd = New FanData
                        fd.ZoneName = "-"
                        fd.CentralFanSFP = cavr.FreshAirFan.SFP + cavr.ExtractFan.SFP
                        fd.TerminalFanSFP = "-"
                        fd.EquivalentTerminalFanSFP = "-"

                        For Each member As TPDx.sysCAVReheatMember In hvacSystem.Members
                            ' Each member's zone GUID must resolve to a zone of this building,
                            ' since memberZone is used unchecked.
                            Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)

                            'Get the DCV from NCM eq 13
                            Dim dcvFactor As Double = NCMEquation13(regs.DemandControlType.Coefficient, memberZone.FARlower, memberZone.FARmax)
                            dsmAnnualFanEnergy += dcvFactor
                            actualSCR = memberZone.ActualGroupSCR
                        Next

                        'Get the fresh air and extract fans
                        If fans.ContainsKey(cavr.FreshAirFan.GUID) = True Then
                            centralFan = fans.Item(cavr.FreshAirFan.GUID)
                        End If
                        If fans.ContainsKey(cavr.ExtractFan.GUID) = True Then
                            terminalFan = fans.Item(cavr.ExtractFan.GUID)
                        End If

                        'Get the central fan annual fan energy by summing the fresh air and extract air fan energies
                        If Not centralFan Is Nothing And Not terminalFan Is Nothing Then
                            Dim fanResultsArray As Array = centralFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                            Dim fanResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, fanResultsArray)
                            Dim terminalResultsArray As Array = terminalFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                            Dim terminalResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, terminalResultsArray)
                            centralAnnualFanEnergy = fanResults.GetAnnualValue + terminalResults.GetAnnualValue
                            rd.DSMAnnualFanEnergy = Math.Round(centralAnnualFanEnergy / 1000, 3)
                            If cavr.NumOperableHours <> 0 Then
                                terminalAnnualFanEnergy = centralAnnualFanEnergy / cavr.NumOperableHours
                                fd.EquivalentCentralFanSFP = Math.Round(SFP_NCMEquation9(dsmAnnualFanEnergy, actualSCR, terminalAnnualFanEnergy), 3)
                            End If
                        End If

                        rd.FanDataCol.Add(fd)
                        'Add the fan details to the system
                        dsmEquivalentSFP.SystemDataCol.Add(rd)

                    Case TPDx.tpdxEnums.SystemType.sysFancoil
                        For Each member As TPDx.sysFancoilMember In hvacSystem.Members
                            Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                            Dim zoneSCR As Double = memberZone.ActualSCR
                            Dim centralSFP As Double = member.FreshAirFan.SFP + member.ExtractFan.SFP
                            Dim terminalFlow As Double = 0.0
                            Dim terminalAnnualFanEnergy As Double = 0.0
                            Dim centralFan As TPD.Fan = Nothing
                            Dim terminalFan As TPD.Fan = Nothing
                            Dim terminalUnitFan As TPD.Fan = Nothing
                            Dim equivalentTerminalSFP As Double = 0.0
                            Dim equivalentCentralSFP As Double = 0.0

                            'Create a new system data object and populate it with system data
                            rd = New SystemData
                            ' One SystemData is made per member zone, so a fancoil system with
                            ' several zones gives several rows sharing the system name.
                            rd.Name = hvacSystem.Name
                            rd.Type = "Fancoil, (SBEM ignores the hours the fans are off/turned down.)"
                            rd.Area = memberZone.Area
                            ' SBEM energy here is the zone's ActualFPS times the member's operable
                            ' hours over 1000. For example, 2.5 × 2600 = 6500 gives 6.5.
                            rd.SBEMAnnualFanEnergy = Math.Round((memberZone.ActualFPS * member.NumOperableHours) / 1000, 3)

                            'Create new fan data object and populate it with data (zone name set for all system categories except CAVR)
                            fd = New FanData
                            fd.ZoneName = memberZone.Name
                            fd.CentralFanSFP = centralSFP
                            fd.TerminalFanSFP = member.TerminalFan.SFP
                            ' The nominal central SFP is the default equivalent value. It is
                            ' replaced only when equation 8 gives a negative terminal SFP below.
                            fd.EquivalentCentralFanSFP = centralSFP

                            If fans.ContainsKey(member.FreshAirFan.GUID) = True Then
                                centralFan = fans.Item(member.FreshAirFan.GUID)
                            End If
                            If fans.ContainsKey(member.ExtractFan.GUID) = True Then
                                terminalFan = fans.Item(member.ExtractFan.GUID)
                            End If
                            If fans.ContainsKey(member.TerminalFan.GUID) = True Then
                                terminalUnitFan = fans.Item(member.TerminalFan.GUID)
                            End If

                            ' DSM energy and the equivalent SFPs need all three fans. If any GUID
                            ' is missing from the map, the row is still added with the nominal
                            ' central SFP and no DSM energy.
                            If Not centralFan Is Nothing And Not terminalFan Is Nothing And Not terminalUnitFan Is Nothing Then
                                'Central fan annual fan energy
                                Dim fanResultsArray As Array = centralFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim fanResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, fanResultsArray)
                                'Terminal extract fan annual fan energy
                                Dim terminalResultsArray As Array = terminalFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim terminalResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, terminalResultsArray)
                                'Terminal FA fan annual fan energy
                                Dim centralResultsArray As Array = terminalUnitFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim centralResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, centralResultsArray)
                                'Total terminal fan annual energy
                                terminalFlow = fanResults.GetAnnualValue + terminalResults.GetAnnualValue + centralResults.GetAnnualValue
                                ' terminalFlow holds the combined annual value of all three fans
                                ' at this point, scaled by 1000 and rounded to 3 places.
                                rd.DSMAnnualFanEnergy = Math.Round(terminalFlow / 1000, 3)

                                If member.NumOperableHours <> 0 Then
                                    terminalAnnualFanEnergy = terminalFlow / member.NumOperableHours
                                    ' Equation 8 is solved for the terminal SFP, given the nominal
                                    ' central SFP and the energy per operable hour.
                                    equivalentTerminalSFP = SFP_NCMEquation8(memberZone.FARmax, zoneSCR, centralSFP, terminalAnnualFanEnergy)
                                    ' A negative terminal result is clamped to 0, and the central
                                    ' SFP is then solved again from the same energy with that 0.
                                    ' The clamp must come before the second call. Only in this
                                    ' case does the equivalent central value differ from the
                                    ' nominal one.
                                    If equivalentTerminalSFP < 0 Then
                                        equivalentTerminalSFP = 0
                                        equivalentCentralSFP = SFPCentral_NCMEquation8(memberZone.FARmax, zoneSCR, equivalentTerminalSFP, terminalAnnualFanEnergy)
                                        fd.EquivalentCentralFanSFP = Math.Round(equivalentCentralSFP, 3)
                                    End If
                                    ' Set only when the hours are non-zero and all three fans were
                                    ' found. Otherwise EquivalentTerminalFanSFP keeps its default.
                                    fd.EquivalentTerminalFanSFP = Math.Round(equivalentTerminalSFP, 3)
                                End If
                            End If

                            rd.FanDataCol.Add(fd)
                            'Add the fan details to the system
                            dsmEquivalentSFP.SystemDataCol.Add(rd)
                        Next

                    Case TPDx.tpdxEnums.SystemType.sysFancoilHeatingOnly
                        For Each member As TPDx.sysFancoilHeatingOnlyMember In hvacSystem.Members

                            Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                            Dim zoneSCR As Double = memberZone.ActualSCR
                            Dim centralSFP As Double = member.FreshAirFan.SFP + member.ExtractFan.SFP
                            Dim terminalFlow As Double = 0.0
                            Dim terminalAnnualFanEnergy As Double = 0.0
                            Dim centralFan As TPD.Fan = Nothing
                            Dim terminalFan As TPD.Fan = Nothing
                            Dim terminalUnitFan As TPD.Fan = Nothing
                            Dim equivalentTerminalSFP As Double = 0.0
                            Dim equivalentCentralSFP As Double = 0.0

                            'Create a new system data object and populate it with system data
                            rd = New SystemData
                            ' As for fancoils, each member zone gets its own SystemData under the
                            ' system name.
                            rd.Name = hvacSystem.Name
                            rd.Type = "Fancoil Heating Only, (SBEM ignores the hours the fans are off/turned down.)"
                            rd.Area = memberZone.Area
                            rd.SBEMAnnualFanEnergy = Math.Round((memberZone.ActualFPS * member.NumOperableHours) / 1000, 3)

                            'Create new fan data object and populate it with data (zone name set for all system categories except CAVR)
                            fd = New FanData
                            fd.ZoneName = memberZone.Name
                            fd.CentralFanSFP = centralSFP
                            fd.TerminalFanSFP = member.TerminalFan.SFP
                            fd.EquivalentCentralFanSFP = centralSFP

                            If fans.ContainsKey(member.FreshAirFan.GUID) = True Then
                                centralFan = fans.Item(member.FreshAirFan.GUID)
                            End If
                            If fans.ContainsKey(member.ExtractFan.GUID) = True Then
                                terminalFan = fans.Item(member.ExtractFan.GUID)
                            End If
                            If fans.ContainsKey(member.TerminalFan.GUID) = True Then
                                terminalUnitFan = fans.Item(member.TerminalFan.GUID)
                            End If

                            ' All three fans must be found, or the row keeps the nominal central
                            ' SFP and no DSM energy.
                            If Not centralFan Is Nothing And Not terminalFan Is Nothing And Not terminalUnitFan Is Nothing Then
                                'Central fan annual fan energy
                                Dim fanResultsArray As Array = centralFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim fanResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, fanResultsArray)
                                'Terminal extract fan annual fan energy
                                Dim terminalResultsArray As Array = terminalFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim terminalResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, terminalResultsArray)
                                'Terminal FA fan annual fan energy
                                Dim centralResultsArray As Array = terminalUnitFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim centralResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, centralResultsArray)
                                'Total terminal fan annual energy
                                terminalFlow = fanResults.GetAnnualValue + terminalResults.GetAnnualValue + centralResults.GetAnnualValue
                                rd.DSMAnnualFanEnergy = Math.Round(terminalFlow / 1000, 3)

                                If member.NumOperableHours <> 0 Then
                                    terminalAnnualFanEnergy = terminalFlow / member.NumOperableHours
                                    equivalentTerminalSFP = SFP_NCMEquation8(memberZone.FARmax, zoneSCR, centralSFP, terminalAnnualFanEnergy)
                                    ' Same clamp as the fancoil case. The terminal SFP is set to 0
                                    ' before the central SFP is solved again, and only then does
                                    ' the equivalent central value change.
                                    If equivalentTerminalSFP < 0 Then
                                        equivalentTerminalSFP = 0
                                        equivalentCentralSFP = SFPCentral_NCMEquation8(memberZone.FARmax, zoneSCR, equivalentTerminalSFP, terminalAnnualFanEnergy)
                                        fd.EquivalentCentralFanSFP = Math.Round(equivalentCentralSFP, 3)
                                    End If
                                    fd.EquivalentTerminalFanSFP = Math.Round(equivalentTerminalSFP, 3)
                                End If
                            End If
                            rd.FanDataCol.Add(fd)
                            'Add the fan details to the system
                            dsmEquivalentSFP.SystemDataCol.Add(rd)
                        Next

                    Case TPDx.tpdxEnums.SystemType.sysFATVAV
                        Dim fatvav As TPDx.sysFATVAV = hvacSystem

                        Dim actualSCR As Double = 0.0
                        Dim terminalFanSFP As Double = 0.0
                        Dim terminalFlowTotal As Double = 0.0
                        Dim floorAreaTotal As Double = 0.0
                        Dim centralAnnualFanEnergy As Double = 0.0
                        Dim terminalFanAnnualFanEnergy As Double = 0.0
                        Dim terminalAnnualFanEnergy As Double = 0.0
                        Dim centralFan As TPD.Fan = Nothing
                        Dim terminalFan As TPD.Fan = Nothing
                        Dim terminalUnitFan As TPD.Fan = Nothing
                        Dim centralSFP As Double = 0.0

                        'Create a new system data object and populate it with system data
                        rd = New SystemData
                        rd.Name = hvacSystem.Name
                        rd.Type = "FATVAV, (SBEM ignores the variable speed fans energy saving and the terminal fan energy for this system.)"

                        'To assess the equivalent SFP of FATVAV system: 
                        'Equivalent terminal fan SFP of FATVAV (dual duct) = [?FTC/(OH ?FAmax  x  ?FA)]/(0.00227 approx.),     where
                        '?FAmax ??Summation of the nominal maximum possible supply air flow rate  in m3/s
                        '?FTC ?Summation of the nominal central terminal unit supply air flow rate in m3/s 
                        'OH ??Annual operating hours
                        'The terminal fan SFP is calculated using the ScER of the overall system
                        'Terminal fan power consumption (W)  E ??(FA x F x SCR)
                        'Terminal fan power consumption (Whr/yr)  E ??(A x FPS x [max(FARlower + SCR(FARupper ?FARLower), FARlower)] x OH x F x SCR)
                        For Each member As TPDx.sysFATVAVMember In hvacSystem.Members
                            Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                            Dim dcvFactor As Double = NCMEquation13(regs.DemandControlType.Coefficient, memberZone.FARlower, memberZone.FARmax)
                            terminalFlowTotal += dcvFactor
                            ' As in the CAV terminal case, only the last member's ActualGroupSCR
                            ' and ActualFPS survive the loop.
                            actualSCR = memberZone.ActualGroupSCR
                            terminalFanSFP = memberZone.ActualFPS
                            floorAreaTotal += memberZone.Area

                            'Get the terminal fan
                            If fans.ContainsKey(member.TerminalFan.GUID) = True Then
                                ' terminalUnitFan keeps its value across passes unless reset. The
                                ' reset after this block stops a zone without a matching terminal
                                ' fan from counting the previous zone's energy again.
                                terminalUnitFan = fans.Item(member.TerminalFan.GUID)
                            End If
                            'Get the terminal fan annual fan energy if terminal fan unit exists
                            If Not terminalUnitFan Is Nothing Then
                                Dim fanResultsArray As Array = terminalUnitFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim fanResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, fanResultsArray)
                                terminalFanAnnualFanEnergy += fanResults.GetAnnualValue
                                'This is the terminal fan annual fan energy for the whole system
                            End If
                            'Clear working variables
                            terminalUnitFan = Nothing
                        Next
                        'Add another property for information only
                        rd.Area &= floorAreaTotal
                        ' As for CAV terminal, this uses the last member's ActualFPS with the
                        ' system's operable hours, over 1000.
                        rd.SBEMAnnualFanEnergy = Math.Round((terminalFanSFP * fatvav.NumOperableHours) / 1000, 3)


                        'Create new fan data object and set the zone name property to unknown as not reported for central
                        fd = New FanData
                        fd.ZoneName = "-"
                        fd.CentralFanSFP = fatvav.FreshAirFan.SFP + fatvav.ExtractFan.SFP
                        fd.TerminalFanSFP = "-"
                        fd.EquivalentTerminalFanSFP = "-"

                        If fans.ContainsKey(fatvav.FreshAirFan.GUID) = True Then
                            centralFan = fans.Item(fatvav.FreshAirFan.GUID)
                        End If
                        If fans.ContainsKey(fatvav.ExtractFan.GUID) = True Then
                            terminalFan = fans.Item(fatvav.ExtractFan.GUID)
                        End If

                        'Get the central fan annual fan energy by summing the fresh air and extract air fan energies
                        If Not centralFan Is Nothing And Not terminalFan Is Nothing Then
                            Dim fanResultsArray As Array = centralFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                            Dim fanResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, fanResultsArray)
                            Dim centralResultsArray As Array = terminalFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                            Dim centralResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, centralResultsArray)
                            ' Terminal-unit energy from the member loop is included here, as for
                            ' CAV terminal, so that loop must run first.
                            centralAnnualFanEnergy = fanResults.GetAnnualValue + centralResults.GetAnnualValue + terminalFanAnnualFanEnergy
                            rd.DSMAnnualFanEnergy = Math.Round(centralAnnualFanEnergy / 1000, 3)

                            ' A zero hour count would give Infinity or NaN, so the equivalent
                            ' central SFP is left unset in that case.
                            If fatvav.NumOperableHours <> 0 Then
                                terminalAnnualFanEnergy = centralAnnualFanEnergy / fatvav.NumOperableHours
                                centralSFP = SFP_NCMEquation9(terminalFlowTotal, actualSCR, terminalAnnualFanEnergy)
                                fd.EquivalentCentralFanSFP = Math.Round(centralSFP, 3)
                            End If
                        End If
                        'Add the terminal fan data to the system
                        rd.FanDataCol.Add(fd)
                        'Add the fan details to the system
                        dsmEquivalentSFP.SystemDataCol.Add(rd)

                    Case TPDx.tpdxEnums.SystemType.sysMixedMode
                        For Each member As TPDx.sysMixedModeMember In hvacSystem.Members

                            Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                            Dim zoneSCR As Double = memberZone.ActualSCR
                            Dim centralSFP As Double = member.FreshAirFan.SFP + member.ExtractFan.SFP
                            Dim terminalFlow As Double = 0.0
                            Dim terminalAnnualFanEnergy As Double = 0.0
                            Dim centralFan As TPD.Fan = Nothing
                            Dim terminalFan As TPD.Fan = Nothing
                            Dim terminalUnitFan As TPD.Fan = Nothing
                            Dim equivalentTerminalSFP As Double = 0.0
                            Dim equivalentCentralSFP As Double = 0.0

                            'Create a new system data object and populate it with system data
                            rd = New SystemData
                            ' As for fancoils, each member zone gets its own SystemData under the
                            ' system name.
                            rd.Name = hvacSystem.Name
                            rd.Type = "Mixed Mode, (SBEM ignores the hours the fans are off/turned down.)"
                            rd.Area = memberZone.Area
                            rd.SBEMAnnualFanEnergy = Math.Round((memberZone.ActualFPS * member.NumOperableHours) / 1000, 3)

                            'Create new fan data object and populate it with data (zone name set for all system categories except CAVR)
                            fd = New FanData
                            fd.ZoneName = memberZone.Name
                            fd.CentralFanSFP = centralSFP
                            fd.TerminalFanSFP = member.TerminalFan.SFP
                            fd.EquivalentCentralFanSFP = centralSFP

                            If fans.ContainsKey(member.FreshAirFan.GUID) = True Then
                                centralFan = fans.Item(member.FreshAirFan.GUID)
                            End If
                            If fans.ContainsKey(member.ExtractFan.GUID) = True Then
                                terminalFan = fans.Item(member.ExtractFan.GUID)
                            End If
                            If fans.ContainsKey(member.TerminalFan.GUID) = True Then
                                terminalUnitFan = fans.Item(member.TerminalFan.GUID)
                            End If

                            ' All three fans must be found, or the row keeps the nominal central
                            ' SFP and no DSM energy.
                            If Not centralFan Is Nothing And Not terminalFan Is Nothing And Not terminalUnitFan Is Nothing Then
                                'Central fan annual fan energy
                                Dim fanResultsArray As Array = centralFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim fanResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, fanResultsArray)
                                'Terminal extract fan annual fan energy
                                Dim terminalResultsArray As Array = terminalFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim terminalResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, terminalResultsArray)
                                'Terminal FA fan annual fan energy
                                Dim centralResultsArray As Array = terminalUnitFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                                Dim centralResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, centralResultsArray)
                                'Total terminal fan annual energy
                                terminalFlow = fanResults.GetAnnualValue + terminalResults.GetAnnualValue + centralResults.GetAnnualValue
                                rd.DSMAnnualFanEnergy = Math.Round(terminalFlow / 1000, 3)

                                If member.NumOperableHours <> 0 Then
                                    terminalAnnualFanEnergy = terminalFlow / member.NumOperableHours
                                    equivalentTerminalSFP = SFP_NCMEquation8(memberZone.FARmax, zoneSCR, centralSFP, terminalAnnualFanEnergy)
                                    ' Same clamp as the fancoil case. The terminal SFP is set to 0
                                    ' before the central SFP is solved again.
                                    If equivalentTerminalSFP < 0 Then
                                        equivalentTerminalSFP = 0
                                        equivalentCentralSFP = SFPCentral_NCMEquation8(memberZone.FARmax, zoneSCR, equivalentTerminalSFP, terminalAnnualFanEnergy)
                                        fd.EquivalentCentralFanSFP = Math.Round(equivalentCentralSFP, 3)
                                    End If
                                    fd.EquivalentTerminalFanSFP = Math.Round(equivalentTerminalSFP, 3)
                                End If
                            End If

                            rd.FanDataCol.Add(fd)
                            'Add the fan details to the system
                            dsmEquivalentSFP.SystemDataCol.Add(rd)
                        Next

                    Case TPDx.tpdxEnums.SystemType.sysVAV
                        Dim vav As TPDx.sysVAV = hvacSystem
                        Dim actualSCR As Double = 0.0
                        Dim terminalFanSFP As Double = 0.0
                        Dim terminalFlowTotal As Double = 0.0
                        Dim floorAreaTotal As Double = 0.0
                        Dim centralAnnualFanEnergy As Double = 0.0
                        Dim terminalAnnualFanEnergy As Double = 0.0
                        Dim centralFan As TPD.Fan = Nothing
                        Dim terminalFan As TPD.Fan = Nothing
                        Dim centralSFP As Double = 0.0

                        'Create a new system data object and populate it with system data
                        rd = New SystemData
                        rd.Name = hvacSystem.Name
                        rd.Type = "VAV, (SBEM ignores the variable speed fans energy saving.)"

                        'To assess the equivalent SFP of VAV system, it can be used similar equation to CAV reheat.
                        'Equivalent terminal fan SFP of VAV system = [?FTC/(OH x AFA x FA)]/(0.00227 approx.), where
                        '?FT ??Summation of VAV terminal box supply air flow rate  in m3/s
                        'AFA ??Activity observed hour
                        'NH ??Annual operating hours
                        'The terminal fan SFP is calculated using the ScER of the overall system
                        'Terminal fan power consumption (W)  E ??(FA x F x SCR)
                        'Terminal fan power consumption (Whr/yr)  E ??(A x FPS x [max(FARlower + SCR(FARupper ?FARLower), FARlower)] x OH x F x SCR)
                        For Each member As TPDx.sysVAVMember In hvacSystem.Members
                            Dim memberZone As Zone = GetZoneByGUID(member.Zone.GUID)
                            Dim dcvFactor As Double = NCMEquation13(regs.DemandControlType.Coefficient, memberZone.FARlower, memberZone.FARmax)
                            terminalFlowTotal += dcvFactor
                            ' As in the CAV terminal case, only the last member's ActualGroupSCR
                            ' and ActualFPS survive the loop.
                            actualSCR = memberZone.ActualGroupSCR
                            terminalFanSFP = memberZone.ActualFPS
                            floorAreaTotal += memberZone.Area
                        Next

                        rd.Area &= floorAreaTotal
                        rd.SBEMAnnualFanEnergy = Math.Round((terminalFanSFP * vav.NumOperableHours) / 1000, 3)

                        'Create new fan data object and set the zone name property to unknown as not reported for central
                        fd = New FanData
                        fd.ZoneName = "-"
                        fd.CentralFanSFP = vav.FreshAirFan.SFP + vav.ExtractFan.SFP
                        fd.TerminalFanSFP = "-"
                        fd.EquivalentTerminalFanSFP = "-"

                        'Get the fresh air and extract fans
                        If fans.ContainsKey(vav.FreshAirFan.GUID) = True Then
                            centralFan = fans.Item(vav.FreshAirFan.GUID)
                        End If
                        If fans.ContainsKey(vav.ExtractFan.GUID) = True Then
                            terminalFan = fans.Item(vav.ExtractFan.GUID)
                        End If

                        'Get the central fan annual fan energy by summing the fresh air and extract air fan energies
                        If Not centralFan Is Nothing And Not terminalFan Is Nothing Then
                            Dim fanResultsArray As Array = centralFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                            Dim fanResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, fanResultsArray)
                            Dim centralResultsArray As Array = terminalFan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                            Dim centralResults As New TPDx.ResultContainer(Me, TPDx.ResultCategoryType.Fans, Nothing, centralResultsArray)
                            ' Unlike CAV terminal and FATVAV, no terminal-unit energy is read or
                            ' added for VAV. The figure is fresh-air plus extract only.
                            centralAnnualFanEnergy = fanResults.GetAnnualValue + centralResults.GetAnnualValue
                            rd.DSMAnnualFanEnergy = Math.Round(centralAnnualFanEnergy / 1000, 3)
                            ' A zero hour count would give Infinity or NaN, so the equivalent
                            ' central SFP is left unset in that case.
                            If vav.NumOperableHours <> 0 Then
                                terminalAnnualFanEnergy = centralAnnualFanEnergy / vav.NumOperableHours
                                centralSFP = SFP_NCMEquation9(terminalFlowTotal, actualSCR, terminalAnnualFanEnergy)
                                fd.EquivalentCentralFanSFP = Math.Round(centralSFP, 3)
                            End If
                        End If
                        rd.FanDataCol.Add(fd)
                        'Add the fan details to the system
                        dsmEquivalentSFP.SystemDataCol.Add(rd)
                    ' Types not listed above also create no SystemData and are left out of the
                    ' file.
                    Case Else
                        'ignore systems of any other type

                End Select

            End If

        Next

        ' Written once, after every system. An exception earlier leaves the file unwritten and
        ' dsmEquivalentSFP holding only the systems processed so far.
        dsmEquivalentSFP.WriteFile(Project.CurrentRun.ActualFileSet)

    End Sub

End Class
