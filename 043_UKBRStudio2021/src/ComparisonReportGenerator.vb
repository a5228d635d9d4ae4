''' <summary>
''' pnlReports' comparison report (group 4, type 7; no report node of frmMain asks for it): the
''' tabular comparison of the run's building sets.
''' </summary>
Public Class ComparisonReportGenerator
    Inherits TabularComparisonReport

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)
    End Sub

    Public Sub GenerateComparisonReport(ByVal run As UKBRData2021.Run)
        GenerateTabularComparisonReport(4, run)
    End Sub

End Class
