''' <summary>Rules the jobs rest on: the Schedule:File and compact schedule writers, the string-array cleaner, boundary conditions, vertex access.</summary>
Public Class RuleTests

    ''' <summary>A zone whose two ICs hold on different day types (IC 0 on day type 1, IC 1 on day type 2 = day 2 only).</summary>
    Private Shared Function TwoIcZone(pm As clsProjectManager, ByRef dayTypes As List(Of TBD.dayType)) As TBD.zone
        ' The readers below take pm and write into pm.IDF, so the model is created through pm.TBD
        ' rather than a separate document.
        pm.TBD.create(Path.Combine(NewFolder(), "s.tbd"))
        Dim b = pm.TBD.Building
        Dim cal = b.GetCalendar
        ' Only day 2 is moved to day type 2 here; the tests rely on the other days following IC 0.
        cal.days(2).dayType = cal.dayTypes(2)
        ' The day types are listed in the same order as the IC codes {0, 1} the tests pass, so IC
        ' 0 pairs with day type 1 and IC 1 with day type 2.
        dayTypes = New List(Of TBD.dayType) From {cal.dayTypes(1), cal.dayTypes(2)}
        Dim z = b.AddZone()
        For i = 0 To 1
            Dim ic = b.AddIC(Nothing)
            z.AssignIC(ic, True)
            With ic.GetThermostat.GetProfile(1)
                .type = TBD.ProfileTypes.tbdProfileAllHours
                ' Both ICs' profile 1 hold all hours at 24 + 2 x i: 24 for IC 0, 26 for IC 1.
                .value = 24 + 2 * i
            End With
            With ic.GetInternalGain.GetProfile(TBD.Profiles.ifLights)
                .type = TBD.ProfileTypes.ifAnnSched
                .factor = 2
                ' The array runs from 0 to 8760; index 0 is left unset and hours 1 to 8760 hold 5
                ' for IC 0 or 10 for IC 1, which factor 2 makes 10 or 20.
                Dim y(8760) As Single
                For h = 1 To 8760
                    y(h) = If(i = 0, 5, 10)
                Next
                .SetYearlyValues(y)
            End With
        Next
        Return z
    End Function

    <Fact>
    Public Sub ThermostatFileScheduleTakesEachDaysIc()
        Dim pm As New clsProjectManager(False, True)
        Dim dts As List(Of TBD.dayType) = Nothing
        Dim z = TwoIcZone(pm, dts)
        ReadMultipleThermostatFileSched(pm, z, New List(Of Integer) From {0, 1}, dts, "Cool", True)
        ' The schedule is indexed from 0 by hour of year, (day - 1) x 24 + hour - 1, so 8759 is
        ' day 365 hour 24.
        Dim s = pm.IDF.AnnualSchedules.Single()
        Assert.Equal(3, CInt(s.ASType))
        Assert.Equal("Temperature", s.ScheduleTypeLimits)
        Assert.Equal(24.0F, s(0))          ' day 1, IC 0
        Assert.Equal(26.0F, s(24 + 5))     ' day 2, IC 1
        Assert.Equal(24.0F, s(8759))       ' day 365 back on IC 0
    End Sub

    <Fact>
    Public Sub HumidistatFileScheduleReadsTheSetpointProfileWithoutFactor()
        Dim pm As New clsProjectManager(False, True)
        Dim dts As List(Of TBD.dayType) = Nothing
        Dim z = TwoIcZone(pm, dts)
        For i = 0 To 1
            ' The dehumidification profile is hourly with factor 3, yet the expected values are
            ' the raw 60, 70 and 61: the factor is not applied.
            With z.GetIC(i).GetThermostat.GetProfile(TBD.Profiles.ifDehumidSP)
                .type = TBD.ProfileTypes.ifHourly
                .factor = 3
                ' IC 0 gets 60 and IC 1 gets 61 at hour 1, both 70 at hour 2; index 24 is day 2
                ' hour 1, IC 1's day, so 61.
                .hourlyValues(1) = 60 + i
                .hourlyValues(2) = 70
            End With
        Next
        ReadMultipleHumidistatFileSched(pm, z, New List(Of Integer) From {0, 1}, dts, "Dehum", True)
        Dim s = pm.IDF.AnnualSchedules.Single()
        Assert.Equal(60.0F, s(0))
        Assert.Equal(70.0F, s(1))
        Assert.Equal(61.0F, s(24))
    End Sub

    <Fact>
    Public Sub GainFileScheduleIsScaledToItsPeakAndHandsThePeakBack()
        Dim pm As New clsProjectManager(False, True)
        Dim dts As List(Of TBD.dayType) = Nothing
        Dim z = TwoIcZone(pm, dts)
        Dim peak As Single
        ReadMultipleGainFileSched(pm, z, New List(Of Integer) From {0, 1}, dts, "Light", IDFGainEnum.Lighting, peak)
        Dim s = pm.IDF.AnnualSchedules.Single()
        Assert.Equal(20.0F, peak)          ' 10 x factor 2 on day 2
        ' Each hour is divided by the 20 peak: day 1 (IC 0) 10 / 20 = 0.5; index 30 is day 2 hour
        ' 7 (IC 1), 20 / 20 = 1.
        Assert.Equal(0.5F, s(0))
        Assert.Equal(1.0F, s(30))
        Assert.Equal("Fraction", s.ScheduleTypeLimits)
    End Sub

    <Fact>
    Public Sub SetbackHoursOfAScheduleReplaceTheProfileValue()
        Dim pm As New clsProjectManager(False, True)
        Dim dts As List(Of TBD.dayType) = Nothing
        Dim z = TwoIcZone(pm, dts)
        ' The schedule is 0 for hours 1 to 6 and 1 after them.
        Dim sch = pm.TBD.Building.AddSchedule()
        For h = 1 To 24
            sch.values(h) = If(h <= 6, 0, 1)
        Next
        For i = 0 To 1
            z.GetIC(i).GetThermostat.GetProfile(1).schedule = sch
            ' During the schedule's 0 hours the setback 30 replaces the profile value, so index 0
            ' (hour 1) is 30 and index 6 (hour 7) is back to 24.
            z.GetIC(i).GetThermostat.GetProfile(1).setbackValue = 30
        Next
        ReadMultipleThermostatFileSched(pm, z, New List(Of Integer) From {0, 1}, dts, "Cool", True)
        Dim s = pm.IDF.AnnualSchedules.Single()
        Assert.Equal(30.0F, s(0))
        Assert.Equal(24.0F, s(6))
    End Sub

    ''' <summary>IC 1 holds on day 2 and, from a changed calendar, on day 365: each compact reader closes a period on the day
    ''' before the IC changes, so days 2 and 365 get IC 1's values and the last period still runs through 12/31.</summary>
    <Fact>
    Public Sub CompactSchedulesCloseEachPeriodTheDayBeforeTheConditionChanges()
        Dim pm As New clsProjectManager(False, True)
        Dim dts As List(Of TBD.dayType) = Nothing
        Dim z = TwoIcZone(pm, dts)
        Dim cal = pm.TBD.Building.GetCalendar
        ' Moving day 365 to day type 2 puts IC 1 on days 2 and 365, making a period close on
        ' 12/30.
        cal.days(365).dayType = cal.dayTypes(2)
        For i = 0 To 1
            ' Each profile is of type ifNone with a plain value; the expected output carries the
            ' value: 60/61, and lights 5/10 scaled to the 10 peak, giving 0.5/1.
            z.GetIC(i).GetThermostat.GetProfile(TBD.Profiles.ifDehumidSP).type = TBD.ProfileTypes.ifNone
            z.GetIC(i).GetThermostat.GetProfile(TBD.Profiles.ifDehumidSP).value = 60 + i
            z.GetIC(i).GetInternalGain.GetProfile(TBD.Profiles.ifLights).type = TBD.ProfileTypes.ifNone
            z.GetIC(i).GetInternalGain.GetProfile(TBD.Profiles.ifLights).value = 5 + 5 * i
        Next
        Dim codes As New List(Of Integer) From {0, 1}
        Dim peak As Single
        ReadMultipleThermostatCompact(pm, z, codes, dts, "Cool", True)
        ReadMultipleHumidistatCompact(pm, z, codes, dts, "Dehum", True)
        ReadMultipleGainCompact(pm, z, codes, dts, "Light", IDFGainEnum.Lighting, peak)
        ' Each compact schedule becomes "Through=first hour value" pairs. Day 1 (IC 0) closes 1/1,
        ' day 2 (IC 1) 1/2, days 3 to 364 (IC 0) 12/30, and day 365 (IC 1) 12/31.
        Dim got = pm.IDF.EXPCompactSchedules.Select(Function(s) String.Join(" ", s.Through.Select(Function(t, k) t & "=" & s.HourInfo(k).HrValue(0)))).ToArray()
        Assert.Equal({"1/1=24 1/2=26 12/30=24 12/31=26", "1/1=60 1/2=61 12/30=60 12/31=61", "1/1=0.5 1/2=1 12/30=0.5 12/31=1"}, got)
    End Sub

    ''' <summary>Day type 2 (day 2) is covered by no IC, IC 0 holds on day type 1 and IC 1 on day type 3 (day 3): the
    ''' uncovered day keeps the previous day's IC and day 3 takes IC 1's set point, humidity and lights.</summary>
    <Fact>
    Public Sub DayTypeThatNoConditionCoversKeepsThePreviousDaysCondition()
        Dim pm As New clsProjectManager(False, True) With {.Options = New clsOptions With {.Automation = True}}
        Dim dts As List(Of TBD.dayType) = Nothing
        Dim z = TwoIcZone(pm, dts)
        Dim cal = pm.TBD.Building.GetCalendar
        ' Day 3 moves to day type 3, which is added to the list so the readers see three day
        ' types.
        cal.days(3).dayType = cal.dayTypes(3)
        dts.Add(cal.dayTypes(3))
        For i = 0 To 1
            ' IC 0 is set on day type 1 and IC 1 on day type 3; no IC is set on day type 2.
            z.GetIC(i).SetDayType(cal.dayTypes(1 + 2 * i), True)
            z.GetIC(i).GetThermostat.GetProfile(5).value = 60 + i   ' the humidity upper limit, as the import writes it
        Next
        ' The ReadAll readers get no zone argument; zone 0 is put in a zone list of pm.IDF here.
        Dim zl As New clsIDFZoneList
        zl.ZoneIndex.Add(0)
        pm.IDF.ZoneLists.Add(zl)
        ReadAllThermostats(pm, dts)
        ReadAllHumidistats(pm, dts)
        Dim got = pm.IDF.EXPCompactSchedules.Where(Function(s) s.Name.Contains("Cooling") OrElse s.Name.Contains("Dehum")).Select(Function(s) String.Join(" ", s.Through.Select(Function(t, k) t & "=" & s.HourInfo(k).HrValue(0)))).ToArray()
        ' Day 2 keeps IC 0's values, so IC 0's first period runs through 1/2, IC 1's day 3 closes
        ' 1/3, and IC 0 holds on to 12/31.
        Assert.Equal({"1/2=24 1/3=26 12/31=24", "1/2=60 1/3=61 12/31=60"}, got)
        ReadAllGains(pm, dts, IDFGainEnum.Lighting)
        Dim light = pm.IDF.AnnualSchedules.Single()
        ' Days 1 and 2 give IC 0's 10 / 20 = 0.5, day 3 IC 1's 20 / 20 = 1, and day 4 is back to
        ' 0.5.
        Assert.Equal({0.5F, 0.5F, 1.0F, 0.5F}, {light(0), light(24), light(48), light(72)})
    End Sub

    ''' <summary>By-day heating and humidification profiles with a schedule off for hours 1 to 6 take their setback there, as
    ''' cooling and dehumidification do.</summary>
    <Fact>
    Public Sub ByDaySetbackHoursReachHeatingAndHumidification()
        Dim pm As New clsProjectManager(False, True)
        Dim dts As List(Of TBD.dayType) = Nothing
        Dim z = TwoIcZone(pm, dts)
        Dim sch = pm.TBD.Building.AddSchedule()
        For h = 1 To 24
            sch.values(h) = If(h <= 6, 0, 1)
        Next
        Dim y(8760) As Single
        ' Profiles 1, 2, 5 and 6 each hold 20 + p with setback 10 + p. The four schedules come out
        ' in that order, hour 1 (index 0) at the setback and hour 7 (index 6) at the profile
        ' value, e.g. 11/21 for p = 1.
        For Each p In {1, 2, 5, 6}
            For h = 1 To 8760
                y(h) = 20 + p
            Next
            With z.GetIC(0).GetThermostat.GetProfile(p)
                .type = TBD.ProfileTypes.tbdProfileByDay
                .SetYearlyValues(y)
                .schedule = sch
                .setbackValue = 10 + p
            End With
        Next
        ReadSingleThermostat(pm, z, z.GetIC(0))
        ReadSingleHumidistat(pm, z, z.GetIC(0))
        Assert.Equal({"11/21", "12/22", "15/25", "16/26"}, pm.IDF.AnnualSchedules.Select(Function(s) s(0) & "/" & s(6)).ToArray())
    End Sub

    <Fact>
    Public Sub BlankEntriesAndTabsAreRemovedFromTheSplitText()
        ' The input mixes a whitespace-only entry, an empty one and a tab inside "A;".
        Dim arr = {"Zone,", "  ", "A" & vbTab & ";", ""}
        Dim res = RemoveBlankEntriesFromStringArray(Nothing, arr)
        ' Blank and empty entries are dropped and the tab is taken out, leaving "A;".
        Assert.Equal({"Zone,", "A;"}, res)
    End Sub

    <Fact>
    Public Sub SurfaceTypeFollowsTheBoundaryCondition()
        Dim s As New clsIDFSurface With {.Name = "S", .ParentZoneIndex = 0}
        s.OBoundaryCondition = OBC.Outdoors
        ' Outdoors gives 0 and Ground gives 1.
        Assert.Equal(0, s.TBDSurfType(Nothing))
        s.OBoundaryCondition = OBC.Ground
        Assert.Equal(1, s.TBDSurfType(Nothing))
        ' With a Surface boundary, OBoundCondObjIndex 1 gives 3 and a link, while 0 gives 4 and no
        ' link.
        s.OBoundaryCondition = OBC.Surface
        s.OBoundCondObjIndex = 1
        Assert.Equal(3, s.TBDSurfType(Nothing))
        Assert.True(s.isLink())
        s.OBoundCondObjIndex = 0
        Assert.Equal(4, s.TBDSurfType(Nothing))
        Assert.False(s.isLink())
    End Sub

    <Fact>
    Public Sub VertexCoordinatesReadAndWriteTheSameStore()
        Dim vh As New clsIDFVertexHolder
        ' vh(i, k) holds vertex i's coordinate k (0 = X, 1 = Y, 2 = Z), the same store XCoord,
        ' YCoord and ZCoord use; writing vertex 1's X makes NumVerts 2.
        vh(0, 0) = 1 : vh(0, 1) = 2 : vh(0, 2) = 3
        vh.XCoord(1) = 4
        Assert.Equal(2, CInt(vh.NumVerts))
        Assert.Equal(2.0F, vh.YCoord(0))
        Assert.Equal(3.0F, vh.ZCoord(0))
        Assert.Equal(4.0F, vh(1, 0))
    End Sub
End Class
