' Builds the fuel comparison report as one row per fuel source name, merging annual consumption
' from the actual, notional and, when it has results, reference file sets of a run. A shared
' dictionary keyed by name, filled through GetOrAddFuelConumptionObject, puts same-named sources
' from different sets into one row. Its rows are then given to the report view along with the
' project file name and run directory.
Imports UKBRData2021

Public Class FuelComparisionReportGenerator
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)
    End Sub

    Public Sub GenerateFuelComparisionReport(ByVal run As Run)
        ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.FuelComparision)
        ReportView.ReportViewer.LocalReport.DisplayName = "Fuel Comparison Report"

        Dim fsa As FileSet = run.ActualFileSet
        Dim fsn As FileSet = run.NotionalFileSet
        Dim fsr As FileSet = run.ReferenceFileSet

        Dim dic As New Dictionary(Of String, CYDAFEN.ReportGenerator.objEPCFuelConsumption)

        ' Actual and notional values are assigned, so when two sources in one set share a name the
        ' later one replaces the earlier. Each figure is element 0 of the annual result divided by
        ' 1000.
        For Each src As TPDx2021.IFuelSource In fsa.TPDxTemplate.Plantroom.FuelSources
            GetOrAddFuelConumptionObject(dic, src).Actual = fsa.ResultSet.GetConsumptionByFuelSource(src, ResultTimeStepType.Annual)(0) / 1000
        Next
        For Each src As TPDx2021.IFuelSource In fsn.TPDxTemplate.Plantroom.FuelSources
            GetOrAddFuelConumptionObject(dic, src).Notional = fsn.ResultSet.GetConsumptionByFuelSource(src, ResultTimeStepType.Annual)(0) / 1000
        Next

        ' The reference set is read only when it has results, and it is added with += so that
        ' same-named reference sources sum into one figure.
        If fsr.ResultSet IsNot Nothing Then
            For Each src As TPDx2021.IFuelSource In fsr.TPDxTemplate.Plantroom.FuelSources
                With GetOrAddFuelConumptionObject(dic, src)
                    .Reference += fsr.ResultSet.GetConsumptionByFuelSource(src, ResultTimeStepType.Annual)(0) / 1000
                End With
            Next
        End If

        ReportView.AddDataSource("ReportGenerator_objEPCFuelConsumption")
        For Each _obj As CYDAFEN.ReportGenerator.objEPCFuelConsumption In dic.Values
            ReportView.AddDataSourceItem(1, _obj)
        Next

        ReportView.AddParameter("FileName", run.Parent.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", run.RunDirectory)
    End Sub

    Private Shared Function GetOrAddFuelConumptionObject(ByVal sources As Dictionary(Of String, CYDAFEN.ReportGenerator.objEPCFuelConsumption), ByVal _src As TPDx2021.IFuelSource) As CYDAFEN.ReportGenerator.objEPCFuelConsumption
        ' Rows are matched by source name only. A name not seen in an earlier set gets a fresh
        ' object whose other columns keep their initial values.
        If sources.ContainsKey(_src.Name) Then
            Return sources.Item(_src.Name)
        End If

        Dim _new As New CYDAFEN.ReportGenerator.objEPCFuelConsumption
        _new.Name = _src.Name
        sources.Add(_src.Name, _new)

        Return _new
    End Function

End Class
