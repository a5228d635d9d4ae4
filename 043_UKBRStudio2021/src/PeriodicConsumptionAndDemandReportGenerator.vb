' Builds per-period energy use reports (demand, consumption, CO2 emissions or primary energy) for
' one building group of a run. Each public method sets the report type from the time step and
' resolves the group to a file set, name and analysis type through the base class. It then fills
' an EPCEnergyUseStructure with one series per end use and hands it to
' GeneratePeriodicDemandOrConsumptionEPCUseageReport. That shared method turns each period into
' one row normalised by floor area, scales demand and consumption for non-hourly steps, and sets
' the title, units and warning parameters to match the kind of result.
Imports UKBRData2021
Imports System.Math
Imports System.Convert

Public Class PeriodicConsumptionAndDemandReportGenerator
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)
    End Sub

    ''' <summary>
    ''' Fills every end use with CO2 emission series for the time step. The auxiliary series comes
    ''' from the reference auxiliary results when the analysis is Refurbishment, and from the
    ''' ordinary auxiliary results otherwise.
    ''' </summary>
    Public Sub GeneratePeriodicCO2Report(ByVal group As Integer, _
ByVal run As Run, _
ByVal timeStep As ResultTimeStepType)
        SetConsumptionAndDemandReportType(timeStep)

        Dim _fs As FileSet = Nothing
        Dim _name As String = ""
        Dim _anal As EPCAnalysis
        GetBuildingInfoFromGroupInteger(group, run, _fs, _name, _anal)

        Dim data As New EPCEnergyUseStructure
        With data
            .HeatingResults = _fs.ResultSet.Heating.CalculateCO2Emissions(timeStep)
            .CoolingResults = _fs.ResultSet.Cooling.CalculateCO2Emissions(timeStep)
            .DHWResults = _fs.ResultSet.DHW.CalculateCO2Emissions(timeStep)
            .LightingResults = _fs.ResultSet.Lighting.CalculateCO2Emissions(timeStep)
            .EquipmentResults = _fs.ResultSet.Equipment.CalculateCO2Emissions(timeStep)
            .DisplacedResults = _fs.ResultSet.DisplacedElectricityLimited.CalculateCO2Emissions(timeStep)

            If _anal = EPCAnalysis.Refurbishment Then
                .AuxResults = _fs.ResultSet.AuxiliaryReference.CalculateCO2Emissions(timeStep)
            Else
                .AuxResults = _fs.ResultSet.Auxiliary.CalculateCO2Emissions(timeStep)
            End If
        End With

        GeneratePeriodicDemandOrConsumptionEPCUseageReport(group, timeStep, _fs, _name, data, displayedResultType.CO2)
    End Sub

    ''' <summary>
    ''' Same flow as the CO2 report, but each series holds primary energy consumption, with the same
    ''' Refurbishment switch for auxiliary.
    ''' </summary>
    Public Sub GeneratePeriodicPEReport(ByVal group As Integer, _
ByVal run As Run, _
ByVal timeStep As ResultTimeStepType)
        SetConsumptionAndDemandReportType(timeStep)

        Dim _fs As FileSet = Nothing
        Dim _name As String = ""
        Dim _anal As EPCAnalysis
        GetBuildingInfoFromGroupInteger(group, run, _fs, _name, _anal)

        Dim data As New EPCEnergyUseStructure
        With data
            .HeatingResults = _fs.ResultSet.Heating.CalculatePrimaryEnergyConsumption(timeStep)
            .CoolingResults = _fs.ResultSet.Cooling.CalculatePrimaryEnergyConsumption(timeStep)
            .DHWResults = _fs.ResultSet.DHW.CalculatePrimaryEnergyConsumption(timeStep)
            .LightingResults = _fs.ResultSet.Lighting.CalculatePrimaryEnergyConsumption(timeStep)
            .EquipmentResults = _fs.ResultSet.Equipment.CalculatePrimaryEnergyConsumption(timeStep)
            .DisplacedResults = _fs.ResultSet.DisplacedElectricityLimited.CalculatePrimaryEnergyConsumption(timeStep)

            If _anal = EPCAnalysis.Refurbishment Then
                .AuxResults = _fs.ResultSet.AuxiliaryReference.CalculatePrimaryEnergyConsumption(timeStep)
            Else
                .AuxResults = _fs.ResultSet.Auxiliary.CalculatePrimaryEnergyConsumption(timeStep)
            End If
        End With

        GeneratePeriodicDemandOrConsumptionEPCUseageReport(group, timeStep, _fs, _name, data, displayedResultType.PE)
    End Sub

    ''' <summary>
    ''' Same flow again, using plain summed consumption per period rather than a derived CO2 or
    ''' primary energy figure.
    ''' </summary>
    Public Sub GeneratePeriodicConsumptionReport(ByVal group As Integer, _
ByVal run As Run,
       ByVal timeStep As ResultTimeStepType)
        SetConsumptionAndDemandReportType(timeStep)

        Dim _fs As FileSet = Nothing
        Dim _name As String = ""
        Dim _anal As EPCAnalysis
        GetBuildingInfoFromGroupInteger(group, run, _fs, _name, _anal)

        Dim data As New EPCEnergyUseStructure
        With data
            .HeatingResults = _fs.ResultSet.Heating.SumResults(timeStep)
            .CoolingResults = _fs.ResultSet.Cooling.SumResults(timeStep)
            .DHWResults = _fs.ResultSet.DHW.SumResults(timeStep)
            .LightingResults = _fs.ResultSet.Lighting.SumResults(timeStep)
            .EquipmentResults = _fs.ResultSet.Equipment.SumResults(timeStep)
            .DisplacedResults = _fs.ResultSet.DisplacedElectricityLimited.SumResults(timeStep)

            If _anal = EPCAnalysis.Refurbishment Then
                .AuxResults = _fs.ResultSet.AuxiliaryReference.SumResults(timeStep)
            Else
                .AuxResults = _fs.ResultSet.Auxiliary.SumResults(timeStep)
            End If
        End With

        GeneratePeriodicDemandOrConsumptionEPCUseageReport(group, timeStep, _fs, _name, data, displayedResultType.Consumption)
    End Sub

    ''' <summary>
    ''' Demand series come from the result set's demand getters. Auxiliary demand takes the analysis
    ''' type as an argument instead of using the Refurbishment branch of the other three reports,
    ''' and displaced electricity uses the same summed series as the consumption report.
    ''' </summary>
    Public Sub GeneratePeriodicDemandReport(ByVal group As Integer, _
ByVal run As Run,
       ByVal timeStep As ResultTimeStepType)
        SetConsumptionAndDemandReportType(timeStep)

        Dim _fs As FileSet = Nothing
        Dim _name As String = ""
        Dim _anal As EPCAnalysis
        GetBuildingInfoFromGroupInteger(group, run, _fs, _name, _anal)

        Dim data As New EPCEnergyUseStructure
        With data
            .HeatingResults = _fs.ResultSet.GetHeatingDemand(timeStep)
            .CoolingResults = _fs.ResultSet.GetCoolingDemand(timeStep)
            .DHWResults = _fs.ResultSet.GetDHWDemand(timeStep)
            .LightingResults = _fs.ResultSet.GetLightingDemand(timeStep)
            .AuxResults = _fs.ResultSet.GetAuxiliaryDemand(timeStep, _anal)
            .EquipmentResults = _fs.ResultSet.GetEquipmentDemand(timeStep)
            .DisplacedResults = _fs.ResultSet.DisplacedElectricityLimited.SumResults(timeStep)
        End With

        GeneratePeriodicDemandOrConsumptionEPCUseageReport(group, timeStep, _fs, _name, data, displayedResultType.Demand)
    End Sub

    ''' <summary>
    ''' typeStr is the building name resolved from the group. Every series in data must have at
    ''' least as many entries as HeatingResults, because the heating count sets the number of rows
    ''' and all other series are read at the same zero-based index.
    ''' </summary>
    Private Sub GeneratePeriodicDemandOrConsumptionEPCUseageReport(ByVal group As Integer,
ByVal timeStep As ResultTimeStepType,
ByVal _set As FileSet,
ByVal typeStr As String,
ByVal data As EPCEnergyUseStructure,
ByVal drt As displayedResultType)
        Select Case drt
            Case displayedResultType.Demand
                ReportView.ReportViewer.LocalReport.DisplayName = typeStr & " " & ResultTimeStepTypeHelperMethods.ToFullString(timeStep) & " Demand Report"
            Case displayedResultType.Consumption
                ReportView.ReportViewer.LocalReport.DisplayName = typeStr & " " & ResultTimeStepTypeHelperMethods.ToFullString(timeStep) & " Consumption Report"
            Case displayedResultType.CO2
                ReportView.ReportViewer.LocalReport.DisplayName = typeStr & " " & ResultTimeStepTypeHelperMethods.ToFullString(timeStep) & " CO2 Emissions Report"
            Case displayedResultType.PE
                ReportView.ReportViewer.LocalReport.DisplayName = typeStr & " " & ResultTimeStepTypeHelperMethods.ToFullString(timeStep) & " Primary Energy Report"
        End Select

        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCEnergyUse")
        ' p starts at 1 so it can serve as the period number for naming, for example 3 for the
        ' third month in a monthly report, while p - 1 indexes the series.
        For p As Integer = 1 To data.HeatingResults.Count

            Dim _new As New CYDAFEN.ReportGenerator.objEPCEnergyUse
            _new.Name = GenerateResultObjectNameFromTimePeriod(timeStep, p)
            ' Each end use is divided by the building floor area, so a monthly heating value of
            ' 50000 over 100 m² becomes 500 before any unit scaling.
            _new.Area = _set.ResultSet.FloorArea
            _new.Heating = data.HeatingResults(p - 1) / _new.Area
            _new.Cooling = data.CoolingResults(p - 1) / _new.Area
            _new.DHW = data.DHWResults(p - 1) / _new.Area
            _new.Lighting = data.LightingResults(p - 1) / _new.Area
            _new.Equipment = data.EquipmentResults(p - 1) / _new.Area
            _new.Auxiliary = data.AuxResults(p - 1) / _new.Area

            ' Displaced electricity is normalised by the shell and core floor area instead. It is
            ' not filled in for group 3, which the primary energy comparison requests only when
            ' the reference set has results, so there it keeps the new object's initial value.
            If group <> 3 Then
                _new.DispElec = data.DisplacedResults(p - 1) / _set.ResultSet.ShellAndCoreFloorArea
            End If

            ' Only demand and consumption are scaled, and only for non-hourly steps. The 500 above
            ' becomes 0.5, matching the kWh/m² units set below, while hourly rows stay under the
            ' W/m² units. CO2 and primary energy are never scaled here.
            Select Case drt
                Case displayedResultType.Demand, displayedResultType.Consumption
                    If Not timeStep = ResultTimeStepType.Hourly Then
                        ConvertobjEPCEnergyUseFromWhPerM2ToKWhPerM2(_new)
                    End If
            End Select

            ReportView.AddDataSourceItem(1, _new)
        Next

        ReportView.AddParameter("FileName", _set.ParentRun.Parent.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", _set.ParentRun.RunDirectory)

        Select Case drt
            Case displayedResultType.Demand
                ReportView.AddParameter("Title", typeStr & " " & ResultTimeStepTypeHelperMethods.ToFullString(timeStep) & " Demand")
                If timeStep = ResultTimeStepType.Hourly Then
                    ReportView.AddParameter("Units", "Demand (W/m²)")
                Else
                    ReportView.AddParameter("Units", "Demand (kWh/m²)")
                End If
            Case displayedResultType.Consumption
                ReportView.AddParameter("Title", typeStr & " " & ResultTimeStepTypeHelperMethods.ToFullString(timeStep) & " Consumption")
                If timeStep = ResultTimeStepType.Hourly Then
                    ReportView.AddParameter("Units", "Consumption (W/m²)")
                Else
                    ReportView.AddParameter("Units", "Consumption (kWh/m²)")
                End If
            Case displayedResultType.CO2
                ReportView.AddParameter("Title", typeStr & " " & ResultTimeStepTypeHelperMethods.ToFullString(timeStep) & " CO2 Emissions")
                ReportView.AddParameter("Units", "CO2 (kgCO2/m²)")
            Case displayedResultType.PE
                ReportView.AddParameter("Title", typeStr & " " & ResultTimeStepTypeHelperMethods.ToFullString(timeStep) & " Primary Energy")
                ReportView.AddParameter("Units", "Primary Energy (kWh/m²)")
        End Select

        ' Every non-annual step, not only monthly, gets the note about auxiliary and ancillary
        ' loads being spread over smaller periods.
        If timeStep <> ResultTimeStepType.Annual Then
            Dim _sbemMonthlyAuxWarning As String = "SBEM calculates Auxiliary on a monthly basis. " & _
        "Ancillary loads are entered on an annual basis." & _
                        "For time periods smaller than this, the loads are spread evenly across the smaller periods."
            ReportView.AddParameter("SBEMAuxWarning", _sbemMonthlyAuxWarning)
        End If

    End Sub

    ''' <summary>
    ''' Annual steps use the overall results layout, and monthly or hourly steps use the periodic
    ''' layout. Any other step, such as daily or quarterly, leaves whatever report type the view
    ''' already has.
    ''' </summary>
    Private Sub SetConsumptionAndDemandReportType(ByVal periodType As ResultTimeStepType)
        Select Case periodType
            Case ResultTimeStepType.Annual
                ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.OverallResults)
            Case ResultTimeStepType.Monthly, ResultTimeStepType.Hourly
                ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.PeriodicDemandAndConsumption)
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Divides every end use, displaced electricity included, by 1000 in place. It is applied only
    ''' after area normalisation.
    ''' </summary>
    Private Sub ConvertobjEPCEnergyUseFromWhPerM2ToKWhPerM2(ByRef obj As CYDAFEN.ReportGenerator.objEPCEnergyUse)
        obj.Heating /= 1000
        obj.Cooling /= 1000
        obj.Auxiliary /= 1000
        obj.Lighting /= 1000
        obj.DHW /= 1000
        obj.Equipment /= 1000
        obj.DispElec /= 1000
    End Sub

    ''' <summary>
    ''' Annual rows take the time step's full name. Monthly rows take the current culture's
    ''' abbreviated name of month number period, so period 1 gives January's abbreviation and a
    ''' period above 12 makes the Date constructor throw. Every other step uses the period number
    ''' itself.
    ''' </summary>
    Private Function GenerateResultObjectNameFromTimePeriod(ByVal periodType As ResultTimeStepType, ByVal period As Integer) As String
        Select Case periodType
            Case ResultTimeStepType.Annual
                Return ResultTimeStepTypeHelperMethods.ToFullString(periodType)
            Case ResultTimeStepType.Monthly
                Return Format(New Date(2000, period, 1), "MMM")
            Case ResultTimeStepType.Daily, ResultTimeStepType.Quarter, ResultTimeStepType.Hourly
                Return period.ToString
            Case Else
                Return period.ToString
        End Select
    End Function

    ''' <summary>
    ''' Selects the display name, title, units, and whether unit scaling applies in the shared
    ''' report method.
    ''' </summary>
    Private Enum displayedResultType
        Demand = 1
        Consumption = 2
        CO2 = 3
        PE = 4
    End Enum
End Class
