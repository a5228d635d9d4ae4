''' <summary>
''' Builds the CO2 emissions report for one building group. The base class turns the group number
''' into a file set, title and EPC analysis. The CO2 results are then packed into one energy-use
''' object, which becomes the only row of the data source. File, title and unit parameters are set
''' last.
''' </summary>
Public Class AnnualCO2ReportGenerator
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)

    End Sub

    Public Sub GenerateAnnualCO2Report(ByVal group As Integer, ByVal run As UKBRData2021.Run)
        ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.rtPrimaryEnergy)
        Dim fs As UKBRData2021.FileSet = Nothing, title As String = ""
        Dim epc As UKBRData2021.EPCAnalysis
        GetBuildingInfoFromGroupInteger(group, run, fs, title, epc)

        Dim rpt As Microsoft.Reporting.WinForms.Report = ReportView.ReportViewer.LocalReport
        rpt.DisplayName = title & " Annual CO2 Report"

        'Add Data Source
        Dim source As String = "CYDAFEN_ReportGenerator_objEPCEnergyUse"
        ReportView.AddDataSource(source)

        Dim data As CYDAFEN.ReportGenerator.objEPCEnergyUse = GenerateEPCEnergyUseObjectForCO2EmissionsResults(fs, epc)

        ' Displaced electricity is shown as a positive amount here, so a negative value is flipped
        ' in sign; zero and positive values pass through unchanged.
        If data.DispElec < 0 Then
            data.DispElec = -data.DispElec
        End If


        ReportView.AddDataSourceItem(1, data)

        ' File name and directory are reached through the chosen file set's parent run, so the
        ' group lookup must have set fs.
        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)
        ReportView.AddParameter("Title", title & " Annual CO2 Emissions")
        ReportView.AddParameter("Units", "CO2 (kg/m²)")
    End Sub

End Class
