' Drives each stage panel of the daylight-calculation wizard without the wizard itself. Every test
' makes a fresh model in a new directory with MakeModel, sets panel controls found by name, then
' calls ValidatePage or starts the work, and checks what lands in theApp.WzdData, theApp.cbdmData,
' the saved model or the written files. Background work is awaited with WaitFor under a limit. The
' distributed-calculation tests host the panel in a shown form and reach its private fields by
' reflection to fake workers, queue jobs and raise events from other threads.
Imports Ionic.Zip

' Each job of the wizard that can run here, once through the project's own code, results read back.
Public Class JobTests

    <Fact>
    Public Sub Options_PageStoresTheCalculationSettings()
        MakeModel(NewDir(), 1)
        Dim pnl As New pnlStageOptions1
        ' Starts as Distributed so that the final check shows CalculationMethodChanged fired with
        ' Local when the radio button was set.
        Dim method As CalcImplementationMethod = CalcImplementationMethod.Distributed
        AddHandler pnl.CalculationMethodChanged, Sub(m) method = m
        pnl.Initialise()
        Find(Of TextBox)(pnl, "txtCBDMName").Text = "Run 1"
        Find(Of RadioButton)(pnl, "rbLocal").Checked = True

        Assert.True(pnl.ValidatePage())
        Assert.Equal("Run 1", theApp.WzdData.strCBDMName)
        ' The calculation type is never set here, so PrioritySchool is what ValidatePage stores by
        ' default, and the stored end hour must come after the start hour.
        Assert.Equal(CBDMCalcType.PrioritySchool, theApp.WzdData.CBDMCalculationType)
        Assert.True(theApp.WzdData.EndHour > theApp.WzdData.StartHour)
        Assert.Equal(CalcImplementationMethod.Local, method)
    End Sub

    <Fact>
    Public Sub Options_TimestepFitsASpanFromTheQuarterToTheHour()
        MakeModel(NewDir(), 1)
        Dim pnl As New pnlStageOptions1
        pnl.Initialise()
        Find(Of TextBox)(pnl, "txtCBDMName").Text = "Run 1"
        ' From 9:15 to 16:00 is 405 minutes, which 45-minute steps divide exactly 9 times; 45 is
        ' the interval ValidatePage must store.
        Find(Of DateTimePicker)(pnl, "dtStartTime").Value = New Date(2005, 1, 1, 9, 15, 0)   ' to 16:00: 6 h 45

        Assert.True(pnl.ValidatePage())
        Assert.Equal(45, theApp.WzdData.InterpolationIntervalMinutes)
    End Sub

    <Fact>
    Public Sub Weather_CalibratesOnTheEmbeddedModelAndMapsTheYear()
        MakeModel(NewDir(), 1)
        LoadWeather(MakeWeatherYear())
        Dim w = theApp.WzdData.Weather

        ' SetSkyArrays builds 92 skies from the loaded year. The calibrator takes those skies and
        ' the radiation, bounded by the year's sun/sky ratio range (whose minimum is above 1), and
        ' returns direct and diffuse factors above 1.
        w.SetSkyArrays()
        Assert.Equal(92, w.DirectSky.Count)
        Assert.True(w.MaxSunSkyRatio >= w.MinSunSkyRatio AndAlso w.MinSunSkyRatio > 1)
        Dim cal = WeatherCalibrator.CreateInstance(w.DirectSky.ToArray, w.DiffuseSky.ToArray, w.GlobalRadiation, w.DiffuseRadiation)
        cal.MinDirDiffRatio = w.MinSunSkyRatio
        cal.MaxDirDiffRatio = w.MaxSunSkyRatio
        Dim maps As WeatherMaps = cal.CalculateCalibration
        w.SetDirectMapped(maps.Direct)
        w.SetDiffuseMapped(maps.Diffuse)

        Assert.True(maps.Direct > 1 AndAlso maps.Diffuse > 1)
        ' 365 × 9 = 3285 mapped values. The expected first values are 470 and 130 scaled by the
        ' direct and diffuse factors, and the diffuse factor also ends up in WzdData.MapDiffuseEff
        ' as a Double.
        Assert.Equal(365 * 9, w.DirectMapped.Count)
        Assert.Equal(470.0F * maps.Direct, w.DirectMapped(0).luxValue)
        Assert.Equal(130.0F * maps.Diffuse, w.DiffuseMapped(0).luxValue)
        Assert.Equal(CDbl(maps.Diffuse), theApp.WzdData.MapDiffuseEff)
    End Sub

    <Fact>
    Public Sub ZoneSelection_IncludedZonesAndTheListExportImport()
        Dim doc = MakeModel(NewDir(), 3)
        Dim pnl As New pnlZoneSelection
        pnl.Initialise()
        ' selectionHelper is private, so it is read by reflection. Its export is one "name,flag"
        ' line per zone, joined with | here for comparison.
        Dim helper = CType(GetType(pnlZoneSelection).GetField("selectionHelper", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(pnl), ZoneSelectionHelper)

        Assert.Equal("Zone 1,0|Zone 2,0|Zone 3,0", helper.ExportZoneList().Trim().Replace(Environment.NewLine, "|"))
        ' Importing puts the listed zones first, in the given order, and leaves the rest after
        ' them. Only Zone 3 carries flag 1, so the included group holds its GUID alone.
        helper.ImportZoneList({"Zone 3,1", "Zone 1,0"})
        Assert.True(pnl.ValidatePage())

        Dim chosen = theApp.cbdmData.IncludedZonesGroup.Single().includedZonesGuids
        Assert.Equal({New Guid(doc.Building.GetZone(3).GUID)}, chosen.ToArray())
        Assert.Equal("Zone 3,1|Zone 1,0|Zone 2,0", helper.ExportZoneList().Trim().Replace(Environment.NewLine, "|"))
    End Sub

    <Fact>
    Public Sub ZoneSelection_ListExportImportKeepsANameWithAComma()
        Dim doc = MakeModel(NewDir(), 2)
        doc.Building.GetZone(2).name = "Hall, north"
        Dim pnl As New pnlZoneSelection
        pnl.Initialise()
        Dim helper = CType(GetType(pnlZoneSelection).GetField("selectionHelper", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(pnl), ZoneSelectionHelper)

        ' The name with a comma comes back whole along with its flag, so the comma inside the name
        ' is not taken as the separator.
        helper.ImportZoneList({"Hall, north,1", "Zone 1,0"})
        Assert.Equal("Hall, north,1|Zone 1,0", helper.ExportZoneList().Trim().Replace(Environment.NewLine, "|"))
    End Sub

    <Fact>
    Public Sub LocalCalculation_WritesCBDMResultsOfTheIncludedZonesIntoTheModel()
        Dim doc = MakeModel(NewDir(), 2)
        LoadWeather(MakeWeatherYear())
        theApp.WzdData.strCBDMName = "Local run"
        theApp.WzdData.setStartEndHour(New TimeSpan(9, 0, 0), New TimeSpan(10, 0, 0))
        Dim included = New Guid(doc.Building.GetZone(2).GUID)
        theApp.cbdmData.IncludedZonesGroup.Add(New IncludeZones With {.includedZonesGuids = New List(Of Guid) From {included}})

        Dim pnl As New pnlLocalCalc
        ' Reading Handle creates the panel's window before RunCalc. UnlockControlsRequest is the
        ' signal that the run is over, and WaitFor is given a limit of 120 for it.
        Dim h = pnl.Handle
        Dim unlocked = False
        AddHandler pnl.UnlockControlsRequest, Sub() unlocked = True
        pnl.RunCalc()
        Assert.True(WaitFor(Function() unlocked, 120))
        Assert.True(pnl.bFinished)

        ' Only the included zone is calculated. In the reopened model its results are saved under
        ' the name "Local run" with eight columns per row, and zone 1 has no result table.
        Dim zone = Assert.Single(theApp.cbdmData.Zones)
        Assert.Equal("Zone 2", zone.Name)
        Dim reopened As New TAS3D.T3DDocument
        Assert.True(reopened.Open(doc.FilePath))
        Dim calc = reopened.GetCBDMData(0).GetCBDM_Calc(0)
        Assert.Equal("Local run", calc.name)
        Dim table = calc.GetCBDMResult(reopened.Building.GetZone(2).GUID)
        Assert.Equal(8, table.GetLength(1))
        Assert.Equal(0.85, table(0, 2), 5)
        Assert.Null(calc.GetCBDMResult(reopened.Building.GetZone(1).GUID))
        ' the bands of the occupied hours add up to all of them
        Assert.Equal(100.0, table(0, 3) + table(0, 5) + table(0, 6), 6)
    End Sub

    <Fact>
    Public Sub SaveZoneData_WritesOneTcbdmHoldingAWorkbookPerZone()
        Dim dir = NewDir()
        MakeModel(dir, 1)
        Dim zone As New NormalCBDMZone({356, 22, 52, 82, 112, 142, 172}) With {.Name = "Hall", .GUID = Guid.NewGuid().ToString(), .Diffuse = New Double() {0.02, 0.03}}
        zone.Coordinates = New Double()() {New Double() {1, 2}, New Double() {3, 4}, New Double() {0.85, 0.85}}
        zone.setSamplePointResults(172, 12, New Double() {0.05, 0.06})
        theApp.cbdmData.Zones.Add(zone)

        Dim pnl As New pnlSaveZoneData
        pnl.Initialise()
        ' ValidatePage writes school.tcbdm, a zip with exactly one entry for the one zone. Loading
        ' that entry with the same day list restores the name, GUID, diffuse values, coordinates
        ' and the day-172 hour-12 sample results.
        Assert.True(pnl.ValidatePage())

        Dim file = Path.Combine(dir, "school.tcbdm")
        Using zip As New ZipFile(file)
            Dim entry = Assert.Single(zip.Entries)
            Using ms As New MemoryStream()
                entry.Extract(ms)
                ms.Position = 0
                Dim back As New NormalCBDMZone({356, 22, 52, 82, 112, 142, 172})
                back.Load(ms)
                Assert.Equal("Hall", back.Name)
                Assert.Equal(zone.GUID, back.GUID)
                Assert.Equal(New Double() {0.02, 0.03}, CType(back.Diffuse, Double()))
                Assert.Equal(New Double() {3, 4}, back.Coordinates(1))
                Assert.Equal(New Double() {0.05, 0.06}, back.getSamplePointResults(172, 12))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DataRecovery_ListsTheResultFilesMissingOrWithoutData()
        Dim dir = NewDir()
        Dim doc = MakeModel(dir, 1)
        ' Diffuse.t3d holds a finished calculation, while "Day 22 Hour 9.t3d" is saved with none.
        ' listInvalidFiles returns 56 names, counting that empty file but not the diffuse one.
        doc.DaylightInitCalculation(-1, -1, -1, 0)
        doc.DaylightCalculation(0)
        doc.Save(Path.Combine(dir, "Diffuse.t3d"))
        Dim empty = MakeModel(dir, 1)
        empty.Save(Path.Combine(dir, "Day 22 Hour 9.t3d"))

        DataRecovery.dataDirectory = dir
        Dim invalid = DataRecovery.listInvalidFiles().Cast(Of String).ToList()
        Assert.Equal(56, invalid.Count)
        Assert.Contains("Day 22 Hour 9.t3d", invalid)
        Assert.DoesNotContain("Diffuse.t3d", invalid)
    End Sub

    Private Const Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    ''' <summary>The distributed run's page with its window made on this thread, as the wizard's.</summary>
    Private Shared Function DistribPanel() As pnlStageCalcDistrib
        ' Sets a Windows Forms synchronization context on this thread and shows a form holding the
        ' panel, so the panel's window exists and work it starts can post back to this thread.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim f As New Form
        Dim pnl As New pnlStageCalcDistrib
        f.Controls.Add(pnl)
        f.Show()
        Return pnl
    End Function

    Private Shared Function Field(name As String) As Reflection.FieldInfo
        Return GetType(pnlStageCalcDistrib).GetField(name, Flags)
    End Function

    <Fact>
    Public Sub DistributedCalc_AJobQueuedAsTheQueueMonitorEndsIsStillTaken()
        MakeModel(NewDir(), 1)
        Dim pnl = DistribPanel()
        ' With an empty worker dictionary, the monitor can take a job but has no worker to send it
        ' to.
        Field("_workers").SetValue(pnl, New Dictionary(Of Guid, TasPeerWCFComm.TasPeerWCFComm.WorkerStatus))   ' no idle worker yet
        Dim queue = CType(Field("_pendingWorkQueue").GetValue(pnl), Collections.Queue)
        queue.Enqueue(New TasPeerWCFComm.TasPeerWCFComm.WorkItem)   ' starts the monitor, which takes it and waits
        Assert.True(WaitFor(Function() Find(Of Label)(pnl, "lblPendingQueueSize").Text = "Queue: 0", 5))
        ' After the cancel, the sleep lets the monitor find the queue empty. Its completion can
        ' only run on this thread, so the second job arrives in that gap and must still be taken.
        CType(Field("_pendingWorker").GetValue(pnl), ComponentModel.BackgroundWorker).CancelAsync()
        Threading.Thread.Sleep(1500)   ' the monitor has found the queue empty; its completion waits for this thread
        queue.Enqueue(New TasPeerWCFComm.TasPeerWCFComm.WorkItem)   ' the next job comes in between

        Dim taken = WaitFor(Function() queue.Count = 0, 5)
        ' The monitor is cancelled and waited on, and the form is closed, before asserting, so a
        ' failure does not leave the worker running.
        Dim monitor = CType(Field("_pendingWorker").GetValue(pnl), ComponentModel.BackgroundWorker)
        monitor.CancelAsync()
        WaitFor(Function() Not monitor.IsBusy, 5)
        pnl.FindForm().Close()
        Assert.True(taken)
    End Sub

    <Fact>
    Public Sub DistributedCalc_StatusFromTheJobSendingThreadMarksTheStepOnTheWindowsThread()
        MakeModel(NewDir(), 1)
        Dim pnl = DistribPanel()
        ' statusUpdateEvent is invoked from a pool thread. With cross-thread checks on, a direct
        ' label update there would fault the task, so no exception plus the new label text shows
        ' the update was marshalled to the window's thread.
        Dim raise = CType(Field("statusUpdateEvent").GetValue(pnl), [Delegate])
        Dim check = Control.CheckForIllegalCrossThreadCalls
        Control.CheckForIllegalCrossThreadCalls = True   ' a window touched from another thread throws, as under Windows' debugger
        Try
            Dim t = Task.Run(Sub() raise.DynamicInvoke("Jobs Sent"))
            Assert.True(WaitFor(Function() t.IsCompleted, 10))
            Assert.Null(t.Exception)
            Assert.Equal("Jobs Sent", Find(Of Label)(pnl, "lblStatus").Text)
        Finally
            ' CheckForIllegalCrossThreadCalls is shared by the whole process, so it is restored in
            ' Finally.
            Control.CheckForIllegalCrossThreadCalls = check
            pnl.FindForm().Close()
        End Try
    End Sub

    <Fact>
    Public Sub DistributedCalc_AFailedDaylightResultStopsTheRunOnTheWindowsThread()
        Dim dir = NewDir()
        Dim doc = MakeModel(dir, 1)
        Dim pnl = DistribPanel()
        Field("_clientChannel").SetValue(pnl, pnl)   ' the abort goes out on the mesh: here to the page itself
        Dim item = New CalcObj("Diffuse", New List(Of Guid), doc.FilePath, dir, TasPeerWCFComm.TasPeerWCFComm.WorkType.Daylight).WorkerItem
        ' The item is marked as errored, registered in myJobGuids as one of this page's jobs, and
        ' encrypted with the shared key before being returned through IWorker as a worker would
        ' return it.
        item.isErrored = True
        Field("myJobGuids").SetValue(pnl, New List(Of Guid) From {item.guid})
        item.Encrypt(TasPeerWCFComm.EncryptionKey.getKey)
        Dim messages As New List(Of String)
        Dim abort = Find(Of Button)(pnl, "btnAbort")
        Dim check = Control.CheckForIllegalCrossThreadCalls
        Control.CheckForIllegalCrossThreadCalls = True   ' a window touched from another thread throws, as under Windows' debugger
        Try
            Answer(Sub() CType(pnl, TasPeerWCFComm.TasPeerWCFComm.IWorker).ReturnWork(Guid.NewGuid, item), messages, Function(f) f Is pnl.FindForm())
            WaitFor(Function() Not CBool(Field("ReturnWorkProcessingInProgress").GetValue(pnl)), 10)
        Finally
            Control.CheckForIllegalCrossThreadCalls = check
            pnl.FindForm().Close()
        End Try
        ' Exactly one message box is raised, with its text before the first colon reading
        ' "Calculation Failed!", and the abort button ends up disabled.
        Assert.Equal({"Calculation Failed!"}, messages.Select(Function(m) m.Split(":"c)(0)))
        Assert.False(abort.Enabled)
    End Sub
End Class
