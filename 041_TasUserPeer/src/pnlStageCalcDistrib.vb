' Sends calculation jobs to worker processes over a WCF peer mesh and collects their results.
' Initialise hosts the page itself as the IWorker service and opens a client channel on the same
' peer address. Heartbeat, ReturnWork, AbandonedWork and the validation replies arrive here, while
' DoWork, pings and aborts go out. RunCalc builds CalcObj jobs on a background thread and puts
' their work items on pendingWorkQueue, which a second background worker drains by handing each
' item to an idle worker. Returned items are processed one at a time on a third background worker,
' and once a run is complete its results are merged into the model data or files. A UI timer
' redraws the worker tree from the _workers dictionary, which several threads read and write.
Imports System.ServiceModel
Imports TasPeerWCFComm.TasPeerWCFComm
Imports System.Runtime.ExceptionServices
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Threading
Imports System.IO
Imports System.Collections.ObjectModel

''' <summary>
''' Single instance mode is needed because Initialise builds the ServiceHost around this existing
''' object (Me), and WCF only accepts a ready-made service instance in that mode, so every incoming
''' peer call runs on this one page.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.[Single])>
Public Class pnlStageCalcDistrib
    Inherits pnlStageCalcBase
    Implements TasPeerWCFComm.TasPeerWCFComm.IWorker

    ''' <summary>
    ''' Shared, so every instance of the page uses the same streamer, created when the class is
    ''' first used.
    ''' </summary>
    Public Shared Server As FileTransfers.FileTransferStreamer = New FileTransfers.FileTransferStreamer("localhost")
    Dim _host As ServiceHost
    Dim _factory As ChannelFactory(Of TasPeerWCFComm.TasPeerWCFComm.IWorker)
    Dim _clientChannel As TasPeerWCFComm.TasPeerWCFComm.IWorker
    ''' <summary>
    ''' Keyed by WorkerID. Each value is the latest copy stored by Heartbeat, so local overrides
    ''' such as AbortedByUser or Validating must be written onto these entries, and Heartbeat
    ''' carries them across to the next copy.
    ''' </summary>
    Dim _workers As Dictionary(Of Guid, WorkerStatus)
    Dim workerModel As New EDSL.Controls.Tree.TreeModel
    Dim computerNodesCollection As Collection = New Collection
    ''' <summary>
    ''' Reassigned to a new BackgroundWorker on every ReturnWork call, so monitorReturnWorkQueue
    ''' starts whichever instance the field holds at that moment.
    ''' </summary>
    Dim WithEvents bwReturnWork As BackgroundWorker
    Dim bwBtnRun As BackgroundWorker
    ''' <summary>
    ''' Set when the daylight interpolation starts, so later completions in bwReturnWork_Complete
    ''' don't start it a second time.
    ''' </summary>
    Dim interpolationInProgress As Boolean = False
    Public doneReturn As AutoResetEvent
    ''' <summary>
    ''' Decrypted copies of returned items, processed one at a time; ReturnWorkProcessingInProgress
    ''' is True while one of them is on bwReturnWork.
    ''' </summary>
    Dim queueReturnWork As Queue(Of WorkItem) = New Queue(Of WorkItem)
    Dim ReturnWorkProcessingInProgress As Boolean = False
    ''' <summary>
    ''' Count of daylight results accepted in this run; it drives the "Recieved n/NumCalcs" status
    ''' and the progress bar, and resetForNewCalc sets it back to 0.
    ''' </summary>
    Dim rwc As Integer = 0
    ''' <summary>
    ''' Work items still to be handed to a worker. Its ItemAdded event starts the monitoring
    ''' BackgroundWorker and its SizeChanged event updates the queue label.
    ''' </summary>
    Dim WithEvents pendingWorkQueue As QueueEvents(Of Integer) = New QueueEvents(Of Integer)
    Private Event statusUpdate(ByVal status As String) 'used to update the progress frmCalc
    Private WithEvents DataRecoveryForm As frmDataRecovery
    Dim accessTestForm As AccessTest
    ''' <summary>
    ''' GUIDs of the work items this page queued in the current run. It stays Nothing until the
    ''' first job is queued, and resetMyJobs clears it at the start of each run.
    ''' </summary>
    Dim myJobGuids As List(Of Guid)
    Dim bAbortAllPressed As Boolean = False
    Dim bUserInformedOfFailure As Boolean = False
    ''' <summary>
    ''' Once set, heartbeats from workers not seen before are marked AbortedByUser unless the
    ''' auto-include box is ticked.
    ''' </summary>
    Dim bCalcStarted As Boolean = False
    Dim pnlUpdateTimer As System.Windows.Forms.Timer = New System.Windows.Forms.Timer
    Dim isInitialised As Boolean = False

    ''' <summary>
    ''' Returns False only when the peer service host can't be opened. A second call skips setup and
    ''' instead resets every known worker to Validating and pings it again, so workers must pass
    ''' validation again before they can be picked.
    ''' </summary>
    Public Overrides Function Initialise() As Boolean
        If isInitialised Then 'if coming back to the datadistribution step then revalidate the workers
            For Each ws As WorkerStatus In _workers.Values
                ws.State = WorkerState.Validating
                Dim fp As String
                ' Workers are told which UNC directory to check when files are copied to a server;
                ' in streaming mode they receive the word "stream" instead of a path.
                If theApp.WzdData.FileShareMode = FileTransfers.Enums.FileSharingMode.CopyToServer Then
                    fp = theApp.WzdData.UNCDirectory
                Else
                    fp = "stream"
                End If
                Dim ss As EDSL.Controls.Security.SecureString = New EDSL.Controls.Security.SecureString(fp)
                ss.Encrypt(TasPeerWCFComm.EncryptionKey.getKey)
                _clientChannel.WorkerValidatePing(ws.WorkerID, ss)
            Next
            Return True
        Else
            ' The progress icons and bars for calculating and collating are only shown for the
            ' Daylight work type.
            If Not theApp.wzdType = WorkType.Daylight Then
                btnAbort.Visible = False
                pbPerformingCalcs.Visible = False
                pbarPerformingCalcs.Visible = False
                Label1.Visible = False
                pbCollatingResults.Visible = False
                pbarInterpolating.Visible = False
                Label3.Visible = False
            End If

            _workers = New Dictionary(Of Guid, WorkerStatus)
            ' Both the hosted endpoint and the client channel use this same peer address, so this
            ' page receives what workers send to the mesh and reaches every worker in it.
            Dim endpointAddr As EndpointAddress = New EndpointAddress("net.p2p://MyPeerApplication/AH3/")
            Dim serviceUri = New System.Uri("net.p2p://MyPeerApplication/AH3/")
            _host = New ServiceHost(Me, New Uri() {serviceUri})
            Dim PeerTcpBinding = New NetPeerTcpBinding()
            PeerTcpBinding.Security.Mode = SecurityMode.None
            ' Allows messages of up to 20,000,000 bytes, since work items carrying zone data and
            ' lux results can be large; sends may take up to 1 minute 10 seconds, while receive
            ' and open wait 10 seconds.
            PeerTcpBinding.MaxReceivedMessageSize = 20000000
            PeerTcpBinding.SendTimeout = New TimeSpan(0, 1, 10)
            PeerTcpBinding.ReceiveTimeout = New TimeSpan(0, 0, 10)
            PeerTcpBinding.OpenTimeout = New TimeSpan(0, 0, 10)
            Try
                _host.AddServiceEndpoint(GetType(IWorker), PeerTcpBinding, "net.p2p://MyPeerApplication/AH3/")
                _host.Open()
            Catch ex As Exception
                MessageBox.Show("Network Error: " & ex.Message, "Tas P2P error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            Dim endpoint As EndpointAddress = New EndpointAddress(serviceUri)
            _factory = New ChannelFactory(Of IWorker)(PeerTcpBinding, "net.p2p://MyPeerApplication/AH3/")

            ' All outgoing calls (DoWork, WorkerValidatePing, AbortAllWork,
            ' WorkerSendHeartbeatRequest) go through this one channel.
            _clientChannel = _factory.CreateChannel()

            Dim node As PeerNode = CType(DirectCast(_clientChannel, IClientChannel).GetProperty(Of PeerNode)(), PeerNode)

            AddHandler CBDMModel.progressUpdated, AddressOf progressChanged
            AddHandler CBDMModel.progressStatusUpdated, AddressOf statusEventRaised

            ' Set before the heartbeat request, so a call that comes back while this method is
            ' finishing already sees the page as initialised.
            isInitialised = True
            ' Asks the workers on the mesh to announce themselves; their replies come in through
            ' Heartbeat and fill _workers.
            _clientChannel.WorkerSendHeartbeatRequest()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Always returns True. When the run has finished it closes the channel factory and aborts the
    ''' host. In either case it clears isInitialised, so the next Initialise goes through the full
    ''' setup path again.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        If bFinished Then
            _factory.Close()
            _host.Abort()
        End If
        Dim res As Boolean = True
        If res Then
            isInitialised = False
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The 250 ms timer keeps the worker tree in step with _workers from the moment the page is
    ''' built, before any calculation starts.
    ''' </summary>
    Sub New()
        InitializeComponent()
        AddHandler pendingWorkQueue.ItemAdded, AddressOf pendingWorkQueueItemAdded
        tvaWorkers.Model = workerModel
        pnlUpdateTimer.Interval = 250
        AddHandler pnlUpdateTimer.Tick, AddressOf pnlTimerTick
        pnlUpdateTimer.Start()

    End Sub

    Public Overrides Function getDescription() As String
        Return "Select the available computers and workers to distribute the analysis to across the peer network. Any computers that you do not wish to send work can be excluded."
    End Function

    ''' <summary>
    ''' Incoming DoWork calls are ignored here; this page only sends work through sendDoWork and
    ''' never runs it.
    ''' </summary>
    Public Sub DoWork(workerID As Guid, work As WorkItem) Implements IWorker.DoWork


    End Sub

    ''' <summary>
    ''' Replaces the stored status for a worker with the copy it just sent, keeping any state this
    ''' page set on its own. Statuses that don't decrypt under the shared key are dropped.
    ''' </summary>
    Public Sub Heartbeat(status As WorkerStatus) Implements TasPeerWCFComm.TasPeerWCFComm.IWorker.Heartbeat

        If Not status.Decrypt(TasPeerWCFComm.EncryptionKey.getKey()) Then ' also False for a status not sent under the key
            Exit Sub
        End If


        ' A worker reports its own state, so states set on this side (excluded by the user, no
        ' file access, version mismatch, awaiting validation) are copied onto the incoming status,
        ' or the next heartbeat would wipe them.
        If _workers.ContainsKey(status.WorkerID) Then
            If _workers(status.WorkerID).State = (WorkerState.AbortedByUser) Then
                status.State = WorkerState.AbortedByUser
            ElseIf _workers(status.WorkerID).State = WorkerState.UnableToAccessFile Then
                status.State = WorkerState.UnableToAccessFile
            ElseIf _workers(status.WorkerID).State = (WorkerState.OutOfDate) Then
                status.State = WorkerState.OutOfDate
            ElseIf _workers(status.WorkerID).State = (WorkerState.Validating) Then
                status.State = WorkerState.Validating
            End If
        Else
            ' A worker first seen after RunCalc has started is excluded unless the user ticked the
            ' auto-include box; before a run starts, new workers keep the state they report.
            If bCalcStarted Then
                If Not chkbxNewWorkerAutoInclude.Checked Then
                    'the if statement structure does not overwrite an existing state if it is not included in the new list.
                    status.State = WorkerState.AbortedByUser
                End If

            End If

        End If
        SyncLock (_workers)
            ' Storing a copy, under the lock, keeps later changes made here separate from the
            ' deserialised message object.
            _workers(status.WorkerID) = status.Copy
        End SyncLock

    End Sub


    Public Sub WorkerSendHeartbeatRequest() Implements TasPeerWCFComm.TasPeerWCFComm.IWorker.WorkerSendHeartbeatRequest
        'this is here for compatibility when running a worker within the client. Work is sent to remote workers only in this client.
    End Sub

    ''' <summary>
    ''' Only takes in the result: it decrypts the item, queues a copy and asks
    ''' monitorReturnWorkQueue to start processing, so the peer call returns quickly while
    ''' ReturnWork_DoWork does the file work on a background thread.
    ''' </summary>
    Private Sub ReturnWork(workerId As Guid, work As WorkItem) Implements TasPeerWCFComm.TasPeerWCFComm.IWorker.ReturnWork
        If work.Decrypt(TasPeerWCFComm.EncryptionKey.getKey()) = False Then ' also False for an item not sent under the key
            Exit Sub
        End If

        ' A fresh BackgroundWorker with all three handlers attached is made for every returned
        ' item, because monitorReturnWorkQueue always runs the instance this field holds at the
        ' time.
        bwReturnWork = New BackgroundWorker()
        bwReturnWork.WorkerReportsProgress = True
        AddHandler bwReturnWork.DoWork, AddressOf ReturnWork_DoWork
        AddHandler bwReturnWork.RunWorkerCompleted, AddressOf bwReturnWork_Complete
        AddHandler bwReturnWork.ProgressChanged, AddressOf bwReturnWork_ProgressUpdated
        queueReturnWork.Enqueue(work.Copy)
        monitorReturnWorkQueue()

    End Sub

    ''' <summary>
    ''' Called when a worker gives up its jobs. Every worker on the same computer is marked Quit, so
    ''' the selection functions skip them all, and only items belonging to this run are put back on
    ''' pendingWorkQueue to go to another worker. Unknown worker IDs are ignored.
    ''' </summary>
    Public Sub AbandonedWork(workerID As Guid, workItems As List(Of WorkItem)) Implements TasPeerWCFComm.TasPeerWCFComm.IWorker.AbandonedWork

        If _workers.ContainsKey(workerID) Then
            Dim myPC As String = _workers(workerID).ComputerName
            SyncLock (_workers)
                For Each s As WorkerStatus In _workers.Values
                    If s.ComputerName = myPC Then
                        s.State = WorkerState.Quit
                    End If
                Next
            End SyncLock
            SyncLock (pendingWorkQueue)
                'check if the guid is the same as the one sent.
                For Each w As WorkItem In workItems
                    ' Filters out items from other clients' runs and from earlier runs, because
                    ' myJobGuids only holds the GUIDs queued since the last resetMyJobs.
                    If isThisOneOfMyJobs(w.guid) Then
                        pendingWorkQueue.Enqueue(w)
                    End If
                Next
            End SyncLock
        End If
    End Sub


    Private WithEvents pendingWorker As BackgroundWorker

    ''' <summary>
    ''' Starts the queue monitor the first time an item is added. The handler is removed at once so
    ''' further additions don't start more monitors while this one drains the queue, and
    ''' pendingWorkQueueFinished adds it back when the monitor ends.
    ''' </summary>
    Private Sub pendingWorkQueueItemAdded()
        'Handle this event once. This is the first ever item added to the pendingworkitems. 
        RemoveHandler pendingWorkQueue.ItemAdded, AddressOf pendingWorkQueueItemAdded

        'create a thread to start monitoring the pending queue. 
        pendingWorker = New BackgroundWorker
        ' Cancellation support lets btnAbort_Click stop the monitor while it is waiting for an
        ' idle worker.
        pendingWorker.WorkerSupportsCancellation = True
        pendingWorker.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Raised by the queue whenever its size changes; that can happen on the monitor's thread,
    ''' which is why setPendingQueueText marshals to the label's thread.
    ''' </summary>
    Private Sub pendingWorkQueueSizeChanged(count As Integer) Handles pendingWorkQueue.SizeChanged
        setPendingQueueText("lblPendingQueueSize", "Queue: " & count)
    End Sub

    ''' <summary>
    ''' Calls itself back through Invoke when used off the UI thread. The labelName argument isn't
    ''' read; the text always goes to lblPendingQueueSize.
    ''' </summary>
    Private Sub setPendingQueueText(ByVal labelName As String, ByVal text As String)
        If Me.lblPendingQueueSize.InvokeRequired Then
            Dim d As New SetLabelTextCallback(AddressOf setPendingQueueText)
            Me.lblPendingQueueSize.Invoke(d, New Object() {"lblPendingQueueSize", text})
        Else
            Me.lblPendingQueueSize.Text = text
        End If
    End Sub


    ''' <summary>
    ''' Runs on the pendingWorker thread. It takes one item at a time and polls once a second for an
    ''' idle worker until the item is sent or the monitor is cancelled. After a cancel the item in
    ''' hand is dropped, and the loop stops once the queue is empty.
    ''' </summary>
    Private Sub pendingWorkQueueDoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles pendingWorker.DoWork
        'monitors the pending work queue and try to send off to any available workers.

        While pendingWorkQueue.Count > 0

            Dim nextJob As WorkItem = pendingWorkQueue.Dequeue 'dequeue a job from the pendingWorkQueue
            Dim jobWaiting As Boolean = True

            Dim IdleWorkerStatus As WorkerStatus = Nothing
            ' Cleared before sending, so an item that comes back through AbandonedWork or recovery
            ' isn't treated as aborted by ReturnWork_DoWork.
            nextJob.isAborted = False

            While jobWaiting And Not pendingWorker.CancellationPending
                IdleWorkerStatus = GetIdleWorker(Nothing) ' check if there is an idleWorker available
                If Not IdleWorkerStatus Is Nothing AndAlso (IdleWorkerStatus.State = WorkerState.Available Or WorkerState.Queued) Then

                    SyncLock (_workers)
                        sendDoWork(IdleWorkerStatus.WorkerID, nextJob)
                        ' Counting the job here stops GetIdleWorker, which requires a pending
                        ' count of 0, from giving the same worker a second job before its next
                        ' heartbeat replaces the entry with the count the worker reports itself.
                        _workers(IdleWorkerStatus.WorkerID).PendingWorkItemCount += 1
                        jobWaiting = False
                    End SyncLock
                Else
                    'no idle worker.
                    jobWaiting = True
                    Threading.Thread.Sleep(1000)

                End If

            End While

        End While


    End Sub

    ''' <summary>
    ''' Puts the one-shot ItemAdded handler back after a normal finish. After a cancel the handler
    ''' stays removed, so items enqueued later don't start a new monitor.
    ''' </summary>
    Private Sub pendingWorkQueueFinished(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles pendingWorker.RunWorkerCompleted
        If Not e.Cancelled Then
            SyncLock (pendingWorkQueue)
                AddHandler pendingWorkQueue.ItemAdded, AddressOf pendingWorkQueueItemAdded
                ' Calling the handler directly makes sure those items are picked up.
                If pendingWorkQueue.Count > 0 Then pendingWorkQueueItemAdded() ' a job queued after the monitor found the queue empty raised ItemAdded to no handler
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Starts processing the next returned item only when the queue has items and nothing is in
    ''' progress; bwReturnWork_Complete calls this again after each item, so the queue is worked
    ''' through in arrival order.
    ''' </summary>
    Private Sub monitorReturnWorkQueue()

        If queueReturnWork.Count > 0 And (Not ReturnWorkProcessingInProgress) Then
            Dim w As WorkItem
            w = queueReturnWork.Dequeue
            ReturnWorkProcessingInProgress = True
            ' The argument is an array whose first element is a Guid and whose second is the work
            ' item; ReturnWork_DoWork reads both by position.
            bwReturnWork.RunWorkerAsync(New Object() {New Guid, w})
        End If

    End Sub

    ''' <summary>
    ''' Runs on bwReturnWork's thread. Daylight results are read from the worker's T3D file into the
    ''' matching CalcObj and CBDM zones; Shading and Daylight6 results only mark the matching
    ''' CalcObj as finished. Any exception thrown here reaches bwReturnWork_Complete as e.Error,
    ''' which aborts the whole run.
    ''' </summary>
    Private Sub ReturnWork_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        'runs thru the result sent by the worker.
        Dim passedarray As Object() = TryCast(e.Argument, Object())
        Dim MySessionID As Guid = New Guid(passedarray(0).ToString)
        Dim returnedWork As WorkItem = TryCast(passedarray(1), WorkItem)
        ' Items the worker reports as aborted are skipped without touching any model data.
        If returnedWork.isAborted Then
            Exit Sub

        End If


        Select Case returnedWork.WorkType 'Split decision making based on worktype
            Case WorkType.Daylight
                ' Daylight results from other runs or other clients are ignored before they are
                ' counted.
                If Not isThisOneOfMyJobs(returnedWork.guid) Then
                    Exit Sub
                End If
                rwc += 1
                RaiseEvent statusUpdate("Recieved " & rwc & "/" & NumCalcs)

                ' The progress is a percentage of NumCalcs, for example 39 of 78 results gives 50;
                ' bwReturnWork_ProgressUpdated clamps it to 0–100.
                bwReturnWork.ReportProgress(rwc / NumCalcs * 100)

                ' Only the first failed item triggers the failure message and the abort;
                ' bUserInformedOfFailure stops later failures from repeating it, and nothing is
                ' shown if the user already pressed Abort.
                If returnedWork.isAborted = False And returnedWork.isErrored = True And bAbortAllPressed = False And bUserInformedOfFailure = False Then
                    bUserInformedOfFailure = True
                    ' Invoke runs the message box and the abort on the page's thread and blocks
                    ' this worker until it returns.
                    Me.Invoke(New Action(Sub() ' on the page's thread: the abort below changes its controls
                        MessageBox.Show("One or more daylight calculations have failed to simulate. The calculation has failed.", "Calculation Failed!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        sendAbortMessage()
                        pbPerformingCalcs.Image = imglstIcons.Images(2)
                        pbCollatingResults.Image = imglstIcons.Images(2)
                        btnAbort.Enabled = False
                    End Sub))
                    Exit Sub
                End If

                ' Creating the T3D document is tried up to 10 times, one second apart.
                Dim numRetries As Integer = 10
                Dim currRetries As Integer = 0
                Dim TasDoc As TAS3D.T3DDocument = Nothing

                While currRetries < numRetries
                    Try
                        TasDoc = New TAS3D.T3DDocumentClass
                        currRetries = numRetries + 1
                    Catch ex As Exception
                        currRetries += 1
                        System.Threading.Thread.Sleep(1000)
                        If currRetries > numRetries Then
                            GoTo TerminateLoops
                        End If
                    End Try
                End While

TerminateLoops:
                ' The same counter is used by both waits below: first up to 10 seconds for the
                ' file to appear, then, counting on from there, until 100 checks in all while
                ' another process still has it open.
                Dim maxRetries As Integer = 0

                ' With files copied to a server, a result can be reported before its file is
                ' visible here, so the loop waits for it.
                While Not File.Exists(returnedWork.PathT3D.FilePathToUse)
                    Threading.Thread.Sleep(1000)
                    maxRetries += 1
                    If (maxRetries = 10) Then
                        maxRetries = 0
                        Dim msg As String = "File " & returnedWork.PathT3D.FilePathToUse & ". " & "Does not exist."
                        Call MsgBox(msg)
                        Throw New IO.IOException("Couldn't access one or more of the T3D files")
                    End If
                End While


                If System.IO.File.Exists(returnedWork.PathT3D.FilePathToUse) Then
                    While EDSL.Controls.FileAccess.IsFileOpen(returnedWork.PathT3D.FilePathToUse)

                        Threading.Thread.Sleep(1000)
                        maxRetries += 1
                        If (maxRetries = 100) Then
                            maxRetries = 0
                            Dim msg As String = "Cannot open file " & returnedWork.PathT3D.FilePathToUse
                            Call MsgBox(msg)
                            Throw New IO.IOException("Couldn't access one or more of the T3D files")
                        End If
                    End While
                End If
                If TasDoc.Open(returnedWork.PathT3D.FilePathToUse) = False Then
                    Throw New IO.IOException("Couldn't access one or more of the T3D files")
                End If
                ' Now cycle thru the zones in the file


                For Each calczone As Zone In returnedWork.Zones
                    Dim currZoneID As Integer = 1
                    Dim unitZone As TAS3D.Zone
                    While Not (TasDoc.Building.GetZone(currZoneID) Is Nothing)
                        unitZone = TasDoc.Building.GetZone(currZoneID)
                        If Equals(New Guid(unitZone.GUID), New Guid(calczone.GUID)) Then

                            calczone.LuxResults.Clear()
                            calczone.GroundLux = TasDoc.GetGroundLux(unitZone)
                            Dim luxesDoubleArray(,) As Double = TasDoc.GetLuxResults(unitZone)
                            Dim lr As LuxResult
                            Dim counter As Integer = 0
                            ' Each row of the returned array is one sample point: columns 0 to 2
                            ' hold X, Y and Z and column 3 the lux value.
                            For counter = 0 To UBound(luxesDoubleArray, 1)
                                lr = New LuxResult
                                lr.X = luxesDoubleArray(counter, 0)
                                lr.Y = luxesDoubleArray(counter, 1)
                                lr.Z = luxesDoubleArray(counter, 2)
                                lr.LuxValue = luxesDoubleArray(counter, 3)
                                ' The 0.0001 keeps the division defined when ground lux is 0; for
                                ' example 500 lux over a ground lux of 10000 gives about 0.05,
                                ' while over 0 it gives 5,000,000.
                                lr.luxValueOverGroundLux = lr.LuxValue / (calczone.GroundLux + 0.0001)
                                calczone.LuxResults.Add(lr)
                            Next
                            Exit While
                        End If
                        currZoneID += 1
                    End While

                Next

                ' The COM document is released as soon as the zones are read, so it is not left
                ' holding the worker's file.
                EDSL.Controls.FileAccess.ClearCOMObject(TasDoc)

                ' The returned item replaces the one the matching CalcObj held, so the CalcObj
                ' then carries the worker's zone results.
                For Each myCalc As CalcObj In theApp.cbdmData.CalcObjCol
                    If returnedWork.WorkItemId = myCalc.WorkerItem.WorkItemId Then
                        myCalc.WorkerItem = returnedWork

                        'there is one calcobj / hour. 
                        'there can be many zones in a calcobj.
                        'We need to get the BCZ's interpolators and assign the values.
                        For Each iz As NormalCBDMZone In theApp.cbdmData.Zones
                            For Each currentCalcZone As Zone In myCalc.WorkerItem.Zones
                                If Equals(New Guid(iz.GUID), New Guid(currentCalcZone.GUID)) Then

                                    ' Day 1 is the single diffuse job created first in
                                    ' bwWorkerBtnRun_DoWork. It also supplies the sample point
                                    ' coordinates, which are then the same for every other day and
                                    ' hour.
                                    Select Case myCalc.WorkerItem.DaylightSetup.iYearDay
                                        Case 1 'diffuse
                                            iz.Diffuse = currentCalcZone.GetLuxResultsOverGroundLux()
                                            'coordinates will not change so save it the first time.
                                            iz.Coordinates(0) = currentCalcZone.GetXPoints
                                            iz.Coordinates(1) = currentCalcZone.GetYPoints
                                            iz.Coordinates(2) = currentCalcZone.GetZPoints
                                        Case Else 'get the daylighting values and add to the zone
                                            ' Every other job stores its ratios under its own day
                                            ' and hour in the matching CBDM zone.
                                            iz.setSamplePointResults(myCalc.WorkerItem.DaylightSetup.iYearDay, myCalc.WorkerItem.DaylightSetup.iHour, currentCalcZone.GetLuxResultsOverGroundLux)
                                    End Select
                                End If
                            Next
                        Next
                        Exit For
                    End If
                Next
            Case WorkType.Shading 'is an instance of the class shading
                For Each myCalc As CalcObj In theApp.shadingModel.CalcObjCol
                    ' The IDs are compared as strings, so a match means the same GUID; only the
                    ' finished flag is set, and the files are merged later in
                    ' bwReturnWork_Complete.
                    If String.Compare(myCalc.WorkerItem.WorkItemId.ToString, returnedWork.WorkItemId.ToString) = 0 Then
                        myCalc.WorkerItem.isFinished = True
                    End If
                Next

            Case WorkType.Daylight6 'is an instance of DaylightModel
                For Each myCalc As CalcObj In theApp.daylightModel.CalcObjCol
                    If String.Compare(myCalc.WorkerItem.WorkItemId.ToString, returnedWork.WorkItemId.ToString) = 0 Then
                        myCalc.WorkerItem.isFinished = True
                    End If
                Next
        End Select

        ' Marks the item as handled.
        returnedWork.isProcessed = True

    End Sub

    ''' <summary>
    ''' Runs on the thread that started bwReturnWork. The value is clamped to 0–100 because a
    ''' progress bar rejects values outside its range; for example 79 results against a NumCalcs of
    ''' 78 would report 101.
    ''' </summary>
    Private Sub bwReturnWork_ProgressUpdated(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim val As Single = CType(e.ProgressPercentage, Single)
        If val > 100 Then
            val = 100
        ElseIf val < 0 Then
            val = 0
        End If
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Sub() pbarPerformingCalcs.Value = val))
        Else
            pbarPerformingCalcs.Value = val
        End If

    End Sub

    ''' <summary>
    ''' On error the run is aborted and the flag is cleared without moving on to the next queued
    ''' result.
    ''' </summary>
    Private Sub bwReturnWork_Complete(sender As Object, e As RunWorkerCompletedEventArgs)
        If Not e.Error Is Nothing Then
            MessageBox.Show("The calculation failed because " & e.Error.Message, "Calculation Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sendAbortMessage()
            pbPerformingCalcs.Image = imglstIcons.Images(2)
            pbCollatingResults.Image = imglstIcons.Images(2)
            btnAbort.Enabled = False
            ReturnWorkProcessingInProgress = False
            Exit Sub
        End If
        Select Case theApp.wzdType
            Case WorkType.Daylight
                ' Interpolation starts once, when the CBDM data reports finished and the number of
                ' CalcObjs equals NumCalcs.
                If Not interpolationInProgress Then
                    If theApp.cbdmData.isFinished And theApp.cbdmData.CalcObjCol.Count = NumCalcs Then 'starts the interpolation process and the combination of files
                        RaiseEvent statusUpdate("Interpolating")
                        interpolationInProgress = True

                        theApp.cbdmData.InterpolateValues()

                    End If
                End If
            Case WorkType.Shading


                ' Nothing is merged unless this page queued jobs in the current run.
                If Not (myJobGuids Is Nothing) Then
                    If myJobGuids.Count > 0 Then

                        ' When all shading jobs are complete, each job's TBD file that exists is
                        ' imported into the root TBD file, which is then saved; the master copies
                        ' and the per-job files are then deleted.
                        If theApp.shadingModel.isShadingCalcComplete Then
                            Dim consolidatedTBDfile As TBD.TBDDocument = Nothing
                            consolidatedTBDfile = New TBD.TBDDocument
                            Dim opened As Boolean = consolidatedTBDfile.open(theApp.WzdData.tbdRootPath)
                            For Each shadCalcObj As CalcObj In theApp.shadingModel.CalcObjCol

                                If File.Exists(shadCalcObj.WorkerItem.PathTBD.FilePathToUse) Then
                                    consolidatedTBDfile.ImportShadingData(shadCalcObj.WorkerItem.PathTBD.FilePathToUse)
                                End If
                            Next
                            consolidatedTBDfile.save()
                            EDSL.Controls.FileAccess.ClearCOMObject(consolidatedTBDfile)

                            If File.Exists(theApp.shadingModel.t3dMasterCopy) Then
                                My.Computer.FileSystem.DeleteFile(theApp.shadingModel.t3dMasterCopy)
                            End If
                            If File.Exists(theApp.shadingModel.tbdMasterCopy) Then
                                My.Computer.FileSystem.DeleteFile(theApp.shadingModel.tbdMasterCopy)
                            End If
                            For Each shadCalcObj As CalcObj In theApp.shadingModel.CalcObjCol
                                If File.Exists(shadCalcObj.WorkerItem.PathT3D.FilePathToUse) Then
                                    My.Computer.FileSystem.DeleteFile(shadCalcObj.WorkerItem.PathT3D.FilePathToUse)

                                End If
                                If File.Exists(shadCalcObj.WorkerItem.PathTBD.FilePathToUse) Then
                                    My.Computer.FileSystem.DeleteFile(shadCalcObj.WorkerItem.PathTBD.FilePathToUse)

                                End If
                            Next
                            End

                        End If

                    End If
                End If

            Case WorkType.Daylight6
                ' When every Daylight6 job is complete, each job's lux results are copied into the
                ' zones of the open T3D document with the same GUIDs, the document is saved, and
                ' the copies are deleted; the End that follows also closes the application.
                If theApp.daylightModel.isDaylightCalcComplete Then
                    'import the variables and save the change
                    If Not (T3dActiveDoc Is Nothing) Then
                        For Each shadCalcObj As CalcObj In theApp.daylightModel.CalcObjCol
                            Dim fileToImport As TAS3D.T3DDocument = TasPeerWCFComm.AutomationHelper.CreateInstanceT3D(10, 50)
                            If File.Exists(shadCalcObj.WorkerItem.PathT3D.FilePathToUse) Then
                                fileToImport.Open(shadCalcObj.WorkerItem.PathT3D.FilePathToUse)
                                ' One ground lux value per job file is passed along with every
                                ' zone's lux array taken from that file.
                                Dim g As Double = fileToImport.GetCurrentGroundLux
                                For Each workerZone As Zone In shadCalcObj.WorkerItem.Zones
                                    Dim currzoneid As Integer = 1
                                    Dim unitZone As TAS3D.Zone
                                    Dim luxesDoubleArray(,) As Double
                                    While (fileToImport.Building.GetZone(currzoneid) IsNot Nothing)
                                        unitZone = fileToImport.Building.GetZone(currzoneid)
                                        If (String.Equals(New Guid(unitZone.GUID), New Guid(workerZone.GUID))) Then
                                            luxesDoubleArray = fileToImport.GetCurrentLuxResults(unitZone)
                                        End If
                                        currzoneid += 1
                                    End While
                                    currzoneid = 1
                                    While (T3dActiveDoc.Building.GetZone(currzoneid) IsNot Nothing)
                                        unitZone = T3dActiveDoc.Building.GetZone(currzoneid)
                                        If (String.Equals(New Guid(unitZone.GUID), New Guid(workerZone.GUID))) Then
                                            T3dActiveDoc.SetLuxResults(unitZone, Nothing, luxesDoubleArray, g)
                                        End If
                                        currzoneid += 1
                                    End While

                                Next
                            End If
                            EDSL.Controls.FileAccess.ClearCOMObject(fileToImport)
                        Next
                        T3dActiveDoc.Save()
                    End If
                    If File.Exists(theApp.daylightModel.t3dMasterCopy) Then
                        My.Computer.FileSystem.DeleteFile(theApp.daylightModel.t3dMasterCopy)
                    End If
                    For Each shadCalcObj As CalcObj In theApp.daylightModel.CalcObjCol
                        If File.Exists(shadCalcObj.WorkerItem.PathT3D.FilePathToUse) Then
                            My.Computer.FileSystem.DeleteFile(shadCalcObj.WorkerItem.PathT3D.FilePathToUse)
                        End If
                    Next
                    End
                End If

        End Select

        ' Clearing the flag and checking the queue again is what moves on to the next returned
        ' item.
        ReturnWorkProcessingInProgress = False
        monitorReturnWorkQueue()

    End Sub

    ''' <summary>
    ''' Returns the usable worker with the fewest pending items, or Nothing when none qualifies.
    ''' Unavailable, quit, excluded, no-file-access and out-of-date workers, and any whose flags
    ''' include Note or Validating, are left out; btnRun_Click uses this only to check that some
    ''' worker exists.
    ''' </summary>
    Function GetNextWorker() As WorkerStatus
        Dim uniqueWorkers As New List(Of WorkerStatus)

        If _workers Is Nothing Then
            Return Nothing
        End If


        ' Values are copied under the lock so that the filtering below runs on a snapshot while
        ' heartbeats keep replacing entries.
        SyncLock _workers
            uniqueWorkers.AddRange(_workers.Values)

        End SyncLock
        Return uniqueWorkers.Where(Function(w) w.State <> WorkerState.Unavailable AndAlso w.State <> WorkerState.Quit AndAlso w.State <> WorkerState.AbortedByUser AndAlso w.State <> WorkerState.UnableToAccessFile AndAlso w.State <> WorkerState.OutOfDate AndAlso ((w.State And WorkerState.Note) <> WorkerState.Note) AndAlso Not ((w.State And WorkerState.Validating) = WorkerState.Validating)).OrderBy(Function(w) w.PendingWorkItemCount).FirstOrDefault

    End Function

    ''' <summary>
    ''' Picks the worker with the most pending items among those whose TimeSent is less than 3
    ''' seconds old, leaving out unavailable and quit workers and any whose flags include Note or
    ''' Validating.
    ''' </summary>
    Function GetBusiestRecentWorker() As WorkerStatus
        ' returns the worker.
        Dim uniqueWorkers As New List(Of WorkerStatus)
        SyncLock _workers
            uniqueWorkers.AddRange(_workers.Values)
        End SyncLock
        Return uniqueWorkers.Where(Function(w) w.State <> WorkerState.Unavailable AndAlso ((w.State And WorkerState.Note) <> WorkerState.Note) AndAlso w.State <> WorkerState.Quit AndAlso ((w.State And WorkerState.Validating) <> WorkerState.Validating) AndAlso DateTime.Compare(Now(), w.TimeSent.AddSeconds(3)) < 0).OrderByDescending(Function(w2) w2.PendingWorkItemCount).FirstOrDefault


    End Function

    ''' <summary>
    ''' Returns the first worker in the Available state with no pending items, no Note flag and a
    ''' ComputerName different from AvoidPC; the queue monitor passes Nothing.
    ''' </summary>
    Function GetIdleWorker(ByVal AvoidPC) As WorkerStatus
        Dim uniqueWorkers As New List(Of WorkerStatus)
        Dim excludeAvoidPC As New List(Of WorkerStatus)
        SyncLock _workers
            uniqueWorkers.AddRange(_workers.Values)
        End SyncLock
        For Each w As WorkerStatus In uniqueWorkers
            If Not w.ComputerName = AvoidPC Then
                excludeAvoidPC.Add(w)
            End If
        Next

        Return excludeAvoidPC.Where(Function(w) w.State = WorkerState.Available AndAlso ((w.State And WorkerState.Note) <> WorkerState.Note) AndAlso w.PendingWorkItemCount = 0).FirstOrDefault

    End Function

    ''' <summary>
    ''' Refuses to start when no worker qualifies under GetNextWorker.
    ''' </summary>
    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        If GetNextWorker() Is Nothing Then
            MsgBox("No workers found.", vbOKOnly + vbExclamation)
        Else
            RunCalc()
        End If
    End Sub
    ''' <summary>
    ''' Sets bCalcStarted first, so heartbeats from new workers arriving while the jobs are being
    ''' built are already treated as late arrivals. The job building itself runs on bwBtnRun.
    ''' </summary>
    Public Overrides Sub RunCalc()

        bCalcStarted = True
        bwBtnRun = New BackgroundWorker()
        bwBtnRun.WorkerReportsProgress = True

        AddHandler bwBtnRun.DoWork, AddressOf bwWorkerBtnRun_DoWork
        AddHandler bwBtnRun.RunWorkerCompleted, AddressOf bwWorkerBtnRun_Complete
        AddHandler bwBtnRun.ProgressChanged, AddressOf bwWorkerBtnRun_ProgressChanged
        resetForNewCalc() 'resets graphics
        bwBtnRun.RunWorkerAsync()
        theApp.cbdmData.startTime = Now
        chkbxNewWorkerAutoInclude.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs on bwBtnRun's thread. It clears the job GUID list, copies the model into a working
    ''' directory, builds the CalcObj jobs for the selected work type and queues them through
    ''' sendJobsToWorkers.
    ''' </summary>
    Private Sub bwWorkerBtnRun_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        resetMyJobs()

        Dim scenarioSelected As TasPeerWCFComm.TasPeerWCFComm.WorkType = theApp.wzdType

        Select Case scenarioSelected

            Case TasPeerWCFComm.TasPeerWCFComm.WorkType.Daylight
                theApp.cbdmData.ClearAll()
                theApp.cbdmData.WzdData = theApp.WzdData
                Dim myUNCDirectory As String = Nothing
                Dim foldername As String = IO.Path.GetFileNameWithoutExtension(theApp.WzdData.t3dRootPath)
                If theApp.WzdData.FileShareMode = FileTransfers.Enums.FileSharingMode.CopyToServer Then
                    myUNCDirectory = theApp.cbdmData.WzdData.UNCDirectory

                Else
                    ' In streaming mode the working directory is under the user's application data
                    ' folder instead of the UNC share.
                    myUNCDirectory = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CYDAFEN", "TAS", "ServerRepository")
                End If
                theApp.cbdmData.WrkDir = IO.Path.Combine(myUNCDirectory, foldername)

                If Not IO.Directory.Exists(theApp.cbdmData.WrkDir) Then
                    IO.Directory.CreateDirectory(theApp.cbdmData.WrkDir)
                End If
                Dim mynewfilename As String = IO.Path.GetFileName(theApp.cbdmData.WzdData.t3dRootPath)
                theApp.cbdmData.t3dMasterCopy = IO.Path.Combine(theApp.cbdmData.WrkDir, mynewfilename)

                ' Saving the open document to the working copy and then back to its own path
                ' leaves the document pointing at the original file while the workers use the
                ' copy.
                If Not (T3dActiveDoc Is Nothing) Then
                    Dim fp As String = T3dActiveDoc.filePath
                    T3dActiveDoc.Save(theApp.cbdmData.t3dMasterCopy)
                    T3dActiveDoc.Save(fp)
                Else
                    System.IO.File.Copy(theApp.cbdmData.WzdData.t3dRootPath, theApp.cbdmData.t3dMasterCopy, True)
                End If

                Dim masterfile As TAS3D.T3DDocument = TasPeerWCFComm.AutomationHelper.CreateInstanceT3D(10, 50)
                theApp.cbdmData.Zones.Clear()
                masterfile.Open(theApp.cbdmData.t3dMasterCopy)

                Dim t3dIndexdictionary As Dictionary(Of Guid, Integer)
                ' Maps each zone GUID to its index in the master file, so a zone's name can be
                ' found without scanning.
                t3dIndexdictionary = MakeT3dGuidIndexDictionary(masterfile)

                For zonegroupcounter As Integer = 0 To (theApp.cbdmData.IncludedZonesGroup.Count - 1)
                    For Each zoneguid As Guid In theApp.cbdmData.IncludedZonesGroup(zonegroupcounter).includedZonesGuids
                        theApp.cbdmData.WzdData.ZoneGuids.Add(zoneguid)

                        ' Each CBDM zone is given the same seven day numbers as the iarrDay array
                        ' used below for the jobs.
                        Dim zone1 As New NormalCBDMZone({356, 22, 52, 82, 112, 142, 172})

                        zone1.GUID = zoneguid.ToString
                        zone1.Name = masterfile.Building.GetZone(t3dIndexdictionary(zoneguid)).name
                        theApp.cbdmData.Zones.Add(zone1)

                    Next
                Next

                EDSL.Controls.FileAccess.ClearCOMObject(masterfile)
                masterfile = Nothing

                Dim calcObjName As String = ""
                Dim iarrDay() As Integer = {356, 22, 52, 82, 112, 142, 172}
                calcObjName = "Diffuse"
                Dim myCalcobj As New CalcObj(calcObjName)
                ' The first job is the diffuse one with day 1, hour 12 and a clear sky;
                ' ReturnWork_DoWork recognises it by day 1.
                myCalcobj.SetDLS(1, 12, TAS3D.DaylightSkyCloudiness.daylightSkyClear, TAS3D.DaylightSunSky.daylightWithSun,
                                 theApp.WzdData.DaylightSettings.Accuracy, theApp.WzdData.DaylightSettings.fGridHeight,
                                 theApp.WzdData.DaylightSettings.fGridMargin, theApp.WzdData.DaylightSettings.fGridSize,
                                 theApp.WzdData.DaylightSettings.bOmitExternalSurfaces)
                theApp.cbdmData.CalcObjCol.Add(myCalcobj)
                Dim counter As Integer = 1
                For ctr2 As Integer = 0 To UBound(iarrDay)
                    ' One overcast job per day and per hour from the start hour up to
                    ' SimulateHourUpperLimit inclusive. With hours 8 to 18 that is 11 hours times
                    ' 7 days, 77 jobs plus the diffuse one, 78 in all, which equals NumCalcs.
                    For currhour As Integer = theApp.WzdData.StartHour.Hours To SimulateHourUpperLimit
                        calcObjName = "Day " & iarrDay(ctr2) & " " & "Hour " & currhour
                        myCalcobj = New CalcObj(calcObjName)
                        myCalcobj.SetDLS(iarrDay(ctr2), currhour, TAS3D.DaylightSkyCloudiness.daylightSkyOvercast, TAS3D.DaylightSunSky.daylightWithSun,
                                 theApp.WzdData.DaylightSettings.Accuracy, theApp.WzdData.DaylightSettings.fGridHeight,
                                 theApp.WzdData.DaylightSettings.fGridMargin, theApp.WzdData.DaylightSettings.fGridSize,
                                 theApp.WzdData.DaylightSettings.bOmitExternalSurfaces)
                        theApp.cbdmData.CalcObjCol.Add(myCalcobj)
                        counter += 1
                        RaiseEvent statusUpdate("Creating file " & counter & "/56")
                        bwBtnRun.ReportProgress((counter / NumCalcs) * 100)
                    Next

                Next

                ' All daylight jobs are queued in one call after they have all been built.
                sendJobsToWorkers(theApp.cbdmData.CalcObjCol)

            Case TasPeerWCFComm.TasPeerWCFComm.WorkType.Shading
                theApp.shadingModel.ClearAll()
                theApp.shadingModel.WzdData = theApp.WzdData
                Dim foldername2 As String = IO.Path.GetFileNameWithoutExtension(theApp.WzdData.t3dRootPath)
                theApp.shadingModel.WrkDir = theApp.shadingModel.WzdData.UNCDirectory & "\" & foldername2
                If Not IO.Directory.Exists(theApp.shadingModel.WrkDir) Then
                    IO.Directory.CreateDirectory(theApp.shadingModel.WrkDir)
                End If
                Dim mynewfilename As String = IO.Path.GetFileName(theApp.shadingModel.WzdData.t3dRootPath)
                theApp.shadingModel.t3dMasterCopy = IO.Path.Combine(theApp.shadingModel.WrkDir, mynewfilename)

                If Not (T3dActiveDoc Is Nothing) Then
                    Dim fp As String = T3dActiveDoc.filePath
                    T3dActiveDoc.Save(theApp.shadingModel.t3dMasterCopy)
                    T3dActiveDoc.Save(fp)
                Else
                    System.IO.File.Copy(theApp.shadingModel.WzdData.t3dRootPath, theApp.shadingModel.t3dMasterCopy, True)
                End If

                Dim mynewtbdfilename As String = IO.Path.GetFileName(theApp.shadingModel.WzdData.tbdRootPath)
                theApp.shadingModel.tbdMasterCopy = IO.Path.Combine(theApp.shadingModel.WrkDir, mynewtbdfilename)
                System.IO.File.Copy(theApp.shadingModel.WzdData.tbdRootPath, theApp.shadingModel.tbdMasterCopy, True)


                Dim calcObjName As String = ""

                Dim loopCount As Integer = 0
                Dim groupStartDay As Integer = theApp.WzdData.intStartDay
                Dim groupEndDay As Integer = theApp.WzdData.intEndDay
                Dim groupIncrement As Integer = theApp.WzdData.intStepSize

                ' Counts the groups by running the same range and step; for example days 1 to 365
                ' with step 7 gives 53 groups.
                For x As Integer = theApp.WzdData.intStartDay To theApp.WzdData.intEndDay Step theApp.WzdData.intStepSize
                    loopCount += 1
                Next
                Dim myCalcobj As CalcObj
                Dim i As Integer
                For i = 1 To loopCount
                    calcObjName = "Day" & groupStartDay
                    ' Each group covers step-size days starting at its start day, so with step 7
                    ' the groups are 1–7, 8–14 and so on; the last group starts at 365.
                    groupEndDay = groupStartDay + groupIncrement - 1

                    myCalcobj = New CalcObj(calcObjName, groupStartDay, groupEndDay, groupIncrement)
                    theApp.shadingModel.CalcObjCol.Add(myCalcobj)
                    groupStartDay = groupEndDay + 1
                    RaiseEvent statusUpdate("Creating file... " & i & "/" & loopCount)
                    bwBtnRun.ReportProgress((i / loopCount) * 100)
                    ' Called inside the loop so that each group is queued as soon as it is built;
                    ' sendJobsToWorkers only takes CalcObjs whose ToSend is still True and clears
                    ' it, so earlier groups aren't queued twice.
                    sendJobsToWorkers(theApp.shadingModel.CalcObjCol)
                Next


            Case TasPeerWCFComm.TasPeerWCFComm.WorkType.Daylight6
                theApp.daylightModel.ClearAll()
                theApp.daylightModel.WzdData = theApp.WzdData

                Dim foldername As String = IO.Path.GetFileNameWithoutExtension(theApp.WzdData.t3dRootPath)
                theApp.daylightModel.WrkDir = IO.Path.Combine(theApp.daylightModel.WzdData.UNCDirectory, foldername)
                If Not IO.Directory.Exists(theApp.daylightModel.WrkDir) Then
                    IO.Directory.CreateDirectory(theApp.daylightModel.WrkDir)
                End If
                Dim mynewfilename As String = IO.Path.GetFileName(theApp.daylightModel.WzdData.t3dRootPath)
                theApp.daylightModel.t3dMasterCopy = IO.Path.Combine(theApp.daylightModel.WrkDir, mynewfilename)


                If Not (T3dActiveDoc Is Nothing) Then
                    Dim fp As String = T3dActiveDoc.filePath
                    T3dActiveDoc.Save(theApp.daylightModel.t3dMasterCopy)
                    T3dActiveDoc.Save(fp)
                Else
                    System.IO.File.Copy(theApp.daylightModel.WzdData.t3dRootPath, theApp.daylightModel.t3dMasterCopy, True)
                End If
                Dim calcObjName As String = ""
                Dim myCalcobj As CalcObj
                For x As Integer = 0 To theApp.daylightModel.IncludedZonesGroup.Count - 1
                    calcObjName = "Daylight" & (x + 1)
                    ' One job per included zone group, each pointing at the shared master copy and
                    ' the working directory.
                    myCalcobj = New CalcObj(calcObjName, theApp.daylightModel.IncludedZonesGroup(x).includedZonesGuids, theApp.daylightModel.t3dMasterCopy, theApp.daylightModel.WrkDir, WorkType.Daylight6)
                    theApp.daylightModel.CalcObjCol.Add(myCalcobj)
                    RaiseEvent statusUpdate("Creating file... " & x & "/" & theApp.daylightModel.IncludedZonesGroup.Count)
                    ' The percentage is computed before the group counts as done, so with 4 groups
                    ' the bar shows 0, 25, 50 and 75.
                    bwBtnRun.ReportProgress((x / theApp.daylightModel.IncludedZonesGroup.Count) * 100)
                    sendJobsToWorkers(theApp.daylightModel.CalcObjCol)
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Any error from job building is shown, and the base page is asked to unlock its controls; the
    ''' Abort button is enabled in both cases.
    ''' </summary>
    Private Sub bwWorkerBtnRun_Complete(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        pbarPerformingCalcs.Value = 0
        If Not e.Error Is Nothing Then
            MessageBox.Show("The calculation failed because " & e.Error.Message, "Calculation Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            RaiseUnlockControlsRequest()
        End If
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Sub() btnAbort.Enabled = True))
        Else
            btnAbort.Enabled = True
        End If
    End Sub

    Private Sub bwWorkerBtnRun_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Sub() pbarSendingJobs.Value = e.ProgressPercentage))
        Else
            pbarSendingJobs.Value = e.ProgressPercentage
        End If
    End Sub


    ''' <summary>
    ''' One diffuse job plus seven days times the number of hours from the start hour to
    ''' SimulateHourUpperLimit inclusive; for example start 8 and limit 18 give 1 + 11 × 7 = 78.
    ''' </summary>
    Private ReadOnly Property NumCalcs As Integer
        Get
            Dim total As Integer = 1
            total += (SimulateHourUpperLimit - (theApp.WzdData.StartHour.Hours - 1)) * 7
            Return total
        End Get
    End Property


    ''' <summary>
    ''' Shows a marquee until the interpolation reports any progress, then a continuous bar with
    ''' that value.
    ''' </summary>
    Private Sub progressChanged()
        If theApp.cbdmData.progress_interpolating = 0 Then
            pbarInterpolating.Style = ProgressBarStyle.Marquee
        Else
            pbarInterpolating.Style = ProgressBarStyle.Continuous
        End If
        pbarInterpolating.Value = theApp.cbdmData.progress_interpolating


    End Sub

    ''' <summary>
    ''' Incoming abort calls are ignored; this page sends aborts through sendAbortMessage instead.
    ''' </summary>
    Sub AbortAllWork(filePaths As List(Of FileTransfers.DynFilePath)) Implements IWorker.AbortAllWork
        'not going to be implemented because the client uses sendAbortMessage to abort all jobs
    End Sub


    ''' <summary>
    ''' After confirmation the queue monitor is cancelled and the queue cleared before the abort is
    ''' sent, so no item still queued is sent to a worker after the abort message has gone out.
    ''' </summary>
    Private Sub btnAbort_Click(sender As Object, e As EventArgs) Handles btnAbort.Click
        Dim result As DialogResult = MessageBox.Show("Are you sure you want to cancel the calculation?",
                                             "Confirm Cancellation", MessageBoxButtons.YesNo,
                                             MessageBoxIcon.Question)
        If result = DialogResult.Yes Then   'they selected yes
            bAbortAllPressed = True
            If Not pendingWorker Is Nothing Then
                If pendingWorker.IsBusy Then
                    pendingWorker.CancelAsync()
                End If
            End If

            SyncLock (pendingWorkQueue)
                pendingWorkQueue.Clear()
            End SyncLock
            btnAbort.Enabled = False
            sendAbortMessage()
            MessageBox.Show("The calculation has been cancelled.", "Aborted", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
    End Sub

    ''' <summary>
    ''' Sends the T3D paths of all CBDM jobs to the mesh, each encrypted in place, then clears the
    ''' CBDM data, so those paths stay encrypted only until the data is cleared.
    ''' </summary>
    Private Sub sendAbortMessage()
        'change the graphics for all steps in run
        pbPerformingCalcs.Image = imglstIcons.Images(2)
        pbCollatingResults.Image = imglstIcons.Images(2)
        Dim filePaths As New List(Of FileTransfers.DynFilePath)
        For Each calcObj As CalcObj In theApp.cbdmData.CalcObjCol
            calcObj.WorkerItem.PathT3D.Encrypt(TasPeerWCFComm.EncryptionKey.getKey)
            filePaths.Add(calcObj.WorkerItem.PathT3D)
        Next
        _clientChannel.AbortAllWork(filePaths) 'sends the abortion code to all workers
        theApp.cbdmData.ClearAll() 'resets everything to 0
    End Sub

    ''' <summary>
    ''' Runs on the page's thread: a call from another thread is passed through Invoke and the
    ''' method returns. The status texts "Jobs Sent", "Interpolating" and "Finished" (compared
    ''' without regard to case) switch the matching stage icon to image 1.
    ''' </summary>
    Private Sub statusEventRaised(ByVal status As String) Handles Me.statusUpdate
        If Me.InvokeRequired Then ' the picture boxes below are set on the page's thread too
            Me.Invoke(New SetTextCallback(AddressOf statusEventRaised), New Object() {status})
            Exit Sub
        End If
        If StrComp(status.ToString, "Jobs Sent", CompareMethod.Text) = 0 Then
            pbSendingJobs.Image = imglstIcons.Images(1)
        ElseIf StrComp(status.ToString, "Interpolating", CompareMethod.Text) = 0 Then
            pbPerformingCalcs.Image = imglstIcons.Images(1)
        ElseIf StrComp(status.ToString, "Finished", CompareMethod.Text) = 0 Then
            pbCollatingResults.Image = imglstIcons.Images(1)
        End If
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.lblStatus.InvokeRequired Then

            Dim d As New SetTextCallback(AddressOf SetText)
            Me.Invoke(d, New Object() {status})
        Else
            Me.lblStatus.Text = status
        End If
    End Sub


    Delegate Sub SetTextCallback(ByVal [text] As String)

    Private Sub SetText(ByVal text As String)
        Me.lblStatus.Text = text
    End Sub

    Public Delegate Sub SetLabelTextCallback(ByVal LabelName As String, ByVal text As String)


    ''' <summary>
    ''' Queues every CalcObj marked ToSend and clears the mark, so calling it again on the same
    ''' collection only adds new jobs. Each item's GUID is recorded first so its returned or
    ''' abandoned work is accepted; the first enqueue starts the queue monitor.
    ''' </summary>
    Function sendJobsToWorkers(ByRef jobscollection As Collection(Of CalcObj)) As Object

        RaiseEvent statusUpdate("Sending jobs to workers")

        For Each thisCalcObj As CalcObj In jobscollection
            If thisCalcObj.ToSend Then
                addJobGuid(thisCalcObj.WorkerItem.guid)
                pendingWorkQueue.Enqueue(thisCalcObj.WorkerItem)
                thisCalcObj.ToSend = False
                RaiseEvent statusUpdate("Jobs Sent")
            End If
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Raised by the recovery form; the rebuilt jobs go through the normal queue, so they need
    ''' ToSend set to be sent.
    ''' </summary>
    Private Sub btnResend_Click() Handles DataRecoveryForm.sendNewJobs
        Dim problemJobs As Collection(Of CalcObj) = DataRecovery.RemakeBrokenJobs
        sendJobsToWorkers(problemJobs)
    End Sub

    Private Sub btnRecover_Click(sender As Object, e As EventArgs) Handles btnRecover.Click
        DataRecoveryForm = New frmDataRecovery
        DataRecoveryForm.Show()
    End Sub
    Sub RedistributeWork(Target As Guid, Destination As Guid) Implements IWorker.RedistributeWork
    End Sub

    Sub WorkerValidatePing(targetWorkerID As Guid, path As EDSL.Controls.Security.SecureString) Implements IWorker.WorkerValidatePing


    End Sub

    ''' <summary>
    ''' A worker becomes Available or UnableToAccessFile from its validation result, unless its
    ''' flags already include validationFailed; it then becomes OutOfDate when the local build
    ''' number is missing or doesn't match the worker's reported version exactly.
    ''' </summary>
    Sub WorkerValidatePong(workerID As Guid, path As EDSL.Controls.Security.SecureString, validation As TasPeerWCFComm.validationResult) Implements IWorker.WorkerValidatePong
        If Not validation Is Nothing Then
            If (_workers(workerID).State And WorkerState.validationFailed) = 0 Then
                If Not validation.passedAllTests Then
                    If Not validation.validUNCdirectory Then
                        _workers(workerID).State = WorkerState.UnableToAccessFile
                    Else
                        _workers(workerID).State = WorkerState.Available
                    End If
                Else
                    _workers(workerID).State = WorkerState.Available
                End If
                'check the version number.
                Dim key As Microsoft.Win32.RegistryKey
                ' The local build number is read from the machine registry; "-1" is kept when the
                ' key is missing, but that case is set to OutOfDate below anyway.
                key = My.Computer.Registry.LocalMachine.OpenSubKey("Software\EDSL\TasManager")
                Dim myVersion As String = "-1"

                If Not key Is Nothing Then
                    myVersion = key.GetValue("BuildNumber")
                End If
                If key Is Nothing OrElse (StrComp(myVersion, validation.tasVersion) <> 0) Then
                    _workers(workerID).State = WorkerState.OutOfDate
                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' The item is encrypted in place for the call and decrypted right after, so the same object,
    ''' which its CalcObj still holds, stays readable if it has to be queued again.
    ''' </summary>
    Private Sub sendDoWork(workerid As Guid, w As WorkItem)
        w.Encrypt(TasPeerWCFComm.EncryptionKey.getKey)
        _clientChannel.DoWork(workerid, w)
        w.Decrypt(TasPeerWCFComm.EncryptionKey.getKey)
    End Sub

    ''' <summary>
    ''' Tree nodes for each computer, keyed by computer name.
    ''' </summary>
    Dim computerNodes As New Dictionary(Of String, computerNode)
    ''' <summary>
    ''' Called for every stored status on each timer tick. The first status from a new computer only
    ''' adds the computer node; its worker node is added on the next tick. A new worker that isn't
    ''' excluded is set to Validating and pinged, so it can't get jobs until WorkerValidatePong
    ''' clears it.
    ''' </summary>
    Private Function updateTreeDisplay(status As WorkerStatus) As Object
        'this is to keep the user treeview synchronised. For every heartbeat status found in the worker list, update or add to the tree.
        If computerNodes.ContainsKey(status.ComputerName) Then
            'worker already in treeview. update the worker treeview
            If computerNodes(status.ComputerName).workerNodeCollection.Contains(status.WorkerID.ToString) Then
                ' The node name shows the current job, falls back to "Worker n" when the worker
                ' has no job and nothing pending, and stays unchanged when a worker has pending
                ' items but no job name yet.
                Dim myNode As workerNode = computerNodes(status.ComputerName).workerNodeCollection(status.WorkerID.ToString)
                If status.currentJobName = "" And status.PendingWorkItemCount = 0 Then
                    myNode.Name = "Worker " & myNode.workerNumber
                ElseIf Not (status.currentJobName = "") Then
                    myNode.Name = status.currentJobName
                End If

                myNode.Status = status.State
                myNode.TotalJobs = status.PendingWorkItemCount
                ' A queued state counts as one more job in the displayed total.
                If (status.State And WorkerState.Queued) = WorkerState.Queued Then
                    myNode.TotalJobs += 1
                End If
                myNode.ProgressText = status.CurrentJobProgress.ToString
                computerNodes(status.ComputerName).RefreshProgress()


                'if the local compute is selected, just include computer
                If theApp.WzdData.Distribute = WizardData.CalcDistribution.LocalMachine Then
                    ' When the run is set to the local machine, workers on other computers are
                    ' excluded again on every tick, which also overrides any Include the user
                    ' chooses.
                    If status.ComputerName <> System.Environment.MachineName Then
                        _workers(myNode.workerIDField).State = WorkerState.AbortedByUser
                        myNode.setIcon(workerNode.iconState.Excluded)
                    End If
                End If


            Else

                ' Worker numbers count up per computer in the order the workers were first seen.
                Dim myNewWorkerNode As workerNode = New workerNode(computerNodes(status.ComputerName).workerNodeCollection.Count + 1, imglstNodeIcons, status.WorkerID)
                computerNodes(status.ComputerName).Nodes.Add(myNewWorkerNode)
                computerNodes(status.ComputerName).workerNodeCollection.Add(myNewWorkerNode, status.WorkerID.ToString)
                If ((WorkerState.AbortedByUser And status.State) = 0) Then
                    'pending 
                    _workers(status.WorkerID).State = WorkerState.Validating
                    Dim ss As EDSL.Controls.Security.SecureString
                    Dim fp As String
                    If theApp.WzdData.FileShareMode = FileTransfers.Enums.FileSharingMode.CopyToServer Then
                        fp = theApp.WzdData.UNCDirectory
                    Else
                        fp = "stream"
                    End If
                    ss = New EDSL.Controls.Security.SecureString(fp)
                    ss.Encrypt(TasPeerWCFComm.EncryptionKey.getKey)
                    _clientChannel.WorkerValidatePing(status.WorkerID, ss)
                Else
                    myNewWorkerNode.setIcon(workerNode.iconState.RecentlyAdded)
                End If

                computerNodes(status.ComputerName).refreshIcon(_workers)
            End If
        Else
            'computer not found.
            Dim myNewComputerNode As computerNode = New computerNode(status.ComputerName, imgProgGreen, imglstNodeIcons)
            computerNodes.Add(status.ComputerName, myNewComputerNode)
            workerModel.Nodes.Add(myNewComputerNode)
            computerNodesCollection.Add(myNewComputerNode)

        End If

        Return 0
    End Function

    ''' <summary>
    ''' The timer is stopped while the tree is rebuilt and restarted afterwards, so a slow update
    ''' can't be re-entered by the next 250 ms tick.
    ''' </summary>
    Private Sub pnlTimerTick(sender As Object, e As EventArgs)
        pnlUpdateTimer.Stop()
        If Not (_workers Is Nothing) Then
            ' The lock is held for the whole update because updateTreeDisplay writes worker states
            ' into _workers as it goes.
            SyncLock _workers
                For Each status As WorkerStatus In _workers.Values
                    updateTreeDisplay(status)
                Next
            End SyncLock
            tvaWorkers.Invalidate()

        End If

        pnlUpdateTimer.Start()
    End Sub

    ''' <summary>
    ''' Resets the received count and sets all three stage icons back to image 0 before a new run.
    ''' </summary>
    Private Sub resetForNewCalc()
        rwc = 0
        pbCollatingResults.Image = imglstIcons.Images(0)
        pbPerformingCalcs.Image = imglstIcons.Images(0)
        pbSendingJobs.Image = imglstIcons.Images(0)
    End Sub


    ''' <summary>
    ''' Only column 0 sorts, by computer name in natural order, alternating between ascending and
    ''' descending on each click. Other columns leave the order as it was but still flip the
    ''' column's sort order.
    ''' </summary>
    Private Sub tvaWorkers_ColumnClicked(ByVal sender As Object, ByVal e As EDSL.Controls.Tree.TreeColumnEventArgs) Handles tvaWorkers.ColumnClicked
        SyncLock (workerModel)

            Dim tvAdv As EDSL.Controls.Tree.TreeViewAdv = CType(sender, EDSL.Controls.Tree.TreeViewAdv)
            Dim myListofNodes As New List(Of EDSL.Controls.Tree.Node)
            For Each n As EDSL.Controls.Tree.Node In workerModel.Nodes
                myListofNodes.Add(n)
            Next

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0
                            myListofNodes = (myListofNodes.OrderBy(Function(x As computerNode) x.Name, New EDSL.Controls.Tree.NaturalStringComparer)).ToList
                    End Select
                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0
                            myListofNodes = (myListofNodes.OrderByDescending(Function(x As computerNode) x.Name, New EDSL.Controls.Tree.NaturalStringComparer)).ToList
                    End Select
            End Select


            For Each thisNode As EDSL.Controls.Tree.Node In myListofNodes
                Dim thisCMNode As computerNode = CType(thisNode, computerNode)
                ' Removing and re-adding a node moves it to the end, so doing this in sorted order
                ' rebuilds the list in that order; each node's expanded state is read first and
                ' restored after the move.
                Dim x As Boolean = tvaWorkers.FindNodeByTag(thisNode).IsExpanded()
                workerModel.Nodes.Remove(thisCMNode)
                workerModel.Nodes.Add(thisCMNode)
                If x Then
                    tvaWorkers.FindNodeByTag(thisNode).Expand()
                End If
            Next

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending

            End Select

            tvAdv.Update()

        End SyncLock


    End Sub

    Private Sub tvaWorkers_KeyPress(sender As Object, e As KeyEventArgs) Handles tvaWorkers.KeyDown
        'Ctrl+A selects all nodes 
        If (e.KeyCode And Keys.KeyCode) = Keys.A AndAlso e.Modifiers = Keys.Control Then
            For Each n As EDSL.Controls.Tree.TreeNodeAdv In tvaWorkers.AllNodes
                n.IsSelected = True
            Next
        End If
    End Sub

    Private Sub tvaWorkers_MouseClick(sender As Object, e As MouseEventArgs) Handles tvaWorkers.MouseClick
        ' The context menu only opens on a right click while something is selected, so its items
        ' always have nodes to act on.
        If (e.Button = Windows.Forms.MouseButtons.Right) And (tvaWorkers.SelectedNodes.Count > 0) Then
            tvaRightClick.Show(tvaWorkers, e.Location)
        End If
    End Sub

    Private Sub itmExpand_Click(sender As Object, e As EventArgs) Handles itmExpand.Click
        For Each thisNode As EDSL.Controls.Tree.TreeNodeAdv In tvaWorkers.SelectedNodes
            thisNode.Expand()
        Next
    End Sub

    Private Sub itmCollapse_Click(sender As Object, e As EventArgs) Handles itmCollapse.Click
        For Each thisNode As EDSL.Controls.Tree.TreeNodeAdv In tvaWorkers.SelectedNodes
            thisNode.Collapse()
        Next
    End Sub

    ''' <summary>
    ''' Excluding a computer excludes every worker under it. Icons of all computer nodes are
    ''' refreshed afterwards, since a computer's icon depends on its workers' states.
    ''' </summary>
    Private Sub itmExclude_Click(sender As Object, e As EventArgs) Handles itmExclude.Click
        For Each thisNode As EDSL.Controls.Tree.TreeNodeAdv In tvaWorkers.SelectedNodes
            Dim thisTag = thisNode.Tag
            Dim myWorker As workerNode = TryCast(thisTag, workerNode)
            Dim myComputer As computerNode = TryCast(thisTag, computerNode)

            If Not myWorker Is Nothing Then
                _workers(myWorker.workerIDField).State = WorkerState.AbortedByUser
                myWorker.setIcon(workerNode.iconState.Excluded)
            End If

            If Not myComputer Is Nothing Then
                For i As Integer = 0 To myComputer.Nodes.Count - 1 Step 1
                    Dim myWorkerNode As workerNode = TryCast(myComputer.Nodes(i), workerNode)
                    _workers(myWorkerNode.workerIDField).State = WorkerState.AbortedByUser
                    myWorkerNode.setIcon(workerNode.iconState.Excluded)
                Next
            End If

        Next
        For Each x As computerNode In computerNodesCollection
            x.refreshIcon(_workers)
        Next


    End Sub

    Private Sub itmInclude_Click(sender As Object, e As EventArgs) Handles itmInclude.Click
        Dim myWorkerCollection As New List(Of workerNode)
        For Each thisNode As EDSL.Controls.Tree.TreeNodeAdv In tvaWorkers.SelectedNodes
            Dim thisTag = thisNode.Tag


            ' Compares exact types, so a selected computer adds all of its worker nodes and a
            ' selected worker only itself.
            If thisTag.GetType() Is GetType(workerNode) Then
                myWorkerCollection.Add(thisTag)
            End If
            If thisTag.GetType() Is GetType(computerNode) Then
                For i As Integer = 0 To thisTag.Nodes.Count - 1 Step 1
                    myWorkerCollection.Add(thisTag.Nodes(i))
                Next

            End If
        Next

        For Each myWorker As workerNode In myWorkerCollection

            ' Included workers are not made Available straight away: they go to Validating and are
            ' pinged, and WorkerValidatePong decides their state.
            _workers(myWorker.workerIDField).State = WorkerState.Validating
            Dim fp As String
            If theApp.WzdData.FileShareMode = FileTransfers.Enums.FileSharingMode.CopyToServer Then
                fp = theApp.WzdData.UNCDirectory
            Else
                fp = "stream"
            End If
            Dim ss As EDSL.Controls.Security.SecureString = New EDSL.Controls.Security.SecureString(fp)
            ss.Encrypt(TasPeerWCFComm.EncryptionKey.getKey)
            _clientChannel.WorkerValidatePing(myWorker.workerIDField, ss)
            myWorker.setIcon(workerNode.iconState.Included)
        Next

        For Each x As computerNode In computerNodesCollection
            x.refreshIcon(_workers)
        Next


    End Sub

    ''' <summary>
    ''' Rounds the end time up to a whole hour, for example 9:10 becomes 10; NumCalcs and the
    ''' daylight hour loop both use it as an inclusive upper bound.
    ''' </summary>
    Private ReadOnly Property SimulateHourUpperLimit As Integer
        Get
            'Description: This is a function for the simulation end hour of day time obtained from the wizardDTO. If the end hour is not an integer value, the hour is rounded up to the next integer hour.
            'Eg. endtime is 17.45 hrs, then the normalised endtime is 18.00. If the endtime is 18.00 then the value remains at 18.00.
            'Input parameters - endhour of type doubles 
            'Output parameters - normailised endhour of type doubles

            'extract the total minutes of endtime
            Dim endTimeInMinutes As Double = theApp.WzdData.EndHour.TotalMinutes

            'to round up the endtime to full hourly values
            Dim NormalisedEndTimeInMinutes As Double = (Math.Ceiling(endTimeInMinutes / 60)) * 60
            'convert the endtime (minutes) into hours and obtain hours as integer using timespan

            Dim timeSpanOfEndTime As TimeSpan = TimeSpan.FromMinutes(NormalisedEndTimeInMinutes)
            'return normalised endtime of the simulation

            Return CInt(timeSpanOfEndTime.TotalHours)
        End Get

    End Property

    ''' <summary>
    ''' Zone indexes start at 1 and run until GetZone returns Nothing. Dictionary.Add throws if two
    ''' zones share a GUID.
    ''' </summary>
    Private Function MakeT3dGuidIndexDictionary(tdoc As TAS3D.T3DDocument) As Dictionary(Of Guid, Integer)
        Dim i As Integer = 1
        Dim mydic As New Dictionary(Of Guid, Integer)
        While Not (tdoc.Building.GetZone(i) Is Nothing)

            mydic.Add(New Guid(tdoc.Building.GetZone(i).GUID), i)
            i += 1
        End While
        Return mydic

    End Function

    ''' <summary>
    ''' Creates the list on first use. A List accepts duplicate GUIDs, so the same item queued twice
    ''' is simply listed twice.
    ''' </summary>
    Private Sub addJobGuid(guid As Guid)
        If myJobGuids Is Nothing Then
            myJobGuids = New List(Of Guid)
        End If
        Try
            myJobGuids.Add(guid)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns False when no job has been queued in this run, since the function then ends without
    ''' setting a value and a Boolean function defaults to False.
    ''' </summary>
    Private Function isThisOneOfMyJobs(guid As Guid) As Boolean
        If Not myJobGuids Is Nothing Then
            If myJobGuids.Contains(guid) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Called at the start of each run, so results and abandoned items from earlier runs are no
    ''' longer accepted.
    ''' </summary>
    Private Sub resetMyJobs()
        myJobGuids = Nothing
    End Sub

End Class
