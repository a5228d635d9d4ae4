''' <summary>The import's special days and schedules: the TBD calendar's holidays and the hourly values the conditions take.</summary>
Public Class ScheduleJobTests

    Private Shared Function ImportWith(extra As String, ByRef pm As clsProjectManager, Optional lightsCsv As String = Nothing) As TBD.Building
        Dim dir = NewFolder()
        Dim idf = WriteIdf(dir)
        File.AppendAllText(idf, extra)
        If lightsCsv IsNot Nothing Then File.WriteAllText(Path.Combine(dir, "lights.csv"), lightsCsv)
        Dim tbdPath = Path.Combine(dir, "model.tbd")
        pm = New clsProjectManager(False, True) With {.Options = ImportOptions()}
        pm.Import(idf, tbdPath, Path.Combine(dir, "model.t3d"), Nothing)
        Return OpenTbd(tbdPath).Building
    End Function

    ''' <summary>"June 21" is day 151 + 21 = 172 of the year; "1st Monday in May" is day 127 (May 7), as day 121 (May 1)
    ''' is a Tuesday when day 1 is a Monday, not day 120 (April 30), the Monday before the month.</summary>
    <Fact>
    Public Sub SpecialDaysByMonthNameAndOrdinalFallOnTheirDay()
        Dim pm As clsProjectManager = Nothing
        Dim cal = ImportWith("RunPeriodControl:SpecialDays,Midsummer,June 21,1,Holiday;" & vbCrLf &
                             "RunPeriodControl:SpecialDays,May Day,1st Monday in May,1,Holiday;" & vbCrLf, pm).GetCalendar
        Assert.Equal({172L, 127L}, pm.IDF.SpecialDays.Select(Function(d) d.StartYearDay).ToArray())
        Dim holidays = Enumerable.Range(1, 365).Where(Function(d) cal.days(d).dayType.name = cal.dayTypes(4).name).ToArray()
        Assert.Equal({127, 172}, holidays)
    End Sub

    ''' <summary>A week whose weekday day schedule follows the weekend one: Monday (day 1) takes the weekday's 1, Saturday
    ''' (day 6) the weekend's 0.</summary>
    <Fact>
    Public Sub CompactWeekdaysTakeTheirOwnDayScheduleWhenListedSecond()
        Dim pm As clsProjectManager = Nothing
        ImportWith("Schedule:Compact,Office,Fraction,Through: 12/31,For: Weekends Holidays,Until: 24:00,0,For: Weekdays,Until: 24:00,1;" & vbCrLf, pm)
        Dim s = pm.IDF.AnnualSchedules.Single(Function(a) a.Name = "Office")
        Assert.Equal({1.0F, 0.0F}, {s(12), s(5 * 24 + 12)})
        Assert.False(s.AllValuesIdentical)
    End Sub

    ''' <summary>A Schedule:File whose first hour is its peak (1, then 0.5): the values vary, so the lights take a yearly
    ''' profile, not a constant.</summary>
    <Fact>
    Public Sub FileScheduleWithItsPeakFirstIsNotConstant()
        Dim pm As clsProjectManager = Nothing
        Dim b = ImportWith("", pm, "Lights" & vbCrLf & "1" & vbCrLf & String.Concat(Enumerable.Repeat("0.5" & vbCrLf, 8759)))
        Dim s = pm.IDF.AnnualSchedules.Single(Function(a) a.Name = "LightSched")
        Assert.Equal({1.0F, 0.5F}, {s(0), s(1)})
        Assert.False(s.AllValuesIdentical)
        Assert.Equal(TBD.ProfileTypes.ifAnnSched, Zones(b)(0).GetIC(0).GetInternalGain.GetProfile(9).type)
    End Sub
End Class
