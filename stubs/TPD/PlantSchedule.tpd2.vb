' Stand-in for the host's TPD type library: a plant schedule of the energy centre.
Partial Public Class PlantSchedule
    Public Property Type As tpdScheduleType
    Public Property FunctionType As tpdScheduleFunctionType
    Public Property FunctionLoads As Integer

    ''' <summary>The hours of that month (1-12) the schedule can run: every hour of the month here.</summary>
    Public Function GetNumMonthlyOperableHours(month As Integer) As Double
        Return Date.DaysInMonth(2001, month) * 24
    End Function
End Class
