' Fills the report viewer with an emissions comparison. For each building group of the run, it
' adds one energy-use data source built from that group's file set and analysis, using the base
' class helpers. It then adds file, time and chart-label parameters. Two groups are reported, or
' three when the reference file set has a result set.
Imports UKBRData2021

Public Class EmissionsComparisonReport
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)
    End Sub

    Public Sub GenerateEmissionsComparisonReport(ByVal run As Run)
        ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.EPCEmissionsComparison)
        ReportView.ReportViewer.LocalReport.DisplayName = "Emissions Comparison Report"

        Dim groupCount As Integer = 2
        If run.ReferenceFileSet.ResultSet IsNot Nothing Then groupCount = 3

        For g As Integer = 1 To groupCount
            Dim _fs As FileSet = Nothing
            Dim _name As String = Nothing
            Dim _anal As EPCAnalysis

            ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCEnergyUse")

            ' For group number g, the helper sets _fs, _name and _anal, and the name then labels
            ' that group's data item.
            GetBuildingInfoFromGroupInteger(g, run, _fs, _name, _anal)
            Dim objEPC As CYDAFEN.ReportGenerator.objEPCEnergyUse = GenerateEPCEnergyUseObjectForCO2EmissionsResults(_fs, _anal)
            objEPC.Name = _name

            ReportView.AddDataSourceItem(1, objEPC)
        Next

        ReportView.AddParameter("FileName", run.Parent.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", run.RunDirectory)
        ReportView.AddParameter("Timestamp", CStr(Date.Now))

        ReportView.AddParameter("Title", "Annual CO2 Emissions Comparison")
        ReportView.AddParameter("Units", "kgCO2/m²")
        ReportView.AddParameter("GraphYAxisTitle", "CO2 Emissions")
    End Sub
End Class
