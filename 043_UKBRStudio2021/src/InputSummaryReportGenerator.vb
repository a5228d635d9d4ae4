' Builds the input summary report for a whole project from five data sources added in turn. Each
' item call uses the position (1 to 5) of the source added just before it: the project data
' retriever, building elements, weighted U-values, zones, and one source set retriever per source
' set. The file name, path and current time follow as parameters.
Imports System.Collections.ObjectModel
Imports UKBRData2021

Public Class InputSummaryReportGenerator
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)
    End Sub

    Public Sub GenerateInputSummaryReport(ByVal proj As Project)
        ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.InputSummary)
        ReportView.ReportViewer.LocalReport.DisplayName = "UK Building Regulations Studio Input Summary"

        ReportView.AddDataSource("UKBRData_DataRetriever")
        ReportView.AddDataSourceItem(1, proj.DataRetriever)

        ReportView.AddDataSource("UKBRData_BuildingElement")
        ' Elements come from the first source set only, and any element named "Null" is skipped.
        For Each be As BuildingElement In proj.Building.SourceSets.Item(0).BuildingElements
            If be.Name <> "Null" Then ReportView.AddDataSourceItem(2, be)
        Next

        ReportView.AddDataSource("UKBRData_WeightedUValueObj")
        Dim _ws As Collection(Of HelperClasses.WeightedUValueObj) = proj.Building.CalcWeightedUValue()
        For Each w As HelperClasses.WeightedUValueObj In _ws
            Dim _type As Functions.WeightedUValueObjType = w.Type
            ReportView.AddDataSourceItem(3, w)
        Next

        ReportView.AddDataSource("UKBRData_Zone")
        For Each ss As SourceSet In proj.Building.SourceSets
            ' Unlike elements, zones are gathered from every source set, leaving out external
            ' ones.
            For Each z As Zone In ss.Zones
                If Not z.IsExternal Then
                    ReportView.AddDataSourceItem(4, z)
                End If
            Next
        Next

        ReportView.AddDataSource("UKBRData_SourceSetRetriever")
        For Each ss As SourceSet In proj.Building.SourceSets
            ReportView.AddDataSourceItem(5, proj.SourceSetRetriever(ss))
        Next

        ReportView.AddParameter("FileName", proj.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", proj.ProjectFile.FilePath)
        ReportView.AddParameter("Timestamp", CStr(Date.Now))
    End Sub

End Class
