' The rules the jobs rest on: interpolation between sampled days, daylight bands, weather mapping and lookup,
' time and array conventions, zone ordering, file naming.
Public Class RuleTests

    ''' <summary>
    ''' The sampled days: 356 sits before the year end so that day 1 falls between 356 and 22, and
    ''' the rest step by 30 days up to midsummer, 172.
    ''' </summary>
    Private Shared ReadOnly Days As Integer() = {356, 22, 52, 82, 112, 142, 172}

    ''' <summary>
    ''' Day 1 lies 10 days past 356 on the 31-day span to 22 that crosses the year end, and day 365
    ''' lies 9 days past it. Day 60 is 8 of the 30 days from 52 to 82. After day 172 the pair
    ''' reverses: day 200 is 28 days past 172 on the 30-day span toward 142.
    ''' </summary>
    <Theory>
    <InlineData(1, 356, 22, 10 / 31.0)>
    <InlineData(365, 356, 22, 9 / 31.0)>
    <InlineData(60, 52, 82, 8 / 30.0)>
    <InlineData(200, 172, 142, 28 / 30.0)>
    <InlineData(355, 22, 356, 33 / 34.0)>
    Public Sub SampleDays_NearestPairWrapsTheYearAndMirrorsAfterMidsummer(day As Integer, d1 As Integer, d2 As Integer, ratio As Double)
        Dim a, b As Integer, r As Double
        Call New NormalCBDMZone(Days).getNearestSamplePoints(day, a, b, r)
        ' The two integer days are converted to Double so that all three outputs compare in one
        ' array.
        Assert.Equal({d1, d2, ratio}, {CDbl(a), CDbl(b), r})
    End Sub

    ''' <summary>
    ''' Gives every sampled day a result for each hour 1 to 24, whose single point value is 0.01
    ''' times the hour, so hour 9 of any sampled day yields 0.09; the diffuse factor is 0.1.
    ''' </summary>
    Private Shared Function ZoneWithSamples() As NormalCBDMZone
        Dim z As New NormalCBDMZone(Days) With {.Diffuse = New Double() {0.1}}
        For Each d In Days
            For h = 1 To 24
                z.setSamplePointResults(d, h, New Double() {0.01 * h})
            Next
        Next
        Return z
    End Function

    <Fact>
    Public Sub PointResult_BlendsSampleAndDiffuseByTheBeamRatio_AndMinutesBetweenHours()
        Dim z = ZoneWithSamples()
        ' Indexed by hour of the year counted from 1, with 8761 slots so that index 8760 exists;
        ' on day 1 the index equals the hour, and every hour not set has zero radiation.
        Dim global1(8760), diffuse1(8760) As Single
        global1(9) = 300 : diffuse1(9) = 100      ' day 1, 9 h: beam/diffuse 2 = peak: sample only
        global1(10) = 100 : diffuse1(10) = 100    ' 10 h: no beam: diffuse factor only
        Dim args As New CalculateResultArgs With {.MapDirect = 1, .MapDiffuse = 1, .GlobalRadiation = global1, .DiffuseRadiation = diffuse1}

        Dim atNine = z.calculateResult(1, 9, 0, args)
        Assert.Equal(0.09, atNine.DaylightFactor, 9)
        ' The lux adds beam (global minus diffuse) and diffuse, each weighted by its map of 1,
        ' then multiplies by the factor: 300 × 0.09 = 27.
        Assert.Equal((200 + 100) * 0.09, atNine.Lux, 6)
        Dim atTen = z.calculateResult(1, 10, 0, args)
        Assert.Equal(0.1, atTen.DaylightFactor, 9)
        ' Thirty minutes past nine gives the mean of the nine and ten o'clock lux, a linear blend
        ' by minutes.
        Dim halfPast = z.calculateResult(1, 9, 30, 0, args)
        Assert.Equal((atNine.Lux + atTen.Lux) / 2, halfPast.Lux, 6)

        ' Hour 2 has no radiation set, so the lux is zero whatever the factor.
        Dim night = z.calculateResult(1, 2, 0, args)
        Assert.Equal(0.0, night.Lux)
    End Sub

    <Fact>
    Public Sub AnnualMetrics_CountEachOccupiedStepInItsIlluminanceBands()
        Dim z = ZoneWithSamples()
        z.Coordinates = New Double()() {New Double() {0}, New Double() {0}, New Double() {0}}
        ' InterpolateValues reads radiation from the global theApp weather, so a fresh app with
        ' all-zero arrays gives no daylight in any hour.
        theApp = New TasUserPeerApp
        theApp.WzdData.Weather.GlobalRadiation = New Single(8760) {}
        theApp.WzdData.Weather.DiffuseRadiation = New Single(8760) {}
        z.InterpolateValues()   ' no daylight all year: every step below the acceptable level
        Assert.Equal(365 * 8, z.totalHours)   ' 9:00 to 16:00
        ' Columns 3 to 6 hold percentages of the occupied steps; with no daylight, every step
        ' falls in column 6.
        Assert.Equal({0.0, 0.0, 0.0, 100.0}, {z.GetCBDMResults(0, 3), z.GetCBDMResults(0, 4), z.GetCBDMResults(0, 5), z.GetCBDMResults(0, 6)})

        For Each lux In {50.0, 150.0, 500.0, 5000.0}
            z.updateAnnualMetrics(New HourlyPointResult With {.Lux = lux}, 0, 100, 300, 3000)
        Next
        ' Setting the count to the four steps just added makes the percentages 2/4 = 50 and 1/4 =
        ' 25; columns 3 to 5 gain nothing from the year's 2920 dark steps.
        z.totalHours = 4
        ' acceptable (100..3000): 150 and 500; target (300..3000): 500; excessive: 5000; short: 50 (+ the year's 2920)
        Assert.Equal({50.0, 25.0, 25.0}, {z.GetCBDMResults(0, 3), z.GetCBDMResults(0, 4), z.GetCBDMResults(0, 5)})
    End Sub

    <Fact>
    Public Sub Weather_ClearestDayLooksAcrossTheYearEnd()
        Dim w As New WeatherData With {.CloudCover = New Single(8760) {}}
        For i = 0 To 8760 : w.CloudCover(i) = 8 : Next
        ' The cloud-cover index is (day − 1) × 24 + hour, so hour 9 of days 363 and 12 are the
        ' only hours below 8.
        w.CloudCover((363 - 1) * 24 + 9) = 1
        w.CloudCover((12 - 1) * 24 + 9) = 2
        ' From day 3 the 10-day window reaches back across the year end to day 363, five days away
        ' (365 − 363 + 3). From day 20 it reaches day 12, eight days back, while 363 lies outside
        ' the window.
        Assert.Equal(363, w.getClearestDayNearestTo(3, 10))
        Assert.Equal(12, w.getClearestDayNearestTo(20, 10))
        ' Day 0 is out of range and throws.
        Assert.Throws(Of ArgumentException)(Sub() w.getClearestDayNearestTo(0, 10))
    End Sub

    <Fact>
    Public Sub Weather_MappingKeepsOnlyHoursWithinTheCalibratedSunSkyRatios()
        theApp = New TasUserPeerApp
        Dim w = theApp.WzdData.Weather
        w.GlobalRadiation = New Single(8760) {} : w.DiffuseRadiation = New Single(8760) {}
        w.GlobalRadiation(5) = 400 : w.DiffuseRadiation(5) = 100   ' ratio 3
        w.GlobalRadiation(6) = 900 : w.DiffuseRadiation(6) = 100   ' ratio 8
        w.SetDirectMapped(2)
        Assert.Empty(w.DirectMapped)   ' bounds not calibrated yet
        w.MinSunSkyRatio = 2 : w.MaxSunSkyRatio = 3
        w.SetDirectMapped(2)
        ' Hour 5's ratio of 3 lies within the bounds 2 to 3; hour 6's ratio of 8 does not.
        Assert.Equal({5}, w.DirectMapped.Select(Function(c) c.Hour).ToArray())
        ' The mapped lux is the beam of 300 times the factor 2 passed in.
        Assert.Equal(600.0F, w.DirectMapped(0).luxValue)
        ' Diffuse mapping keeps both hours whatever their sun-sky ratio, and stores its factor, 3,
        ' as MapDiffuseEff.
        w.SetDiffuseMapped(3)
        Assert.Equal({5, 6}, w.DiffuseMapped.Select(Function(c) c.Hour).ToArray())
        Assert.Equal(3.0, theApp.WzdData.MapDiffuseEff)
    End Sub

    <Fact>
    Public Sub HostArrays_KeepTheirIndexWhenMadeZeroBased()
        ' A host-style array of 8760 elements whose first index is 1.
        Dim hostArray = Array.CreateInstance(GetType(Single), {8760}, {1})
        hostArray.SetValue(7.0F, 1) : hostArray.SetValue(9.0F, 8760)
        Dim a = ArrayConvert.ConvertToZeroBasedArray(hostArray)
        ' The zero-based copy has 8761 slots so that each value keeps its index; slot 0 stays 0.
        Assert.Equal(8761, a.Length)
        Assert.Equal({0.0F, 7.0F, 9.0F}, {a(0), a(1), a(8760)})
    End Sub

    <Fact>
    Public Sub WizardData_HoursMustIncreaseAndTimeFractionIsAPercent()
        Dim d As New WizardData
        ' Equal start and end hours are rejected, and the failed call leaves the start hour at its
        ' default of 9:00.
        Assert.Throws(Of Exception)(Sub() d.setStartEndHour(New TimeSpan(10, 0, 0), New TimeSpan(10, 0, 0)))
        Assert.Equal(New TimeSpan(9, 0, 0), d.StartHour)
        ' The fraction is a percentage and reads back as 25, not 0.25.
        d.TimeFraction = 25
        Assert.Equal(25.0, d.TimeFraction, 9)
    End Sub

    <Theory>
    <InlineData(16, 20, 17)>
    <InlineData(23, 30, 24)>
    Public Sub LocalRun_LastHourRoundsUpAndAnEndPast23IsHour24(endH As Integer, endM As Integer, lastHour As Integer)
        Dim args As New LocalCBDM.LocalSimulatorArgs With {.EndHour = New TimeSpan(endH, endM, 0)}
        ' Any minutes past the hour round the last hour up: 16:20 gives 17, and 23:30 gives 24,
        ' the day's final hour.
        Assert.Equal(lastHour, args.SimulateHourUpperLimit)
    End Sub

    <Fact>
    Public Sub Dates_YearDayAndBackCountFebruary29InLeapYears()
        Dim app As New TasUserPeerApp
        ' 1 March is day 60 in 2001 but day 61 in the leap year 2004. Going back, day 60 of 2004
        ' is 29 February, and day 365 of 2001 is 31 December.
        Assert.Equal(60, app.GetYearDay(1, 3, 2001))
        Assert.Equal(61, app.GetYearDay(1, 3, 2004))
        Dim day, month As Integer
        app.GetDayMonth(60, day, month, 2004)
        Assert.Equal({29, 2}, {day, month})
        app.GetDayMonth(365, day, month, 2001)
        Assert.Equal({31, 12}, {day, month})
    End Sub

    <Fact>
    Public Sub ZoneLists_AreInNaturalOrder()
        ' Eleven zones, so that plain string order would put Zone 10 and Zone 11 before Zone 2.
        MakeModel(NewDir(), 11)
        Dim pnl As New pnlZoneSelection
        pnl.Initialise()
        ' The helper is held in a private field, so it is read by reflection.
        Dim helper = CType(GetType(pnlZoneSelection).GetField("selectionHelper", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(pnl), ZoneSelectionHelper)
        ' Each exported line begins with the zone name, ending at the first comma.
        Dim names = helper.ExportZoneList().Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Split(","c)(0)).ToArray()
        Assert.Equal(Enumerable.Range(1, 11).Select(Function(i) "Zone " & i).ToArray(), names)
        Assert.Throws(Of InvalidFormatException)(Sub() helper.ImportZoneList({"Zone 1"}))
    End Sub

    <Fact>
    Public Sub SaveZoneData_OneFilePerZoneIsNamedAfterTheZone()
        Dim dir = NewDir()
        MakeModel(dir, 1)
        For Each name In {"Hall", "Room 1/2"}
            Dim z As New NormalCBDMZone(Days) With {.Name = name, .GUID = Guid.NewGuid().ToString(), .Diffuse = New Double() {0.02}}
            z.Coordinates = New Double()() {New Double() {0}, New Double() {0}, New Double() {0}}
            theApp.cbdmData.Zones.Add(z)
        Next
        Dim pnl As New pnlSaveZoneData
        pnl.Initialise()
        ' With one file per zone chosen, ValidatePage writes the files, each named after its zone
        ' with the slash in Room 1/2 replaced by an underscore.
        Find(Of RadioButton)(pnl, "rbOnePerZone").Checked = True
        Assert.True(pnl.ValidatePage())
        Assert.Equal({"Hall.tcbdm", "Room 1_2.tcbdm"}, Directory.GetFiles(dir, "*.tcbdm").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
    End Sub

    <Fact>
    Public Sub Leed_ResultsAreTheSampledRatiosTimesGroundLux()
        ' Ground lux of 10000 scales the sampled ratios: 0.02 and 0.03 become 200 and 300.
        Dim z As New LeedCBDMZone(Days) With {.GroundLux = 10000}
        z.setSamplePointResults(82, 9, New Double() {0.02, 0.03})
        z.InterpolateValues()
        ' The results hold exactly one entry, the sampled day 82 at hour 9, keyed by DayHour.
        Dim slot = Assert.Single(z.InterpolatedPointResults)
        Assert.Equal(New DayHour(82, 9), slot.Key)
        Assert.Equal(New Double() {200, 300}, slot.Value)
    End Sub

    <Fact>
    Public Sub SharedDirectory_LocalFoldersAreNotNetworkDrives()
        ' A local temp folder is not a network drive and resolves to itself; a UNC path counts as
        ' network and is also returned unchanged.
        Assert.False(MappedDriveResolver.isNetworkDrive(Path.GetTempPath()))
        Assert.Equal(Path.GetTempPath(), MappedDriveResolver.ResolveToUNC(Path.GetTempPath()))
        Assert.True(MappedDriveResolver.isNetworkDrive("\\server\share\cbdm"))
        Assert.Equal("\\server\share\cbdm", MappedDriveResolver.ResolveToUNC("\\server\share\cbdm"))
    End Sub

    ''' <summary>The distributed calculation lists a worker from its heartbeat only when the status comes under the key, as the workers send it.</summary>
    <Fact>
    Public Sub DistributedCalc_ListsWorkersOnlyFromHeartbeatsUnderTheKey()
        Using pnl As New pnlStageCalcDistrib
            Dim workers As New Dictionary(Of Guid, TasPeerWCFComm.TasPeerWCFComm.WorkerStatus)
            Dim field = GetType(pnlStageCalcDistrib).GetField("_workers", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' The panel's private worker list is replaced by one the test holds, so that what
            ' Heartbeat adds can be read afterwards.
            field.SetValue(pnl, workers)
            Dim sent As New TasPeerWCFComm.TasPeerWCFComm.WorkerStatus With {.WorkerID = Guid.NewGuid(), .ComputerName = "PC1", .State = TasPeerWCFComm.TasPeerWCFComm.WorkerState.Available}
            ' Only PC1's status is encrypted with the shared key; PC2's plain status below must be
            ' ignored.
            sent.Encrypt(TasPeerWCFComm.EncryptionKey.getKey())
            pnl.Heartbeat(sent)
            pnl.Heartbeat(New TasPeerWCFComm.TasPeerWCFComm.WorkerStatus With {.WorkerID = Guid.NewGuid(), .ComputerName = "PC2", .State = TasPeerWCFComm.TasPeerWCFComm.WorkerState.Available})
            field.SetValue(pnl, Nothing)   ' the panel's tree timer outlives it: leave it nothing to show
            Assert.Equal({"PC1"}, workers.Values.Select(Function(w) w.ComputerName))
        End Using
    End Sub

    ''' <summary>Two results coming back close together are taken one at a time: the second waits while the first waits for its model, then is taken too.</summary>
    <Fact>
    Public Sub DistributedCalc_TakesReturnedResultsOneAtATime()
        Dim dir = NewDir()
        Dim doc = MakeModel(dir, 1)
        Dim dl = TasPeerWCFComm.TasPeerWCFComm.WorkType.Daylight
        For Each name In {"Diffuse", "Day 22 Hour 9"}
            theApp.cbdmData.CalcObjCol.Add(New CalcObj(name, New List(Of Guid), doc.FilePath, dir, dl))
        Next
        Using pnl As New pnlStageCalcDistrib
            ' Reading Handle creates the panel's window handle, which the panel needs before work
            ' posted to its own thread can run.
            Dim h = pnl.Handle
            ' Sending the jobs gives each CalcObj its WorkerItem, which the loop below copies back
            ' as returned results.
            pnl.sendJobsToWorkers(theApp.cbdmData.CalcObjCol)
            Dim firstModel = theApp.cbdmData.CalcObjCol(0).WorkerItem.PathT3D.FilePathToUse
            File.Move(firstModel, firstModel & ".away")   ' the first result's model is not there yet
            For Each c In theApp.cbdmData.CalcObjCol
                ' Each copy is encrypted with the key, as a worker would send it, and handed in
                ' through the IWorker interface.
                Dim w = c.WorkerItem.Copy
                w.Encrypt(TasPeerWCFComm.EncryptionKey.getKey())
                CType(pnl, TasPeerWCFComm.TasPeerWCFComm.IWorker).ReturnWork(Guid.NewGuid(), w)
            Next
            Dim status = Find(Of Label)(pnl, "lblStatus")
            ' "Recieved 2" is the status text as the panel spells it. It must not appear within 3
            ' seconds, since the first result is still waiting for its model.
            Dim bothAtOnce = WaitFor(Function() status.Text.StartsWith("Recieved 2"), 3)
            ' Restoring the model lets the first result go on, and the second after it.
            File.Move(firstModel & ".away", firstModel)
            Assert.False(bothAtOnce)
            ' Both jobs must then finish within 20 seconds.
            Assert.True(WaitFor(Function() theApp.cbdmData.isFinished(), 20))
        End Using
    End Sub
End Class
