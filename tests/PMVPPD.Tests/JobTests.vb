' Runs each job of the PMV/PPD program through Form1's own handlers on a two-day results file made
' in a fresh folder. A test opens the file, drags zones into the report tree, types the inputs and
' calculates, with the save dialog given "result.xlsx". The checks read back tree paths, the
' settings XML under "Report XMLs", the workbook through ClosedXML, and the settings a later form
' or a later start of the program shows. The start-up tests run the program's own entry point, and
' one of them runs it in a separate application domain.
Imports ClosedXML.Excel
Imports PMV_PPD

''' <summary>Each job of the program once, from its own handlers, on a results file made with the TSD stand-in.</summary>
Public Class JobTests

    <Fact>
    Public Sub Open_BuildsZoneTreeWithGroupsAndUngroupedZones()
        Dim dir = NewDir()
        Dim tsd = MakeTsd(dir)
        Using form As New Form1
            Open(form, tsd)
            Assert.Equal(tsd, Ctl(Of TextBox)(form, "txtFilePath").Text)
            ' Grouped zones come first under their group, and the ungrouped Store sits under "<No
            ' Zone Group>", all below a root named after the file.
            Assert.Equal({"model.tsd", "model.tsd/Offices", "model.tsd/Offices/Office 2", "model.tsd/Offices/Office 10",
                          "model.tsd/<No Zone Group>", "model.tsd/<No Zone Group>/Store"}, Paths(form, "tvwAvailableZones"))
            Assert.Empty(Paths(form, "tvwReportZones"))
            ' The day boxes take the file's first and last simulated days, 1 and 2.
            Assert.Equal("1", Ctl(Of TextBox)(form, "txtStartDay").Text)
            Assert.Equal("2", Ctl(Of TextBox)(form, "TxtEndDay").Text)
        End Using
    End Sub


    <Fact>
    Public Sub Drag_MovesZonesIntoTheReportTreeAndBack()
        Dim tsd = MakeTsd(NewDir())
        Using form As New Form1
            Open(form, tsd)
            ' Dragging the group moves its zones flat under the root, and the emptied group leaves
            ' the available tree.
            Drag(form, "tvwAvailableZones", "tvwReportZones", "Offices")
            Assert.Equal({"model.tsd", "model.tsd/Office 2", "model.tsd/Office 10"}, Paths(form, "tvwReportZones"))
            Assert.Equal({"model.tsd", "model.tsd/<No Zone Group>", "model.tsd/<No Zone Group>/Store"}, Paths(form, "tvwAvailableZones"))

            ' A zone dragged back returns under its own group, Offices, not under the root.
            Drag(form, "tvwReportZones", "tvwAvailableZones", "Office 2")
            Assert.Equal({"model.tsd", "model.tsd/Office 10"}, Paths(form, "tvwReportZones"))
            Assert.Contains("model.tsd/Offices/Office 2", Paths(form, "tvwAvailableZones"))
        End Using
    End Sub

    ''' <summary>Sets the reference inputs of ISO 7730 (met 1.2, no external work, 0.5 clo, 0.1 m/s), opens the
    ''' file, reports the given zones and calculates; returns the messages shown.</summary>
    Friend Shared Function Calculate(tsd As String, hourly As Boolean, graphs As Boolean, ParamArray zones As String()) As List(Of String)
        ' The form is disposed before returning, so callers read the results from disk in the
        ' results file's folder.
        Dim messages As New List(Of String)
        Using form As New Form1
            Open(form, tsd)
            Drag(form, "tvwAvailableZones", "tvwReportZones", zones)
            ' Each lower and upper bound is equal, which leaves one value per input.
            Ctl(Of TextBox)(form, "txtMetRate").Text = "1.2"
            Ctl(Of TextBox)(form, "txtExtWork").Text = "0"
            Ctl(Of TextBox)(form, "txtCloLower").Text = "0.5"
            Ctl(Of TextBox)(form, "txtCloUpper").Text = "0.5"
            Ctl(Of TextBox)(form, "txtAirVelLower").Text = "0.1"
            Ctl(Of TextBox)(form, "txtAirVelUpper").Text = "0.1"
            Ctl(Of CheckBox)(form, "cbxOutputHourly").Checked = hourly
            Ctl(Of CheckBox)(form, "cbxOutputGraphs").Checked = graphs
            ' The relative name "result.xlsx" lands beside model.tsd, which is where the tests
            ' look for it.
            Run(form, "btnCalulate_click", {Nothing, EventArgs.Empty}, "result.xlsx", messages)
        End Using
        Return messages
    End Function

    <Fact>
    Public Sub Calculate_WritesSettingsXmlAndWorkbook()
        Dim dir = NewDir()
        ' Offices and Store give three zones, so the reported zones include one that is never
        ' occupied.
        Dim messages = Calculate(MakeTsd(dir), True, True, "Offices", "Store")
        Dim xlsx = Path.Combine(dir, "result.xlsx")
        Assert.True(File.Exists(xlsx), String.Join("; ", messages))

        Dim xml = XDocument.Load(Path.Combine(dir, "Report XMLs", "modelPMVPPD.xml")).Root
        ' The zones are stored by guid in the order they were made: g-2, g-10, then g-s.
        Assert.Equal({"g-2", "g-10", "g-s"}, xml.Element("PMVPPDZoneItemList").Elements("ZoneItem").Select(Function(z) z.Element("guid").Value))
        Assert.Equal("1.2", xml.Element("MetRate").Value)
        Assert.Equal("0.5", xml.Element("UpperClo").Value)

        Using book As New XLWorkbook(xlsx)
            ' With both hourly and graph output on, all twelve sheets are written, and the Inputs
            ' sheet comes first.
            Assert.Equal({"Inputs", "PMV Hourly", "PPD Hourly", "PMV Freq", "PMV Freq Graph", "PPD Freq", "PPD Freq Graph",
                          "PPD Cum Freq", "PPD Cum Freq Graph", "PMV Cum Freq", "PMV Cum Freq Graph", "Peaks"},
                         book.Worksheets.Select(Function(w) w.Name))
            ' zones in natural order; the ISO 7730 reference room (22 °C, 60 %, 0.1 m/s, 1.2 met, 0.5 clo): PMV -0.75, PPD 17 %
            Dim peaks = book.Worksheet("Peaks")
            ' Natural order puts "Office 2" before "Office 10", where plain text order would put
            ' "Office 10" first.
            Assert.Equal({"Office 2", "Office 10", "Store"}, {2, 3, 4}.Select(Function(r) peaks.Cell(r, 1).GetString()))
            Assert.InRange(peaks.Cell(2, 2).GetDouble(), -0.8, -0.7)
            ' Column 14 holds the peak PPD, which is about 17 % here.
            Assert.InRange(peaks.Cell(2, 14).GetDouble(), 15.5, 18.5)
            ' The 30 in column 15 matches the 30.0 given when Office 10 was made.
            Assert.Equal(30.0, peaks.Cell(3, 15).GetDouble())
            Assert.True(peaks.Cell(4, 2).IsEmpty())            ' Store is never occupied: its row holds only its name

            Dim hourly = book.Worksheet("PMV Hourly")
            ' Row = (day − 1) × 24 + hour + 1, so day 1 hour 1 is row 2 and day 2 hour 24 is (1 ×
            ' 24) + 24 + 1 = row 49.
            Assert.Equal("1, 1", hourly.Cell(2, 1).GetString())
            Assert.Equal("2, 24", hourly.Cell(49, 1).GetString())
            Assert.InRange(hourly.Cell(49, 2).GetDouble(), -0.8, -0.7)
            ' Column 4 is Store, whose hours stay blank because it is never occupied.
            Assert.True(hourly.Cell(2, 4).IsEmpty())

            ' all 48 occupied hours in the band -1 <= PMV < -0.5 and in 10 % <= PPD < 20 %
            Assert.Equal("-1 ≤ PMV < -0.5", book.Worksheet("PMV Freq").Cell(1, 6).GetString())
            Assert.Equal(48, book.Worksheet("PMV Freq").Cell(2, 6).GetDouble())
            Assert.Equal(48, book.Worksheet("PPD Freq").Cell(2, 3).GetDouble())
            ' A PPD of about 17 % counts under "<= 20 %" for all 48 hours and under "<= 10 %" for
            ' none.
            Assert.Equal(48, book.Worksheet("PPD Cum Freq").Cell(2, 10).GetDouble())   ' PPD <= 20 %
            Assert.Equal(0, book.Worksheet("PPD Cum Freq").Cell(2, 11).GetDouble())    ' PPD <= 10 %
            ' The Inputs sheet records the full path of the results file in its first row.
            Assert.Equal(tsdPathIn(dir), book.Worksheet("Inputs").Cell(1, 2).GetString())
        End Using
    End Sub

    Private Shared Function tsdPathIn(dir As String) As String
        Return Path.Combine(dir, "model.tsd")
    End Function

    <Fact>
    Public Sub Calculate_PeakInTheLastHourOfADay_IsShownAsHour24()
        Dim dir = NewDir()
        Dim tsd = MakeTsd(dir)
        ' Office 2 is warmest in hour 24, the last hour of day 1
        Dim doc As New TSD.TSDDocumentClass
        doc.open(tsd)
        Dim warm = Hours(22)
        ' Index 23 is the 24th hour of day 1, so the peak falls on the day's last hour.
        warm(23) = 26
        doc.SimulationData.GetBuildingData.GetZoneData(1).SetHourlyZoneResult(1, warm)
        doc.save() : doc.close()
        Calculate(tsd, False, False, "Office 2")
        Using book As New XLWorkbook(Path.Combine(dir, "result.xlsx"))
            ' Column 3 gives the peak's time as "1, 24", not as hour 0 of day 2.
            Assert.Equal("1, 24", book.Worksheet("Peaks").Cell(2, 3).GetString())
        End Using
    End Sub

    <Fact>
    Public Sub Open_RestoresTheLastCalculationsZonesAndInputs()
        Dim dir = NewDir()
        Dim tsd = MakeTsd(dir)
        ' A calculation saves its zones and inputs, so the form that opens the file next can
        ' rebuild them.
        Calculate(tsd, False, False, "Office 10")
        Using form As New Form1
            Open(form, tsd)
            Assert.Equal({"model.tsd", "model.tsd/Office 10"}, Paths(form, "tvwReportZones"))
            ' A restored zone is taken out of the available tree, so it appears in only one tree.
            Assert.DoesNotContain("model.tsd/Offices/Office 10", Paths(form, "tvwAvailableZones"))
            Assert.Equal("0.5", Ctl(Of TextBox)(form, "txtCloLower").Text)
            Assert.Equal("0.1", Ctl(Of TextBox)(form, "txtAirVelUpper").Text)
            ' The check box shows the value saved by the calculation, False, rather than a
            ' default.
            Assert.False(Ctl(Of CheckBox)(form, "cbxOutputHourly").Checked)
        End Using
    End Sub

    <Fact>
    Public Sub SaveSettings_AndDefaults_AreWhatTheNextFormShows()
        Using form As New Form1
            Ctl(Of TextBox)(form, "txtMetRate").Text = "1.4"
            Ctl(Of TextBox)(form, "txtCloLower").Text = "0.8"
            Ctl(Of CheckBox)(form, "cbxOutputGraphs").Checked = True
            ' Save settings keeps these values, and the next form loads them when it is built.
            Run(form, "btnSaveSettings_Click", {Nothing, EventArgs.Empty})
        End Using
        Using form As New Form1
            Assert.Equal("1.4", Ctl(Of TextBox)(form, "txtMetRate").Text)
            Assert.Equal("0.8", Ctl(Of TextBox)(form, "txtCloLower").Text)
            Assert.True(Ctl(Of CheckBox)(form, "cbxOutputGraphs").Checked)
            ' Defaults both resets the boxes and stores the defaults, because the third form shows
            ' 1.2, 0.6 and 0.15 with graphs off and hourly on.
            Run(form, "btnDefaults_Click", {Nothing, EventArgs.Empty})
            Assert.Equal("1.2", Ctl(Of TextBox)(form, "txtMetRate").Text)
        End Using
        Using form As New Form1
            Assert.Equal("1.2", Ctl(Of TextBox)(form, "txtMetRate").Text)
            Assert.Equal("0.6", Ctl(Of TextBox)(form, "txtCloLower").Text)
            Assert.Equal("0.15", Ctl(Of TextBox)(form, "txtAirVelLower").Text)
            Assert.False(Ctl(Of CheckBox)(form, "cbxOutputGraphs").Checked)
            Assert.True(Ctl(Of CheckBox)(form, "cbxOutputHourly").Checked)
        End Using
    End Sub

    <Fact>
    Public Sub Buttons_ShowTheirCaptions()
        ' The measurement runs in its own application domain, so the program's start sets the look
        ' of its first window as in a fresh process.
        Dim ink = CType(Apart(AddressOf MeasureCaptions), Dictionary(Of String, Integer))
        Assert.Equal(5, ink.Count)
        ' More than five differing pixels counts as a caption being drawn.
        Assert.All(ink, Sub(b) Assert.True(b.Value > 5, b.Key & " shows no caption"))
    End Sub

    ''' <summary>Starts the program and counts, on the screen, each button's caption pixels: those inside the
    ''' border that differ from the button's face.</summary>
    Private Shared Sub MeasureCaptions()
        Dim ink As New Dictionary(Of String, Integer)
        Start(Sub(form)
                  For Each name In {"btnOpenFileDialog", "btnSaveSettings", "btnDefaults", "btnCancel", "btnCalculate"}
                      Dim btn = Ctl(Of Button)(form, name)
                      Using bmp As New Drawing.Bitmap(btn.Width, btn.Height), g = Drawing.Graphics.FromImage(bmp)
                          g.CopyFromScreen(btn.PointToScreen(Drawing.Point.Empty), Drawing.Point.Empty, btn.Size)
                          ' Pixel (5, 5) is taken as the face colour, and the 5-pixel inset on
                          ' every side keeps the border out of the count.
                          Dim face = bmp.GetPixel(5, 5)
                          ink(name) = 0
                          For x = 5 To btn.Width - 6
                              For y = 5 To btn.Height - 6
                                  Dim c = bmp.GetPixel(x, y)
                                  ' The channel differences are summed: black text on a (240, 240,
                                  ' 240) face gives 720 and counts, while an edge pixel of (220,
                                  ' 220, 220) gives 60 and does not.
                                  If Math.Abs(CInt(c.R) - face.R) + Math.Abs(CInt(c.G) - face.G) + Math.Abs(CInt(c.B) - face.B) > 60 Then ink(name) += 1
                              Next
                          Next
                      End Using
                  Next
              End Sub)
        ' The dictionary is left in the domain's data, where Apart reads it back as "result".
        AppDomain.CurrentDomain.SetData("result", ink)
    End Sub

    <Fact>
    Public Sub SaveSettings_AreWhatTheNextStartShows()
        ' The program's settings object is reached by reflection through its assembly.
        Dim settings = CType(GetType(Form1).Assembly.GetType("PMV_PPD.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        ' Resetting first makes the start show the defaults, whatever an earlier run saved.
        settings.Reset()
        Try
            Start(Sub(form)
                      Ctl(Of TextBox)(form, "txtMetRate").Text = "1.6"
                      Ctl(Of CheckBox)(form, "cbxOutputGraphs").Checked = True
                      ' The real button is clicked on the window the program's own start showed.
                      Ctl(Of Button)(form, "btnSaveSettings").PerformClick()
                  End Sub)
            ' the next start reads the user's settings file
            settings.Reload()
            Using form As New Form1
                Assert.Equal("1.6", Ctl(Of TextBox)(form, "txtMetRate").Text)
                Assert.True(Ctl(Of CheckBox)(form, "cbxOutputGraphs").Checked)
            End Using
        Finally
            ' Resetting in Finally returns the user's settings to their defaults even when an
            ' assertion fails.
            settings.Reset()
        End Try
    End Sub

End Class
