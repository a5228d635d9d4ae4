' Handles the report panel's buttons: one switches the main window back to the wizard view, the
' other retrieves TSD data for the current run, then sets a report.
#Region "Imports"

Imports UKBRData.UKBRDataHelper
Imports EDSL.Controls.EdDialogs.EdMessageBox

#End Region

Partial Public Class pnlReports
    Inherits UserControl

#Region "Event Procedures"

    Private Sub btnReturn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReturn.Click

        frmMain.SetMainView(ViewType.Wizard)

    End Sub

    Private Sub btnLighting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLighting.Click

        frmMain.myProject.CurrentRun.ActualFileSet.RetrieveTSDData(Nothing)
        ' Called after the retrieval above, so the report is set from the current run once its
        ' file set has fetched TSD data.
        SetReport(1, 1, frmMain.myProject.CurrentRun)


    End Sub

#End Region

End Class
