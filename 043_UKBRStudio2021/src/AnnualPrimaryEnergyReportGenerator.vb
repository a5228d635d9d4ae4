''' <summary>
''' Builds the annual primary energy report for one building group. The base class resolves the
''' group number into a file set, title and EPC analysis. The primary-energy results are then packed
''' into one energy-use object, which is bound as the single data-source row. File, title and kWh/m²
''' unit parameters are set afterwards.
''' </summary>
Public Class AnnualPrimaryEnergyReportGenerator
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)

    End Sub

    Public Sub GenerateAnnualPrimaryEnergyReport(ByVal group As Integer, ByVal run As UKBRData2021.Run)
        ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.rtPrimaryEnergy)
        Dim fs As UKBRData2021.FileSet = Nothing, title As String = ""
        Dim epc As UKBRData2021.EPCAnalysis
        GetBuildingInfoFromGroupInteger(group, run, fs, title, epc)

        Dim rpt As Microsoft.Reporting.WinForms.Report = ReportView.ReportViewer.LocalReport
        rpt.DisplayName = title & " Primary Energy Consumption Report"

        'Add Data Source
        Dim source As String = "CYDAFEN_ReportGenerator_objEPCEnergyUse"
        ReportView.AddDataSource(source)

        Dim data As CYDAFEN.ReportGenerator.objEPCEnergyUse = GenerateEPCEnergyUseObjectForPrimaryEnergyResults(fs, epc)

        ' Negative displaced electricity is turned positive before binding; zero and positive
        ' values are left as they are.
        If data.DispElec < 0 Then
            data.DispElec = -data.DispElec
        End If

        ReportView.AddDataSourceItem(1, data)

        ' These parameters go through the file set's parent run, so fs must have been set by the
        ' group lookup.
        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)
        ReportView.AddParameter("Title", title & " Annual Primary Energy Consumption")
        ReportView.AddParameter("Units", "kWh/m²")
    End Sub

End Class
