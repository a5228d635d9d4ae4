' Runs a batch of daylight simulations locally and merges their results back into the active Tas3D
' document. The source document is saved as a master copy in a temp working folder, and one job is
' made from it plus one per sampled day and hour. Up to MaximumThreads jobs are started first;
' each job's finished handler then starts the next unreserved job. When every job is finished,
' exactly one handler gathers the results: it extracts in parallel, interpolates per zone, saves
' either a normal CBDM or a LEED result and publishes the zones to theApp.cbdmData. Callers
' construct the object, call SimulateAsync, wait for EverythingFinished and then Dispose to detach
' the trace listener.
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports EDSL.Controls
Imports TAS3D
Imports TasPeerWCFComm


Namespace LocalCBDM

    Public Class LocalSimulator
        Implements IDisposable

        ''' <summary>
        ''' Checked by ValidateArgs before it is stored; its SourceT3D path decides the log
        ''' location, the working folder name and where the master copy comes from.
        ''' </summary>
        Private _args As LocalSimulatorArgs = Nothing
        ''' <summary>
        ''' Captured by Simulate so that jobs started later, from ForceStart or from a finished-job
        ''' handler on another thread, get the same control as the first batch.
        ''' </summary>
        Private _ctrlForMainThreadHandle As Control
        ''' <summary>
        ''' Filled lazily by the WorkingDirectory getter unless a caller sets it first.
        ''' </summary>
        Private _WorkingDirectory As String = Nothing
        Private _SimulationOutput As LocalSimulationOutput = Nothing

        ''' <summary>
        ''' Nothing until Simulate builds it. The list object also serves as the lock for every
        ''' check or change of a job's reserved, started and finished state.
        ''' </summary>
        Private WithEvents _SimulationJobs As Generic.List(Of SimulationJob) = Nothing

        ''' <summary>
        ''' Job-finished handlers can run at the same time, so this is only changed through
        ''' Interlocked.Increment.
        ''' </summary>
        Private _finishedCount As Integer = 0
        ''' <summary>
        ''' Read and set only under the job-list lock, so the gathering step starts once even if
        ''' several last jobs finish together.
        ''' </summary>
        Private _startedGathering As Boolean = False
        Private _traceListener As TraceListener = Nothing

        ''' <summary>
        ''' Set when Simulate starts and when gathering ends; CalculationDuration and the saved
        ''' timeStamp are based on these.
        ''' </summary>
        Private _startCalcTime As Date
        Private _endCalcTime As Date

        ''' <summary>
        ''' Raised from worker threads (job handlers and Parallel.ForEach bodies), so UI subscribers
        ''' must marshal back to their own thread.
        ''' </summary>
        Public Event ProgressUpdated(Stage As SimulationStage, Percentage As Double)
        Public Event SimJobAdded(job As SimulationJob)
        Public Event EverythingFinished()

        ''' <summary>
        ''' The order matters: arguments are validated before anything reads them, the global sky
        ''' settings are overwritten next, and logging comes last because it needs SourceT3D's path.
        ''' </summary>
        Public Sub New(Args As LocalSimulatorArgs)
            ValidateArgs(Args)
            _args = Args

            setWizardDefaults()
            SetupTraceLogging()
        End Sub

        Private Sub SetupTraceLogging()
            ' For a source at some folder\Office.t3d, the log is that folder\cbdmlog.txt.
            Dim LogPath As String = IO.Path.Combine(IO.Path.GetDirectoryName(_args.SourceT3D.filePath), "cbdmlog.txt")

            ' Tracing is on only when cbdmlog.txt already exists next to the source file. Each
            ' instance adds its own listener, which is removed on dispose.
            If IO.File.Exists(LogPath) Then
                _traceListener = New TextWriterTraceListener(LogPath)
                Trace.Listeners.Add(_traceListener)
            End If

        End Sub

        ''' <summary>
        ''' Simulates the waiting job immediatly. May not be possible if a job is in RDP mode and has other reserved jobs.
        ''' </summary>
        ''' <returns>False if job was not found, has been already started or otherwise this ended in failure.</returns>
        Public Function ForceStart(job As SimulationJob) As Boolean

            ' Needs Simulate to have built the job list first; jobs from another simulator are
            ' rejected here.
            If Not _SimulationJobs.Contains(job) Then
                Return False
            End If

            '' 1. Make sure CBDMLocalSimulations dont use the same Tas3D process
            KillTasProcess(job.TempT3DFile.FilePath)

            ' Reserving the job keeps getNextJob from handing the same job to a finishing handler.
            ' This happens after any TAS3D process holding the job's temp file has been ended.
            job.IsReserved = True

            '' 3. Start simulation
            job.SimulateAsync(_ctrlForMainThreadHandle, getCommonDaylightArgsObj(), _args.IncludedZoneGuids)
            ' True only means the job was found and launched; launch failures surface through the
            ' job's ErrorOccured event.
            Trace.WriteLine($"Forcing start job ({job.getHumanReadableJobName()})")

            Return True
        End Function

        ''' <summary>
        ''' Asks InUseDetection which processes have the given file open and kills only those named
        ''' TAS3D. Every error is logged and swallowed, so a failure here never stops the caller
        ''' from starting the job.
        ''' </summary>
        Private Sub KillTasProcess(path As String)

            Dim list As New List(Of String)
            list.Add(path)

            Dim myProcess As List(Of Process)

            Try
                myProcess = InUseDetection.GetProcessesUsingFiles(list)

                ' A Nothing result is treated the same as no process holding the file.
                If myProcess Is Nothing Then Exit Sub

                For Each proc As Process In myProcess
                    ' Other programs holding the file are left alone; a failed Kill is written to
                    ' the console and the loop moves on to the next process.
                    If proc.ProcessName = "TAS3D" Then
                        Try
                            proc.Kill()
                        Catch ex As Exception
                            Console.WriteLine("Couldnt end Tas3D process because: " + ex.Message)
                        End Try
                    End If
                Next

            Catch ex As Exception
                Trace.WriteLine("Error in KillTasProcess: " + ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Changes the application-wide wizard settings. Every later getCommonDaylightArgsObj call
        ''' reads these values, so every job built after this uses a smooth sun and a clear sky.
        ''' </summary>
        Private Sub setWizardDefaults()
            theApp.WzdData.DaylightSettings.SkyAndSun = DaylightSunSky.Smooth
            theApp.WzdData.DaylightSettings.SkyCloudiness = DaylightSkyCloudiness.Cie_Clear_Sky
        End Sub

        ''' <summary>
        ''' Prepares the folder and jobs, wires the handlers and launches only the first batch of
        ''' jobs; the rest are started from SimulatonJobFinished. Returning from here does not mean
        ''' the jobs are done.
        ''' </summary>
        Private Sub Simulate(control As Control)
            _startCalcTime = Now

            ' Set up global access to the control for all jobs whenever thie are, power of closure
            _ctrlForMainThreadHandle = control

            '' 1. Set up working folder.
            MakeWorkingDirectory(WorkingDirectory)

            '' 2. Copies source file for every hour, day; creates simulation jobs for them

            If Not _SimulationJobs Is Nothing Then
                ' A simulator runs once: a second call fails because the job list already exists.
                Throw New Exception("Simulation jobs already exist.")
            End If

            _SimulationJobs = MakeTemporaryT3DFilesAndJobs()

            '' 3. Set up event listener for every job
            For Each simjob As SimulationJob In _SimulationJobs
                ' The finished handler drives the whole pipeline, starting the next job and
                ' finally gathering results, so it must be attached before any job starts.
                AddHandler simjob.TempT3DFile.DaylightCalculationFinished, AddressOf SimulatonJobFinished
                AddHandler simjob.ErrorOccured, AddressOf SimulatonJobErrored
                AddHandler simjob.ProgressUpdate, AddressOf SimulatonJobProgressUpdated
            Next


            '' 4. MULTIPLE THREADS START HERE:

            '' 4a for every job: Manage Control (ie. modal is not loading while other jobs are reserved)
            '' 4b for every job: Start simulation

            Dim commonArgs As CommonDaylightCalcSettings = getCommonDaylightArgsObj()

            ' The batch size is the smaller of the job count and MaximumThreads. For example, 31
            ' jobs with MaximumThreads 4 starts jobs 0 to 3; with 3 jobs, all three start.
            SyncLock _SimulationJobs
                For jobNum As Integer = 0 To If(_SimulationJobs.Count > _args.MaximumThreads, _args.MaximumThreads, _SimulationJobs.Count) - 1
                    ' The job is marked reserved before its launch, so a handler that finishes
                    ' early and runs getNextJob under the same lock cannot pick it.
                    _SimulationJobs(jobNum).IsReserved = True

                    _SimulationJobs(jobNum).SimulateAsync(control, commonArgs, _args.IncludedZoneGuids)
                    Trace.WriteLine($"Starting job number {jobNum} ({_SimulationJobs(jobNum).getHumanReadableJobName()})")
                Next jobNum
            End SyncLock

        End Sub

        ''' <summary>
        ''' Called when everything is finished (every simulation job is finished)
        ''' </summary>
        Private Sub allJobsFinished()

            ' Sort out the results
            Trace.WriteLine("All local simulation jobs finished. Notifying listeners.")

            ' Gathering runs before the end time is taken, so the logged duration and
            ' CalculationDuration include result merging and saving.
            GatherResults()

            _endCalcTime = Now

            Dim calcDuration As TimeSpan = _endCalcTime.Subtract(_startCalcTime)
            Trace.WriteLine($"Calculation took {calcDuration.Hours} hours, {calcDuration.Minutes} minutes and {calcDuration.Seconds} seconds.")

            RaiseEvent EverythingFinished()
        End Sub


        ''' <summary>
        ''' This event handler is assigned to simulation jobs' DaylightCalculationFinished event.
        ''' This function starts a different job. If it doesnt find job then it means all jobs are either finished or reserved.
        ''' </summary>
        Private Sub SimulatonJobFinished()
            ' The incremented value is used instead of re-reading the field, so each handler
            ' reports its own count. For example, the 5th of 31 jobs gives 5 / 31 * 100, about
            ' 16.1 percent; VB's / gives a Double here.
            Dim finished As Integer = Threading.Interlocked.Increment(_finishedCount)
            RaiseEvent ProgressUpdated(SimulationStage.Simulating, finished / _SimulationJobs.Count * 100)

            Trace.WriteLine($"{_finishedCount} simulation job(s) finished. Looking for another job to start...")

            Dim nextjob As SimulationJob
            ' getNextJob has already reserved the returned job, so it is safe to start it outside
            ' the lock.
            nextjob = getNextJob()

            If Not nextjob Is Nothing Then
                nextjob.SimulateAsync(_ctrlForMainThreadHandle, getCommonDaylightArgsObj(), _args.IncludedZoneGuids)
                Trace.WriteLine($"Next job started. ({nextjob.getHumanReadableJobName()})")
                Return
            End If

            '' Search for unfinished jobs and not started
            SyncLock _SimulationJobs
                ' A job that is reserved but not yet started (for example, one being launched by
                ' ForceStart) means the pipeline is not idle. This handler stops, and that job's
                ' own finish will repeat the check.
                For Each j As SimulationJob In _SimulationJobs
                    If Not j.IsStarted Then
                        Trace.WriteLine($"No next job found, but not all jobs are finished yet (e.g. {j.getHumanReadableJobName()}). Waiting for them to finish. ")
                        Return
                    End If
                Next
            End SyncLock

            Trace.WriteLine($"No next job found. All jobs in progress or finished.")

            '' Search for unfinished jobs and started
            SyncLock _SimulationJobs
                ' Jobs that started but are still running will each call this handler when they
                ' end, so returning here loses nothing.
                For Each j As SimulationJob In _SimulationJobs
                    If Not j.IsFinished Then
                        Return
                    End If
                Next
            End SyncLock

            '' if there were no unfinished jobs we can gather the data.
            Dim startGathering As Boolean = False
            ' Several last handlers can reach this point together; only the one that flips the
            ' flag under the lock goes on to gather.
            SyncLock _SimulationJobs
                If _startedGathering = False Then
                    _startedGathering = True
                    startGathering = True
                End If
            End SyncLock
            If startGathering Then
                Trace.WriteLine($"All jobs finished. Starting gathering results")
                allJobsFinished()
            End If
        End Sub

        Private Sub SimulatonJobErrored()
            Trace.WriteLine("Simulation job errored.")
        End Sub

        ''' <summary>
        ''' Only the stage name is used: each distinct stage is added to Log once, and the progress
        ''' number is ignored.
        ''' </summary>
        Private Sub SimulatonJobProgressUpdated(stage As TasDaylightStage, progress As Integer)
            If Not Log.containsStr(stage.ToString) Then
                Log.addEntry(stage.ToString)
            End If

        End Sub

        ''' <summary>
        ''' Picks the first job in list order that is neither started nor reserved and reserves it
        ''' while still holding the lock. Two handlers can therefore never receive the same job.
        ''' </summary>
        Private Function getNextJob() As SimulationJob
            SyncLock _SimulationJobs
                For Each j As SimulationJob In _SimulationJobs
                    If Not (j.IsStarted OrElse j.IsReserved) Then
                        j.IsReserved = True
                        Return j
                    End If
                Next
            End SyncLock

            Trace.WriteLine($"getNextJob found nothing.")
            Return Nothing
        End Function

        ''' <summary>
        ''' A fresh snapshot of the global daylight settings is built on each call, so a change to
        ''' theApp.WzdData between calls reaches later jobs and the saved results.
        ''' </summary>
        Private Function getCommonDaylightArgsObj() As CommonDaylightCalcSettings

            Return New CommonDaylightCalcSettings With {
                .SkyType = theApp.WzdData.DaylightSettings.SkyType,
                .SkyCloudiness = theApp.WzdData.DaylightSettings.SkyCloudiness,
                .SkyAndSun = theApp.WzdData.DaylightSettings.SkyAndSun,
                .iMinutes = theApp.WzdData.DaylightSettings.iMinutes,
                .fGridHeight = theApp.WzdData.DaylightSettings.fGridHeight,
                .fGridMargin = theApp.WzdData.DaylightSettings.fGridMargin,
                .fGridSize = theApp.WzdData.DaylightSettings.fGridSize,
                .bBuildingGridAngle = theApp.WzdData.DaylightSettings.bBuildingGridAngle,
                .bOmitExternalSurfaces = theApp.WzdData.DaylightSettings.bOmitExternalSurfaces,
                .Accuracy = theApp.WzdData.DaylightSettings.Accuracy
            }
        End Function

        ''' <summary>
        ''' Only a missing SourceT3D is fatal; a thread count above the processor count is just
        ''' traced.
        ''' </summary>
        Private Sub ValidateArgs(args As LocalSimulatorArgs)
            If args.SourceT3D Is Nothing Then
                Throw New ArgumentException("Source T3D document cannot be null.")
            End If

            If args.MaximumThreads > Environment.ProcessorCount Then
                Trace.WriteLine("Max threads exceeds processor count. Be careful.")
            End If

        End Sub


        ''' <summary>
        ''' By default this is the system temp folder joined with the source file name without its
        ''' extension. For example, Office.t3d works in &lt;temp&gt;\Office, so two sources with the
        ''' same name share a folder.
        ''' </summary>
        Public Property WorkingDirectory As String
            Get
                If _WorkingDirectory Is Nothing Then
                    Dim tempPath As String = IO.Path.GetTempPath()
                    Dim appendPath As String = IO.Path.GetFileNameWithoutExtension(_args.SourceT3D.filePath)
                    _WorkingDirectory = IO.Path.Combine(tempPath, appendPath)
                End If

                Return _WorkingDirectory
            End Get
            Set
                _WorkingDirectory = Value
            End Set
        End Property

        Private Sub MakeWorkingDirectory(path As String)
            If Not System.IO.Directory.Exists(WorkingDirectory) Then
                System.IO.Directory.CreateDirectory(WorkingDirectory)
            End If
        End Sub

        ''' <summary>
        ''' Makes intermediate temp files
        ''' </summary>
        ''' <returns></returns>
        Private Function MakeTemporaryT3DFilesAndJobs() As Generic.List(Of SimulationJob)
            ' Builds one master-based job plus one job per sampled day and hour, raising
            ' SimJobAdded for each job and CopyingFiles progress for the per-hour ones.
            Dim jobList As New Generic.List(Of SimulationJob)

            ' The hour range is inclusive. For example, StartHour 8 and upper limit 17 give 17 - 8
            ' + 1 = 10 hours per day.
            Dim simulationHourRange As Integer = _args.SimulateHourUpperLimit - _args.StartHour.Hours + 1


            If _args.CBDMCalculationType = CBDMCalcType.Leed Then
                ' LEED simulates just two hours per day, the first and the last, so the progress
                ' denominator uses 2.
                simulationHourRange = 2
            End If


            Dim copyingProgressCounter As Integer = 0

            ' Uses the field, not the property, so it relies on Simulate having read
            ' WorkingDirectory first.
            Dim masterT3DPath As String = IO.Path.Combine(_WorkingDirectory, "Master.t3d")
            Dim srcT3DPath As String = _args.SourceT3D.filePath

            ' The same document is saved both to the master copy and back to its own path; every
            ' temp job is built from the master path.
            _args.SourceT3D.Save(masterT3DPath)
            _args.SourceT3D.Save(srcT3DPath)


            Dim jobobj As SimulationJob

            '' Add actual calculation job
            jobobj = New SimulationJob(New TempT3DFile(_WorkingDirectory, masterT3DPath))
            ' This first job gets only the folder and master path, with no day or hour. It is
            ' counted as the "+1" in the progress denominator below.
            jobList.Add(jobobj)

            RaiseEvent SimJobAdded(jobobj)

            copyingProgressCounter += 1

            Trace.WriteLine("Making intermediate t3d files...")

            '' Add job for every sampled day and hour
            For Each day As Integer In _args.SampleDays

                Dim hourIncrement As Integer = 1
                If _args.CBDMCalculationType = CBDMCalcType.Leed Then
                    ' With start 8 and limit 17, the step is 9, so only hours 8 and 17 get jobs.
                    hourIncrement = _args.SimulateHourUpperLimit - _args.StartHour.Hours
                End If


                For hour As Integer = _args.StartHour.Hours To _args.SimulateHourUpperLimit Step hourIncrement
                    jobobj = New SimulationJob(New TempT3DFile(_WorkingDirectory, masterT3DPath, day, hour))
                    jobList.Add(jobobj)


                    Dim copyingProgress As Double
                    RaiseEvent SimJobAdded(jobobj)
                    copyingProgressCounter += 1

                    ' For example, 3 sample days with 10 hours give a denominator of 3 * 10 + 1 =
                    ' 31; after the first hourly job the counter is 2, which gives about 6.45
                    ' percent.
                    copyingProgress = CDbl(copyingProgressCounter) / (_args.SampleDays.Count * simulationHourRange + 1) * 100
                    RaiseEvent ProgressUpdated(SimulationStage.CopyingFiles, copyingProgress)
                Next
            Next
            Trace.WriteLine("Finished making intermediate t3d files.")

            Return jobList
        End Function

        Private Sub GatherResults()
            ' Makes sure T3dActiveDoc is a live document before results are written into it; it
            ' may be reopened from the wizard's root path.
            checkOpenT3D(T3dActiveDoc, theApp.WzdData.t3dRootPath)
            Dim fileResultsCBDM As New Generic.Dictionary(Of Guid, CBDMZone)

            Trace.WriteLine("Executing ""GatherResults()""")

            ' A job that is not finished aborts the whole gathering step before anything is
            ' merged.
            For Each job As SimulationJob In _SimulationJobs
                If Not job.IsFinished Then
                    Throw New Exception("Not all jobs are finished.")
                End If
            Next

            Dim extractProgressCounter As Integer = 0

            ' extract from every file
            Parallel.ForEach(Of SimulationJob)(_SimulationJobs, Sub(job)
                                                                    Trace.WriteLine($"Gathering day {job.TempT3DFile.Day}, hour {job.TempT3DFile.Hour}, path {job.TempT3DFile.FilePath}")
                                                                    ' The zones' dictionaries are shared by every job, so one job fills them at a time.
                                                                    SyncLock fileResultsCBDM
                                                                        ' Each job's lookups and inserts into the shared
                                                                        ' zone dictionary happen inside the lock, so the
                                                                        ' dictionary is never changed by two jobs at once.
                                                                        extractResultsFromFile(job, fileResultsCBDM, _args.SampleDays)
                                                                    End SyncLock
                                                                    ' Each temp document is closed outside the lock so
                                                                    ' that other jobs are not held up; the counter is
                                                                    ' then bumped atomically for the MergingResults
                                                                    ' percentage.
                                                                    job.TempT3DFile.closeT3D(False)
                                                                    Dim extracted As Integer = Threading.Interlocked.Increment(extractProgressCounter)
                                                                    RaiseEvent ProgressUpdated(SimulationStage.MergingResults, extracted / _SimulationJobs.Count * 100)
                                                                End Sub)

            ' interpolation
            Dim interpolatedCounter As Integer = 0

            ' Each zone object is interpolated independently, so zones can be processed in
            ' parallel once extraction is complete.
            Parallel.ForEach(fileResultsCBDM.Values, Sub(czone As CBDMZone)
                                                         Trace.WriteLine($"Interpolating #{interpolatedCounter}")

                                                         czone.InterpolateValues()

                                                         Dim interpolated As Integer = Threading.Interlocked.Increment(interpolatedCounter)
                                                         RaiseEvent ProgressUpdated(SimulationStage.Interpolating, interpolated / fileResultsCBDM.Count * 100)
                                                     End Sub)

            ' Which of the two save formats is used depends on the type of zone created during
            ' extraction.
            SaveResults(T3dActiveDoc, fileResultsCBDM)

            ' The previous global zone collection is replaced, not added to.
            theApp.cbdmData.Zones = New ObjectModel.Collection(Of CBDMZone)

            For Each CBDMZone As CBDMZone In fileResultsCBDM.Values
                theApp.cbdmData.Zones.Add(CBDMZone)
            Next

            Trace.WriteLine("Finished gathering results.")

        End Sub


        ''' <summary>
        ''' ByRef lets this swap in a new COM document. A handle that is Nothing, or whose Building
        ''' name cannot be read, counts as dead: it is released and a new instance is opened at the
        ''' given path, and an exception is thrown if opening fails.
        ''' </summary>
        Private Sub checkOpenT3D(ByRef doc As T3DDocument, path As String)

            Dim need As Boolean = False
            If doc Is Nothing Then
                need = True
            Else
                Try
                    Dim s As String = doc.Building.name
                Catch ex As Exception
                    need = True
                End Try

            End If

            If need Then
                If doc IsNot Nothing Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(doc)
                End If
                doc = AutomationHelper.CreateInstanceT3D(10, 50)
                If Not doc.Open(path) Then
                    Throw New Exception("Couldn't open t3d document: " & path)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reads one job's per-zone lux results and folds them into the shared zone dictionary.
        ''' Diffuse files supply ground lux, diffuse ratios and coordinates; the other files supply
        ''' one day and hour sample per zone.
        ''' </summary>
        Private Sub extractResultsFromFile(job As SimulationJob, ByRef fileResultsCBDM As Dictionary(Of Guid, CBDMZone), sampleDays As Integer())
            ' Read results
            Dim fileResultsLuxCalculation As New Dictionary(Of Guid, TasPeerWCFComm.TasPeerWCFComm.Zone)

            ' Merge results for each zone
            Dim zoneResults As Dictionary(Of Guid, TasPeerWCFComm.TasPeerWCFComm.Zone) = job.TempT3DFile.getZoneResults(_args.IncludedZoneGuids)

            ' A zone with no lux results never enters the inner loop, so it gets no CBDM zone from
            ' this file.
            For Each zoneGuid As Guid In zoneResults.Keys

                ' Merge data
                For Each result As Object In zoneResults(zoneGuid).LuxResults
                    ' This dictionary is local to one file. Results accumulate per zone as the
                    ' loop runs, and each pass overwrites the zone's values with ratios over
                    ' everything collected so far, so the last pass leaves the full set.
                    If Not fileResultsLuxCalculation.ContainsKey(zoneGuid) Then
                        fileResultsLuxCalculation.Add(zoneGuid, New TasPeerWCFComm.TasPeerWCFComm.Zone)
                    End If

                    fileResultsLuxCalculation(zoneGuid).LuxResults.Add(result)


                    ' Merge metadata and merged data into fileResultsCBDM
                    If Not fileResultsCBDM.ContainsKey(zoneGuid) Then

                        If _args.CBDMCalculationType <> CBDMCalcType.Leed Then
                            ' The zone class follows the calculation type and is made on the
                            ' zone's first result from any file; later files reuse the same
                            ' object.
                            fileResultsCBDM.Add(zoneGuid, New NormalCBDMZone(sampleDays))
                        Else
                            fileResultsCBDM.Add(zoneGuid, New LeedCBDMZone(sampleDays))
                        End If

                    End If

                    Dim CurrentCBDMZone As CBDMZone = fileResultsCBDM.Item(zoneGuid)

                    CurrentCBDMZone.GUID = zoneGuid.ToString
                    CurrentCBDMZone.Name = zoneResults.Item(zoneGuid).Name
                    If job.TempT3DFile.IsDiffuse Then
                        CurrentCBDMZone.GroundLux = fileResultsLuxCalculation.Item(zoneGuid).GroundLux
                        CurrentCBDMZone.Diffuse = fileResultsLuxCalculation(zoneGuid).GetLuxResultsOverGroundLux
                        CurrentCBDMZone.Coordinates(0) = fileResultsLuxCalculation(zoneGuid).GetXPoints
                        CurrentCBDMZone.Coordinates(1) = fileResultsLuxCalculation(zoneGuid).GetYPoints
                        CurrentCBDMZone.Coordinates(2) = fileResultsLuxCalculation(zoneGuid).GetZPoints
                    Else
                        ' Non-diffuse files store their ratios under the job's own day and hour,
                        ' which interpolation later builds on.
                        CurrentCBDMZone.setSamplePointResults(job.TempT3DFile.Day, job.TempT3DFile.Hour, fileResultsLuxCalculation(zoneGuid).GetLuxResultsOverGroundLux)
                    End If
                Next
            Next
        End Sub


        ''' <summary>
        ''' Detaches and closes the listener made in SetupTraceLogging; it does nothing when no log
        ''' file existed.
        ''' </summary>
        Private Sub CleanupResources()
            If _traceListener IsNot Nothing Then
                Trace.Listeners.Remove(_traceListener)
                _traceListener.Close()
                _traceListener = Nothing
            End If
        End Sub

#Region "GatherResults"

        Private Sub SaveResults(actDoc As T3DDocument, Zones As Dictionary(Of Guid, CBDMZone))
            ' The format is chosen from the first zone's type. An empty dictionary makes First
            ' throw, and any other zone type throws NotImplementedException.
            If Zones.First.Value.GetType Is GetType(NormalCBDMZone) Then
                SaveResultsNormalCBDM(actDoc, Zones)
            ElseIf Zones.First.Value.GetType Is GetType(LeedCBDMZone) Then
                SaveResultsLEED(actDoc, Zones)
            Else
                Throw New NotImplementedException
            End If
        End Sub

        Private Sub SaveResultsNormalCBDM(actDoc As T3DDocument, Zones As Dictionary(Of Guid, CBDMZone))
            If Not actDoc Is Nothing Then
                ' A new CBDM calculation is added to the document's CBDM data and stamped with the
                ' wizard's names, levels, weather description and the start time.
                Dim CBDMData As WrCBDM_Data = actDoc.GetCBDMData(-1)
                Dim building As Building = actDoc.Building
                Dim zone As Zone
                Dim resultArray As Array
                Dim CalcResult As WrCBDM_Calc = CBDMData.AddCBDM_Calc
                CalcResult.name = theApp.WzdData.strCBDMName
                CalcResult.description = theApp.WzdData.strCBDMDescription
                CalcResult.weatherFileName = (theApp.WzdData.Weather.Name & " (Dir:" & theApp.WzdData.MapDirectEff & "/Diff:" & theApp.WzdData.MapDiffuseEff & ")")
                CalcResult.acceptableLuxLevel = theApp.WzdData.AcceptableIlluminanceLevel
                CalcResult.excessiveLuxLevel = theApp.WzdData.ExcessiveIlluminanceLevel
                CalcResult.targetLuxLevel = theApp.WzdData.TargetIlluminanceLevel
                CalcResult.timeStamp = _startCalcTime

                Dim daylightCommonArgs As CommonDaylightCalcSettings = getCommonDaylightArgsObj()

                CalcResult.gridSize = daylightCommonArgs.fGridSize
                CalcResult.areaMargin = daylightCommonArgs.fGridMargin
                CalcResult.workingPlaneHeight = daylightCommonArgs.fGridHeight
                CalcResult.accuracy = daylightCommonArgs.Accuracy


                Dim i As Integer = 1
                ' Zones are numbered from 1 and walked until GetZone returns Nothing. Zones
                ' without gathered results are skipped.
                While Not building.GetZone(i) Is Nothing

                    zone = building.GetZone(i)
                    Dim id As Guid = New Guid(zone.GUID)
                    Dim FinZone As NormalCBDMZone = Nothing

                    If Zones.ContainsKey(id) Then
                        FinZone = CType(Zones.Item(id), NormalCBDMZone)
                    End If

                    If Not FinZone Is Nothing Then
                        resultArray = FinZone.GetCBDMResults

                        Try
                            ' A failed write shows a message box and the loop continues with the
                            ' next zone, so one bad zone does not stop the save.
                            CalcResult.SetCBDMResult(zone.GUID, resultArray)
                        Catch ex As Exception
                            MsgBox("Failed to SetCBDMResult!")
                        End Try
                    End If
                    i += 1
                End While

                actDoc.Save("")
            Else
                MsgBox("t3dActiveDoc is Nothing!")
            End If
        End Sub

        Private Sub SaveResultsLEED(actDoc As T3DDocument, Zones As Dictionary(Of Guid, CBDMZone))
            Dim CalcList As New Dictionary(Of DayHour, ILW_Calculation)

            ' create calculations
            Dim zoneGuidToZoneLookup As Dictionary(Of Guid, Zone) = MakeZoneDictionaryLookup(actDoc)

            Dim lzone As LeedCBDMZone
            Dim calculationsFolder As ILW_GroupCalculation

            '' Needs at least one zone
            Dim firstZoneKeyValuePair As KeyValuePair(Of Guid, CBDMZone) = Zones.First
            ' The list of time slots comes from the first zone, so every other zone is expected to
            ' have the same DayHour keys for the CalcList lookup below.
            lzone = firstZoneKeyValuePair.Value

            ' One daylight calculation is created per interpolated day and hour, and it takes the
            ' first zone's ground lux.
            For Each TimeToCalc As KeyValuePair(Of DayHour, Double()) In lzone.InterpolatedPointResults
                Dim ilwCal As ILW_Calculation = actDoc.AddDaylightCalculation
                ilwCal.name = String.Format("LEED Day {0} hour {1}", TimeToCalc.Key.Day, TimeToCalc.Key.Hour)
                With theApp.WzdData.DaylightSettings
                    ilwCal.SetParameters(.Accuracy, CInt(.bOmitExternalSurfaces), .SkyType, .SkyCloudiness, .SkyAndSun, TimeToCalc.Key.Day, TimeToCalc.Key.Hour, 30, .fGridSize, .fGridMargin, .fGridHeight, CInt(.bBuildingGridAngle))
                End With
                ilwCal.groundlux = lzone.GroundLux
                CalcList.Add(TimeToCalc.Key, ilwCal)
            Next


            ' collect points coordinates and values 
            ' for every zone
            For Each Zone As KeyValuePair(Of Guid, CBDMZone) In Zones
                Dim ZoneRes As LeedCBDMZone = CType(Zone.Value, LeedCBDMZone)
                ' for every interpolation timeslot
                For Each TimeToCalc As KeyValuePair(Of DayHour, Double()) In ZoneRes.InterpolatedPointResults
                    Dim CalcToUse As ILW_Calculation
                    CalcToUse = CalcList(TimeToCalc.Key)
                    ' The array is sized (point count) by 4, holding x, y, z and lux for each
                    ' point. For example, 50 diffuse points give a 50 x 4 array.
                    Dim PointsToZone(UBound(ZoneRes.Diffuse), 3) As Double
                    Dim dblResults As Double() = TimeToCalc.Value
                    For i As Integer = 0 To ZoneRes.Diffuse.GetLength(0) - 1
                        PointsToZone(i, 0) = ZoneRes.Coordinates(0)(i)
                        PointsToZone(i, 1) = ZoneRes.Coordinates(1)(i)
                        PointsToZone(i, 2) = ZoneRes.Coordinates(2)(i)
                        PointsToZone(i, 3) = dblResults(i)
                    Next
                    ' The zone is looked up by GUID from the document's current zones, so a GUID
                    ' missing from the document throws here.
                    CalcToUse.SetLuxResults(zoneGuidToZoneLookup(Zone.Key), PointsToZone)
                Next
            Next

            ' Create calculation folder
            calculationsFolder = actDoc.AddDaylightCalculationGroup

            calculationsFolder.name = theApp.WzdData.strCBDMName

            ' Every per-hour calculation goes into one group named after the CBDM name, and the
            ' group's keywords record the wizard settings used.
            For Each calc As KeyValuePair(Of DayHour, ILW_Calculation) In CalcList
                calculationsFolder.AddToGroup(calc.Value)
            Next

            ' save information to folder
            calculationsFolder.SetKeyword("Description", theApp.WzdData.strCBDMDescription)
            calculationsFolder.SetKeyword("MapDirectEff", theApp.WzdData.MapDirectEff)
            calculationsFolder.SetKeyword("MapDiffuseEff", theApp.WzdData.MapDiffuseEff)
            calculationsFolder.SetKeyword("InterpolationIntervalMinutes", theApp.WzdData.InterpolationIntervalMinutes)
            calculationsFolder.SetKeyword("WeatherYear", theApp.WzdData.Weather.Name)
            calculationsFolder.SetKeyword("CalculationType", "LEED_Opt_2_V1")
            calculationsFolder.SetKeyword("ExcessiveIlluminance", theApp.WzdData.ExcessiveIlluminanceLevel)

            ' A failed group save throws before the document itself is saved.
            If Not calculationsFolder.Save Then
                Throw New Exception("Failed to save daylight calculation group")
            End If

            ' save file
            actDoc.Save("")
        End Sub

        Private Function MakeZoneDictionaryLookup(actDoc As T3DDocument) As Dictionary(Of Guid, Zone)
            ' {zoneid, zoneClass}
            Dim zoneGuidToZoneLookup As New Dictionary(Of Guid, Zone)

            ' for each zone
            Dim CalcZone As Zone
            Dim i As Integer = 1
            ' Same 1-based walk as the normal save. Duplicate zone GUIDs would make Add throw.
            While Not actDoc.Building.GetZone(i) Is Nothing
                CalcZone = actDoc.Building.GetZone(i)
                zoneGuidToZoneLookup.Add(New Guid(CalcZone.GUID), CalcZone)
                i += 1
            End While

            Return zoneGuidToZoneLookup

        End Function
#End Region
        Public ReadOnly Property SimulationJobs As List(Of SimulationJob)
            Get
                Return _SimulationJobs
            End Get
        End Property

        Public ReadOnly Property CalculationDuration As TimeSpan
            Get
                ' Only meaningful after allJobsFinished has set the end time.
                Return _endCalcTime.Subtract(_startCalcTime)
            End Get
        End Property

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Cleanup runs only on the first call made through Dispose(); the flag is set even
            ' when cleanup throws.
            If Not Me.disposedValue Then
                If disposing Then
                    Try
                        CleanupResources()
                    Catch ex As Exception
                        Throw New NotImplementedException("RESOUCE CLEANUP FAILED")
                    End Try
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub

#End Region


#Region "Simulate Async"
        ''' <summary>
        ''' Runs Simulate on the thread pool, so building the temp files does not block the caller.
        ''' The end of all jobs is reported through EverythingFinished, not through this task.
        ''' </summary>
        Public Async Function SimulateAsync(control As Control) As Task(Of LocalSimulationOutput)
            Await Task.Run(Sub() Simulate(control))
            Return _SimulationOutput
        End Function
#End Region

    End Class

End Namespace
