' Builds a renewables report as a single row of annual renewable contributions per unit of shell
' and core floor area. It always reads from the run's actual file set, whatever group is passed.
Imports UKBRData2021

Public Class RenewablesReportGenerator
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)
    End Sub

    Public Sub GenerateRenewablesReport(ByVal group As Integer, ByVal run As Run)
        ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.Renewables)
        ReportView.ReportViewer.LocalReport.DisplayName = "Renewables Report"

        Dim _fs As FileSet = run.ActualFileSet

        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCRenewables")

        Dim objEPC As New CYDAFEN.ReportGenerator.objEPCRenewables
        objEPC.Area = _fs.ResultSet.ShellAndCoreFloorArea

        ' For group 3 nothing is summed. Otherwise, displaced electricity items are added by
        ' component type after division by 1000, other types are ignored, and solar hot water
        ' comes unscaled from the annual solar panel sum.
        If group <> 3 Then
            For Each r As ResultItem In _fs.ResultSet.DisplacedElectricity.Collection
                Select Case r.ComponentType
                    Case ResultComponentType.PVPanel
                        objEPC.PV += r.AnnualValue / 1000
                    Case ResultComponentType.Turbine
                        objEPC.Turbines += r.AnnualValue / 1000
                    Case ResultComponentType.CHP
                        objEPC.CHP += r.AnnualValue / 1000
                End Select
            Next
            objEPC.SHW += _fs.ResultSet.SolarPanel.SumResults(ResultTimeStepType.Annual)(0)
        End If

        ' All four totals are then divided by the area. For example, PV items of 12000 and 8000
        ' give 20, which is 0.2 over 100 m².
        objEPC.PV = objEPC.PV / objEPC.Area
        objEPC.SHW = objEPC.SHW / objEPC.Area
        objEPC.Turbines = objEPC.Turbines / objEPC.Area
        objEPC.CHP = objEPC.CHP / objEPC.Area

        ReportView.AddDataSourceItem(1, objEPC)

        ReportView.AddParameter("FileName", _fs.ParentRun.Parent.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", _fs.ParentRun.RunDirectory)
    End Sub
End Class
