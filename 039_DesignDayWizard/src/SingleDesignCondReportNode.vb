' Tree node carrying one design condition's report name, condition type and weather day, all set
' by the constructor without null checks.
Imports DesignDayWizard.Data.ASHRAE.ASHRAEEnums
Imports EDSL.Controls.Tree

Public Class SingleDesignCondReportNode
    Inherits Node

    Public Property ReportConditionName As String

    Public Property DesignCondition As DesignConditionType

    Public Property WeatherData As WeatherDayForGraphs

    Public Sub New(ReportCondition As String, DesCondition As DesignConditionType, WeatData As WeatherDayForGraphs)
        ReportConditionName = ReportCondition
        DesignCondition = DesCondition
        WeatherData = WeatData
    End Sub
End Class
