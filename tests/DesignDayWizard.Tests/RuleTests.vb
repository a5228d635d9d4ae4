Imports DesignDayWizard
Imports DesignDayWizard.Data.ASHRAE
Imports DesignDayWizard.Data.ASHRAE.ASHRAEEnums

''' <summary>The rules the jobs rest on: design-condition months and database columns, station search and
''' distance, the ranking of peak days, and the wizard's steps over a page it skips.</summary>
Public Class RuleTests

    ''' <summary>Without a heating day the heating zone page is skipped both ways: Next from the weather page lands on
    ''' the cooling zone page, Back from there returns to the weather page.</summary>
    <Fact>
    Public Sub WithoutAHeatingDay_NextAndBackSkipTheHeatingZonePage()
        Dim messages As New List(Of String)
        Dim pages As New List(Of String)
        Dim note As Func(Of frmMain, Boolean) = Function(form)
                                                    pages.Add(form.wzdDesignDay.Pages(form.wzdDesignDay.PageIndex).Name)
                                                    Return True
                                                End Function
        RunWizard(MakeTbd(NewDir()), New List(Of Func(Of frmMain, Boolean)) From {
            NextPage, Choose(False, True, False),
            Act(Sub(form)
                    Dim p = Panel(Of pnlCustomWeatherSetup)(form, 2)
                    p.radTBDAsSource.Checked = True
                    p.TabControl1.SelectedTab = p.tpgCoolingDesignCondition
                    form.wzdDesignDay.PerformNext()
                End Sub), note,
            Act(Sub(form) form.wzdDesignDay.PerformBack()), note,
            NextPage, note}, messages)
        Assert.Empty(messages)
        Assert.Equal({"pgCDDZoneSetup", "pgCustomWeatherSelection", "pgCDDZoneSetup"}, pages)
    End Sub

    <Fact>
    Public Sub GetMonthIntFromEnum_GivesTheMonthInTheMembersName()
        Dim months = {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}
        For Each t As DesignConditionType In [Enum].GetValues(GetType(DesignConditionType))
            Dim expected = Array.FindIndex(months, Function(m) t.ToString().EndsWith(m)) + 1
            Assert.True(expected = GetMonthIntFromEnum(t), t.ToString())
        Next
    End Sub

    ''' <summary>Every condition type reads its own columns of the shipped schema: dry-bulb conditions the design
    ''' dry bulb (30) with its coincident wet bulb (20) and ranges (8/3), wet-bulb conditions the design wet bulb
    ''' (22) with its coincident dry bulb (27) and ranges (7/2); annual cooling takes the hottest month.</summary>
    <Fact>
    Public Sub DesignConditions_ReadTheirOwnColumns()
        Dim dir = NewDir()
        Dim db As New ASHRAEWeatherDatabaseWrapper(MakeAshraeDb(dir, {37760, "Station", 52.3, 0.6, -7.5}))
        Dim station = db.GetNearestDataLocations(52.3, 0.6, 1)(37760)
        For Each t As DesignConditionType In [Enum].GetValues(GetType(DesignConditionType))
            If t = DesignConditionType.CustomCoolingDesignDay OrElse t = DesignConditionType.CustomHeatingDesignDay Then Continue For
            Dim c = db.GetDesignDataForWeatherLocation(t, station)
            Assert.True(c IsNot Nothing, t.ToString())
            Dim name = t.ToString()
            If name.StartsWith("AnnualHeating") Then
                Dim h = CType(c, ASHRAEHeatingDesignCondition)
                Assert.Equal(If(t = DesignConditionType.AnnualHeatingDB99p6, -7.5, -5.5), h.DrybulbTemperature)
                Assert.Equal(1, h.Month)
                Continue For
            End If
            Dim k = CType(c, ASHRAECoolingDesignCondition)
            Dim wet = name.Contains("WB")
            Assert.True({If(wet, 27.0, 30.0), If(wet, 22.0, 20.0), If(wet, 7.0, 8.0), If(wet, 2.0, 3.0), 0.45, 2.1, 4.0, 270.0}.SequenceEqual(
                        {k.DrybulbTemp, k.WetbulbTemp, k.MeanCoincidentDryBulbRange, k.MeanCoincidentWetBulbRange, k.BeamOpticalDepthTauB, k.DiffuseOpticalDepthTauD, k.WindSpeed, CDbl(k.WindDirection)}), name)
            Assert.Equal(If(name.StartsWith("Annual"), 7, GetMonthIntFromEnum(t)), k.Month)
        Next
    End Sub

    <Fact>
    Public Sub StationSearch_CrossesTheDateLine_AndDistanceIsGreatCircle()
        Dim dir = NewDir()
        Dim db As New ASHRAEWeatherDatabaseWrapper(MakeAshraeDb(dir, {1, "East", 0.0, 179.6, 0.0}, {2, "West", 0.0, -179.6, 0.0}, {3, "Middle", 0.0, 0.0, 0.0}))
        Assert.Equal({1, 2}, db.GetNearestDataLocations(0, -179.8, 1).Keys.OrderBy(Function(k) k))
        Assert.Equal({1, 2}, db.GetNearestDataLocations(0, 179.8, 1).Keys.OrderBy(Function(k) k))
        Assert.Equal({3}, db.GetNearestDataLocations(0.5, 0.5, 1).Keys)
        Dim east = db.GetNearestDataLocations(0, 179.8, 1)(1)
        ' 0.8 degrees of longitude across the date line at the equator, and 1 degree of latitude
        Assert.Equal(0.8 * 111.195, east.DistanceFromLocation(0, -179.6), 1)
        Assert.Equal(111.195, east.DistanceFromLocation(1, 179.6), 1)
    End Sub

    <Fact>
    Public Sub StationSearch_PastAPole_KeepsToThatPole()
        Dim db As New ASHRAEWeatherDatabaseWrapper(MakeAshraeDb(NewDir(), {1, "North", 85.5, 0.0, 0.0}, {2, "South", -85.5, 0.0, 0.0}))
        Assert.Equal({1}, db.GetNearestDataLocations(85, 0, 10).Keys)
        Assert.Equal({2}, db.GetNearestDataLocations(-85, 0, 10).Keys)
    End Sub

    <Fact>
    Public Sub StorePeakValue_KeepsTheFiveHighestDays_ByDryBulbOrByRadiation()
        Dim panel As New pnlCustomWeatherSetup()
        Dim db = {20.0, 25, 18, 30, 22, 27, 24, 19}
        Dim rad = {500.0, 300, 700, 100, 600, 200, 800, 400}
        Dim byDB(4, 2) As Double, byRad(4, 2) As Double
        For d = 0 To db.Length - 1
            panel.StorePeakValue(db(d), rad(d), byDB, d + 1, True)
            panel.StorePeakValue(db(d), rad(d), byRad, d + 1, False)
        Next
        Assert.Equal({4.0, 6, 2, 7, 5}, Enumerable.Range(0, 5).Select(Function(i) byDB(i, 2)))
        Assert.Equal({30.0, 27, 25, 24, 22}, Enumerable.Range(0, 5).Select(Function(i) byDB(i, 0)))
        Assert.Equal({7.0, 3, 5, 1, 8}, Enumerable.Range(0, 5).Select(Function(i) byRad(i, 2)))
        Assert.Equal({800.0, 700, 600, 500, 400}, Enumerable.Range(0, 5).Select(Function(i) byRad(i, 1)))
    End Sub
End Class
