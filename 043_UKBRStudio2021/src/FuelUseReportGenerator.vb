' Builds a fuel use report for the building chosen by the group number. The base class resolves
' the group to a file set and a display name, and each plant room fuel source of that file set
' becomes one row with its annual consumption and peak, both divided by 1000 and labelled kWh.
Imports UKBRData2021

Public Class FuelUseReportGenerator
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)
    End Sub

    Public Sub GenerateFuelUseReport(ByVal group As Integer, ByVal run As Run)
        ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.FuelUse)

        Dim _fs As FileSet = Nothing
        Dim _name As String = ""
        Dim _anal As EPCAnalysis
        GetBuildingInfoFromGroupInteger(group, run, _fs, _name, _anal)

        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objTPDGeneric")

        ReportView.ReportViewer.LocalReport.DisplayName = _name & " Fuel Report"

        ' Rows are numbered from 1 in plant room order, and the values are passed as strings
        ' formatted with the current culture.
        For m As Integer = 0 To _fs.TPDxTemplate.Plantroom.FuelSources.Count - 1
            Dim src As TPDx2021.IFuelSource = _fs.TPDxTemplate.Plantroom.FuelSources.Item(m)
            Dim val As Double = _fs.ResultSet.GetConsumptionByFuelSource(src, ResultTimeStepType.Annual).GetValue(0) / 1000
            Dim peak As Double = _fs.ResultSet.FuelSourcePeak(src) / 1000
            ' Displaced grid electricity is shown as negative, so a scaled value of 250 is listed
            ' as -250.
            If src.Type = TPDx2021.tpdxEnums.FuelType.GridDisplacedElectricity Then val *= -1

            Dim _fuel As New CYDAFEN.ReportGenerator.objTPDGeneric(src.Name, m + 1, "kWh", val.ToString, peak.ToString)
            ReportView.AddDataSourceItem(1, _fuel)
        Next
        ReportView.AddParameter("FileName", _fs.ParentRun.Parent.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", _fs.ParentRun.RunDirectory)
        ReportView.AddParameter("AppName", "Tas UK Regulations Studio")
        ReportView.AddParameter("ReportType", _name & " Building Fuel Report")
        ReportView.AddParameter("ValueType", "Annual Consumption")
    End Sub


End Class
