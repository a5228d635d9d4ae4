' Tree node holding a single report condition name, set at construction.
Imports EDSL.Controls.Tree

Public Class SummaryReportNode
    Inherits Node

    Public Property ReportConditionName As String

    Public Sub New(ReportCondition As String)
        ReportConditionName = ReportCondition
    End Sub
End Class
