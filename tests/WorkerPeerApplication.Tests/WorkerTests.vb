' Exercises a Worker directly, without the mesh. Items are encrypted with a key and delivered
' through IWorker.DoWork. They are then run one at a time by reaching the private queue and the
' private method that processes an item through reflection. Results are checked on disk by
' reopening the saved model or the exported TBD, and on the worker's job count and state and the
' item's error or abort flags. Parallel test runs are turned off for the assembly, so tests that
' share static settings, the encryption key and the event log cannot interleave.
Imports System.Reflection
Imports System.Threading
Imports TasPeerWCFComm
Imports TasPeerWCFComm.TasPeerWCFComm
Imports TasPeerWCFComm.TasPeerWCFComm.FileTransfers
Imports WorkerPeerApplication

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The work a worker does on the items the mesh hands it (the mesh itself cannot open here: no PNRP resolver).
Public Class WorkerTests

    Private Shared Function NewDir() As String
        ' Each call gets a fresh directory named from a new GUID, so tests never share model or
        ' TBD files.
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "wpa-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>A saved model with two zones, and a work item of the given type on it naming the first zone.</summary>
    Private Shared Function MakeItem(dir As String, workType As String) As WorkItem
        Dim doc As New TAS3D.T3DDocument
        doc.Create()
        doc.Building.AddZoneSet("Floor", "", 2)
        doc.Save(Path.Combine(dir, "school.t3d"))
        Dim item As New WorkItem With {.WorkItemId = Guid.NewGuid(), .WorkType = workType,
            .PathT3D = New DynFilePath(doc.FilePath), .PathTBD = New DynFilePath(Path.Combine(dir, "school.tbd")),
            .DaylightSetup = New DaylightSettings(), .Zones = New ObjectModel.Collection(Of Zone),
            .intStartDay = 1, .intEndDay = 365, .intStepSize = 1}
        ' Only the first zone goes on the item, so the daylight test can show that the second zone
        ' gets no results.
        item.Zones.Add(New Zone With {.Name = "Zone 1", .GUID = doc.Building.GetZone(1).GUID})
        Return item
    End Function

    Private Shared Function Queue(w As Worker) As Queue(Of WorkItem)
        ' Peek on the returned queue gives the same object the worker will process, so flags set
        ' on it during the run can be asserted afterwards.
        Return CType(GetType(Worker).GetField("_workQueue", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(w), Queue(Of WorkItem))
    End Function

    ' What MonitorWork does with each item it takes from the queue.
    Private Shared Sub RunQueued(w As Worker)
        ' Dequeue throws if nothing was queued, and any exception raised by the run comes back
        ' wrapped in a TargetInvocationException.
        GetType(Worker).GetMethod("DoWorkInternal", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(w, {Queue(w).Dequeue()})
    End Sub

    Private Shared Sub Send(w As Worker, target As Guid, item As WorkItem, key As String)
        item.Encrypt(key)
        ' DoWork only queues an item that decrypts with the worker's key and is addressed to its
        ' GUID, so encryption must come first.
        CType(w, IWorker).DoWork(target, item)
    End Sub

    <Fact>
    Public Sub DaylightItem_IsQueuedThenCalculatedForItsZonesOnly()
        ' Gives LaunchApp a plain synchronization context, whose posts go to the thread pool,
        ' before the daylight item runs.
        LaunchApp.SyncContext = New SynchronizationContext()
        Dim dir = NewDir()
        Dim w As New Worker()
        Send(w, w.GUID, MakeItem(dir, "1"), EncryptionKey.getKey())
        Assert.Equal(1, w.totalJobCount)
        ' An item sent locally is recorded under this machine's name.
        Assert.Contains(Environment.MachineName, w.Senders)

        RunQueued(w)

        Dim doc As New TAS3D.T3DDocument
        Assert.True(doc.Open(Path.Combine(dir, "school.t3d")))
        ' Lux results for zone 1 but none for zone 2 show that only the listed zones were
        ' calculated.
        Assert.True(doc.GetLuxResults(doc.Building.GetZone(1)).GetLength(0) > 0)
        Assert.Equal(0, doc.GetLuxResults(doc.Building.GetZone(2)).GetLength(0))
        Assert.Equal(0, w.totalJobCount)
        Assert.Equal(WorkerState.Ready, CType(w.State, WorkerState))
    End Sub

    <Fact>
    Public Sub ShadingItem_ExportsTheModelIntoItsTbd()
        Dim dir = NewDir()
        Dim w As New Worker()
        ' Work type "3" exports the model into the item's TBD path.
        Send(w, w.GUID, MakeItem(dir, "3"), EncryptionKey.getKey())

        RunQueued(w)

        Dim tbd As New TBD.TBDDocument
        Assert.True(tbd.open(Path.Combine(dir, "school.tbd")))
        Assert.NotNull(tbd.Building.GetZone(1))
    End Sub

    <Fact>
    Public Sub ShadingItem_WhoseModelIsMissing_IsGivenUpAndTheWorkerIsReadyAgain()
        Dim dir = NewDir()
        Dim w As New Worker()
        Send(w, w.GUID, MakeItem(dir, "3"), EncryptionKey.getKey())
        ' The model is removed after queuing, so the item is still run but its model cannot be
        ' opened.
        File.Delete(Path.Combine(dir, "school.t3d"))
        Dim item = Queue(w).Peek()

        ' The run happens on another task with a 30-second limit, so a hang fails the test rather
        ' than stalling it.
        Dim run = Tasks.Task.Run(Sub() RunQueued(w))

        Assert.True(run.Wait(TimeSpan.FromSeconds(30)))
        Assert.Equal(WorkerState.Ready, CType(w.State, WorkerState))
        Assert.False(File.Exists(Path.Combine(dir, "school.tbd")))
        Assert.True(item.isErrored)
    End Sub

    <Fact>
    Public Sub ShadingItem_WhoseExportFails_IsReturnedMarkedErrored()
        Dim dir = NewDir()
        Dim w As New Worker()
        Dim sent = MakeItem(dir, "3")
        ' The TBD is aimed at a "gone" subfolder that is never created, so the export has nowhere
        ' to write.
        sent.PathTBD = New DynFilePath(Path.Combine(dir, "gone", "school.tbd"))
        Send(w, w.GUID, sent, EncryptionKey.getKey())
        Dim item = Queue(w).Peek()

        RunQueued(w)

        Assert.True(item.isErrored)
        Assert.Equal(WorkerState.Ready, CType(w.State, WorkerState))
    End Sub

    <Fact>
    Public Sub DoWork_QueuesOnlyItemsForThisWorker()
        Dim dir = NewDir()
        Dim w As New Worker()
        ' A random target GUID is not this worker's, so nothing is queued.
        Send(w, Guid.NewGuid(), MakeItem(dir, "1"), EncryptionKey.getKey())
        Assert.Equal(0, w.totalJobCount)
        Send(w, w.GUID, MakeItem(dir, "1"), EncryptionKey.getKey())
        Assert.Equal(1, w.totalJobCount)
    End Sub

    <Fact>
    Public Sub DoWork_RefusesAnItemUnderAnotherKeyWithItsMessage()
        ' Mono's event log kept in files, so the worker's own entry can be read back
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & NewDir())
        ' Clears the logger's cached static field, so its next entry goes through a log opened
        ' after the variable is set.
        GetType(logger).GetField("logField", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        Dim w As New Worker()
        ' "0therKey" differs from the stored key, so decryption fails and the item is dropped.
        Send(w, w.GUID, MakeItem(NewDir(), "1"), "0therKey")
        Assert.Equal(0, w.totalJobCount)
        Assert.Contains(New EventLog("Tas").Entries.Cast(Of EventLogEntry)(), Function(e) e.Message = "Decryption failed due to an invalid key.")
    End Sub

    <Fact>
    Public Sub AbortAllWork_MarksQueuedItemsOfTheFilesAndTheyAreNotRun()
        Dim dir = NewDir()
        Dim w As New Worker()
        Send(w, w.GUID, MakeItem(dir, "1"), EncryptionKey.getKey())

        ' a path that was not encrypted is refused, as is any other file
        CType(w, IWorker).AbortAllWork(New List(Of DynFilePath) From {New DynFilePath(Path.Combine(dir, "school.t3d"))})
        Assert.False(Queue(w).Peek().isAborted)
        Dim other As New DynFilePath(Path.Combine(dir, "other.t3d"))
        ' Correctly encrypted but naming a different file, so the queued item is still untouched.
        other.Encrypt(EncryptionKey.getKey())
        CType(w, IWorker).AbortAllWork(New List(Of DynFilePath) From {other})
        Assert.False(Queue(w).Peek().isAborted)

        Dim p As New DynFilePath(Path.Combine(dir, "school.t3d"))
        p.Encrypt(EncryptionKey.getKey())
        ' The same path, encrypted with the current key, matches the queued item and marks it
        ' aborted.
        CType(w, IWorker).AbortAllWork(New List(Of DynFilePath) From {p})
        Assert.True(Queue(w).Peek().isAborted)

        RunQueued(w)
        Dim doc As New TAS3D.T3DDocument
        doc.Open(Path.Combine(dir, "school.t3d"))
        ' The aborted item was not calculated, so zone 1 has no lux results.
        Assert.Equal(0, doc.GetLuxResults(doc.Building.GetZone(1)).GetLength(0))
    End Sub
End Class
