' Builds a results report comparing annual demand, consumption and CO2 across building groups of
' one run. Three data sources are registered first, and each group index is resolved to a file set
' and EPC results that yield one item per source. Each item is appended by position, and file name
' and run directory parameters are added at the end.
Imports UKBRData2021
Imports CYDAFEN.ReportGenerator
Imports EDSL.Controls


Public Class TabularComparisonReport
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)

    End Sub

    Public Sub GenerateTabularComparisonReport(group As Integer, run As Run)

        ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.Results)
        ReportView.ReportViewer.LocalReport.DisplayName = "Tabular Comparison Report"

        ' Groups 1 and 2 are always reported, and group 3 only when the reference file set has a
        ' result set. For example, a run without reference results gives two items per table.
        Dim numReports As Integer = 2
        ' Add current Group results
        If run.ReferenceFileSet.ResultSet IsNot Nothing Then
            numReports = 3
        End If
        ReportView.AddDataSource("Annual_Demand")
        ReportView.AddDataSource("Annual_Consumption")
        ReportView.AddDataSource("Annual_CO2")

        For i As Integer = 1 To numReports

            Dim fileSet As FileSet = Nothing
            Dim fileSetName As String = Nothing
            Dim EPCresults As EPCAnalysis

            GetBuildingInfoFromGroupInteger(i, run, fileSet, fileSetName, EPCresults)

            Dim annualDemand As objEPCEnergyUse = GenerateEPCEnergyUseObjectForAnnualDemand(fileSet, EPCresults)
            Dim annualConsumption As objEPCEnergyUse = GenerateEPCEnergyUseObjectForAnnualConsumption(fileSet, EPCresults, fileSetName)
            Dim annualCO2 As objEPCEnergyUse = GenerateEPCEnergyUseObjectForCO2EmissionsResults(fileSet, EPCresults)

            annualDemand.Name = fileSetName
            annualCO2.Name = fileSetName

            ' Indices 1 to 3 refer to the data sources in the order added above, so reordering
            ' those three calls would send items to the wrong tables.
            ReportView.AddDataSourceItem(1, annualDemand)
            ReportView.AddDataSourceItem(2, annualConsumption)
            ReportView.AddDataSourceItem(3, annualCO2)

        Next

        ReportView.AddParameter("FileName", run.Parent.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", run.RunDirectory)

    End Sub

End Class
