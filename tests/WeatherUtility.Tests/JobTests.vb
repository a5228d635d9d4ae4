' Builds weather input in code (a synthetic EPW file, GALDAVIA and TBD documents, or the grid
' filled directly), runs each import, calculation and export of Form1 by invoking its private
' methods, and reads the results back from the form's text boxes, its DataTable or the written
' file. Answering collects the message boxes, so each test also fixes which messages a job shows.
' Grid rows are zero-based hours of the year: day d, hour h (1 to 24) sits in row (d-1)*24+h-1, so
' day 2 hour 12 is row 35. Exported sheets put the column titles on row 11 and hour h on row h+11.
Imports System.Globalization
Imports SpreadsheetLight
Imports WeatherUtility

''' <summary>Each job of the program, run through its own form code on input made here, results read back.</summary>
Public Class JobTests

    ''' <summary>
    ''' Writes a full-year EPW: eight header lines, then 8760 hourly rows of 35 comma-separated
    ''' fields, all formatted in the invariant culture so every decimal uses a point whatever the
    ''' test's culture. Only the fields the import is checked on are set; the rest stay "0".
    ''' </summary>
    Private Shared Function WriteEpw() As String
        Dim p = TempFile(".epw")
        Dim c = CultureInfo.InvariantCulture
        Using w As New StreamWriter(p)
            w.WriteLine("LOCATION,Testville,-,GBR,Test,000000,51.15,-0.18,0.0,62.0")
            w.WriteLine("DESIGN CONDITIONS,0")
            w.WriteLine("TYPICAL/EXTREME PERIODS,0")
            w.WriteLine("GROUND TEMPERATURES,0")
            w.WriteLine("HOLIDAYS/DAYLIGHT SAVINGS,No,0,0,0")
            w.WriteLine("COMMENTS 1,Sample data source")
            w.WriteLine("COMMENTS 2,")
            w.WriteLine("DATA PERIODS,1,1,Data,Sunday,1/1,12/31")
            For h = 1 To 8760
                ' Splits the hour of year into a day and a 1-based hour, e.g. h = 36 gives day 2,
                ' hr 12, which is grid row 35.
                Dim day = (h - 1) \ 24 + 1, hr = (h - 1) Mod 24 + 1
                Dim f(34) As String
                For i = 0 To 34 : f(i) = "0" : Next
                f(0) = "1999" : f(1) = "1" : f(2) = day.ToString(c) : f(3) = hr.ToString(c) : f(4) = "60"
                ' Dry bulb climbs 0.5 C each hour from 0.5 at hr 1 to 12 at hr 24, so every day's
                ' mean is 150 / 24 = 6.25.
                f(6) = (hr * 0.5).ToString(c)        ' dry bulb
                f(8) = "70"                           ' relative humidity
                f(13) = If(hr = 12, "400", "0")       ' global horizontal
                f(15) = If(hr = 12, "150", "0")       ' diffuse horizontal
                f(20) = "225"                         ' wind direction
                f(21) = "4.5"                         ' wind speed
                f(22) = "7"                           ' total sky cover (tenths)
                w.WriteLine(String.Join(",", f))
            Next
        End Using
        Return p
    End Function

    <Fact>
    Sub ImportEpw_FillsMetadataAndGrid()
        Dim epw = WriteEpw()
        Dim frm As New Form1
        Dim msgs = Answering(Sub() Invoke(frm, "ImportFromEPW", epw))

        ' Exactly one message, the completion notice, so any extra warning raised during the
        ' import fails this.
        Assert.Equal({FmtStr("LBL_ImportComplete")}, msgs)
        Assert.Equal(Path.GetFileName(epw), frm.tbName.Text)
        Assert.Equal("Sample data source", frm.tbDescription.Text)
        Assert.Equal(51.15, CDbl(frm.tbLatitude.Text), 6)
        Assert.Equal(-0.18, CDbl(frm.tbLongitude.Text), 6)
        Assert.Equal(0.0, CDbl(frm.tbTimeZone.Text), 6)
        Assert.Equal(62.0, CDbl(frm.tbAltitude.Text), 6)
        Assert.Equal("1999", frm.tbYear.Text)
        Assert.Equal(6.25, CDbl(frm.tbGroundTemp.Text), 3)   ' mean of 0.5 .. 12 dry bulb
        ' Day 2, 12:00 is row 35.
        Assert.Equal(400.0, CDbl(Cell(frm, 35, "LBL_ColumnGlobalRad")))
        Assert.Equal(150.0, CDbl(Cell(frm, 35, "LBL_ColumnDiffuseRad")))
        Assert.Equal(0.0, CDbl(Cell(frm, 34, "LBL_ColumnGlobalRad")))
        ' Sky cover is written in tenths (7) and held in the grid as a fraction.
        Assert.Equal(0.7, CDbl(Cell(frm, 35, "LBL_CloudCover")), 6)
        Assert.Equal(6.0, CDbl(Cell(frm, 35, "LBL_DryBulb")))
        Assert.Equal(70.0, CDbl(Cell(frm, 8759, "LBL_RH")))
        Assert.Equal(4.5, CDbl(Cell(frm, 8759, "LBL_WindSpeed")))
        Assert.Equal(225.0, CDbl(Cell(frm, 0, "LBL_WindDirection")))
        ' The EPW carries no wet bulb, so that column is left blank rather than 0.
        Assert.Equal("", Cell(frm, 0, "LBL_Wetbulb"))
    End Sub

    <Fact>
    Sub ImportEpw_UnderADecimalCommaCulture_ReadsThePointDecimals()
        Dim epw = WriteEpw()
        Dim saved = Threading.Thread.CurrentThread.CurrentCulture
        ' The culture is switched before the form is created, so both the form and the import run
        ' with a decimal comma while the file still uses points.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Dim frm As New Form1
        Try
            Answering(Sub() Invoke(frm, "ImportFromEPW", epw))
            Assert.Equal(4.5, CDbl(Cell(frm, 8759, "LBL_WindSpeed")))   ' the grid's text is in the user's culture
            Assert.Equal(0.5, CDbl(Cell(frm, 0, "LBL_DryBulb")))
            Assert.Equal(51.15, CDbl(frm.tbLatitude.Text), 6)
        Finally
            ' Restored in Finally so that a failed assertion does not leave de-DE on the thread
            ' for the tests that follow.
            Threading.Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Sub ImportFromGaldavia_ListsYearsDepthFirstAndLoadsTheChosenOne()
        ' A GALDAVIA file with one year at the root and a second one, filled for day 2 hour 12,
        ' inside a child folder.
        Dim p = TempFile(".galdavia")
        Dim doc As New GALDAVIA.Document
        doc.create(p)
        doc.weatherRoot.AddWeatherYear().name = "Top year"
        Dim folder = doc.weatherRoot.AddChildFolder()
        folder.name = "Europe"
        Dim wy = folder.AddWeatherYear()
        wy.name = "London" : wy.description = "Heathrow" : wy.latitude = 51.5F : wy.longitude = -0.45F
        wy.timeZone = 0 : wy.year = 2005 : wy.groundTemperature = 11.5F : wy.altitude = 25
        Dim d = wy.weatherDays(2)
        ' d(12) sets the day's default indexer for hour 12; the form shows that value in the
        ' global radiation column.
        d(12) = 420 : d.diffuseRadiation(12) = 130 : d.cloudCover(12) = 0.3F : d.dryBulb(12) = 8.5F
        d.humidity(12) = 66 : d.windSpeed(12) = 2.5F : d.windDirection(12) = 90
        doc.save() : doc.close()

        Dim frm As New Form1
        Dim sel As New frmSelectWY(frm, p)
        Assert.Equal({"Top year", "London"}, sel.ComboBox1.Items.Cast(Of String)())
        ' The year is chosen through the combo's text; btnSelect then loads that year into frm.
        sel.ComboBox1.Text = "London"
        Dim msgs = Answering(Sub() Click(sel, "btnSelect_Click"))

        Assert.Equal({FmtStr("LBL_ImportComplete")}, msgs)
        Assert.Equal("London", frm.tbName.Text)
        Assert.Equal("Heathrow", frm.tbDescription.Text)
        Assert.Equal(51.5, CDbl(frm.tbLatitude.Text), 4)
        Assert.Equal("2005", frm.tbYear.Text)
        Assert.Equal(11.5, CDbl(frm.tbGroundTemp.Text), 4)
        Assert.Equal(420.0, CDbl(Cell(frm, 35, "LBL_ColumnGlobalRad")))
        Assert.Equal(130.0, CDbl(Cell(frm, 35, "LBL_ColumnDiffuseRad")))
        Assert.Equal(0.3, CDbl(Cell(frm, 35, "LBL_CloudCover")), 5)
        Assert.Equal(8.5, CDbl(Cell(frm, 35, "LBL_DryBulb")))
        Assert.Equal(66.0, CDbl(Cell(frm, 35, "LBL_RH")))
        Assert.Equal(2.5, CDbl(Cell(frm, 35, "LBL_WindSpeed")))
        Assert.Equal(90.0, CDbl(Cell(frm, 35, "LBL_WindDirection")))
    End Sub

    <Fact>
    Sub ImportFromTbd_ReadsTheBuildingsWeatherYear()
        ' A TBD whose building holds a weather year with values only in the last hour of the year,
        ' day 365 hour 24.
        Dim p = TempFile(".tbd")
        Dim tbd As New TBD.TBDDocument
        tbd.create(p)
        Dim wy = tbd.Building.AddWeatherYear()
        wy.name = "Site year" : wy.description = "From TBD" : wy.latitude = 40.5F : wy.longitude = -3.7F
        wy.timeZone = 1 : wy.year = 2010 : wy.groundTemperature = 15 : wy.altitude = 600
        Dim d = wy.weatherDays(365)
        d(24) = 5 : d.diffuseRadiation(24) = 4 : d.cloudCover(24) = 0.9F : d.dryBulb(24) = -2
        d.humidity(24) = 88 : d.windSpeed(24) = 7 : d.windDirection(24) = 350
        tbd.save() : tbd.close()

        Dim frm As New Form1
        Dim msgs = Answering(Sub() Invoke(frm, "ImportFromTBD", p))

        Assert.Equal({FmtStr("LBL_ImportComplete")}, msgs)
        Assert.Equal("Site year", frm.tbName.Text)
        Assert.Equal(600.0, CDbl(frm.tbAltitude.Text))
        Assert.Equal(1.0, CDbl(frm.tbTimeZone.Text))
        ' Day 365 hour 24 is the grid's last row, 364*24+24-1 = 8759.
        Assert.Equal(5.0, CDbl(Cell(frm, 8759, "LBL_ColumnGlobalRad")))
        Assert.Equal(4.0, CDbl(Cell(frm, 8759, "LBL_ColumnDiffuseRad")))
        Assert.Equal(-2.0, CDbl(Cell(frm, 8759, "LBL_DryBulb")))
        Assert.Equal(88.0, CDbl(Cell(frm, 8759, "LBL_RH")))
        Assert.Equal(350.0, CDbl(Cell(frm, 8759, "LBL_WindDirection")))
        ' The hour before stays 0, which shows the values were not placed one row early.
        Assert.Equal(0.0, CDbl(Cell(frm, 8758, "LBL_ColumnGlobalRad")))
    End Sub

    <Fact>
    Sub CalculateRhFromWetBulb_ThenWetBulbFromRh_RoundTrips()
        Dim frm As New Form1
        ' Only dry bulb 20 and wet bulb 15 are set, constant over the year; RH is derived from
        ' them.
        FillGrid(frm, New Dictionary(Of String, Func(Of Integer, Object)) From {
            {"LBL_DryBulb", Function(h) 20}, {"LBL_Wetbulb", Function(h) 15}})

        Assert.Empty(Answering(Sub() Click(frm, "CalcRHfromWBDB_Click")))
        Dim rh = CDbl(Cell(frm, 100, "LBL_RH"))
        Assert.InRange(rh, 58.0, 60.5)           ' 20 C dry bulb, 15 C wet bulb at sea level

        ' Blanking the wet bulb column makes the second step produce it afresh from the RH just
        ' calculated, so getting 15 back shows the two formulas invert each other.
        FillGrid(frm, New Dictionary(Of String, Func(Of Integer, Object)) From {{"LBL_Wetbulb", Function(h) ""}})
        Assert.Empty(Answering(Sub() Click(frm, "btnCalcWBfromRHDB_Click")))
        Assert.Equal(15.0, CDbl(Cell(frm, 8759, "LBL_Wetbulb")), 1)
    End Sub

    <Fact>
    Sub WriteToNewGaldavia_WritesOneFolderWithTheYear()
        Dim frm As New Form1
        FillSampleYear(frm)
        Dim p = TempFile(".galdavia")
        Dim msgs = Answering(Sub() Invoke(frm, "WriteToNewGALDAVIA", p))
        Assert.Equal({FmtStr("LBL_ExportComplete")}, msgs)

        Dim doc As New GALDAVIA.Document
        Assert.True(doc.openReadOnly(p))
        ' Folders and years are numbered from 1; the export created a single folder named by
        ' LBL_CustomWeather, so index 2 is Null.
        Dim folder = doc.weatherRoot.childFolders(1)
        Assert.Equal(FmtStr("LBL_CustomWeather"), folder.name)
        Assert.Null(doc.weatherRoot.childFolders(2))
        Dim wy = folder.weatherYears(1)
        Assert.Equal("Sample", wy.name)
        Assert.Equal(51.5F, wy.latitude)
        Assert.Equal(2001, wy.year)
        Dim d = wy.weatherDays(3)
        ' Hour 12 falls within the sample's daytime hours 10 to 16, so 300; hour 2 is night, so 0.
        ' Dry bulb at hour 12 is 5 + 11*0.5 = 10.5.
        Assert.Equal(300.0F, d.globalRadiation(12))
        Assert.Equal(0.0F, d.globalRadiation(2))
        Assert.Equal(100.0F, d.diffuseRadiation(12))
        Assert.Equal(10.5F, d.dryBulb(12))
        Assert.Equal(60.0F, d.humidity(12))
        Assert.Equal(180.0F, d.windDirection(1))
    End Sub

    <Fact>
    Sub WriteToExistingGaldavia_AddsAYearToTheCustomFolder()
        ' Sets up a file with an unrelated folder first and the custom folder second, the latter
        ' already holding one year.
        Dim p = TempFile(".galdavia")
        Dim doc As New GALDAVIA.Document
        doc.create(p)
        doc.weatherRoot.AddChildFolder().name = "Europe"
        Dim custom = doc.weatherRoot.AddChildFolder()
        custom.name = FmtStr("LBL_CustomWeather")
        custom.AddWeatherYear().name = "Earlier"
        doc.save() : doc.close()

        Dim frm As New Form1
        FillSampleYear(frm)
        Dim msgs = Answering(Sub() Invoke(frm, "WriteToExistingGALDAVIA", p))
        Assert.Equal({FmtStr("LBL_ExportComplete")}, msgs)

        doc = New GALDAVIA.Document
        Assert.True(doc.openReadOnly(p))
        ' No third folder: the export reused the existing custom folder and appended its year
        ' after the one already there.
        Assert.Null(doc.weatherRoot.childFolders(3))
        custom = doc.weatherRoot.childFolders(2)
        Assert.Equal("Earlier", custom.weatherYears(1).name)
        Assert.Equal("Sample", custom.weatherYears(2).name)
        Assert.Equal(300.0F, custom.weatherYears(2).weatherDays(1).globalRadiation(10))
    End Sub

    <Fact>
    Sub WriteToTbd_AddsTheWeatherYearToTheBuilding()
        Dim p = TempFile(".tbd")
        Dim tbd As New TBD.TBDDocument
        tbd.create(p)
        tbd.Building.name = "Office"
        tbd.save() : tbd.close()

        Dim frm As New Form1
        FillSampleYear(frm)
        Dim msgs = Answering(Sub() Invoke(frm, "WriteToTBD", p))
        Assert.Equal({FmtStr("LBL_ExportComplete")}, msgs)

        tbd = New TBD.TBDDocument
        Assert.True(tbd.openReadOnly(p))
        Dim wy = tbd.Building.GetWeatherYear()
        Assert.Equal("Sample", wy.name)
        Assert.Equal(10.0F, wy.groundTemperature)
        ' weatherDays(200)(16) reads the day's default indexer, which receives the global
        ' radiation; hour 16 is the last daytime hour of the sample.
        Assert.Equal(300.0F, wy.weatherDays(200)(16))
        Assert.Equal(100.0F, wy.weatherDays(200).diffuseRadiation(16))
        Assert.Equal(0.5F, wy.weatherDays(200).cloudCover(16))
        Assert.Equal(3.0F, wy.weatherDays(200).windSpeed(16))
    End Sub

    <Fact>
    Sub GroundTemperature_DialogWritesIntoTheMainForm()
        Dim frm = MainForm()
        FillSampleYear(frm)
        ' The second lambda runs when the ground temperature dialog opens modally: it picks the
        ' dry bulb plus global radiation option, enters the factor and presses Button2, after
        ' which frm's ground temperature box should hold 10.75 + 87.5 * 0.02 = 12.5.
        Dim msgs = Answering(Sub() Click(frm, "btnCalcGroundTemp_Click"),
                             Sub(dlg)
                                 Dim g = CType(dlg, frmGroundTemp)
                                 g.radioDBGR.Checked = True
                                 g.TextBox1.Text = "0.02"
                                 Click(g, "Button2_Click")
                             End Sub)
        Assert.Empty(msgs)
        ' Mean dry bulb 10.75 C, mean global radiation 300 * 7 / 24 = 87.5 W/m2.
        Assert.Equal(10.75 + 87.5 * 0.02, CDbl(frm.tbGroundTemp.Text), 3)
    End Sub

    <Fact>
    Sub ExcelExport_WritesChosenColumnsAndVerticalSolar()
        Dim frm = MainForm()
        FillSampleYear(frm)
        Dim p = TempFile(".xlsx")
        ' The last argument, 0.2, reappears in cell B9 and in the vertical solar figures as the
        ' share of global radiation reflected from the ground; the column titles below show which
        ' columns the chosen options put in.
        Dim msgs = Answering(Sub() frm.OutputToExcel(New clsExcelOutputSettings(p, True, True, False, False, True, True, 0.2F)))
        Assert.Equal({FmtStr("LBL_ExportComplete")}, msgs)

        Using sheet As New SLDocument(p)
            Assert.Equal("Sample", sheet.GetCurrentWorksheetName())
            Assert.Equal("Sample", sheet.GetCellValueAsString("B1"))
            Assert.Equal("0.2", sheet.GetCellValueAsString("B9"))
            ' Row 11 holds the titles: hour, day-and-hour, the chosen data columns, then the four
            ' vertical surfaces; the 11th cell is empty, so no further column was written.
            Dim titles = Enumerable.Range(1, 11).Select(Function(c) sheet.GetCellValueAsString(11, c)).ToArray()
            Assert.Equal({FmtStr("LBL_ColumnHour"), FmtStr("LBL_ColumnDayHour"), FmtStr("LBL_DryBulb"), FmtStr("LBL_RH"),
                          FmtStr("LBL_ColumnGlobalRad"), FmtStr("LBL_ColumnDiffuseRad"),
                          FmtStr("LBL_SolarVerticalSurfaceNorth"), FmtStr("LBL_SolarVerticalSurfaceEast"),
                          FmtStr("LBL_SolarVerticalSurfaceSouth"), FmtStr("LBL_SolarVerticalSurfaceWest"), ""}, titles)
            ' Day 172 (21 June), 12:00 to 13:00 is hour 4117, sheet row 4128.
            Dim row = 4117 + 11
            ' Column 1 is the hour of year, column 2 day and hour joined by a comma, column 3 dry
            ' bulb, 5 + 12*0.5 = 11 at hour 13.
            Assert.Equal(4117, sheet.GetCellValueAsInt32(row, 1))
            Assert.Equal("172,13", sheet.GetCellValueAsString(row, 2))
            Assert.Equal(11.0, sheet.GetCellValueAsDouble(row, 3))
            Assert.Equal(300.0, sheet.GetCellValueAsDouble(row, 5))
            Dim north = sheet.GetCellValueAsDouble(row, 7), south = sheet.GetCellValueAsDouble(row, 9)
            ' Expected 100*0.5 + 300*0.2*0.5 = 80: half the diffuse from the sky plus half of the
            ' ground-reflected global.
            Assert.Equal(100 * 0.5 + 300 * 0.2 * 0.5, north, 3)      ' no beam on the north wall at noon
            Assert.True(south > north + 50)
            ' Night hours get zeros.
            Assert.Equal(0.0, sheet.GetCellValueAsDouble(12, 9))
            Assert.Equal(8760, sheet.GetCellValueAsInt32(8771, 1))
        End Using
    End Sub

    <Fact>
    Sub CopyAndPaste_BlockFromCurrentCellAndOneValueOverTheSelection()
        Dim frm As New Form1
        ' Shown so the grid gets a handle and its current cell, selection and clipboard handling
        ' behave as in the running program.
        frm.Show()
        Try
            FillSampleYear(frm)
            Dim grid = frm.DataGridView1
            Dim globalCol = grid.Columns(FmtStr("LBL_ColumnGlobalRad")).Index
            grid.CurrentCell = grid.Item(globalCol, 2)
            ' Two rows of two tab-separated values pasted from the current cell (global radiation,
            ' row 2): they fill rows 2 and 3 of that column and of the next one, diffuse
            ' radiation.
            Clipboard.SetText("11" & vbTab & "12" & vbCrLf & "21" & vbTab & "22" & vbCrLf)
            Invoke(frm, "PasteClipboard")
            Assert.Equal(11.0, CDbl(Cell(frm, 2, "LBL_ColumnGlobalRad")))
            Assert.Equal(12.0, CDbl(Cell(frm, 2, "LBL_ColumnDiffuseRad")))
            Assert.Equal(21.0, CDbl(Cell(frm, 3, "LBL_ColumnGlobalRad")))
            Assert.Equal(22.0, CDbl(Cell(frm, 3, "LBL_ColumnDiffuseRad")))

            ' Copy a cell, then paste it over a selection of cells, through the grid's right-click menu.
            grid.ClearSelection()
            grid.Item(globalCol, 3).Selected = True
            grid.ContextMenuStrip.Items("CopyToolStripMenuItem").PerformClick()
            Assert.Equal("21", Clipboard.GetText().Trim())
            grid.ClearSelection()
            ' Two corner cells are selected; the paste fills the whole rectangle between them,
            ' rows 10 to 12 of both columns, with the single copied value, and row 13 keeps its
            ' 300.
            grid.Item(globalCol, 10).Selected = True
            grid.Item(globalCol + 1, 12).Selected = True
            grid.ContextMenuStrip.Items("PasteToolStripMenuItem").PerformClick()
            For r = 10 To 12
                Assert.Equal(21.0, CDbl(Cell(frm, r, "LBL_ColumnGlobalRad")))
                Assert.Equal(21.0, CDbl(Cell(frm, r, "LBL_ColumnDiffuseRad")))
            Next
            Assert.Equal(300.0, CDbl(Cell(frm, 13, "LBL_ColumnGlobalRad")))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Sub ImportEpwThenExportToExcel_LongFileNameStillWritesTheWorkbook()
        Dim epw = WriteEpw()                                   ' its name is longer than a sheet name may be
        Dim frm = MainForm()
        Answering(Sub() Invoke(frm, "ImportFromEPW", epw))
        Dim p = TempFile(".xlsx")
        Dim msgs = Answering(Sub() frm.OutputToExcel(New clsExcelOutputSettings(p, True, False, False, False, False, False, 0.2F)))
        Assert.Equal({FmtStr("LBL_ExportComplete")}, msgs)
        Using sheet As New SLDocument(p)
            ' B1 keeps the full file name even though it is too long to serve as the sheet's name.
            Assert.Equal(Path.GetFileName(epw), sheet.GetCellValueAsString("B1"))
            ' Row 12+35 is hour 36 (day 2 hour 12); column 3 is dry bulb, 12*0.5 = 6.
            Assert.Equal(6.0, sheet.GetCellValueAsDouble(12 + 35, 3))
        End Using
    End Sub
End Class
