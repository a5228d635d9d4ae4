''' <summary>
''' Builds a comparison report with one energy-use row per building group. Groups 1 and 2 are always
''' included, and group 3 is added when the run's reference file set has results. Each group is
''' resolved through the base class and turned into an annual-consumption object under the same
''' source name. Project file name and run directory are set once, after the loop.
''' </summary>
Public Class AnnualConsumptionComparisonReportGenerator
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)

    End Sub

    Public Sub GenerateAnnualConsumptionComparisonReport(ByVal run As UKBRData2021.Run)
        ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.rtAnnualConsumptionComparison) 'feutype=1

        Dim rpt As Microsoft.Reporting.WinForms.Report = ReportView.ReportViewer.LocalReport
        rpt.DisplayName = "Consumption Comparison Report"

        ' Loop upper bound: when reference results exist, i runs 1, 2, 3 and three rows are added;
        ' otherwise only two.
        Dim l As Integer = 2

        If run.ReferenceFileSet.ResultSet IsNot Nothing Then
            l = 3
        End If

        For i As Integer = 1 To l
            Dim fs As UKBRData2021.FileSet = Nothing, title As String = ""
            Dim epc As UKBRData2021.EPCAnalysis
            GetBuildingInfoFromGroupInteger(i, run, fs, title, epc)

            Dim source As String = "CYDAFEN_ReportGenerator_objEPCEnergyUse"
            ' Called once per pass with the same source name, so every group's row targets the
            ' same named source.
            ReportView.AddDataSource(source)
            Dim data As CYDAFEN.ReportGenerator.objEPCEnergyUse = GenerateEPCEnergyUseObjectForAnnualConsumption(fs, epc, title)

            ReportView.AddDataSourceItem(1, data)

        Next


        ReportView.AddParameter("FileName", run.Parent.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", run.RunDirectory)

    End Sub
End Class
