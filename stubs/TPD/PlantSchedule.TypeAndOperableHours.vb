' Stand-in for the host's TPD type library: a plant schedule of the energy centre.
Partial Public Class PlantSchedule
    Public Property Type As tpdScheduleType
    Public Property FunctionType As tpdScheduleFunctionType
    Public Property FunctionLoads As Integer

    ' the stand-in's own: hourly values (hour 1 first) of a generated schedule, above 0 where the schedule is operable
    Friend Const OperableHoursSeries As Integer = -1

    ''' <summary>The hours of that month (1-12) in which the schedule's values make it operable.</summary>
    Public Function GetNumMonthlyOperableHours(month As Integer) As Double
        Dim hours As Single() = Nothing
        If Not Series.TryGetValue(OperableHoursSeries, hours) Then Return 0
        Dim first As Integer = (New Date(2001, month, 1).DayOfYear - 1) * 24
        Return Enumerable.Range(first, Date.DaysInMonth(2001, month) * 24).Count(Function(h) hours(h) > 0)
    End Function
End Class
