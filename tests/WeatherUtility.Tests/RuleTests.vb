' Checks the module's psychrometric functions against known values and against each other, the
' split of an hour of year into day and hour, and clsSun's vertical-surface radiation against sun
' positions worked out by hand, then drives Form1's jobs into their failure branches to fix the
' message each shows and that the form, grid or file is left unchanged. Expected radiation values
' share one pattern: a wall with no beam receives half the diffuse plus half of 0.2 times the
' global.
Imports SpreadsheetLight
Imports WeatherUtility

''' <summary>The rules and branches the jobs rest on: psychrometrics, hour numbering, sun geometry, error paths.</summary>
Public Class RuleTests

    <Fact>
    Sub SaturationPressure_OverWaterAndOverIce()
        Assert.Equal(2.339, SATURATED_VAPOUR_PRESSURE(20), 3)     ' kPa, over water
        Assert.Equal(0.2599, SATURATED_VAPOUR_PRESSURE(-10), 4)   ' kPa, over ice
        ' At absolute zero, -273.15, the function returns exactly 0.
        Assert.Equal(0.0, SATURATED_VAPOUR_PRESSURE(-273.15))
    End Sub

    <Fact>
    Sub Humidity_RatioRhAndWetBulb_AgreeWithEachOther()
        Dim w = HUMRAT_FROM_RH(20, 50)
        ' Humidity ratio in kg of water per kg of dry air, 0.00726 at 20 C and 50 %; feeding it
        ' back must give 50 % again.
        Assert.Equal(0.00726, w, 5)
        Assert.Equal(50.0, RELATIVE_HUMIDITY_FROM_HUMRAT(20, w), 3)
        ' Saturated air: wet bulb equals dry bulb.
        Assert.Equal(100.0, RELATIVE_HUMIDITY_FROM_HUMRAT(25, HUMRAT_FROM_WETBULB(25, 25)), 1)
        Assert.Equal(25.0, WETBULB_FROM_HUMRAT(25, HUMRAT_FROM_RH(25, 100)), 1)
        ' 30 C at 40 % has a wet bulb near 20 C; a wet bulb below freezing stays below the dry bulb.
        Assert.InRange(WETBULB_FROM_HUMRAT(30, HUMRAT_FROM_RH(30, 40)), 19.7, 20.5)
        Dim wbCold = WETBULB_FROM_HUMRAT(-5, HUMRAT_FROM_RH(-5, 60))
        Assert.InRange(wbCold, -7.5, -5.5)
    End Sub

    <Fact>
    Sub HourOfYear_SplitsIntoDayAndHour()
        ' Hours run 1 to 24 within a day, so hour 24 closes day 1 and hour 25 opens day 2.
        Assert.Equal({1, 24}, {YD_Day_From_Hour(24), YD_Hour_From_Hour(24)})
        Assert.Equal({2, 1}, {YD_Day_From_Hour(25), YD_Hour_From_Hour(25)})
        Assert.Equal({365, 24}, {YD_Day_From_Hour(8760), YD_Hour_From_Hour(8760)})
    End Sub

    ''' <summary>
    ''' Places the sun for the hour at the given site with ground reflectance 0.2, hands it that
    ''' hour's diffuse and global horizontal radiation, and returns the four walls in the order
    ''' north, east, south, west.
    ''' </summary>
    Private Shared Function Vertical(lat As Single, lon As Single, tz As Single, hourOfYear As Integer, diffuse As Single, glob As Single) As Single()
        Dim sun As New clsSun(lat, lon, tz, 0.2F)
        sun.CalculateAzimuthElevation(hourOfYear)
        sun.SetThisHourHorizontalGlobal(diffuse, glob)
        Return {sun.GetVerticalSolarNorth(), sun.GetVerticalSolarEast(), sun.GetVerticalSolarSouth(), sun.GetVerticalSolarWest()}
    End Function

    <Fact>
    Sub Sun_NoonBeamFallsOnTheEquatorSide()
        ' 21 June, 12:00-13:00 in London: sun high in the south, a little west.
        Dim v = Vertical(51.5F, 0, 0, 171 * 24 + 13, 200, 700)
        Dim shadeOnly = 200 * 0.5 + 700 * 0.2 * 0.5
        Assert.Equal(shadeOnly, v(0), 2)                  ' north
        Assert.InRange(v(2), 400.0, 470.0)               ' south: about 269 beam + 170
        Assert.True(v(3) > v(1))                          ' afternoon half: west before east
        ' 21 June, 12:00-13:00 in Sydney (winter): the sun is in the north.
        Dim s = Vertical(-33.9F, 151.2F, 10, 171 * 24 + 13, 100, 400)
        Assert.True(s(0) > s(2) + 100)
        Assert.Equal(100 * 0.5 + 400 * 0.2 * 0.5, s(2), 2)
    End Sub

    <Fact>
    Sub Sun_MorningAndAfternoonMirrorAboutSolarNoon()
        ' 15 June, when the equation of time is near zero: 10:00-11:00 east equals 13:00-14:00 west.
        Dim am = Vertical(45, 0, 0, 165 * 24 + 11, 150, 600)
        Dim pm = Vertical(45, 0, 0, 165 * 24 + 14, 150, 600)
        Assert.True(am(1) > am(3) + 100)
        Assert.InRange(Math.Abs(am(1) - pm(3)), 0.0F, 3.0F)
        ' Longitude and time zone move solar noon: 15 E on UTC is an hour ahead of the clock.
        Dim shifted = Vertical(45, 15, 0, 165 * 24 + 10, 150, 600)
        Assert.InRange(Math.Abs(am(1) - shifted(1)), 0.0F, 3.0F)
    End Sub

    <Fact>
    Sub Sun_BelowTheHorizonGivesNoBeam()
        ' Hour 1 is night, so every wall gets the same 20*0.5 + 30*0.2*0.5 = 13.
        Dim v = Vertical(51.5F, 0, 0, 1, 20, 30)          ' 1 January, 00:00-01:00
        Dim shadeOnly = CSng(20 * 0.5 + 30 * 0.2 * 0.5)
        Assert.Equal({shadeOnly, shadeOnly, shadeOnly, shadeOnly}, v)
    End Sub

    <Fact>
    Sub WriteToNewGaldavia_IllegalValueStopsWithoutSaving()
        Dim frm As New Form1
        FillSampleYear(frm)
        ' An unreadable latitude must stop the export before the file is created.
        frm.tbLatitude.Text = "north"
        Dim p = TempFile(".galdavia")
        Dim msgs = Answering(Sub() Invoke(frm, "WriteToNewGALDAVIA", p))
        Assert.Equal({FmtStr("STR_ExportFailedIllegal")}, msgs)
        Assert.False(File.Exists(p))
    End Sub

    <Fact>
    Sub ImportFromTbd_WithoutWeatherYearLeavesTheGrid()
        Dim p = TempFile(".tbd")
        Dim tbd As New TBD.TBDDocument
        ' A TBD with no weather year; the import must report it and leave the sample year in the
        ' form and grid.
        tbd.create(p) : tbd.save() : tbd.close()
        Dim frm As New Form1
        FillSampleYear(frm)
        Dim msgs = Answering(Sub() Invoke(frm, "ImportFromTBD", p))
        Assert.Equal({FmtStr("STR_NoWeatherDataInSelectedTBD")}, msgs)
        Assert.Equal("Sample", frm.tbName.Text)
        Assert.Equal(300.0, CDbl(Cell(frm, 10, "LBL_ColumnGlobalRad")))
    End Sub

    <Fact>
    Sub CalculateRh_BlankWetBulbReportsIllegalValue()
        Dim frm As New Form1
        FillSampleYear(frm)
        ' The sample year's wet bulb column is blank, so the calculation fails and RH keeps the
        ' sample's 60.
        Dim msgs = Answering(Sub() Click(frm, "CalcRHfromWBDB_Click"))
        Assert.Equal({FmtStr("STR_CalcFailedIllegal")}, msgs)
        Assert.Equal(60.0, CDbl(Cell(frm, 0, "LBL_RH")))
    End Sub

    <Fact>
    Sub SelectWeatherYear_NothingChosenReportsAndLoadsNothing()
        Dim p = TempFile(".galdavia")
        Dim doc As New GALDAVIA.Document
        doc.create(p)
        doc.weatherRoot.AddWeatherYear().name = "Only"
        doc.save() : doc.close()
        Dim frm As New Form1
        Dim sel As New frmSelectWY(frm, p)
        ' Pressing select with no year chosen shows these two messages, in this order, and loads
        ' nothing.
        Dim msgs = Answering(Sub() Click(sel, "btnSelect_Click"))
        Assert.Equal({FmtStr("STR_NothingSelected"), FmtStr("STR_FailedLocateSelectedWeatherFile")}, msgs)
        Assert.Equal("", frm.tbName.Text)
    End Sub

    <Fact>
    Sub PasteIntoReadOnlyColumn_IsRefused()
        Dim frm As New Form1
        frm.Show()
        Try
            Dim grid = frm.DataGridView1
            grid.ClearSelection()
            ' The hour column is read-only and holds 6 in row 5, which must survive the paste.
            grid.Item(grid.Columns(FmtStr("LBL_ColumnHour")).Index, 5).Selected = True
            Clipboard.SetText("99")
            Dim msgs = Answering(Sub() Invoke(frm, "PasteClipboard"))
            Assert.Equal({FmtStr("STR_DataCannotBePastedHere")}, msgs)
            Assert.Equal("6", Cell(frm, 5, "LBL_ColumnHour").ToString())
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Sub PasteOfOneRowPastTheLastColumn_FillsWhatFits()
        Dim frm As New Form1
        frm.Show()
        Try
            Dim grid = frm.DataGridView1
            grid.ClearSelection()
            grid.Item(grid.Columns(FmtStr("LBL_Wetbulb")).Index, 5).Selected = True
            Clipboard.SetText("7" & vbTab & "8")
            Invoke(frm, "PasteClipboard")
            Assert.Equal("7", Cell(frm, 5, "LBL_Wetbulb").ToString())
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Sub ExcelExport_WetBulbColumnFollowsDryBulbOnlyWhenFilled()
        Dim frm = MainForm()
        FillSampleYear(frm)
        FillGrid(frm, New Dictionary(Of String, Func(Of Integer, Object)) From {{"LBL_Wetbulb", Function(h) 4}})
        Dim p = TempFile(".xlsx")
        ' With wet bulb filled, its column comes straight after dry bulb, before cloud cover, wind
        ' speed and direction.
        Answering(Sub() frm.OutputToExcel(New clsExcelOutputSettings(p, True, False, True, True, False, False, 0.2F)))
        Using sheet As New SLDocument(p)
            Dim titles = Enumerable.Range(3, 6).Select(Function(c) sheet.GetCellValueAsString(11, c)).ToArray()
            Assert.Equal({FmtStr("LBL_DryBulb"), FmtStr("LBL_Wetbulb"), FmtStr("LBL_CloudCover"),
                          FmtStr("LBL_WindSpeed"), FmtStr("LBL_WindDirection"), ""}, titles)
            Assert.Equal(4.0, sheet.GetCellValueAsDouble(20, 4))
            Assert.Equal(0.5, sheet.GetCellValueAsDouble(20, 5))
            ' Row 9 stays empty here, whereas the export with vertical solar puts 0.2 in B9.
            Assert.Equal("", sheet.GetCellValueAsString("A9"))
        End Using
    End Sub
End Class
