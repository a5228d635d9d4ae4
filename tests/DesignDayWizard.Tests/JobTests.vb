' Each test makes a TBD in a new temp folder and drives the plug-in through RunWizard with an
' ordered list of steps. The steps press wizard buttons, fill panels, or wait by returning False
' until a state is reached. After the run, the test reopens the TBD and the written files and
' checks what the plug-in left there. The tests share state through registry values under HKCU
' (units system, weather file path, ASHRAE database path), so any test that sets the units key
' deletes it again in Finally. The messages list collects dialog captions, exceptions, timeouts
' and "stopped at step n", so an empty list means no dialog appeared and every step ran.
Imports Microsoft.Win32
Imports DesignDayWizard

''' <summary>Each job once through the plug-in's own start, on a TBD made here; the results read back.</summary>
Public Class JobTests

    <Fact>
    Public Sub CustomWeatherFromTbd_GeneratesDesignDaysSimulatesAndExportsReports()
        ' A fresh folder per test keeps outputs apart, because officeDD.tsd and Report
        ' XMLs\officeDD.xml are written next to the TBD here and several tests assert on them.
        Dim dir = NewDir()
        Dim tbd = MakeTbd(dir)
        ' This folder is passed to RunWizard as reportDir, which the runner types into the Select
        ' Folder dialog that the export opens.
        Dim reports = Directory.CreateDirectory(Path.Combine(dir, "reports")).FullName
        Dim messages As New List(Of String)
        ' The steps must follow the wizard's page order: leave the opening page, tick both design
        ' days with custom weather, enter the external dry bulb, set up the heating zones and then
        ' the cooling zones, wait for the report page, export as PDF, wait until two files exist,
        ' and finish.
        RunWizard(tbd, New List(Of Func(Of frmMain, Boolean)) From {
            NextPage,
            Choose(True, True, False),
            Act(Sub(form)
                    ' This -5 comes back later as the heating design day's dry bulb at hour 1.
                    Panel(Of pnlCustomWeatherSetup)(form, 2).ntxtExtDB.Text = "-5"
                    form.wzdDesignDay.PerformNext()
                End Sub),
            SetHeatingZones("21", "0.25", "1", "1.2"),
            SetCoolingZones("Office", "1.1"),
            AddressOf ReportsShown,
            ExportAll(True),
            WaitFor(Function() Directory.GetFiles(reports).Length = 2),
            Finish}, messages, reports)

        ' An empty list also proves the final Finish step ran, since RunWizard adds "stopped at
        ' step n" when steps remain.
        Assert.Empty(messages)
        ' design days, ICs and HVAC zone groups in the TBD
        Dim doc As New TBD.TBDDocument : doc.open(tbd)
        Dim b = doc.Building
        Assert.Equal("Custom heating design day", b.GetHeatingDesignDay(0).name)
        Assert.Equal(-5, b.GetHeatingDesignDay(0).GetDesignDay(0).GetWeatherDay().dryBulb(1), 3)
        Assert.Equal("Custom cooling design day", b.GetCoolingDesignDay(0).name)
        ' Day 172 is the hottest day of MakeTbd's year. The cosine term alone is nearly equal on
        ' days 171 and 173, and the -day/1000 drift breaks the tie: day 172 gives 12 - 0.172 =
        ' 11.828, day 171 gives about 11.998 - 0.171 = 11.827, and day 173 gives about 11.825.
        Assert.Equal(172, b.GetCoolingDesignDay(0).GetDesignDay(0).yearDay)
        Assert.Equal(25, b.GetCoolingDesignDay(0).GetDesignDay(0).repetitions)
        Assert.NotNull(b.GetICByName("CDD - Office"))
        ' The IC name carries the typed temperature, infiltration and ventilation (21, 0.25, 1)
        ' plus a trailing 0. The 1.2 size margin shows up on the zone group instead.
        Assert.NotNull(b.GetICByName("HDD - 21, 0.25, 1, 0"))
        Dim grp = b.GetZoneGroup(0)
        Assert.Equal(1, grp.type)
        Assert.Equal(1.2, grp.heatingDesignFactor, 3) : Assert.Equal(1.1, grp.coolingDesignFactor, 3)
        ' Both zones from MakeTbd must have landed in this one group.
        Assert.Equal(2, {grp.GetZone(0), grp.GetZone(1)}.Count(Function(z) z IsNot Nothing))
        ' This is the same count that the failure tests below expect the model to keep.
        Assert.Equal(10, b.GetGeneralDetails().numPreconDays)
        ' the design-day XML and the results document
        Assert.True(File.Exists(Path.Combine(dir, "Report XMLs", "officeDD.xml")))
        Dim tsd As New TSD.TSDDocument
        ' The results document is opened read-only next to the TBD. Its zone count of 2 matches
        ' MakeTbd's two zones.
        Assert.True(tsd.openReadOnly(Path.Combine(dir, "officeDD.tsd")))
        Assert.Equal("Custom cooling design day", tsd.SimulationData.GetCoolingDesignData(0).name)
        Assert.Equal(2, tsd.SimulationData.GetBuildingData().zoneCount)
        ' the two reports, as PDF
        Assert.Equal({"Custom cooling design day.pdf", "Custom heating design day.pdf"}, Directory.GetFiles(reports).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        ' with their units in the font's WinAnsi encoding (the degree sign is \260)
        Assert.Contains("External Dry Bulb \(\260C\)", File.ReadAllText(Path.Combine(reports, "Custom heating design day.pdf")))
    End Sub

    <Fact>
    Public Sub HeatingOnly_BackFromTheGeneratePage_SkipsTheCoolingZonePage()
        Dim messages As New List(Of String)
        ' Captured as Object and compared after the run. The WaitFor step keeps the runner going
        ' until the posted action has actually executed.
        Dim landedOn As Object = Nothing
        Dim heatingZonePage As Object = Nothing
        RunWizard(MakeTbd(NewDir()), New List(Of Func(Of frmMain, Boolean)) From {
            NextPage,
            Choose(True, False, False),
            NextPage,
            SetHeatingZones("21", "0.25", "1", "1.2"),
            AddressOf ReportsShown,
            Act(Sub(form) form.wzdDesignDay.PerformBack()),
            Act(Sub(form)
                    ' The first Back left the report page for the generate page. This second Back,
                    ' with cooling unticked, must skip the cooling zone page and land on the
                    ' heating zone page. The page is read in the same posted action, right after
                    ' PerformBack returns.
                    form.wzdDesignDay.PerformBack()
                    landedOn = form.wzdDesignDay.Pages(form.wzdDesignDay.PageIndex)
                    heatingZonePage = form.pgHDDZoneSetup
                End Sub),
            WaitFor(Function() landedOn IsNot Nothing)}, messages)

        Assert.Empty(messages)
        Assert.Same(heatingZonePage, landedOn)
    End Sub

    <Fact>
    Public Sub SecondRunAfterBack_CompletesWithTheNewTemperature()
        Dim tbd = MakeTbd(NewDir())
        Dim messages As New List(Of String)
        RunWizard(tbd, New List(Of Func(Of frmMain, Boolean)) From {
            NextPage,
            Choose(True, False, False),
            NextPage,
            SetHeatingZones("21", "0.25", "1", "1.2"),
            AddressOf ReportsShown,
            Act(Sub(form) form.wzdDesignDay.PerformBack()),
            Act(Sub(form) form.wzdDesignDay.PerformBack()),
            Act(Sub(form)
                    ' The zones are still in the sized tree from the first pass, so only the
                    ' selection and the new temperature are applied before going forward again.
                    Dim p = Panel(Of pnlHDDZoneSetup)(form, 3)
                    For Each n In p.tvwSizedZones.AllNodes.ToList() : n.IsSelected = True : Next
                    p.ntxtZoneTemperature.Text = "18"
                    p.btnSet.PerformClick()
                    form.wzdDesignDay.PerformNext()
                End Sub),
            AddressOf ReportsShown,
            Finish}, messages)

        Assert.Empty(messages)
        Dim doc As New TBD.TBDDocument : doc.open(tbd)
        ' A second generation replaces the first run's heating design day and IC instead of adding
        ' another.
        Assert.Null(doc.Building.GetHeatingDesignDay(1))
        Assert.Null(doc.Building.GetICByName("HDD - 21, 0.25, 1, 0"))
        Assert.Equal(18, doc.Building.GetICByName("HDD - 18, 0.25, 1, 0").GetThermostat().GetProfile(2).value, 3)
    End Sub

    <Fact>
    Public Sub InIP_SecondRunAfterBack_KeepsTheShownTemperature_AndTheReportShowsIt_AndTheWizardReopenedShowsTheSavedDay()
        Dim tbd = MakeTbd(NewDir())
        Dim messages As New List(Of String)
        Dim zoneDB As New List(Of Double)
        Dim shownExtDB As String = Nothing
        Dim readReport = Act(Sub(form)
                                 ' The report's BEresults rows are read from the viewer's data
                                 ' source named DesignDayWizard_BEresults, which holds a VB
                                 ' Collection. readReport runs after each time the report page is
                                 ' shown.
                                 Dim rows = Panel(Of pnlReports)(form, 6).rpvReports.LocalReport.DataSources.First(Function(d) d.Name = "DesignDayWizard_BEresults").Value
                                 zoneDB.AddRange(CType(rows, Microsoft.VisualBasic.Collection).Cast(Of BEresults)().Select(Function(r) r.DesignZoneDB))
                             End Sub)
        ' System = 1 selects IP units for the run. The Finally block removes the key so later
        ' tests run in the default units.
        Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Units").SetValue("System", 1)
        Try
            RunWizard(tbd, New List(Of Func(Of frmMain, Boolean)) From {
                NextPage,
                Choose(True, False, False),
                Act(Sub(form)
                        Panel(Of pnlCustomWeatherSetup)(form, 2).ntxtExtDB.Text = "26.6"
                        form.wzdDesignDay.PerformNext()
                    End Sub),
                SetHeatingZones("68", "0.25", "1", "1.2"),
                AddressOf ReportsShown, readReport,
                Act(Sub(form) form.wzdDesignDay.PerformBack()),
                Act(Sub(form) form.wzdDesignDay.PerformBack()),
                NextPage,
                AddressOf ReportsShown, readReport,
                Finish}, messages)
            ' reopened on the same TBD: the saved heating day (-3 °C) is shown in °F and written again
            RunWizard(tbd, New List(Of Func(Of frmMain, Boolean)) From {
                NextPage,
                Choose(True, False, False),
                Act(Sub(form)
                        ' The external dry bulb is read once the custom-weather page is reached.
                        ' The saved -3 °C must come back as 26.6 °F.
                        shownExtDB = Panel(Of pnlCustomWeatherSetup)(form, 2).ntxtExtDB.Text
                        form.wzdDesignDay.PerformNext()
                    End Sub),
                NextPage,
                AddressOf ReportsShown,
                Finish}, messages)
        Finally
            Registry.CurrentUser.DeleteSubKey("Software\CYDAFEN\TasManager\Units")
        End Try

        Assert.Empty(messages)
        ' The four values come from the two report reads. Rounding to 3 places absorbs floating
        ' noise from the °C/°F round trip, so each value must still read 68 °F and not a drifted
        ' temperature.
        Assert.Equal({68.0, 68, 68, 68}, zoneDB.Select(Function(t) Math.Round(t, 3)))
        Assert.Equal("26.6", shownExtDB)
        Dim doc As New TBD.TBDDocument : doc.open(tbd)
        ' The IC keeps the °F text 68 in its name, while its thermostat profile holds the
        ' converted 20 °C.
        Assert.Equal(20, doc.Building.GetICByName("HDD - 68, 0.25, 1, 0").GetThermostat().GetProfile(2).value, 3)
        Assert.Equal(-3, doc.Building.GetHeatingDesignDay(0).GetDesignDay(0).GetWeatherDay().dryBulb(1), 3)
    End Sub

    ''' <summary>With a last run's heating day saved, the heating temperature typed on the custom-weather page stays
    ''' as typed after a visit to the cooling tab.</summary>
    <Fact>
    Public Sub SavedHeatingDay_TypedTemperature_SurvivesATabSwitch()
        Dim tbd = MakeTbd(NewDir())
        Dim messages As New List(Of String)
        Dim shown As String = Nothing
        ' The first run only saves a heating design day, so the second run's custom-weather page
        ' opens with a saved value in the heating tab.
        RunWizard(tbd, New List(Of Func(Of frmMain, Boolean)) From {
            NextPage,
            Choose(True, False, False),
            NextPage,
            SetHeatingZones("21", "0.25", "1", "1.2"),
            AddressOf ReportsShown,
            Finish}, messages)
        RunWizard(tbd, New List(Of Func(Of frmMain, Boolean)) From {
            NextPage,
            Choose(True, True, False),
            Act(Sub(form)
                    Dim p = Panel(Of pnlCustomWeatherSetup)(form, 2)
                    p.TabControl1.SelectedTab = p.tpgHeatingDesignCondition
                    ' typed, as a key press leaves the box
                    p.ntxtExtDB.Text = "-7" : p.ntxtExtDB.Modified = True
                    ' Switching to the cooling tab and back must not reload the saved day over the
                    ' typed -7.
                    p.TabControl1.SelectedTab = p.tpgCoolingDesignCondition
                    p.TabControl1.SelectedTab = p.tpgHeatingDesignCondition
                    shown = p.ntxtExtDB.Text
                End Sub),
            WaitFor(Function() shown IsNot Nothing)}, messages)

        Assert.Empty(messages)
        Assert.Equal("-7", shown)
    End Sub

    <Fact>
    Public Sub AshraeWeather_StationPickedOnTheMap_DesignConditionsGenerateAndExportToExcel()
        Dim dir = NewDir()
        Dim tbd = MakeTbd(dir)
        ' The TBD sits at 51.5, -0.1. The stations' last value becomes the 99.6% heating dry bulb
        ' in MakeAshraeDb, and the 99.0% value is 2 higher.
        MakeAshraeDb(dir, {37720, "Near station", 51.6, -0.2, -3.0}, {37760, "Second station", 52.3, 0.6, -7.5},
                     {16240, "Far station", 41.8, 12.6, 1.0})
        Dim reports = Directory.CreateDirectory(Path.Combine(dir, "reports")).FullName
        Dim messages As New List(Of String)
        Dim listed As String() = Nothing
        RunWizard(tbd, New List(Of Func(Of frmMain, Boolean)) From {
            NextPage,
            Choose(True, True, True),
            Act(Sub(form)
                    ' the user clicks the second station's marker on the map
                    Dim p = Panel(Of pnlASHRAEWeatherSetup)(form, 102)
                    listed = p.cbxWeatherStations.Items.Cast(Of Object).Select(Function(x) x.ToString()).ToArray()
                    ' The Coordinate takes longitude first, then latitude. Centring the map on the
                    ' second station and querying the centre pixel clicks its marker.
                    p.MapBox1.Map.Center = New GeoAPI.Geometries.Coordinate(0.6, 52.3)
                    p.MapBox1.Query(New Drawing.Point(p.MapBox1.Width \ 2, p.MapBox1.Height \ 2))
                    form.wzdDesignDay.PerformNext()
                End Sub),
            SetHeatingZones("21", "0.25", "1", "1.2"),
            SetCoolingZones("Office", "1.1"),
            AddressOf ReportsShown,
            ExportAll(False),
            WaitFor(Function() Directory.GetFiles(reports).Length = 2),
            Finish}, messages, reports)

        Assert.Empty(messages)
        ' stations within reach, nearest first
        Assert.Equal(3, listed.Length)
        Assert.StartsWith("Near station", listed(0)) : Assert.StartsWith("Second station", listed(1))
        Dim doc As New TBD.TBDDocument : doc.open(tbd)
        Dim b = doc.Building
        Dim hdd = b.GetHeatingDesignDay(0)
        ' -7.5 is the picked second station's heating dry bulb, not the nearest station's -3,
        ' which shows that the map click chose the station.
        Assert.Equal(-7.5, hdd.GetDesignDay(0).GetWeatherDay().dryBulb(1), 3)
        Dim cdd = b.GetCoolingDesignDay(0)
        ' MakeAshraeDb puts 30 in every design dry bulb column, so the cooling day's hourly peak
        ' is expected to reach 30.
        Assert.Equal(30, Enumerable.Range(1, 24).Max(Function(h) cdd.GetDesignDay(0).GetWeatherDay().dryBulb(h)), 1)
        ' the saved run names the station
        Assert.Contains("<WeatherStationNumber>37760</WeatherStationNumber>", File.ReadAllText(Path.Combine(dir, "Report XMLs", "officeDD.xml")))
        ' the two reports, as spreadsheets (CSV from the viewer stand-in)
        Dim files = Directory.GetFiles(reports).OrderBy(Function(f) f).ToArray()
        ' With Excel chosen, each report is written as a .csv named after its design day.
        Assert.Equal({hdd.name & ".csv", cdd.name & ".csv"}.OrderBy(Function(f) f), files.Select(Function(f) Path.GetFileName(f)))
        Assert.True(files.All(Function(f) New FileInfo(f).Length > 0))
        Assert.Contains("External Dry Bulb (°C)", File.ReadAllText(Path.Combine(reports, hdd.name & ".csv")))
    End Sub

    <Fact>
    Public Sub AshraeWeather_InIPUnits_CoolingRangesShowInFahrenheitDegrees()
        Dim dir = NewDir()
        Dim tbd = MakeTbd(dir)
        MakeAshraeDb(dir, {37720, "Near station", 51.6, -0.2, -3.0})
        ' Column 3 of the cooling conditions tree is the dry bulb range column.
        Dim header As String = Nothing, ranges As String() = Nothing
        Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Units").SetValue("System", 1)
        Try
            ' The step list has no Finish, so the runner closes the form once the page has been
            ' read. Its messages go to a list that is thrown away.
            RunWizard(tbd, New List(Of Func(Of frmMain, Boolean)) From {
                NextPage,
                Choose(False, True, True),
                Act(Sub(form)
                        Dim p = Panel(Of pnlASHRAEWeatherSetup)(form, 102)
                        header = p.tvwCoolingConditions.Columns(3).Header
                        ranges = p.tvwCoolingConditions.AllNodes.Select(Function(n) CType(n.Tag, ASHRAECoolingDCNode).MeanCoincidentDryBulbRange).ToArray()
                    End Sub)}, New List(Of String))
        Finally
            Registry.CurrentUser.DeleteSubKey("Software\CYDAFEN\TasManager\Units")
        End Try

        Assert.Equal("Drybulb Range (°F)", header)
        ' the database's ranges of 8 K (design dry bulb) and 7 K (design wet bulb)
        Assert.Equal({"12.6", "14.4"}, ranges.Distinct().OrderBy(Function(r) r))
    End Sub

    <Theory>
    <InlineData("office.tbd")>
    <InlineData("office.TBD")>
    Public Sub CustomWeatherFromGaldavia_ThenFromTheLastRunsXml(name As String)
        Dim dir = NewDir()
        Dim tbd = MakeTbd(dir, name)
        ' MakeGaldavia also writes this file's path to the registry value that the first run
        ' reads.
        MakeGaldavia(dir, 51.55F, -0.05F, 200)
        Dim messages As New List(Of String)
        ' coolingOnly builds the whole cooling-only step list around one page action, so the two
        ' runs differ only in how the weather source is set.
        Dim coolingOnly = Function(source As Action(Of pnlCustomWeatherSetup)) New List(Of Func(Of frmMain, Boolean)) From {
            NextPage,
            Choose(False, True, False),
            Act(Sub(form)
                    Dim p = Panel(Of pnlCustomWeatherSetup)(form, 2)
                    source(p)
                    p.TabControl1.SelectedTab = p.tpgCoolingDesignCondition
                    form.wzdDesignDay.PerformNext()
                End Sub),
            SetCoolingZones("Office", "1.1"),
            AddressOf ReportsShown,
            Finish}
        ' first run: the peak days of the GALDAVIA year named in the registry
        RunWizard(tbd, coolingOnly(Sub(p) p.radGALDAVIAAsSource.Checked = True), messages)
        Assert.Empty(messages)
        Dim doc As New TBD.TBDDocument : doc.open(tbd)
        ' Day 200 is the GALDAVIA peak day, not the TBD's own day 172, which shows the GALDAVIA
        ' year was used.
        Assert.Equal(200, doc.Building.GetCoolingDesignDay(0).GetDesignDay(0).yearDay)
        ' The document is closed before the next RunWizard opens the same file.
        doc.close()
        Assert.True(File.Exists(Path.Combine(dir, "officeDD.tsd")) AndAlso File.Exists(Path.Combine(dir, "Report XMLs", "officeDD.xml")))
        ' second run: the saved XML is the source (chosen by the page itself); the TBD's own peak is day 172
        Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TBD\Paths").DeleteValue("WeatherFile")
        RunWizard(tbd, coolingOnly(Sub(p) Assert.True(p.radXMLAsSource.Checked)), messages)
        Assert.Empty(messages)
        doc = New TBD.TBDDocument : doc.open(tbd)
        Dim dd = doc.Building.GetCoolingDesignDay(0).GetDesignDay(0)
        Assert.Equal(200, dd.yearDay)
        ' On peak day 200 at hour 12, the GALDAVIA curve gives 8 + 20 × 1 + 4 × sin(π/2) = 32. The
        ' XML run must reproduce that day.
        Assert.Equal(32, Enumerable.Range(1, 24).Max(Function(h) dd.GetWeatherDay().dryBulb(h)), 0)
    End Sub

    ''' <summary>A setup that fails (its XML report cannot be written) says so and ends the wizard: no simulation on the
    ''' closed form, and the model keeps its own preconditioning days.</summary>
    <Fact>
    Public Sub SetupFailing_SaysSoAndStops_AndKeepsThePreconditioningDays()
        Dim dir = NewDir()
        Dim tbd = MakeTbd(dir)
        ' A directory at the XML report's path makes writing that file fail.
        Directory.CreateDirectory(Path.Combine(dir, "Report XMLs", "officeDD.xml"))
        Dim messages As New List(Of String)
        RunWizard(tbd, New List(Of Func(Of frmMain, Boolean)) From {
            NextPage,
            Choose(True, False, False),
            NextPage,
            SetHeatingZones("21", "0.25", "1", "1.2"),
            AddressOf ReportsShown}, messages)

        ' Step 4 is the ReportsShown wait, which never succeeds because the wizard closes after
        ' the "Error" message box.
        Assert.Equal({"Error", "stopped at step 4"}, messages)
        Dim doc As New TBD.TBDDocument : doc.open(tbd)
        Assert.Equal(10, doc.Building.GetGeneralDetails().numPreconDays)
        ' No results document means the simulation never started.
        Assert.False(File.Exists(Path.Combine(dir, "officeDD.tsd")))
    End Sub

    ''' <summary>A simulation that fails (its results document cannot be written) ends the wizard, and the model keeps
    ''' its own preconditioning days.</summary>
    <Fact>
    Public Sub SimulationFailing_Stops_AndKeepsThePreconditioningDays()
        Dim dir = NewDir()
        Dim tbd = MakeTbd(dir)
        ' Here the directory sits at the results document's path, so the setup succeeds and the
        ' simulation's write fails.
        Directory.CreateDirectory(Path.Combine(dir, "officeDD.tsd"))
        Dim messages As New List(Of String)
        RunWizard(tbd, New List(Of Func(Of frmMain, Boolean)) From {
            NextPage,
            Choose(True, False, False),
            NextPage,
            SetHeatingZones("21", "0.25", "1", "1.2"),
            AddressOf ReportsShown}, messages)

        ' This failure closes the wizard without any message box, so only the runner's own note
        ' appears.
        Assert.Equal({"stopped at step 4"}, messages)
        Dim doc As New TBD.TBDDocument : doc.open(tbd)
        Assert.Equal(10, doc.Building.GetGeneralDetails().numPreconDays)
    End Sub

    <Fact>
    Public Sub CoolingFromGaldavia_WithNoYearChosen_SaysSoOnce()
        ' Passing False lets the delete pass when the value is already absent.
        Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TBD\Paths").DeleteValue("WeatherFile", False)
        Dim messages As New List(Of String)
        Dim ticks = 0
        RunWizard(MakeTbd(NewDir()), New List(Of Func(Of frmMain, Boolean)) From {
            NextPage,
            Choose(False, True, False),
            Act(Sub(form)
                    Panel(Of pnlCustomWeatherSetup)(form, 2).radGALDAVIAAsSource.Checked = True
                    form.wzdDesignDay.PerformNext()
                End Sub),
            WaitFor(Function()
                        ticks += 1
                        Return ticks > 20
                    End Function)}, messages)

        Assert.Equal({"Error"}, messages)
    End Sub

    ''' <summary>Zones sharing a heating and cooling size factor go into one HVAC group that carries both factors,
    ''' also where the decimal separator is a comma.</summary>
    <Fact>
    Public Sub ZoneGroupKeys_KeepBothSizeFactors_InACommaDecimalCulture()
        Dim dir = NewDir()
        Dim tbd = MakeTbd(dir)
        Dim messages As New List(Of String)
        ' Setting both the thread culture and the default thread culture makes threads started
        ' during the run parse "0,25" and "1,2" as decimals too.
        Dim before = Threading.Thread.CurrentThread.CurrentCulture
        Dim german = Globalization.CultureInfo.GetCultureInfo("de-DE")
        Threading.Thread.CurrentThread.CurrentCulture = german
        Globalization.CultureInfo.DefaultThreadCurrentCulture = german
        Try
            RunWizard(tbd, New List(Of Func(Of frmMain, Boolean)) From {
                NextPage,
                Choose(True, True, False),
                NextPage,
                SetHeatingZones("21", "0,25", "1", "1,2"),
                SetCoolingZones("Office", "1,1"),
                AddressOf ReportsShown,
                Finish}, messages)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = before
            ' Both cultures are restored, so later tests parse with the default culture again.
            Globalization.CultureInfo.DefaultThreadCurrentCulture = Nothing
        End Try
        Assert.Empty(messages)
        Dim doc As New TBD.TBDDocument : doc.open(tbd)
        Dim grp = doc.Building.GetZoneGroup(0)
        Assert.Equal(1.2, grp.heatingDesignFactor, 3) : Assert.Equal(1.1, grp.coolingDesignFactor, 3)
        ' A second group would mean the heating and cooling factors had been split into separate
        ' groups.
        Assert.Null(doc.Building.GetZoneGroup(1))
    End Sub
End Class
