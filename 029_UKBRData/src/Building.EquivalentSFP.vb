' Builds a per-system report that sets SBEM-style fan energy estimates beside simulated fan
' energy, and derives equivalent specific fan powers (SFP) from the simulated results. First,
' every component reachable through the TPD document's plant rooms and electrical groups is
' collected into a map keyed by fan GUID. Next, each HVAC system in the run's template is
' dispatched on its type. Each branch looks up its fans in that map, sums their annual results and
' feeds the averages into the NCM equation helpers. The records go into the run's shared
' EquivalentSFP object, which is cleared at the start and written out once at the end, so the map
' must be filled before any system is processed.
Imports System.Xml.Serialization
Imports CYDAFEN.Generic
Imports CYDAFEN.Interfaces
Imports TPDx
Imports TPDx.tpdxEnums
Imports UKBRData.ExploreResults
Imports dllAirflowDistribution

Partial Public Class Building
    Implements IXmlSerialise
#Region " EQUIVALENT SFP "


    ''' <summary>
    '''  Calculates the equivalent SFP for TVAC (ZVAR,ZVUD,ZVOC) and FCU (ZFCU) systems
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CalculateEquivalentSFP(ByVal tpdDoc As TPD.TPDDoc)
        ' The three counters walk plant rooms, electrical groups and components from index 1 up to
        ' each reported count, which is how the TPD getters are indexed in these loops.
        Dim PRcount, ELGcount, COMPcount As Integer
        ' Keyed by fan GUID so that each system below can go from its design fan references to the
        ' simulated fan objects whose results are read; a fan not reachable through a plant room's
        ' electrical groups never enters the map, and every lookup for it later fails quietly.
        Dim fanList As Dictionary(Of String, TPD.Fan) = New Dictionary(Of String, TPD.Fan)

        ' The run's shared result object is cleared before refilling, so records from an earlier
        ' call do not pile up with this call's; each branch below appends to SystemDataCol and the
        ' final WriteFile persists it.
        Dim equivalentSFP As EquivalentSFP = Project.CurrentRun.DSMEquvalentSFP
        equivalentSFP.ClearData()

        Dim objSysData As SystemData
        Dim FanData As FanData
        Dim PR As TPD.PlantRoom = Nothing
        Dim ELG As TPD.ElectricalGroup = Nothing
        Dim COMP As TPD.SystemComponent = Nothing
        For PRcount = 1 To tpdDoc.EnergyCentre.GetPlantRoomCount
            PR = tpdDoc.EnergyCentre.GetPlantRoom(PRcount)
            For ELGcount = 1 To PR.GetElectricalGroupCount
                ELG = PR.GetElectricalGroup(ELGcount)
                For COMPcount = 1 To ELG.GetComponentCount
                    COMP = ELG.GetComponent(COMPcount)
                    ' If either the conversion to a fan or the Add throws, the exception is
                    ' swallowed and the component is left out. That covers a component that is not
                    ' a fan, and a GUID already in the map, because Dictionary.Add rejects
                    ' duplicate keys. The first fan seen with a given GUID therefore wins.
                    Try
                        Dim compFan As TPD.Fan = COMP
                        fanList.Add(compFan.GUID, compFan)
                    Catch ex As Exception

                    End Try
                Next
            Next
        Next

        ' The loop handles one template system at a time; types not listed in the Select below
        ' fall through it without adding any record.
        For Each sys As HVACSystem In Project.CurrentRun.ActualFileSet.TPDxTemplate.Systems
            If sys Is Nothing Then Continue For
            ' The regulations object supplies the demand-control coefficient that the grouped
            ' branches pass to NCMEquation13 for each zone.
            Dim fuel As BRUKL_System = sys.RegsObject
            Select Case sys.Type
                ' These heating and water system types have empty Case bodies; VB does not fall
                ' through between Case clauses, so none of them produces a record.
                Case SystemType._PSZNC
                Case SystemType._PSZHS
                Case SystemType._CHW
                Case SystemType._HW
                Case SystemType._CDW
                Case SystemType._SHW
                    'heating systems
                Case SystemType._PSZAC
                    'CAV rooftop units
                    For Each mem As sysCAVRooftopMember In sys.Members
                        ' Rooftop units produce one SystemData with a single FanData for each
                        ' member zone, so a system with three members adds three rows.
                        Dim zn As Zone = GetZoneByGUID(mem.Zone.GUID)
                        Dim ZoneSCRactual As Double = zn.ActualSCR
                        Dim ZoneSFPactual As Double = 0
                        Dim ZoneSFPequivalent As Double = 0
                        Dim ventFan, extFan As TPD.Fan

                        objSysData = New SystemData
                        objSysData.Name = sys.Name
                        objSysData.Type = "CAV Rooftop"
                        objSysData.Area = zn.Area
                        ' The SBEM-side estimate is the zone's ActualFPS times the member's
                        ' operable hours, divided by 1000 and rounded to three places; for example
                        ' 1.8 × 2500 / 1000 = 4.5.
                        objSysData.SBEMAnnualFanEnergy = Math.Round(zn.ActualFPS * mem.NumOperableHours / 1000, 3)
                        FanData = New FanData
                        FanData.ZoneName = zn.Name
                        ' The design central SFP is the fresh-air fan SFP plus the extract fan
                        ' SFP, e.g. 1.2 + 0.8 = 2.0, shown beside the equivalent value worked out
                        ' below.
                        FanData.CentralFanSFP = mem.FreshAirFan.SFP + mem.ExtractFan.SFP
                        ' "-" fills the terminal columns because this branch reads no terminal
                        ' fan.
                        FanData.TerminalFanSFP = "-"
                        FanData.EquivalentTerminalFanSFP = "-"

                        ' VB keeps the value of a loop-body local declared without an initializer
                        ' from one pass to the next, so without this reset a member whose fan
                        ' GUIDs are missing from fanList would reuse the previous member's fans.
                        ventFan = Nothing
                        extFan = Nothing

                        If fanList.ContainsKey(mem.FreshAirFan.GUID) Then ventFan = fanList(mem.FreshAirFan.GUID)
                        If fanList.ContainsKey(mem.ExtractFan.GUID) Then extFan = fanList(mem.ExtractFan.GUID)

                        ' Both central fans must have been found; otherwise DSMAnnualFanEnergy and
                        ' EquivalentCentralFanSFP stay unset, but the row is still added. The
                        ' non-short-circuit And is harmless here because both operands are plain
                        ' null checks.
                        If ventFan IsNot Nothing And extFan IsNot Nothing Then

                            ' Each fan's results are read with the same argument set and wrapped
                            ' in a FanPowerZone ResultContainer, so GetAnnualValue yields one
                            ' annual figure per fan; the supply and extract figures are then
                            ' added.
                            Dim results As Array = ventFan.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont0 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results)

                            Dim results1 As Array = extFan.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont1 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results1)
                            ZoneSFPactual = resCont0.GetAnnualValue + resCont1.GetAnnualValue
                            ' The simulated counterpart of SBEMAnnualFanEnergy uses the same
                            ' divide-by-1000 and three-place rounding, e.g. 4,500,000 becomes
                            ' 4500.
                            objSysData.DSMAnnualFanEnergy = Math.Round(ZoneSFPactual / 1000, 3)

                            ' Zero operable hours skip the division, leaving the equivalent
                            ' central SFP unset while the simulated energy above is still
                            ' reported.
                            If mem.NumOperableHours <> 0 Then
                                ' The annual total over operable hours gives the average, e.g.
                                ' 4,500,000 / 2500 = 1800. SFP_NCMEquation9 turns that average,
                                ' with the zone's FARmax and SCR, into the equivalent central SFP.
                                ZoneSFPequivalent = ZoneSFPactual / mem.NumOperableHours
                                FanData.EquivalentCentralFanSFP = Math.Round(SFP_NCMEquation9(zn.FARmax, ZoneSCRactual, ZoneSFPequivalent), 3)
                            End If

                        End If

                        ' The row is added whether or not the fans were found, so each member zone
                        ' appears once in the report.
                        objSysData.FanDataCol.Add(FanData)
                        equivalentSFP.SystemDataCol.Add(objSysData)
                    Next
                Case SystemType._CAVT
                    'CAV Terminal units
                    Dim caverm As sysCAVTerminal = sys
                    ' CAV terminal systems produce one record per system, not per zone; the zone
                    ' data below are gathered across all members before any SFP is worked out.
                    Dim ZoneSCRactual As Double = 0
                    Dim ZoneSFPactual As Double = 0
                    Dim SumAreaFAR As Double = 0
                    Dim Area As Double = 0
                    Dim TotalFanPower As Double = 0
                    Dim TerminalFanPowerannual As Double = 0
                    Dim AnnualAverageSFP As Double = 0
                    Dim ventFan As TPD.Fan = Nothing
                    Dim extFan As TPD.Fan = Nothing
                    Dim term As TPD.Fan = Nothing
                    Dim TerminalFanPowerCoefficient As Double = 0
                    'Create new Equivalent SFP object
                    objSysData = New SystemData
                    objSysData.Name = caverm.Name
                    objSysData.Type = "CAV Terminal, (SBEM ignores the terminal fan energy for this system.)"
                    For Each mem As sysCAVTerminalMember In sys.Members
                        Dim zn As Zone = GetZoneByGUID(mem.Zone.GUID)
                        ' NCMEquation13 turns the demand-control coefficient and the zone's
                        ' FARlower and FARmax into one coefficient per zone. Their running sum,
                        ' SumAreaFAR, later takes the place of a single zone's FARmax in
                        ' SFP_NCMEquation9.
                        Dim FanEnergyCoefficient As Double = NCMEquation13(fuel.DemandControlType.Coefficient, zn.FARlower, zn.FARmax)
                        SumAreaFAR += FanEnergyCoefficient
                        ' Both values are overwritten on each pass, so after the loop they hold
                        ' the last member's SCR and FPS, or stay 0 when the system has no members;
                        ' those are the values used in the SBEM estimate and Equation 9.
                        ZoneSCRactual = zn.ActualGroupSCR
                        ZoneSFPactual = zn.ActualFPS
                        Area += zn.Area
                        ' Terminal fan results are summed over all members whose terminal fan GUID
                        ' is in fanList; members without a match add nothing.
                        If fanList.ContainsKey(mem.TerminalFan.GUID) Then term = fanList(mem.TerminalFan.GUID)
                        If term IsNot Nothing Then
                            Dim results3 As Array = term.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont3 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results3)
                            TerminalFanPowerannual += resCont3.GetAnnualValue
                        End If
                        ' Resetting term stops the next member, if its terminal fan is missing
                        ' from fanList, from adding this member's fan power again.
                        term = Nothing
                    Next
                    objSysData.Area &= Area
                    ' The SBEM estimate multiplies the last member's ActualFPS by the system-level
                    ' operable hours, e.g. 1.5 × 3000 / 1000 = 4.5.
                    objSysData.SBEMAnnualFanEnergy = Math.Round(ZoneSFPactual * (caverm.NumOperableHours) / 1000, 3)
                    FanData = New FanData
                    FanData.ZoneName = "-"
                    FanData.CentralFanSFP = caverm.FreshAirFan.SFP + caverm.ExtractFan.SFP 'CAV terminal doesn't have terminal fans, therefore the fan power group can be either the supply or extract fan for CAV terminal and VAV systems at central plant and the category can be either room heating or room cooling, because the power is the same for central SFP level
                    FanData.TerminalFanSFP = "-"
                    FanData.EquivalentTerminalFanSFP = "-"

                    If fanList.ContainsKey(caverm.FreshAirFan.GUID) Then ventFan = fanList(caverm.FreshAirFan.GUID)
                    If fanList.ContainsKey(caverm.ExtractFan.GUID) Then extFan = fanList(caverm.ExtractFan.GUID)

                    ' The terminal power gathered in the member loop is used only inside this
                    ' block, so if either central fan is missing, the terminal energy is not
                    ' reported either.
                    If ventFan IsNot Nothing And extFan IsNot Nothing Then

                        Dim results As Array = ventFan.GetResultsData(0, 0, 9, 1, 8760)
                        Dim resCont0 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results)

                        Dim results1 As Array = extFan.GetResultsData(0, 0, 9, 1, 8760)
                        Dim resCont1 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results1)

                        ' The simulated total adds supply, extract and all terminal fans, e.g.
                        ' 3,000,000 + 1,500,000 + 500,000 = 5,000,000, which is reported as 5000.
                        TotalFanPower = resCont0.GetAnnualValue + resCont1.GetAnnualValue + TerminalFanPowerannual
                        objSysData.DSMAnnualFanEnergy = Math.Round(TotalFanPower / 1000, 3)
                        If caverm.NumOperableHours <> 0 Then
                            AnnualAverageSFP = TotalFanPower / caverm.NumOperableHours
                            ' The average over the system's operable hours goes through Equation 9
                            ' with the summed zone coefficients; e.g. 5,000,000 / 2500 gives an
                            ' average of 2000.
                            TerminalFanPowerCoefficient = SFP_NCMEquation9(SumAreaFAR, ZoneSCRactual, AnnualAverageSFP)
                            FanData.EquivalentCentralFanSFP = Math.Round(TerminalFanPowerCoefficient, 3)
                        End If
                    End If

                    objSysData.FanDataCol.Add(FanData)
                    equivalentSFP.SystemDataCol.Add(objSysData)
                Case SystemType._VAVH
                    'Reheat systems
                    Dim reheat As sysCAVReheat = sys

                    ' The reheat branch follows the CAV terminal pattern of one record per system
                    ' with coefficients summed over zones, but reads only the two central fans.
                    Dim ZoneSCRactual As Double = 0
                    Dim SumAreaFAR As Double = 0
                    Dim ZoneFanPowerannual As Double = 0
                    Dim AnnualAverageSFP As Double = 0
                    Dim ventFan As TPD.Fan = Nothing
                    Dim extFan As TPD.Fan = Nothing
                    Dim ZoneSFPactual As Double = 0
                    Dim Area As Double = 0

                    objSysData = New SystemData
                    objSysData.Name = reheat.Name
                    objSysData.Type = "CAV Reheat"

                    For Each mem As sysCAVReheatMember In sys.Members
                        Dim zn As Zone = GetZoneByGUID(mem.Zone.GUID)
                        Dim FanEnergyCoefficient As Double = NCMEquation13(fuel.DemandControlType.Coefficient, zn.FARlower, zn.FARmax)
                        SumAreaFAR += FanEnergyCoefficient
                        ' As in the other grouped branches, the last member's SCR and FPS survive
                        ' the loop and feed both the SBEM estimate and Equation 9.
                        ZoneSCRactual = zn.ActualGroupSCR
                        ZoneSFPactual = zn.ActualFPS
                        Area += zn.Area
                    Next

                    objSysData.Area &= Area
                    objSysData.SBEMAnnualFanEnergy = Math.Round(ZoneSFPactual * (reheat.NumOperableHours) / 1000, 3)
                    FanData = New FanData
                    FanData.ZoneName = "-"
                    FanData.CentralFanSFP = reheat.FreshAirFan.SFP + reheat.ExtractFan.SFP
                    FanData.TerminalFanSFP = "-"
                    FanData.EquivalentTerminalFanSFP = "-"

                    If fanList.ContainsKey(reheat.FreshAirFan.GUID) Then ventFan = fanList(reheat.FreshAirFan.GUID)
                    If fanList.ContainsKey(reheat.ExtractFan.GUID) Then extFan = fanList(reheat.ExtractFan.GUID)


                    ' Both central fans must be found before any simulated energy or equivalent
                    ' SFP is recorded; otherwise the row carries only the design and SBEM values.
                    If ventFan IsNot Nothing And extFan IsNot Nothing Then

                        Dim results As Array = ventFan.GetResultsData(0, 0, 9, 1, 8760)
                        Dim resCont0 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results)

                        Dim results1 As Array = extFan.GetResultsData(0, 0, 9, 1, 8760)
                        Dim resCont1 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results1)
                        ZoneFanPowerannual = resCont0.GetAnnualValue + resCont1.GetAnnualValue
                        objSysData.DSMAnnualFanEnergy = Math.Round(ZoneFanPowerannual / 1000, 3)

                        If reheat.NumOperableHours <> 0 Then
                            ' For example 3,600,000 over 3000 operable hours gives an average of
                            ' 1200, which goes through Equation 9 with SumAreaFAR.
                            AnnualAverageSFP = ZoneFanPowerannual / reheat.NumOperableHours
                            FanData.EquivalentCentralFanSFP = Math.Round(SFP_NCMEquation9(SumAreaFAR, ZoneSCRactual, AnnualAverageSFP), 3)
                        End If

                    End If
                    objSysData.FanDataCol.Add(FanData)
                    equivalentSFP.SystemDataCol.Add(objSysData)
                Case SystemType._FC
                    'Fancoils
                    For Each mem As sysFancoilMember In sys.Members

                        'Get the zone
                        Dim zn As Zone = GetZoneByGUID(mem.Zone.GUID)

                        'Get the zone SCR
                        Dim modSCRP As Double = zn.ActualSCR

                        'Get the central SFP
                        Dim centralSFP As Double

                        ' The design central SFP serves three roles: it is shown as is, it is the
                        ' starting equivalent central SFP, and it is the central input Equation 8
                        ' uses to solve for the terminal part.
                        centralSFP = mem.FreshAirFan.SFP + mem.ExtractFan.SFP

                        ' These locals are given initial values, so each member starts from zero
                        ' and Nothing rather than from the previous member's values.
                        Dim allFanCentralPowerAnnual As Double = 0
                        Dim allFanSFP As Double = 0
                        Dim ventFan As TPD.Fan = Nothing
                        Dim extFan As TPD.Fan = Nothing
                        Dim term As TPD.Fan = Nothing
                        Dim terminalFanSFP As Double = 0
                        Dim equivalentCentralFanSFP As Double = 0

                        'Create new Equivalent SFP object
                        objSysData = New SystemData
                        objSysData.Name = sys.Name
                        objSysData.Type = "Fancoil, (SBEM ignores the hours the fans are off/turned down.)"
                        objSysData.Area = zn.Area
                        ' The per-zone SBEM estimate is ActualFPS times the member's operable
                        ' hours over 1000, e.g. 0.9 × 4000 / 1000 = 3.6.
                        objSysData.SBEMAnnualFanEnergy = Math.Round(zn.ActualFPS * mem.NumOperableHours / 1000, 3)
                        FanData = New FanData
                        FanData.ZoneName = zn.Name
                        FanData.CentralFanSFP = centralSFP
                        FanData.TerminalFanSFP = mem.TerminalFan.SFP
                        ' The equivalent central SFP stays equal to the design value unless
                        ' Equation 8 below yields a negative terminal SFP.
                        FanData.EquivalentCentralFanSFP = centralSFP

                        If fanList.ContainsKey(mem.FreshAirFan.GUID) Then ventFan = fanList(mem.FreshAirFan.GUID)
                        If fanList.ContainsKey(mem.ExtractFan.GUID) Then extFan = fanList(mem.ExtractFan.GUID)
                        If fanList.ContainsKey(mem.TerminalFan.GUID) Then term = fanList(mem.TerminalFan.GUID)

                        ' Fan coils need all three fans (supply, extract and terminal) before the
                        ' simulated total and the equivalent split can be worked out.
                        If ventFan IsNot Nothing And extFan IsNot Nothing And term IsNot Nothing Then


                            Dim results As Array = ventFan.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont0 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results)


                            Dim results2 As Array = extFan.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont2 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results2)


                            Dim results3 As Array = term.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont3 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results3)

                            allFanCentralPowerAnnual = resCont0.GetAnnualValue + resCont2.GetAnnualValue + resCont3.GetAnnualValue 'This is the real totals fan power in the year
                            ' The reported simulated energy includes the terminal fan, unlike the
                            ' rooftop branch.
                            objSysData.DSMAnnualFanEnergy = Math.Round(allFanCentralPowerAnnual / 1000, 3)

                            If mem.NumOperableHours <> 0 Then
                                allFanSFP = allFanCentralPowerAnnual / mem.NumOperableHours 'Annual average SFP (all Fan Power divided by the number of operational hours)
                                ' SFP_NCMEquation8 takes FARmax, SCR, the design central SFP and
                                ' the all-fan average, and returns the terminal SFP the code
                                ' records as equivalent.
                                terminalFanSFP = SFP_NCMEquation8(zn.FARmax, modSCRP, centralSFP, allFanSFP)
                                ' A negative terminal SFP means the design central part alone
                                ' already exceeds the simulated average. The terminal part is then
                                ' clamped to 0 and the central part is solved again with the
                                ' inverse helper, so the whole average is attributed to the
                                ' central fans; e.g. a result of -0.3 becomes 0.
                                If terminalFanSFP < 0 Then
                                    terminalFanSFP = 0
                                    equivalentCentralFanSFP = SFPCentral_NCMEquation8(zn.FARmax, modSCRP, terminalFanSFP, allFanSFP)
                                    FanData.EquivalentCentralFanSFP = Math.Round(equivalentCentralFanSFP, 3)
                                End If
                                ' The terminal value is written whether or not it was clamped;
                                ' when it was not, the equivalent central SFP keeps the design
                                ' value set earlier.
                                FanData.EquivalentTerminalFanSFP = Math.Round(terminalFanSFP, 3)
                            End If
                        End If

                        objSysData.FanDataCol.Add(FanData)
                        equivalentSFP.SystemDataCol.Add(objSysData)
                    Next
                Case SystemType._FCHO
                    'Fancoils heating only
                    For Each mem As sysFancoilHeatingOnlyMember In sys.Members

                        'Get the zone
                        Dim zn As Zone = GetZoneByGUID(mem.Zone.GUID)

                        'Get the zone SCR
                        Dim modSCRP As Double = zn.ActualSCR

                        'Get the central SFP
                        Dim centralSFP As Double

                        ' The heating-only fan coil branch repeats the fan coil steps for a
                        ' different member type and label: a design central SFP, a per-zone SBEM
                        ' estimate, three fans required, and Equation 8 with clamping at zero.
                        centralSFP = mem.FreshAirFan.SFP + mem.ExtractFan.SFP

                        Dim allFanCentralPowerAnnual As Double = 0
                        Dim allFanSFP As Double = 0
                        Dim ventFan As TPD.Fan = Nothing
                        Dim extFan As TPD.Fan = Nothing
                        Dim term As TPD.Fan = Nothing
                        Dim terminalFanSFP As Double = 0
                        Dim equivalentCentralFanSFP As Double = 0

                        'Create new Equivalent SFP object
                        objSysData = New SystemData
                        objSysData.Name = sys.Name
                        objSysData.Type = "Fancoil Heating Only, (SBEM ignores the hours the fans are off/turned down.)"
                        objSysData.Area = zn.Area
                        objSysData.SBEMAnnualFanEnergy = Math.Round(zn.ActualFPS * mem.NumOperableHours / 1000, 3)
                        FanData = New FanData
                        FanData.ZoneName = zn.Name
                        FanData.CentralFanSFP = centralSFP
                        FanData.TerminalFanSFP = mem.TerminalFan.SFP
                        FanData.EquivalentCentralFanSFP = centralSFP

                        If fanList.ContainsKey(mem.FreshAirFan.GUID) Then ventFan = fanList(mem.FreshAirFan.GUID)
                        If fanList.ContainsKey(mem.ExtractFan.GUID) Then extFan = fanList(mem.ExtractFan.GUID)
                        If fanList.ContainsKey(mem.TerminalFan.GUID) Then term = fanList(mem.TerminalFan.GUID)

                        ' Without all three fans, the row keeps the design central SFP as its
                        ' equivalent and has no equivalent terminal value.
                        If ventFan IsNot Nothing And extFan IsNot Nothing And term IsNot Nothing Then

                            Dim results As Array = ventFan.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont0 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results)

                            Dim results2 As Array = extFan.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont2 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results2)

                            Dim results3 As Array = term.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont3 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results3)


                            allFanCentralPowerAnnual = resCont0.GetAnnualValue + resCont2.GetAnnualValue + resCont3.GetAnnualValue 'This is the real totals fan power in the year
                            objSysData.DSMAnnualFanEnergy = Math.Round(allFanCentralPowerAnnual / 1000, 3)

                            If mem.NumOperableHours <> 0 Then
                                allFanSFP = allFanCentralPowerAnnual / mem.NumOperableHours 'Annual average SFP (all Fan Power divided by the number of operational hours)
                                terminalFanSFP = SFP_NCMEquation8(zn.FARmax, modSCRP, centralSFP, allFanSFP)
                                ' The same clamp as in the fan coil branch applies: a negative
                                ' terminal SFP becomes 0, and the central part is solved again
                                ' from the all-fan average.
                                If terminalFanSFP < 0 Then
                                    terminalFanSFP = 0
                                    equivalentCentralFanSFP = SFPCentral_NCMEquation8(zn.FARmax, modSCRP, terminalFanSFP, allFanSFP)
                                    FanData.EquivalentCentralFanSFP = Math.Round(equivalentCentralFanSFP, 3)
                                End If
                                FanData.EquivalentTerminalFanSFP = Math.Round(terminalFanSFP, 3)
                            End If
                        End If

                        objSysData.FanDataCol.Add(FanData)
                        equivalentSFP.SystemDataCol.Add(objSysData)
                    Next
                Case SystemType._VAVT
                    'FATVAV
                    Dim fatvav As sysFATVAV = sys
                    ' The FATVAV branch mirrors the CAV terminal branch: one record per system,
                    ' NCMEquation13 coefficients summed over zones, terminal fan power summed over
                    ' members, and the last member's SCR and FPS kept.
                    Dim ZoneSCRactual As Double = 0
                    Dim ZoneSFPactual As Double = 0
                    Dim SumAreaFAR As Double = 0
                    Dim Area As Double = 0
                    Dim TotalFanPower As Double = 0
                    Dim TerminalFanPowerannual As Double = 0
                    Dim AnnualAverageSFP As Double = 0
                    Dim fan_vent As TPD.Fan = Nothing
                    Dim fan_ext As TPD.Fan = Nothing
                    Dim term As TPD.Fan = Nothing
                    Dim TerminalFanPowerCoefficient As Double = 0


                    objSysData = New SystemData
                    objSysData.Name = fatvav.Name
                    objSysData.Type = "FATVAV, (SBEM ignores the variable speed fans energy saving and the terminal fan energy for this system.)"

                    For Each mem As sysFATVAVMember In sys.Members
                        Dim zn As Zone = GetZoneByGUID(mem.Zone.GUID)
                        Dim FanEnergyCoefficient As Double = NCMEquation13(fuel.DemandControlType.Coefficient, zn.FARlower, zn.FARmax)
                        SumAreaFAR += FanEnergyCoefficient
                        ZoneSCRactual = zn.ActualGroupSCR
                        ZoneSFPactual = zn.ActualFPS
                        Area += zn.Area

                        ' Only members whose terminal fan GUID is in fanList add to the terminal
                        ' total; term is cleared after each member so a miss cannot reuse the
                        ' previous fan.
                        If fanList.ContainsKey(mem.TerminalFan.GUID) Then term = fanList(mem.TerminalFan.GUID)
                        If term IsNot Nothing Then
                            Dim results3 As Array = term.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont3 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results3)
                            TerminalFanPowerannual += resCont3.GetAnnualValue
                        End If
                        term = Nothing
                    Next

                    objSysData.Area &= Area
                    objSysData.SBEMAnnualFanEnergy = Math.Round(ZoneSFPactual * (fatvav.NumOperableHours) / 1000, 3)
                    FanData = New FanData
                    FanData.ZoneName = "-"
                    FanData.CentralFanSFP = fatvav.FreshAirFan.SFP + fatvav.ExtractFan.SFP 'Primary ventilation fan power group can be the supply or the extract for AHU VAV and VAV variable speed fan systems and the category can be the room heating for AHU VAV and VAV variable speed fan systems and room cooling for VAV systems, because the power is the same for central SFP level
                    FanData.TerminalFanSFP = "-"
                    FanData.EquivalentTerminalFanSFP = "-"

                    If fanList.ContainsKey(fatvav.FreshAirFan.GUID) Then fan_vent = fanList(fatvav.FreshAirFan.GUID)
                    If fanList.ContainsKey(fatvav.ExtractFan.GUID) Then fan_ext = fanList(fatvav.ExtractFan.GUID)

                    ' The summed terminal power counts only when both central fans are found,
                    ' because the total and the Equation 9 result are both computed inside this
                    ' block.
                    If fan_vent IsNot Nothing And fan_ext IsNot Nothing Then
                        Dim results As Array = fan_vent.GetResultsData(0, 0, 9, 1, 8760)
                        Dim resCont0 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results)

                        Dim results1 As Array = fan_ext.GetResultsData(0, 0, 9, 1, 8760)
                        Dim resCont1 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results1)

                        TotalFanPower = resCont0.GetAnnualValue + resCont1.GetAnnualValue + TerminalFanPowerannual
                        objSysData.DSMAnnualFanEnergy = Math.Round(TotalFanPower / 1000, 3)
                        If fatvav.NumOperableHours <> 0 Then
                            AnnualAverageSFP = TotalFanPower / fatvav.NumOperableHours
                            ' For example a total of 6,000,000 over 3000 operable hours gives an
                            ' average of 2000, which goes through Equation 9 with the summed
                            ' coefficients.
                            TerminalFanPowerCoefficient = SFP_NCMEquation9(SumAreaFAR, ZoneSCRactual, AnnualAverageSFP)
                            FanData.EquivalentCentralFanSFP = Math.Round(TerminalFanPowerCoefficient, 3)
                        End If
                    End If
                    objSysData.FanDataCol.Add(FanData)
                    equivalentSFP.SystemDataCol.Add(objSysData)
                Case SystemType._VAVMM
                    'Mixed Mode
                    For Each mem As sysMixedModeMember In sys.Members

                        'Get the zone
                        Dim zn As Zone = GetZoneByGUID(mem.Zone.GUID)

                        'Get the zone SCR
                        Dim modSCRP As Double = zn.ActualSCR

                        'Get the central SFP
                        Dim centralSFP As Double

                        ' The mixed-mode branch repeats the per-zone fan coil method: design
                        ' central SFP from fresh-air plus extract, terminal SFP solved with
                        ' Equation 8, and clamping at zero with the central part recomputed.
                        centralSFP = mem.FreshAirFan.SFP + mem.ExtractFan.SFP

                        Dim allFanCentralPowerAnnual As Double = 0
                        Dim allFanSFP As Double = 0
                        Dim ventFan As TPD.Fan = Nothing
                        Dim extFan As TPD.Fan = Nothing
                        Dim term As TPD.Fan = Nothing
                        Dim terminalFanSFP As Double = 0
                        Dim equivalentCentralFanSFP As Double = 0

                        'Create new Equivalent SFP object
                        objSysData = New SystemData
                        objSysData.Name = sys.Name
                        objSysData.Type = "Mixed Mode, (SBEM ignores the hours the fans are off/turned down.)"
                        objSysData.Area = zn.Area
                        objSysData.SBEMAnnualFanEnergy = Math.Round(zn.ActualFPS * mem.NumOperableHours / 1000, 3)
                        FanData = New FanData
                        FanData.ZoneName = zn.Name
                        FanData.CentralFanSFP = centralSFP
                        FanData.TerminalFanSFP = mem.TerminalFan.SFP
                        FanData.EquivalentCentralFanSFP = centralSFP

                        If fanList.ContainsKey(mem.FreshAirFan.GUID) Then ventFan = fanList(mem.FreshAirFan.GUID)
                        If fanList.ContainsKey(mem.ExtractFan.GUID) Then extFan = fanList(mem.ExtractFan.GUID)
                        If fanList.ContainsKey(mem.TerminalFan.GUID) Then term = fanList(mem.TerminalFan.GUID)

                        ' All three fans must be found; otherwise only the design and SBEM values
                        ' are reported for the zone.
                        If ventFan IsNot Nothing And extFan IsNot Nothing And term IsNot Nothing Then

                            Dim results As Array = ventFan.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont0 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results)

                            Dim results2 As Array = extFan.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont2 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results2)

                            Dim results3 As Array = term.GetResultsData(0, 0, 9, 1, 8760)
                            Dim resCont3 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results3)


                            allFanCentralPowerAnnual = resCont0.GetAnnualValue + resCont2.GetAnnualValue + resCont3.GetAnnualValue 'This is the real totals fan power in the year
                            objSysData.DSMAnnualFanEnergy = Math.Round(allFanCentralPowerAnnual / 1000, 3)

                            If mem.NumOperableHours <> 0 Then
                                allFanSFP = allFanCentralPowerAnnual / mem.NumOperableHours 'Annual average SFP (all Fan Power divided by the number of operational hours)
                                ' Equation 8 uses the zone's own FARmax and SCR, unlike the
                                ' grouped branches, which use summed coefficients and the last
                                ' member's SCR.
                                terminalFanSFP = SFP_NCMEquation8(zn.FARmax, modSCRP, centralSFP, allFanSFP)
                                If terminalFanSFP < 0 Then
                                    terminalFanSFP = 0
                                    equivalentCentralFanSFP = SFPCentral_NCMEquation8(zn.FARmax, modSCRP, terminalFanSFP, allFanSFP)
                                    FanData.EquivalentCentralFanSFP = Math.Round(equivalentCentralFanSFP, 3)
                                End If
                                FanData.EquivalentTerminalFanSFP = Math.Round(terminalFanSFP, 3)
                            End If
                        End If

                        objSysData.FanDataCol.Add(FanData)
                        equivalentSFP.SystemDataCol.Add(objSysData)
                    Next
                Case SystemType._VAV
                    'VAV
                    Dim vav As sysVAV = sys
                    ' The VAV branch follows the reheat pattern: one record per system, zone
                    ' coefficients summed, only the central supply and extract fans read, and the
                    ' last member's SCR and FPS used.
                    Dim ZoneSCRactual As Double = 0
                    Dim ZoneSFPactual As Double = 0
                    Dim SumAreaFAR As Double = 0
                    Dim Area As Double = 0
                    Dim ZoneFanPowerannual As Double = 0
                    Dim AnnualAverageSFP As Double = 0
                    Dim fan_vent As TPD.Fan = Nothing
                    Dim fan_ext As TPD.Fan = Nothing
                    Dim ZoneSFPequivalent As Double = 0


                    objSysData = New SystemData
                    objSysData.Name = vav.Name
                    objSysData.Type = "VAV, (SBEM ignores the variable speed fans energy saving.)"

                    For Each mem As sysVAVMember In sys.Members
                        Dim zn As Zone = GetZoneByGUID(mem.Zone.GUID)
                        Dim FanEnergyCoefficient As Double = NCMEquation13(fuel.DemandControlType.Coefficient, zn.FARlower, zn.FARmax)
                        SumAreaFAR += FanEnergyCoefficient
                        ' These values come only from the last member iterated, so member order
                        ' decides which zone's SCR and FPS reach the SBEM estimate and Equation 9.
                        ZoneSCRactual = zn.ActualGroupSCR
                        ZoneSFPactual = zn.ActualFPS
                        Area += zn.Area
                    Next

                    objSysData.Area &= Area
                    objSysData.SBEMAnnualFanEnergy = Math.Round(ZoneSFPactual * (vav.NumOperableHours) / 1000, 3)
                    FanData = New FanData
                    FanData.ZoneName = "-"
                    FanData.CentralFanSFP = vav.FreshAirFan.SFP + vav.ExtractFan.SFP 'VAV variable speed fan systems at central plant supply vental fan power group can be the supply or the extract fan and the fan power group and fan power category can be the room heating as the power in both groups and category is the same
                    FanData.TerminalFanSFP = "-"
                    FanData.EquivalentTerminalFanSFP = "-"

                    If fanList.ContainsKey(vav.FreshAirFan.GUID) Then fan_vent = fanList(vav.FreshAirFan.GUID)
                    If fanList.ContainsKey(vav.ExtractFan.GUID) Then fan_ext = fanList(vav.ExtractFan.GUID)

                    ' Without both central fans, DSMAnnualFanEnergy and EquivalentCentralFanSFP
                    ' stay unset while the row is still added.
                    If fan_vent IsNot Nothing And fan_ext IsNot Nothing Then
                        Dim results As Array = fan_vent.GetResultsData(0, 0, 9, 1, 8760)
                        Dim resCont0 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results)

                        Dim results1 As Array = fan_ext.GetResultsData(0, 0, 9, 1, 8760)
                        Dim resCont1 As New ResultContainer(Me, ResultCategoryType.FanPowerZone, Nothing, results1)
                        ZoneFanPowerannual = resCont0.GetAnnualValue + resCont1.GetAnnualValue
                        objSysData.DSMAnnualFanEnergy = Math.Round(ZoneFanPowerannual / 1000, 3)
                        If vav.NumOperableHours <> 0 Then
                            AnnualAverageSFP = ZoneFanPowerannual / vav.NumOperableHours
                            ' For example 4,800,000 over 2400 operable hours gives an average of
                            ' 2000, which goes through Equation 9 with SumAreaFAR and the last
                            ' member's SCR.
                            ZoneSFPequivalent = SFP_NCMEquation9(SumAreaFAR, ZoneSCRactual, AnnualAverageSFP)
                            FanData.EquivalentCentralFanSFP = Math.Round(ZoneSFPequivalent, 3)
                        End If
                    End If
                    objSysData.FanDataCol.Add(FanData)
                    equivalentSFP.SystemDataCol.Add(objSysData)
            End Select
        Next

        ' The collected records are written to the run's actual file set once, after every system
        ' has been processed, so the output reflects the whole collection built by this call.
        equivalentSFP.WriteFile(Project.CurrentRun.ActualFileSet)
    End Sub

#End Region

End Class
