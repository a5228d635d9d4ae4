''' <summary>
''' Produces the auxiliary calculation report. GenerateAuxReportObjects combines, for each template
''' zone that has a system, the zone's results, the system's regulation data and its activity hours
''' into one row keyed by zone GUID. The report method binds each row to a single data source.
''' Per-area values are divided by zone area, except the actual fan power of grouped system types,
''' which uses the summed area of every zone in that system. Those group areas are cached per system
''' GUID across zones.
''' </summary>
Public Class AuxReportGenerator
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)

    End Sub

    Public Sub GenerateAuxiliaryCalculationReport(ByVal run As UKBRData2021.Run)
        ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.rtAuxCalc)
        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objAuxCalc")

        ReportView.ReportViewer.LocalReport.DisplayName = "Auxiliary Calculation Report"

        Dim auxObjs As Dictionary(Of String, CYDAFEN.ReportGenerator.objAuxCalc2021) = GenerateAuxReportObjects(run)

        For Each kvp As KeyValuePair(Of String, CYDAFEN.ReportGenerator.objAuxCalc2021) In auxObjs
            ReportView.AddDataSourceItem(1, kvp.Value)
        Next

        ReportView.AddParameter("FileName", run.Parent.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", run.RunDirectory)

    End Sub

    ''' <summary>
    ''' Zones come from run.Parent.CurrentRun's actual file set, not from run itself; run is used
    ''' only to reach its parent project, building and special-case rule.
    ''' </summary>
    Public Shared Function GenerateAuxReportObjects(ByVal run As UKBRData2021.Run) As Dictionary(Of String, CYDAFEN.ReportGenerator.objAuxCalc2021)
        Dim result As New Dictionary(Of String, CYDAFEN.ReportGenerator.objAuxCalc2021)
        ' Caches the summed member area per system GUID, so each grouped system's members are
        ' summed once however many of its zones are visited.
        Dim groupAreas As New Dictionary(Of String, Double)
        For Each tZone As TPDx2021.Zone In run.Parent.CurrentRun.ActualFileSet.TPDxTemplate.Zones
            ' Zones with no system produce no row at all.
            If tZone.System IsNot Nothing Then
                Dim zone As UKBRData2021.Zone = run.Parent.Building.GetZoneByGUID(tZone.GUID)
                Dim tMember As TPDx2021.HVACSystemMember = tZone.System.FindMemberByGUID(tZone.GUID)

                ' CType requires RegsObject to be a BRUKL_System or Nothing; any other type throws
                ' an InvalidCastException.
                Dim tBRUKL_System As TPDx2021.BRUKL_System = CType(tZone.System.RegsObject, TPDx2021.BRUKL_System)

                Dim ppd As Double = 0
                Dim dhw As Integer = 0, hw As Integer = 0

                Dim sys_group_area As Double = 0.0, first As Boolean
                Dim HHEU As UKBRData2021.HelperClasses.Sys_Heat_T_Hours
                Dim zone_actual_fps_share As Double
                ' Annual hours come from the zone's activity; with no lookup entry the hours are
                ' 0, and the same count fills both notional and actual hours.
                HHEU = UKBRData2021.Project.Sys_Heat_T_HoursLookupv2021(zone.ActivityID)
                If HHEU IsNot Nothing Then
                    dhw = HHEU.GetAnnualHours
                Else
                    dhw = 0
                End If

                hw = dhw

                ' Notional pump power density depends on ventilation: 0 for natural, 0.3 for
                ' mechanical, 0.9 with heat recovery; any other value leaves ppd at 0.
                Select Case tBRUKL_System.HVACType.GetPumpPowerType()
                    Case TPDx2021.enumPumpPower.Naturally_Ventilated
                        ppd = 0.0#
                    Case TPDx2021.enumPumpPower.Mechanically_Ventilated
                        ppd = 0.3#
                    Case TPDx2021.enumPumpPower.Mechanically_Ventilated_With_Heat_Recovery
                        ppd = 0.9#
                End Select
                'special case - applied to systems constructed on site using ductwork
                run.Parent.HeatingOnlyTopLitException(tZone.System.Type, _
                                            zone.ActivityID, _
                                            ppd)

                sys_group_area = 0.0


                ' These grouped types share fan power across all member zones; every other type is
                ' handled per zone with a share of 1.
                Select Case tZone.System.Type
                    Case TPDx2021.tpdxEnums.SystemType.Warm_Air_Heating_System_With_Central_Heating_And_Hot_Water,
                        TPDx2021.tpdxEnums.SystemType.Warm_Air_Heating_System_Without_Central_Heating_And_Hot_Water,
                        TPDx2021.tpdxEnums.SystemType.Warm_Air_Heating_System_Without_Central_Heating_But_With_Hot_Water,
                        TPDx2021.tpdxEnums.SystemType.Warm_Air_Heating_System_With_Central_Heating_But_Without_Hot_Water,
                        TPDx2021.tpdxEnums.SystemType.Split_Or_Multi_Split_System,
                        TPDx2021.tpdxEnums.SystemType.Packaged_Cooling_System,
                        TPDx2021.tpdxEnums.SystemType.Fan_Coil_System_With_Central_System,
                        TPDx2021.tpdxEnums.SystemType.Sealed_Variable_Refrigerant_Volumne_With_Heat_Pump_Air_To_Air,
                        TPDx2021.tpdxEnums.SystemType.Multi_Split

                        'get system group area
                        first = True
                        sys_group_area = 0.0
                        If groupAreas.ContainsKey(tZone.System.GUID) Then
                            sys_group_area = groupAreas(tZone.System.GUID)
                        Else
                            For Each mem As TPDx2021.HVACSystemMember In tZone.System.Members
                                sys_group_area += mem.Zone.Area
                            Next
                            groupAreas.Add(tZone.System.GUID, sys_group_area)
                        End If
                        ' Example: a 50 m² zone in a system whose members total 200 m² gives a
                        ' share of 0.25. A zero group area gives Infinity or NaN, not an
                        ' exception, since these are Double divisions.
                        zone_actual_fps_share = (zone.Area / sys_group_area)

                    Case Else
                        first = False
                        zone_actual_fps_share = 1.0
                End Select


                ' Notional, reference and extract fan powers are divided by zone area. Reference
                ' pump power density is fixed at 0.62. Reference SCR and the notional and
                ' reference integral fan ratios are fixed at 0.
                Dim objAux As New CYDAFEN.ReportGenerator.objAuxCalc2021 With {.ZoneName = tZone.Name,
                    .SystemName = tZone.System.Name,
                    .SystemType = tZone.System.TypeStr,
                    .Area = zone.Area,
                    .NotionalFPS = zone.NotionalFPS / zone.Area, 'notional fps
                    .NotionalSystemSFP = zone.NotionalSystemSFP,
                    .NotionalPPD = ppd,
                    .NotionalHours = hw,
                    .NotionalFAR = zone.NotionalFARAux,
                    .NotionalSCR = zone.NotionalSCR,
                    .ReferenceSystemSFP = zone.ReferenceSystemSFP,
                    .ReferenceFPS = zone.ReferenceFPS / zone.Area,
                    .ReferencePPD = 0.62,
                    .ReferenceFAR = zone.ReferenceFARAux,
                    .ReferenceSCR = 0.0,
                    .Multi = tZone.System.Multiplicity,
                    .ActualAdditionalExtractSFP = zone.ActualAdditionalExtractSFP,
                    .ActualAdditionalExtractFPS = zone.ActualAdditionalExtractFPS / zone.Area,
                    .ActualAdditionalExtractFlowRate = zone.ActualAdditionalExtractFlowRate,
                    .NotionalAdditionalExtractSFP = zone.NotionalAdditionalExtractSFP,
                    .NotionalAdditionalExtractFPS = zone.NotionalAdditionalExtractFPS / zone.Area,
                    .NotionalAdditionalExtractFlowRate = zone.NotionalAdditionalExtractFlowRate,
                    .ReferenceAdditionalExtractSFP = zone.ReferenceAdditionalExtractSFP,
                    .ReferenceAdditionalExtractFPS = zone.ReferenceAdditionalExtractFPS / zone.Area,
                    .ReferenceAdditionalExtractFlowRate = zone.ReferenceAdditionalExtractFlowRate,
                    .ActualIntegralFanRatio = tBRUKL_System.IntegralFanRatio,
                    .NotionalIntegralFanRatio = 0.0,
                    .ReferenceIntegralFanRatio = 0.0}

                ' For grouped systems, actual fan power is divided by the group area, and FAR and
                ' the group SCR are scaled by the zone share; for example, share 0.25 turns a
                ' group SCR of 4 into 1. Otherwise per-zone values are used as they are, with
                ' ActualSCR in place of the group SCR.
                If first Then
                    objAux.ActualFPS = zone.ActualFPS / sys_group_area
                    objAux.ActualSystemSFP = zone.ActualSystemSFP
                    objAux.ActualPPD = tBRUKL_System.PumpConfigType.PumpPowerDensity(tBRUKL_System.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(tBRUKL_System.HVACType.Type))
                    objAux.ActualHours = dhw
                    objAux.ActualFAR = zone.ActualFARAux * zone_actual_fps_share
                    objAux.ActualSCR = zone.ActualGroupSCR * zone_actual_fps_share
                Else
                    objAux.ActualFPS = zone.ActualFPS / zone.Area
                    objAux.ActualSystemSFP = zone.ActualSystemSFP
                    objAux.ActualPPD = tBRUKL_System.PumpConfigType.PumpPowerDensity(tBRUKL_System.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(tBRUKL_System.HVACType.Type))
                    objAux.ActualHours = dhw
                    objAux.ActualFAR = zone.ActualFARAux
                    objAux.ActualSCR = zone.ActualSCR
                End If

                ' Dictionary.Add throws an ArgumentException if two template zones resolve to the
                ' same zone GUID.
                result.Add(zone.GUID, objAux)
            End If
        Next
        Return result
    End Function
End Class
