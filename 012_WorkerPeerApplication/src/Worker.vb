' Runs one peer worker on a WCF net.p2p mesh: it accepts work items broadcast to its own id,
' queues them, and runs TAS3D daylight or shading calculations one at a time on a monitor thread,
' sending each finished item back over the mesh. Start opens the host and also a client channel to
' the same address, and every outgoing message goes through that channel: heartbeats, returned
' work, abandoned work and validation replies. _state is a set of WorkerState flags in which
' RegError sits alongside Idle, Ready or Working, so each state change checks for RegError and
' carries it over. Heartbeats come from a seven-second timer and also follow each state change,
' all through SendHeartbeat. Stop suspends the timer, announces Idle, gives back queued and
' current items as abandoned work, and then closes the factory and host.
Imports System.Threading
Imports System.ServiceModel
Imports TasPeerWCFComm
Imports TasPeerWCFComm.TasPeerWCFComm
Imports TasPeerWCFComm.TasPeerWCFComm.FileTransfers
Imports System.ServiceModel.Description
Imports System.ServiceModel.Channels
Imports System.IO
Imports System.Linq
Imports EDSL.Controls.Security
Imports EDSL.Controls
Imports System.Diagnostics
Imports System.Reflection
Imports System.ComponentModel

''' <summary>
''' This class implments the IWorker WCF Interface and handles the work.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)>
Public Class Worker
    Implements IWorker, IWorkBackup
    ''' <summary>
    ''' _host receives mesh messages for this single service instance, while _workerFactory and
    ''' _workerClientChannel send to the same mesh address.
    ''' </summary>
    Private _host As ServiceHost
    Private _workerFactory As ChannelFactory(Of IWorker)
    Private _workerClientChannel As IWorker

    ''' <summary>
    ''' A new random identity for each instance. DoWork and WorkerValidatePing act only on messages
    ''' that carry it, and every heartbeat reports it.
    ''' </summary>
    Private _id As Guid
    ''' <summary>
    ''' Holds flags. RegError is combined with Idle, Ready or Working by Or, so code that must
    ''' ignore RegError tests the flags with And.
    ''' </summary>
    Private _state As WorkerState

    ''' <summary>
    ''' The item that MonitorWork's thread is processing, or Nothing between items. Heartbeats,
    ''' totalJobCount, Senders and Stop all read it.
    ''' </summary>
    Private _currentWorkItem As WorkItem
    ''' <summary>
    ''' Holds items accepted by DoWork until MonitorWork takes them. The queue is also the lock
    ''' object that guards its own changes.
    ''' </summary>
    Private _workQueue As Queue(Of WorkItem)

    ''' <summary>
    ''' Keyed by worker id. WorkerIsStillActive and GetNextIdleWorker read it while holding its own
    ''' lock.
    ''' </summary>
    Private _workers As Dictionary(Of Guid, WorkerStatus) ' workers we know about
    ''' <summary>
    ''' Keyed by work item id. BackupItem, DeleteBackup, RestoringBackup and MonitorBackups change
    ''' it while holding its own lock.
    ''' </summary>
    Private _workItemBackups As Dictionary(Of Guid, WorkItemBackupRequest) ' workers we have backed up for, 
    Private _ComputerName As String
    Private _CompatibilityVersionNumber As Integer

    ''' <summary>
    ''' Copied from the daylight job's progress while it runs and set to 100 when it ends.
    ''' Heartbeats report it only while the Ready flag is clear.
    ''' </summary>
    Private _CurrentJobPercentage As Integer
    Private _CurrentJobName As String = ""

    Private _heartbeat As Timer

    ''' <summary>
    ''' Counts decrypted DoWork messages. It is only written to the console.
    ''' </summary>
    Private _messageCount As Integer = 0
    Private beatCount As Long = 0
    ''' <summary>
    ''' SendHeartbeat takes this lock with TryEnter, so a call that overlaps one from the timer, the
    ''' monitor thread or a task is dropped instead of waiting.
    ''' </summary>
    Private heartLock As Object = New Object()


    ''' <summary>
    ''' It is Shared, so the event-log warning box is shown at most once per process, however many
    ''' Workers are built.
    ''' </summary>
    Public Shared adminMessageDisplayed As Boolean = False
    Private WithEvents myMessage As TasMessage
    ''' <summary>
    ''' Holds the Hook of each dlwork that DaylightCalcWork creates, which keeps it referenced from
    ''' this Worker.
    ''' </summary>
    Public delegates As New Collection
    Public tasEventLog As logger = Nothing


    ''' <summary>
    ''' A boxed Boolean polled by MonitorWork's loop. Stop sets it to True, and MonitorWork sets it
    ''' back to False once the loop has ended.
    ''' </summary>
    Private monitor_work_stop_pending As Object = False
    Private monitorWorkThread As Thread = Nothing
    ''' <summary>
    ''' The time of the last heartbeat sent without an exception. The daylight progress handler uses
    ''' it to force a beat after five quiet seconds.
    ''' </summary>
    Private lastHeartbeat As DateTime = Nothing
    ''' <summary>
    ''' The thread running the current validation ping. A new ping aborts it before starting its own
    ''' thread.
    ''' </summary>
    Private pingThread As Thread

    ''' <summary>
    ''' Sets up logging, a fresh id, and an empty queue, worker table and backup table. No
    ''' connection is opened until Start.
    ''' </summary>
    Public Sub New()
        tasEventLog = logger.getLog()
        If Not tasEventLog.validLog And Not adminMessageDisplayed Then
            MessageBox.Show(My.Resources.str_EventLogCreationFailed, My.Resources.App_Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            adminMessageDisplayed = True
        End If

        _id = Guid.NewGuid()

        If (_state And WorkerState.RegError) Then
            _state = WorkerState.Idle Or WorkerState.RegError
        Else
            _state = WorkerState.Idle
        End If

        _workQueue = New Queue(Of WorkItem)()
        _workers = New Dictionary(Of Guid, WorkerStatus)()
        _ComputerName = Environment.MachineName

        _workItemBackups = New Dictionary(Of Guid, WorkItemBackupRequest)()

        tasEventLog.addEntry(My.Resources.str_CreatedAWorker, EventLogEntryType.Information, 1)
    End Sub

    ''' <summary>
    ''' Opens the peer host, builds the sending channel, starts MonitorWork and begins the
    ''' heartbeat. Any exception is only logged, and fields set after the failing step stay Nothing,
    ''' which is why Stop checks each one before using it.
    ''' </summary>
    Public Sub Start()
        Try
            Dim baseAddress As Uri = New Uri("net.p2p://MyPeerApplication/AH3/")
            _host = New ServiceHost(Me, baseAddress)


            Dim transportBinding As NetPeerTcpBinding = New NetPeerTcpBinding()
            ' There is no transport security, so this class encrypts statuses, work items and
            ' paths itself with EncryptionKey.getKey() before they are sent.
            transportBinding.Security.Mode = SecurityMode.None
            ' 20 * 1000 * 1000 is 20,000,000 bytes, the largest message, and so the largest
            ' serialized work item, this endpoint will accept.
            transportBinding.MaxReceivedMessageSize = 20 * 1000 * 1000
            ' Possible fix for abandoned mutex
            transportBinding.SendTimeout = New TimeSpan(0, 0, 10)
            ' Ten-second send, receive and open timeouts and a five-second close timeout limit how
            ' long a single mesh call can hold up the calling thread.
            transportBinding.ReceiveTimeout = New TimeSpan(0, 0, 10)
            transportBinding.OpenTimeout = New TimeSpan(0, 0, 10)
            transportBinding.CloseTimeout = New TimeSpan(0, 0, 5)
            _host.AddServiceEndpoint(GetType(IWorker), transportBinding, "net.p2p://MyPeerApplication/AH3/")
            _host.Open()

            ' The channel uses the same binding and address as the host, so its calls reach the
            ' IWorker endpoint of the other peers on the mesh.
            _workerFactory = New ChannelFactory(Of IWorker)(transportBinding, "net.p2p://MyPeerApplication/AH3/")
            _workerFactory.Endpoint.Address = New EndpointAddress(baseAddress)
            _workerClientChannel = _workerFactory.CreateChannel() ' P2P
            CType(_workerClientChannel, IClientChannel).GetProperty(Of PeerNode)().MessagePropagationFilter = New RemoteOnlyMessagePropagationFilter() ' stops the sender from receiving their own messages

            ' Monitor the work queue to determine when to start work
            monitorWorkThread = New Thread(Sub() MonitorWork())
            ' A new Thread is a foreground thread by default, so this loop keeps the process alive
            ' until Stop makes it exit.
            monitorWorkThread.Start()

            If (_state And WorkerState.RegError) Then
                _state = WorkerState.Ready Or WorkerState.RegError
            Else
                _state = WorkerState.Ready
            End If
            ' A zero due time sends the first beat, announcing Ready, right away. After that a
            ' beat goes out every seven seconds.
            _heartbeat = New Timer(AddressOf SendHeartbeat, Nothing, New TimeSpan(0), New TimeSpan(0, 0, 7))
            tasEventLog.addEntry(My.Resources.str_Worker_Started, EventLogEntryType.Information, 2)
        Catch ex As Exception
            tasEventLog.addEntry(My.Resources.str_CouldntStartWorker + ControlChars.NewLine + ex.ToString(), EventLogEntryType.Error, 3)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters: the timer is silenced first, then the Idle beat is sent, then queued and
    ''' running work is aborted and broadcast, and only after that are the timer, factory and host
    ''' disposed or closed.
    ''' </summary>
    Public Sub [Stop]()
        ' Ensure that we stop the heartbeat before any work flushing...
        If _heartbeat IsNot Nothing Then
            ' Change suspends the timer without disposing it. Disposal waits until the abandoned
            ' work has been sent.
            _heartbeat.Change(Timeout.Infinite, Timeout.Infinite)
        End If

        ' Then set the state
        _state = WorkerState.Idle
        ' This beat tells peers the worker is now Idle. The channel is Nothing if Start failed
        ' before creating it.
        If Not _workerClientChannel Is Nothing Then
            SendHeartbeat(Nothing)
        End If

        ' MonitorWork checks this only between passes, so an item it is already running carries on
        ' on its own thread.
        monitor_work_stop_pending = True

        ' Abort the current work and re-distribute the rest...
        Dim abandonedFiles As New List(Of DynFilePath)
        Dim abandonedWork As New List(Of WorkItem)

        ' The queue is drained under its lock so DoWork cannot add items during the drain. Each
        ' drained item's T3D path is collected for AbortAllWork.
        SyncLock _workQueue
            Do While _workQueue.Count > 0
                Dim workItem As WorkItem = _workQueue.Dequeue()
                abandonedFiles.Add(workItem.PathT3D)
                abandonedWork.Add(workItem)
            Loop
        End SyncLock

        If _currentWorkItem IsNot Nothing Then
            abandonedFiles.Add(_currentWorkItem.PathT3D)
            abandonedWork.Add(_currentWorkItem)
            _currentWorkItem = Nothing
        End If

        ' This is called directly, not over the channel. It marks matching queued items as aborted
        ' and kills any TAS3D process that holds one of the collected files.
        AbortAllWork(abandonedFiles)
        If Not _workerClientChannel Is Nothing Then
            _workerClientChannel.AbandonedWork(_id, abandonedWork)
        End If


        If _heartbeat IsNot Nothing Then
            _heartbeat.Dispose()
        End If

        If _workerFactory IsNot Nothing Then
            ' TimeSpan(1, 0, 5) is one hour, zero minutes and five seconds for the factory, while
            ' the host gets five seconds.
            _workerFactory.Close(New TimeSpan(1, 0, 5))
        End If
        If _host IsNot Nothing Then
            _host.Close(New TimeSpan(0, 0, 5))
            tasEventLog.addEntry(My.Resources.str_WorkerDestroyed, EventLogEntryType.Information, 4)
        End If
    End Sub

    ''' <summary>
    ''' Only the RegError flag is set or cleared; Idle, Ready or Working are left as they are. For
    ''' example, Working Or RegError with bLic True becomes Working.
    ''' </summary>
    Public Sub SetLicenseState(ByVal bLic As Boolean)
        If bLic Then
            _state = _state And Not WorkerState.RegError
        Else
            _state = _state Or WorkerState.RegError
        End If
    End Sub

    ''' <summary>
    ''' Takes a snapshot of id, flags, queue length, progress, current item and job name into a
    ''' WorkerStatus, encrypts it with the shared key and broadcasts it. The status is disposed and
    ''' the lock released in every case.
    ''' </summary>
    Private Sub SendHeartbeat(context As Object)
        If Not Monitor.TryEnter(heartLock) Then
            Exit Sub
        End If

        Dim state As WorkerStatus = New WorkerStatus()
        Try
            state.WorkerID = _id
            state.State = _state
            state.PendingWorkItemCount = _workQueue.Count
            state.CompatibilityVersionNumber = _CompatibilityVersionNumber
            state.ComputerName = _ComputerName
            ' While Ready is set, progress is reported as 0 rather than a leftover percentage from
            ' the last job.
            If _state And WorkerState.Ready Then
                state.CurrentJobProgress = 0
            Else
                state.CurrentJobProgress = _CurrentJobPercentage
            End If
            ' Guid.Empty tells receivers that no item is running.
            state.CurrentWorkItem = If(_currentWorkItem Is Nothing, Guid.Empty, _currentWorkItem.WorkItemId)
            state.TimeSent = Now()
            state.currentJobName = _CurrentJobName

            ' Send failures are only logged, so lastHeartbeat and beatCount advance only when the
            ' send succeeds.
            Try
                state.Encrypt(EncryptionKey.getKey())
                _workerClientChannel.Heartbeat(state)
                lastHeartbeat = DateTime.Now
                beatCount += 1
            Catch ex As Exception
                logger.getLog.addEntry(My.Resources.str_CouldntSendHeartbeat, EventLogEntryType.Warning, 45)
            End Try
        Finally
            If state IsNot Nothing Then
                state.Dispose()
            End If
            Monitor.Exit(heartLock)
        End Try
    End Sub

    ''' <summary>
    ''' Polls the queue every 500 ms and runs at most one item per pass on this thread, so items run
    ''' one at a time in the order they arrived. If the flags equal exactly Idle when an item is
    ''' taken, it is broadcast as abandoned instead of run; Idle Or RegError does not match that
    ''' test.
    ''' </summary>
    Private Sub MonitorWork()
        Do While Not monitor_work_stop_pending
            _currentWorkItem = Nothing
            SyncLock _workQueue
                If _workQueue.Count > 0 Then
                    _currentWorkItem = _workQueue.Dequeue()
                End If
            End SyncLock

            If Not _currentWorkItem Is Nothing Then
                If _state = WorkerState.Idle Then
                    Dim abandonedWork As New List(Of WorkItem)
                    abandonedWork.Add(_currentWorkItem)
                    _workerClientChannel.AbandonedWork(_id, abandonedWork)
                Else
                    DoWorkInternal(_currentWorkItem)
                End If
                _currentWorkItem = Nothing
            End If

            Thread.Sleep(500)
        Loop

        ' Clearing the flag leaves it False for any later loop.
        monitor_work_stop_pending = False
    End Sub

    ''' <summary>
    ''' Works on a copy of the values so entries can be removed while looping. An item whose
    ''' RestoreAt has passed is queued here and dropped from the table. Otherwise, for up to a
    ''' minute after the request, if the original worker is not Working or Ready, a restore is
    ''' scheduled one minute ahead. For example, with a request at t and a check at t+30 s with the
    ''' owner Offline, RestoreAt becomes t+90 s, and the first check after that queues the item.
    ''' </summary>
    Private Sub MonitorBackups(context As Object)
        Dim backups As New List(Of WorkItemBackupRequest)
        Dim grace As TimeSpan = New TimeSpan(0, 1, 0)

        SyncLock _workItemBackups
            backups.AddRange(_workItemBackups.Values)

            For Each backup As WorkItemBackupRequest In backups
                If backup.RestoreAt < DateTime.Now Then
                    SyncLock _workQueue
                        _workQueue.Enqueue(backup.Item)
                    End SyncLock
                    _workItemBackups.Remove(backup.Item.WorkItemId)
                    Console.WriteLine("Restored item '{0}'", backup.Item.WorkItemId)
                ElseIf backup.BackupRequestTimeStamp.Add(grace) > DateTime.Now Then
                    If Not WorkerIsStillActive(backup.OriginalWorkerId) Then
                        backup.RestoreAt = DateTime.Now.Add(grace)
                        Console.WriteLine("Planning to restore '{0}'", backup.Item.WorkItemId)
                    End If
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns True only for a known worker whose last recorded State equals Working or Ready
    ''' exactly. Unknown workers, and states that include RegError, give False.
    ''' </summary>
    Private Function WorkerIsStillActive(workerId As Guid) As Boolean
        Dim result As Boolean = False

        SyncLock _workers
            If _workers.ContainsKey(workerId) Then
                Dim status As WorkerStatus = _workers(workerId)
                If status.State = WorkerState.Working Then
                    result = True
                ElseIf status.State = WorkerState.Ready Then
                    result = True
                End If
            End If
        End SyncLock

        Return result
    End Function

    ''' <summary>
    ''' Copies the statuses under the lock, keeps those that are not exactly Idle, Offline or
    ''' Disabled, and picks the one with the fewest pending items. For example, counts 3, 0 and 2
    ''' pick the worker with 0. The result is Nothing when none qualify, and ties keep dictionary
    ''' order because OrderBy is stable.
    ''' </summary>
    Private Function GetNextIdleWorker() As WorkerStatus
        Dim activeWorkers As New List(Of WorkerStatus)

        SyncLock _workers
            activeWorkers.AddRange(_workers.Values)
        End SyncLock

        Return activeWorkers.
            Where(Function(w) w.State <> WorkerState.Idle AndAlso
                                w.State <> WorkerState.Offline AndAlso
                                Not (w.State = WorkerState.Disabled)).
            OrderBy(Function(w) w.PendingWorkItemCount).
            FirstOrDefault()
    End Function

    ''' <summary>
    ''' Items already marked aborted by AbortAllWork are skipped without any state change.
    ''' </summary>
    Private Sub DoWorkInternal(ByVal wrk As WorkItem)
        If wrk.isAborted Then
            Exit Sub
        End If

        If _state And WorkerState.RegError Then
            _state = WorkerState.Working Or WorkerState.RegError
        Else
            _state = WorkerState.Working
        End If
        ' This beat lets peers see the worker as Working before the long calculation starts.
        SendHeartbeat(Nothing)

        ''' do long work here
        Select Case wrk.WorkType
            ' WorkType 1 or 2 runs a daylight calculation and 3 a shading calculation. Any other
            ' value runs nothing but still sends the item through the Ready step below.
            Case 1, 2
                RunDaylightCalc(wrk)
            Case 3
                RunShadingCalc(wrk)
        End Select
        ''' do long work here

        If _state And WorkerState.RegError Then
            ' Each Run method has already returned the item over the channel itself, so this step
            ' only restores Ready and announces it.
            _state = WorkerState.Ready Or WorkerState.RegError
        Else
            _state = WorkerState.Ready
        End If
        SendHeartbeat(Nothing)  ' lets send a 'Ready' heartbeat immediately
    End Sub

    ''' <summary>
    ''' Waits for the T3D file to exist and then to be free, exports shading for the item's day
    ''' range and step into its TBD path, and always tries to send the item back, errored or not.
    ''' </summary>
    Private Sub RunShadingCalc(wrk As WorkItem)
        Dim file As String = wrk.PathT3D.FilePathToUse
        Dim tbdFile As String = wrk.PathTBD.FilePathToUse
        Dim retry As Integer = 0

        Try

            ' Both waits share one retry counter, so the total wait is about ten seconds. For
            ' example, 4 s spent waiting for the file to appear leaves 6 s for it to be closed.
            While Not System.IO.File.Exists(file)
                System.Threading.Thread.Sleep(1000)
                retry = retry + 1
                If retry = 10 Then ' After ten seconds, inform the user and give up
                    tasEventLog.addEntry("Shading calc failed because the t3d file does not exist: " + file, EventLogEntryType.Error, 12)
                    wrk.isErrored = True
                    Exit Try
                End If ' inform the user
            End While

            If System.IO.File.Exists(file) Then
                While EDSL.Controls.FileAccess.IsFileOpen(file)
                    System.Threading.Thread.Sleep(1000)
                    retry = retry + 1
                    If retry = 10 Then '' After ten seconds, inform the user and give up
                        tasEventLog.addEntry("Shading calc failed because couldn't open the t3d file: " + file, EventLogEntryType.Error, 13)
                        wrk.isErrored = True
                        Exit Try
                    End If '' After ten seconds, inform the user and give up
                End While
            End If
            Dim t3dDoc As TAS3D.T3DDocument = AutomationHelper.CreateInstanceT3D(10, 50)
            t3dDoc.Open(file)
            t3dDoc.ExportNew(wrk.intStartDay, wrk.intEndDay, wrk.intStepSize, 1, 1, 1, tbdFile, 0, 0, 0)
            EDSL.Controls.FileAccess.ClearCOMObject(t3dDoc)
        Catch ex As Exception
            tasEventLog.addEntry("Failed run shading calc because: " + ex.ToString(), EventLogEntryType.Error, 11)
            wrk.isErrored = True
        End Try

        ' The item is returned even when isErrored is set, so the sender gets a result unless the
        ' send itself fails.
        Try
            ' Return the work item
            wrk.Encrypt(EncryptionKey.getKey())
            _workerClientChannel.ReturnWork(wrk.WorkItemId, wrk)
            SendHeartbeat(Nothing)
        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
            tasEventLog.addEntry("Failed to send shading work back to server " + ex.ToString(), EventLogEntryType.Error, 10)
        End Try
    End Sub


    ''' <summary>
    ''' The same two waits as shading, but a file still missing after ten seconds is marked aborted,
    ''' broadcast as abandoned and never returned. A file still open when the shared counter reaches
    ''' 10 only shows a message box, and the work goes on.
    ''' </summary>
    Private Sub RunDaylightCalc(ByRef wrk As WorkItem)

        Dim t3dDoc As TAS3D.T3DDocument = Nothing
        Dim file As String = wrk.PathT3D.FilePathToUse
        Dim retry As Integer = 0

        Try
            Do While Not System.IO.File.Exists(file)
                Thread.Sleep(1000)
                retry = retry + 1
                If retry = 10 Then '' Every ten seconds, inform the user
                    retry = 0
                    logger.getLog.addEntry("Worker could Not access file:" + vbCrLf + file, EventLogEntryType.Warning, 51)
                    wrk.isAborted = True
                    Dim abandonedWork As New List(Of WorkItem)
                    abandonedWork.Add(wrk)
                    _workerClientChannel.AbandonedWork(_id, abandonedWork)
                    Exit Sub
                End If
            Loop

            If System.IO.File.Exists(file) Then
                ' retry carries over from the first loop. If the file appeared after 3 s, only 7
                ' more one-second waits are allowed here before the message box.
                Do While EDSL.Controls.FileAccess.IsFileOpen(file)
                    Thread.Sleep(1000)
                    retry = retry + 1
                    If retry = 10 Then '' After ten seconds, inform the user and give up
                        MsgBox(My.Resources.str_CannotOpenFile + file)
                        Exit Do
                    End If
                Loop
            End If

            t3dDoc = AutomationHelper.CreateInstanceT3D(10, 50)
            ' Each pass that does not open the file releases the document and throws, so the catch
            ' below ends the attempt.
            For i As Integer = 0 To 4
                If Not EDSL.Controls.FileAccess.IsFileOpen(file) Then
                    If t3dDoc.Open(file) = True Then
                        Exit For
                    End If
                End If
                If t3dDoc IsNot Nothing Then
                    EDSL.Controls.FileAccess.ClearCOMObject(t3dDoc)
                    t3dDoc = Nothing
                End If
                Throw New IOException(My.Resources.str_CannotOpenT3DFile + file)
            Next


            DaylightCalcWork(t3dDoc, wrk)
        Catch ex As Exception
            ' Any failure releases the document, logs the job name and marks the item as errored.
            ' The item still goes on to be returned below.
            EDSL.Controls.FileAccess.ClearCOMObject(t3dDoc)
            t3dDoc = Nothing
            tasEventLog.addEntry("Job: " + Path.GetFileNameWithoutExtension(wrk.PathT3D.FilePathToUse) + ControlChars.CrLf + ex.Message, EventLogEntryType.Error, 5)
            wrk.isErrored = True
        End Try


        If t3dDoc IsNot Nothing Then
            EDSL.Controls.FileAccess.ClearCOMObject(t3dDoc)
            t3dDoc = Nothing
        End If

        Thread.Sleep(5000)

        Try
            ' The file is released and the item encrypted and broadcast. Failures here only reach
            ' the console.
            wrk.PathT3D.FinishedWithFile()
            wrk.Encrypt(EncryptionKey.getKey())
            _workerClientChannel.ReturnWork(wrk.WorkItemId, wrk)
            SendHeartbeat(Nothing)
            System.Console.WriteLine("isaborted: " & wrk.isAborted & " progress: ")
        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Configures the daylight calculation from the item's DaylightSettings, then runs a dlwork and
    ''' blocks this thread until it finishes, copying its progress and error state into the Worker
    ''' and the item.
    ''' </summary>
    Private Function DaylightCalcWork(
                                        ByVal t3dDoc As TAS3D.T3DDocument,
                                        ByRef wrk As WorkItem
                                        ) As Boolean
        Dim result As Boolean = True
        Dim data As DaylightSettings = wrk.DaylightSetup

        t3dDoc.DaylightInitCalculation(-1, -1, -1, 0)
        t3dDoc.DaylightCalculationTime(data.iYearDay, data.iHour, data.iMinutes)
        t3dDoc.DaylightSkyCloudiness(data.SkyCloudiness)
        t3dDoc.DaylightSkyandSun(data.SkyAndSun)
        t3dDoc.DaylightSkyType(data.SkyType)
        t3dDoc.DaylightAccuracy(data.Accuracy, 0)
        t3dDoc.DaylightGrid(data.fGridSize, data.fGridMargin, data.fGridHeight, data.bBuildingGridAngle)

        '   Sets the zones to be included in the calculation.
        Dim z As TAS3D.Zone = Nothing
        Dim i As Integer = 1
        Dim zc As Boolean = False ' zone contained

        ' Building zones are read from index 1 until GetZone returns Nothing. GUIDs are compared
        ' as parsed Guid values, so differences in text format such as letter case do not matter.
        Do While Not t3dDoc.Building.GetZone(i) Is Nothing
            z = t3dDoc.Building.GetZone(i)
            zc = False
            For Each tasZone As Zone In wrk.Zones
                Dim wz As Guid = New Guid(z.GUID)
                Dim tz As Guid = New Guid(tasZone.GUID)
                If Guid.Equals(wz, tz) Then
                    zc = True
                    Exit For
                End If
            Next
            ' Zones that are not listed in wrk.Zones are passed to DaylightIncludeZone with 0.
            If Not zc Then t3dDoc.DaylightIncludeZone(z, 0)
            i = i + 1
        Loop

        ' The job name is set and announced before the run so that peers see which file is being
        ' calculated.
        _CurrentJobName = Path.GetFileNameWithoutExtension(wrk.PathT3D.FilePathToUse)
        SendHeartbeat(Nothing)
        Dim dlw As dlwork = New dlwork(t3dDoc)
        delegates.Add(dlw.Hook)

        t3dDoc.SetProcessIdle("")
        ' Event to listen for progress
        AddHandler dlw.ProgressUpdate, Sub(value As Integer)
                                           ' send a heartbeat every time progress increments by 10%
                                           If ((DateTime.Now.Subtract(lastHeartbeat) > New TimeSpan(0, 0, 5)) Or (value Mod 10 = 0)) Then
                                               ' A beat is sent on any multiple of ten, or when
                                               ' more than five seconds have passed since the last
                                               ' one. For example, 30 always sends, but 31 sends
                                               ' only after a quiet spell.
                                               SendHeartbeat(Nothing)
                                           End If
                                       End Sub

        dlw.run()

        ' Windows messages keep being pumped on this thread while it polls every 80 ms and copies
        ' dlw's percentage into the heartbeat field.
        Do While Not dlw.isFinished
            Application.DoEvents()
            _CurrentJobPercentage = dlw._CurrentJobPercentage
            Thread.Sleep(80)
        Loop

        _CurrentJobPercentage = 100

        ' Only isErrored comes from dlw. isFinished is set True whatever the outcome.
        wrk.isErrored = dlw.isErrored
        wrk.isFinished = True
        _CurrentJobName = ""

        Return result
    End Function

    ' code for implementing the IWorker WCF interface

    Private Sub Heartbeat(ByVal status As WorkerStatus) Implements IWorker.Heartbeat
        ' Heartbeats from other peers are disposed without being recorded.
        status.Dispose()
    End Sub

    Private Sub DoWork(ByVal workerId As Guid, ByVal work As WorkItem) Implements IWorker.DoWork
        Try
            If Not work.Decrypt(EncryptionKey.getKey()) Then ' also False for an item not sent under the key
                logger.getLog.addEntry("Decryption failed due to an invalid key.", EventLogEntryType.Error, 8)
                Exit Sub
            End If

            _messageCount += 1
            System.Console.WriteLine("Message count: " & _messageCount & " Sender: " & work.Sender.computerName)
            ' Every worker on the mesh receives each DoWork broadcast, but only the one whose id
            ' matches queues the item.
            If workerId = _id Then
                tasEventLog.addEntry("Work item recieved: " + Path.GetFileNameWithoutExtension(work.PathT3D.FilePathToUse), EventLogEntryType.Information, 9)
                SyncLock _workQueue
                    ' A copy is queued because the received item is disposed in Finally.
                    _workQueue.Enqueue(work.Copy())
                End SyncLock
                ' The heartbeat runs on a task, so this service call returns without waiting for
                ' the send.
                Task.Run(
                    Sub()
                        SendHeartbeat(Nothing)  ' Notify everyone that we've accepted some work
                    End Sub)
            End If
        Finally
            work.Dispose()
        End Try
    End Sub

    Private Sub ReturnWork(ByVal workerId As Guid, ByVal work As WorkItem) Implements IWorker.ReturnWork
        ' Work returned by other peers is only disposed here.
        work.Dispose()
    End Sub

    ''' <summary>
    ''' Decrypts every path first and returns at the first one that fails, aborting nothing. After
    ''' that it marks each queued item whose local T3D path matches one of the paths, and kills
    ''' TAS3D processes that are using those files.
    ''' </summary>
    Private Sub AbortAllWork(ByVal filePaths As List(Of DynFilePath)) Implements IWorker.AbortAllWork
        ' Abort current work in queue and current work processing if we match the files
        For Each k As DynFilePath In filePaths
            If Not k.Decrypt(EncryptionKey.getKey()) Then
                Exit Sub
            End If
        Next

        For Each job As WorkItem In _workQueue
            For Each k As DynFilePath In filePaths
                ' Paths are compared by LocalFilePathWithoutDownloading, so the comparison works
                ' on local paths without fetching the files.
                If job.PathT3D.LocalFilePathWithoutDownloading = k.LocalFilePathWithoutDownloading Then
                    job.isAborted = True
                    Exit For
                End If
            Next
        Next

        ' If we match the current processing file, then kill the process...
        Dim procs As List(Of Process) = InUseDetection.GetProcessesUsingFiles(filePaths.Select(Function(x) x.LocalFilePathWithoutDownloading.ToString()).ToList())
        For Each proc In procs
            ' Only processes named TAS3D are killed. Failed kills are written to the console and
            ' the loop continues.
            If proc.ProcessName = "TAS3D" Then
                Try : proc.Kill()
                Catch ex As Exception
                    System.Console.WriteLine("Couldnt end Tas3D process because: " + ex.Message)
                End Try
            End If
        Next
    End Sub


    ''' <summary>
    ''' Redistribution requests are accepted and ignored.
    ''' </summary>
    Public Sub RedistributeWork(ByVal WhoHasWork As Guid, ByVal WhoDoesntHaveWork As Guid) Implements IWorker.RedistributeWork
    End Sub

    Public Sub AbandonedWork(ByVal workerID As Guid, ByVal workGuids As List(Of WorkItem)) Implements IWorker.AbandonedWork
        ' This entire method should no longer be used
    End Sub


    ''' <summary>
    ''' Records when the backup was received and sets RestoreAt to MaxValue, meaning no restore is
    ''' planned yet. A later request for the same item id replaces the earlier one.
    ''' </summary>
    Private Sub BackupItem(ByVal request As WorkItemBackupRequest) Implements IWorkBackup.BackupItem
        request.BackupRequestTimeStamp = DateTime.Now
        request.RestoreAt = DateTime.MaxValue
        SyncLock _workItemBackups
            _workItemBackups(request.Item.WorkItemId) = request
        End SyncLock
    End Sub


    ''' <summary>
    ''' An id that is not present is ignored.
    ''' </summary>
    Private Sub DeleteBackup(ByVal workItemId As Guid) Implements IWorkBackup.DeleteBackup
        SyncLock _workItemBackups
            If _workItemBackups.ContainsKey(workItemId) Then
                _workItemBackups.Remove(workItemId)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Another worker is announcing a restore. If this worker has no restore planned (RestoreAt is
    ''' MaxValue), it drops its copy. If it has one planned, it drops its copy only when
    ''' _id.CompareTo(workItemId) is below zero, and otherwise keeps it.
    ''' </summary>
    Private Sub RestoringBackup(ByVal workerId As Guid, ByVal workItemId As Guid) Implements IWorkBackup.RestoringBackup
        SyncLock _workItemBackups
            If _workItemBackups.ContainsKey(workItemId) Then
                If _workItemBackups(workItemId).RestoreAt <> DateTime.MaxValue Then
                    If _id.CompareTo(workItemId) < 0 Then
                        _workItemBackups.Remove(workItemId)
                    End If
                Else
                    _workItemBackups.Remove(workItemId)
                End If
            End If
        End SyncLock
    End Sub

    Public Sub WorkerValidatePing(ByVal targetWorkerID As Guid, path As EDSL.Controls.Security.SecureString) Implements IWorker.WorkerValidatePing ' Get the workers tased license status and other test results
        If targetWorkerID <> _id Then
            Exit Sub
        End If

        If Not path.Decrypt(EncryptionKey.getKey()) Then
            Exit Sub
        End If

        ' Only one ping runs at a time: a ping still in progress is aborted before the new one
        ' starts.
        If pingThread IsNot Nothing Then
            pingThread.Abort()
        End If
        ' validationResult.threadProc runs on the new thread and reports through
        ' validationPingCallback, which therefore runs on that thread.
        Dim vr As TasPeerWCFComm.validationResult = New TasPeerWCFComm.validationResult(path.ToString(), AddressOf validationPingCallback)
        pingThread = New Thread(AddressOf vr.threadProc)
        pingThread.Start()
    End Sub

    Public Sub validationPingCallback(result As TasPeerWCFComm.validationResult)
        Try
            ' passedAllTests is set here only when both checks pass, and is never set to False.
            If result.validUNCdirectory And result.licenceCheckPass Then
                result.passedAllTests = True
            End If
            ' The directory is sent back as a SecureString encrypted under the shared key,
            ' together with the full result.
            _workerClientChannel.WorkerValidatePong(_id, New SecureString(result.directoryField, EncryptionKey.getKey()), result)
            If Not result.licenceCheckPass Then
                tasEventLog.addEntry("Failed license check", EventLogEntryType.Warning, 8)
            End If
            If Not result.validUNCdirectory Then
                tasEventLog.addEntry("Cannot access UNC directory " + result.directoryField, EventLogEntryType.Warning, 9)
            End If
        Catch ex As Exception
            logger.getLog.addEntry("Validation failed because " + ex.ToString, EventLogEntryType.Error, 3)
        End Try
    End Sub


    ''' <summary>
    ''' Replies from other workers are ignored here.
    ''' </summary>
    Public Sub WorkerValidatePong(ByVal workerID As Guid, path As SecureString, validation As TasPeerWCFComm.validationResult) Implements IWorker.WorkerValidatePong

    End Sub

    Public Sub WorkerSendHeartbeatRequest() Implements IWorker.WorkerSendHeartbeatRequest ' A CR sends this to update other workers of their status.
        SendHeartbeat(Nothing)
    End Sub

    Public ReadOnly Property State
        Get
            Return _state
        End Get
    End Property

    ''' <summary>
    ''' The queue length plus one when an item is running. For example, two queued items and one
    ''' running give 3.
    ''' </summary>
    Public ReadOnly Property totalJobCount As Integer
        Get
            Dim count As Integer = _workQueue.Count
            If Not _currentWorkItem Is Nothing Then
                count += 1
            End If
            Return count
        End Get
    End Property

    ''' <summary>
    ''' Builds a comma-joined list of distinct "user(computer)" labels, with the current item first
    ''' and then the queue in order. Two items from userA(host1) and one from userB(host2) give
    ''' "userA(host1),userB(host2)". The result is an empty string when there is no work.
    ''' </summary>
    Public ReadOnly Property Senders As String
        Get
            Dim ncStatus As New List(Of String)
            Dim item As String
            If Not _currentWorkItem Is Nothing Then
                item = _currentWorkItem.Sender.userName & "(" & _currentWorkItem.Sender.computerName & ")"
                If Not ncStatus.Contains(item) Then
                    ncStatus.Add(item)
                End If
            End If
            For Each job As WorkItem In _workQueue
                item = job.Sender.userName & "(" & job.Sender.computerName & ")"
                If Not ncStatus.Contains(item) Then
                    ncStatus.Add(item)
                End If
            Next
            Return String.Join(",", ncStatus.ToArray())
        End Get
    End Property

    Public ReadOnly Property GUID As Guid
        Get
            Return _id
        End Get
    End Property
End Class
