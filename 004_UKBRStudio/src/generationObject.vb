' Runs one generation step for one building type of a project: building model generation, building
' simulation, result import, systems model generation, systems simulation or document update.
' Status is shown on a tree node and its parent form. Run picks the file set and paths, then
' starts ThreadField, whose DoWork does the work and sends messages and progress through
' ReportProgress to a shared handler. TBDGenerate, TBDResults and GenDoc finish in ThreadField's
' completed handler. TBDSimulate and TPDGenerate finish in WindowProc, which receives engine
' messages on the handle created by Hook, and TPDSimulate finishes through ResultThreadField. Hook
' must run before Run so that gHW is set, and each success path calls Terminate before
' CompleteTask.
Imports System.ComponentModel
Imports HelperObjects
Imports UKBRData
Imports EDSL.Controls
Imports System.Collections.ObjectModel

Public Class generationObject

#Region " Properties "
    ''' <summary>
    ''' Main worker. Run starts it, and its DoWork carries out whichever task TaskField selects.
    ''' </summary>
    Private WithEvents ThreadField As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Second worker, started only from WindowProc when the systems simulation sends message 1125
    ''' with wParam 8. It reads results from tpddoc and finishes TPDSimulate, and it shares
    ''' ThreadField's progress handler.
    ''' </summary>
    Private WithEvents ResultThreadField As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' The node all state, progress image and error display is pushed to. State reads back from it,
    ''' and its ParentForm receives task events, error notices and completion.
    ''' </summary>
    Private NodeField As generationNode
    Private TaskField As GenerationTask
    ''' <summary>
    ''' Chooses the file set in Run and which Generate, Prepare or Update call each task makes.
    ''' </summary>
    Private BuildingTypeField As GenBuildingType
    Private projectField As Project
    ''' <summary>
    ''' Set only by Run for TBDSimulate. PerformBuildingSimulation rebuilds this building set's
    ''' TSDFiles list.
    ''' </summary>
    Private buildingSetField As BuildingSet
    ''' <summary>
    ''' Chosen by Run from the project's current run. Every task except TBDGenerate reads it, which
    ''' works because Run assigns it before starting the worker.
    ''' </summary>
    Private fileSetField As FileSet
    Private PrereqField As Integer
    ''' <summary>
    ''' True from Run until CompleteTask or OnError. Abort and WindowProc's error handler use it to
    ''' tell whether a task is live.
    ''' </summary>
    Private isRunningField As Boolean
    Private isCompleteField As Boolean
    ''' <summary>
    ''' Set by Abort while running and by OnError. Once set, Run does nothing and ThreadField's
    ''' completed handler no longer completes the task.
    ''' </summary>
    Private isAbortedField As Boolean
    ''' <summary>
    ''' Set only by the single-source constructor. The Generate calls, the TBDSimulate building-set
    ''' lookup and every task event use it.
    ''' </summary>
    Private sourceSetField As SourceSet
    ''' <summary>
    ''' Used only by TBDResults for the actual building, to export the Criterion 3 check documents.
    ''' </summary>
    Private rptGen As pnlReports
    ''' <summary>
    ''' Set only by the collection constructor. In this class it is only exposed through SourceSets.
    ''' </summary>
    Private sourceSetColField As Collection(Of SourceSet)

#End Region

    ''' <summary>
    ''' Disposes only the message form. The COM documents are released by Terminate, not here.
    ''' </summary>
    Public Sub Dispose()
        If msgCtrl IsNot Nothing Then
            msgCtrl.Dispose()
            msgCtrl.Close()
            msgCtrl = Nothing
        End If
    End Sub

    Public Property PreReq As Integer
        Get
            Return PrereqField
        End Get
        Set(value As Integer)
            PrereqField = value
        End Set
    End Property

    ''' <summary>
    ''' Packs message and type into a 1-based VB Collection and reports it with percentage -1.
    ''' ThreadField_ProgressChanged treats -1 as a message rather than a progress index. Pass the
    ''' worker whose DoWork is running, since ReportProgress belongs to that worker and needs
    ''' WorkerReportsProgress, which every constructor sets.
    ''' </summary>
    Private Sub SendOutputMessage(ByVal msg As String, ByVal type As OutputInfoType, ByVal _thread As Global.System.ComponentModel.BackgroundWorker)
        Dim ary As New Collection
        ary.Add(msg)
        ary.Add(type)
        _thread.ReportProgress(-1, ary)
    End Sub

    Public ReadOnly Property SourceSet As SourceSet
        Get
            Return sourceSetField
        End Get
    End Property

    Public ReadOnly Property SourceSets As Global.System.Collections.ObjectModel.Collection(Of SourceSet)
        Get
            Return sourceSetColField
        End Get
    End Property

#Region " Constructors "
    ''' <summary>
    ''' The three constructors differ only in the source argument: none, one SourceSet, or a
    ''' collection. Each one enables progress reporting and cancellation on both workers, which
    ''' SendOutputMessage and Abort rely on.
    ''' </summary>
    Public Sub New(ByVal parentNode As generationNode,
                   ByVal pre As Integer,
                   ByVal project As Project,
                   ByVal task As GenerationTask,
                   ByVal buildingtype As GenBuildingType,
                   ByVal _rptGen As pnlReports)

        NodeField = parentNode
        TaskField = task
        BuildingTypeField = buildingtype
        PrereqField = pre
        projectField = project
        rptGen = _rptGen

        With TheThread
            .WorkerReportsProgress = True
            .WorkerSupportsCancellation = True
        End With

        With ResultThreadField
            .WorkerReportsProgress = True
            .WorkerSupportsCancellation = True
        End With
    End Sub

    ''' <summary>
    ''' This overload sets sourceSetField, which the TBDGenerate calls, the TBDSimulate building-set
    ''' lookup and task events use.
    ''' </summary>
    Public Sub New(ByVal parentNode As generationNode,
                   ByVal pre As Integer,
                   ByVal project As Project,
                   ByVal task As GenerationTask,
                   ByVal buildingtype As GenBuildingType,
                   ByVal src As SourceSet,
                   ByVal _rptGen As pnlReports)


        NodeField = parentNode
        TaskField = task
        BuildingTypeField = buildingtype
        PrereqField = pre
        projectField = project
        sourceSetField = src
        rptGen = _rptGen

        With TheThread
            .WorkerReportsProgress = True
            .WorkerSupportsCancellation = True
        End With

        With ResultThreadField
            .WorkerReportsProgress = True
            .WorkerSupportsCancellation = True
        End With
    End Sub


    ''' <summary>
    ''' Leaves sourceSetField Nothing. The Generate calls and the TBDSimulate lookup therefore work
    ''' with a Nothing source set.
    ''' </summary>
    Public Sub New(ByVal parentNode As generationNode,
                   ByVal pre As Integer,
                   ByVal project As Project,
                   ByVal task As GenerationTask,
                   ByVal buildingtype As GenBuildingType,
                   ByVal srcCol As Collection(Of SourceSet),
                   ByVal _rptGen As pnlReports)


        NodeField = parentNode
        TaskField = task
        BuildingTypeField = buildingtype
        PrereqField = pre
        projectField = project
        sourceSetColField = srcCol
        rptGen = _rptGen

        With TheThread
            .WorkerReportsProgress = True
            .WorkerSupportsCancellation = True
        End With

        With ResultThreadField
            .WorkerReportsProgress = True
            .WorkerSupportsCancellation = True
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Reached from the progress handler when a worker reports percentage -10 with the error ID as
    ''' UserState.
    ''' </summary>
    Public Sub ShowError(ByVal errorID As Integer)
        NodeField.ShowError(errorID)
    End Sub

    ''' <summary>
    ''' While running, cancellation is only requested. The workers see CancellationPending at their
    ''' checkpoints, the engines are cancelled from WindowProc on their next message, and the TPDx
    ''' creation object is told directly. An idle task that is not already Completed is simply
    ''' marked Cancelled.
    ''' </summary>
    Public Sub Abort()
        If Me.IsRunning Then
            isAbortedField = True
            TheThread.CancelAsync()
            ResultThreadField.CancelAsync()
            If tpdxGenerationObject IsNot Nothing Then tpdxGenerationObject.AbortTask()
        Else
            If Not (Me.State = GenerationState.Completed) Then
                SetState(GenerationState.Cancelled)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reading goes to the node's StateEnum. Writing is the same as SetState.
    ''' </summary>
    Public Property State As GenerationState
        Get
            Return NodeField.StateEnum
        End Get
        Set(ByVal value As GenerationState)
            SetState(value)
        End Set
    End Property

    Public ReadOnly Property TaskType As GenerationTask
        Get
            Return TaskField
        End Get
    End Property

    Private ReadOnly Property TheThread As Global.System.ComponentModel.BackgroundWorker
        Get
            Return ThreadField
        End Get
    End Property

    Public ReadOnly Property IsRunning As Boolean
        Get
            Return isRunningField
        End Get
    End Property

    Public ReadOnly Property IsComplete As Boolean
        Get
            Return isCompleteField
        End Get
    End Property

    Private ReadOnly Property IsAborted As Boolean
        Get
            Return isAbortedField
        End Get
    End Property

    Public ReadOnly Property BuildingType As GenBuildingType
        Get
            Return BuildingTypeField
        End Get
    End Property

#Region " Set State "
    ''' <summary>
    ''' Both overloads only write to the node. The string overload shows free text such as "Day 120"
    ''' in place of a state name.
    ''' </summary>
    Private Sub SetState(ByVal newState As GenerationState)
        NodeField.SetState(newState)
    End Sub

    Private Sub SetState(ByVal message As String)
        NodeField.SetCustomState(message)
    End Sub

    ''' <summary>
    ''' Image index for the node's progress bar. Elsewhere in this class progress is scaled to 0–15,
    ''' and CompleteTask sets 16.
    ''' </summary>
    Private Sub SetProgressBar(ByVal index As Integer)
        NodeField.SetProgImgIndex(index)
    End Sub
#End Region

#Region "Run"
    ''' <summary>
    ''' Does nothing once aborted or errored. Otherwise it resolves the file set and task-specific
    ''' paths on the calling thread before DoWork needs them.
    ''' </summary>
    Public Sub Run()
        If Not IsAborted Then
            isRunningField = True
            SetState(GenerationState.InProgress)

            ' A building type outside these three leaves fileSetField as it was, Nothing on a
            ' first run.
            Select Case BuildingType
                Case GenBuildingType.Actual
                    fileSetField = projectField.CurrentRun.ActualFileSet
                Case GenBuildingType.Notional
                    fileSetField = projectField.CurrentRun.NotionalFileSet
                Case GenBuildingType.Reference
                    fileSetField = projectField.CurrentRun.ReferenceFileSet
            End Select

            Select Case TaskType
                Case GenerationTask.TBDSimulate
                    ' Is compares references, so the match must be the exact SourceSet object
                    ' given to the constructor. If none matches, buildingSetField and both paths
                    ' keep their previous values.
                    For Each bset As BuildingSet In fileSetField.BuildingSet
                        If bset.SourceSet Is Me.sourceSetField Then
                            buildingSetField = bset
                            tbdPath = bset.TBDFile.FilePath
                            ' String.Replace matches case and replaces every occurrence, so
                            ' "b.tbd" becomes "b.tsd".
                            tsdPath = tbdPath.Replace(".tbd", ".tsd")
                            Exit For
                        End If
                    Next
                Case GenerationTask.TPDGenerate
                    ' Built from the first building set's TBD path and stored in TPDFile, so
                    ' TPDSimulate later opens the same file. First throws if BuildingSet is empty.
                    Dim path As String = fileSetField.BuildingSet.First.TBDFile.FilePath.Replace(".tbd", ".tpd")
                    fileSetField.TPDFile.FilePath = path
                ' TBDGenerate and TPDSimulate need no preparation here.
                Case GenerationTask.TBDGenerate
                Case GenerationTask.TPDSimulate
            End Select

            ' RunWorkerAsync throws if the worker is still busy, so Run must not be called again
            ' while this task runs.
            TheThread.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Marks the task errored and finished. Setting isAbortedField also blocks a later Run and
    ''' stops ThreadField's completed handler from completing it.
    ''' </summary>
    Private Sub OnError()
        SetState(GenerationState.Errored)
        isRunningField = False
        isCompleteField = True
        isAbortedField = True
    End Sub

    ''' <summary>
    ''' Runs on a worker thread and ends with e.Result set to "success" or "failed", which
    ''' ThreadField_RunWorkerCompleted reads. result starts True, so a branch that never sets it to
    ''' False reports success.
    ''' </summary>
    Private Sub ThreadField_DoWork(sender As Object, e As DoWorkEventArgs) Handles ThreadField.DoWork
        Dim result As Boolean = True
        SendOutputMessage("Starting", HelperObjects.OutputInfoType.Start, ThreadField)
        Select Case TaskType
            Case GenerationTask.TBDGenerate
                Select Case BuildingType
                    Case GenBuildingType.Actual
                        ' Each Generate call is given the worker. Only the notional call also gets
                        ' gHW, the handle WindowProc listens on.
                        result = projectField.Building.GenerateActual(sourceSetField, TheThread)
                    Case GenBuildingType.Notional
                        result = projectField.Building.GenerateNotional(sourceSetField, TheThread, gHW, Nothing)
                    Case GenBuildingType.Reference
                        result = projectField.Building.GenerateReference(sourceSetField, TheThread)
                End Select
            Case GenerationTask.TBDSimulate
                ' True only means the simulation call succeeded and the TSD list was rebuilt. The
                ' task is completed on SIMMSG_DONE in WindowProc, because ThreadField's completed
                ' handler does not complete TBDSimulate.
                If Not Me.PerformBuildingSimulation() Then result = False
            Case GenerationTask.TBDResults
                SendOutputMessage("Retrieving TSD data", HelperObjects.OutputInfoType.ImpTSD, ThreadField)
                fileSetField.RetrieveTSDData(ThreadField)
                If Me.BuildingTypeField = GenBuildingType.Actual Then
                    Dim parentRun As Run = fileSetField.ParentRun
                    ' Creates the Reports folder under the run directory before the exports write
                    ' into it.
                    If Not IO.Directory.Exists(IO.Path.Combine(parentRun.RunDirectory, "Reports")) Then
                        IO.Directory.CreateDirectory(IO.Path.Combine(parentRun.RunDirectory, "Reports"))
                    End If
                    SendOutputMessage("Creating Criterion 3 Documents", HelperObjects.OutputInfoType.ImpTSD, ThreadField)
                    ' The same report is exported twice to the base path "Reports\Criterion 3
                    ' Check", once as pdf and once as xls.
                    rptGen.Export(1, 30, parentRun.Parent, IO.Path.Combine(parentRun.RunDirectory, "Reports", "Criterion 3 Check"), "pdf")
                    rptGen.Export(1, 30, parentRun.Parent, IO.Path.Combine(parentRun.RunDirectory, "Reports", "Criterion 3 Check"), "xls")
                End If
                ' A cancel here ends the worker as cancelled, which the completed handler treats
                ' as an error.
                If ResultThreadField.CancellationPending Then e.Cancel = True
            Case GenerationTask.TPDGenerate
                Dim model As TPDx.Model = Nothing

                SendOutputMessage("Sizing flowrates", HelperObjects.OutputInfoType.ImpTSD, ThreadField)
                Select Case BuildingType
                    Case GenBuildingType.Actual
                        ' Only the actual model is also exported, as "<run directory
                        ' name>_actual.tpdx" in the run directory.
                        model = projectField.Building.PrepareActualTPDx(fileSetField, ThreadField)
                        Dim parentRun As Run = fileSetField.ParentRun
                        Dim path As String = IO.Path.Combine(parentRun.RunDirectory, parentRun.GetRunDirectoryName & "_actual.tpdx")
                        model.ExportTPDxModel(path, model)
                    Case GenBuildingType.Notional
                        model = projectField.Building.PrepareNotionalTPDx(fileSetField, ThreadField)
                    Case GenBuildingType.Reference
                        model = projectField.Building.PrepareReferenceTPDx(fileSetField, ThreadField)
                End Select
                ' Exit Select jumps to the result check at the end, so a cancelled preparation
                ' ends as "failed".
                If ThreadField.CancellationPending Then
                    result = False
                    Exit Select
                End If

                ' shellbad means the building is Shell and Core but a system says No.
                ' shellshouldbebad means it is not, but a system says Yes. shellgood stays True
                ' while every system is shell under a Shell and Core building.
                Dim shellbad As Boolean = False
                Dim shellshouldbebad As Boolean = False
                Dim shellgood As Boolean = True
                For Each sys As TPDx.HVACSystem In projectField.Building.TPDxSource.Systems
                    If sys IsNot Nothing Then
                        Dim brs As TPDx.BRUKL_System = sys.RegsObject
                        ' And evaluates both sides, so each non-null system needs a RegsObject
                        ' even when the compliance value is neither "YES" nor "NO".
                        If projectField.BRUKLData.Compliance.SHELL_AND_CORE = "YES" And brs.ShellAssumed.Type = TPDx.ShellAssumedType.No Then
                            shellbad = True
                        ElseIf projectField.BRUKLData.Compliance.SHELL_AND_CORE = "NO" And brs.ShellAssumed.Type = TPDx.ShellAssumedType.Yes Then
                            shellshouldbebad = True
                        End If
                        ' Example: compliance "YES" with two systems set Yes and NA gives shellbad
                        ' False and shellgood False, so neither check below stops the task. Under
                        ' "NO", shellgood stays True.
                        If projectField.BRUKLData.Compliance.SHELL_AND_CORE = "YES" AndAlso (brs.ShellAssumed.Type = TPDx.ShellAssumedType.No Or brs.ShellAssumed.Type = TPDx.ShellAssumedType.NA) Then shellgood = False
                    End If
                Next

                ' A Shell and Core building with a system set to No fails the task. The opposite
                ' mismatch only logs a message, and result stays True.
                If shellbad Then
                    SendOutputMessage("Building is defined as Shell and Core but one or more systems are defined as N/A. This is not permitted.", HelperObjects.OutputInfoType.Err, ThreadField)
                    result = False
                    Exit Select
                ElseIf shellshouldbebad Then
                    SendOutputMessage("Building is not defined as Shell and Core but one or more systems are defined as shell. This setting will have no effect.", HelperObjects.OutputInfoType.Err, ThreadField)
                End If

                ' Example: compliance "YES", eBR_STAGE 1, and every system set Yes leaves
                ' shellgood True, so the task fails here.
                If projectField.BRUKLData.Compliance.SHELL_AND_CORE = "YES" And projectField.BRUKLData.Compliance.eBR_STAGE = 1 AndAlso shellgood = True Then
                    SendOutputMessage("Building is defined as As Built - Shell and Core but all systems are defined as shell. This is not permitted.", HelperObjects.OutputInfoType.Err, ThreadField)
                    result = False
                    Exit Select
                End If


                ' Progress total counted in WindowProc steps: message 1337 with wParam 1002 adds
                ' 5, and with wParam 1004 adds 1. Example: 4 TSDs and 3 systems give maxcount 23.
                Me.curcount = 0
                Me.maxcount = (model.TSDs.Count * 5) + model.Systems.Count
                SendOutputMessage("Importing TSDs...", HelperObjects.OutputInfoType.ImpTSD, ThreadField)
                ' Kept in a field so that Abort can call AbortTask and WindowProc can call
                ' TSDImport. It is given gHW, and the task ends on message 1337 with wParam 1006
                ' in WindowProc.
                tpdxGenerationObject = model.GetCreationObject(gHW)
                tpdxGenerationObject.PerformTask()
                If ThreadField.CancellationPending Then result = False
            Case GenerationTask.TPDSimulate
                ' tpdSimFailed covers only failures before the simulation starts. The later
                ' outcome arrives as message 1125 in WindowProc.
                PerformSystemsSimulation()
                If tpdSimFailed Then result = False
            Case GenerationTask.GenDoc
                ' Holds the step name so the error message says where the exception happened.
                Dim current As String = ""
                Try
                    Select Case BuildingType
                        Case GenBuildingType.Actual
                            current = "Updating actual brukl/epc"
                            SendOutputMessage(current, HelperObjects.OutputInfoType.BRUKL, ThreadField)
                            ' Each update runs only if the building's matching calculation flag is
                            ' set. The reference building has only an EPC update.
                            If projectField.Building.DoBuildingRegsCalcs Then projectField.UpdateActualBRUKLData(fileSetField)
                            If projectField.Building.DoEPCCalcs Then projectField.UpdateActualEPCData(fileSetField)

                        Case GenBuildingType.Notional
                            current = "Updating notional brukl/epc"
                            SendOutputMessage(current, HelperObjects.OutputInfoType.BRUKL, ThreadField)
                            If projectField.Building.DoBuildingRegsCalcs Then projectField.UpdateNotionalBRUKLData(fileSetField)
                            If projectField.Building.DoEPCCalcs Then projectField.UpdateNotionalEPCData(fileSetField)
                        Case GenBuildingType.Reference
                            current = "Updating reference epc"
                            SendOutputMessage(current, HelperObjects.OutputInfoType.BRUKL, ThreadField)
                            If projectField.Building.DoEPCCalcs Then projectField.UpdateReferenceEPCData(fileSetField)
                    End Select
                Catch ex As Exception
                    result = False
                    SendOutputMessage("Failed at step: " & current & ", Error: " & ex.Message, HelperObjects.OutputInfoType.Err, ThreadField)
                End Try
        End Select


        ' On "failed", OnError runs here on the worker thread. The completed handler then calls it
        ' again and notifies the form.
        If result Then
            e.Result = "success"
        Else
            OnError()
            e.Result = "failed"
        End If
    End Sub

    ''' <summary>
    ''' Shared by both workers. -1 carries a message Collection, -10 carries an error ID, and any
    ''' other value is a progress image index. BackgroundWorker raises this through the
    ''' synchronization context captured when RunWorkerAsync was called.
    ''' </summary>
    Private Sub ThreadField_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles ThreadField.ProgressChanged, ResultThreadField.ProgressChanged
        If e.ProgressPercentage = -1 Then
            With CType(e.UserState, Collection)
                Dim str As String = .Item(1)
                ' The OutputInfoType stored by SendOutputMessage is read back as its Integer
                ' value.
                Dim type As Integer = .Item(2)
                AddTaskEvent(str, type)
            End With
        ElseIf e.ProgressPercentage = -10 Then
            ShowError(e.UserState)
        Else
            SetProgressBar(e.ProgressPercentage)
        End If
    End Sub

    ''' <summary>
    ''' Also called directly from WindowProc with literal type numbers. Each event is tagged with
    ''' this object's building type, task and source set.
    ''' </summary>
    Private Sub AddTaskEvent(ByVal str As String, ByVal type As Integer)
        NodeField.ParentForm.AddTaskEvent(str, type, BuildingType, TaskType, SourceSet)
    End Sub

    ''' <summary>
    ''' Errors, cancellation and a "failed" result all end the task and notify the parent form.
    ''' </summary>
    Private Sub ThreadField_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles ThreadField.RunWorkerCompleted
        ' The order matters: Result throws when Error is set or the worker was cancelled, so
        ' OrElse reads it only after both are ruled out.
        If e.Error IsNot Nothing OrElse e.Cancelled OrElse e.Result = "failed" Then
            OnError()
            NodeField.ParentForm.Errored()
            Exit Sub
        End If

        ' Only these three tasks complete here. The rest complete from WindowProc or from
        ' ResultThreadField's completed handler. An aborted task that still returned success is
        ' not completed.
        If (
           TaskType = GenerationTask.TBDGenerate Or
           TaskType = GenerationTask.GenDoc Or
           TaskType = GenerationTask.TBDResults
           ) And Not IsAborted Then
            Terminate()
            CompleteTask()
        End If
    End Sub

    ''' <summary>
    ''' Runs after the systems simulation has saved. It retrieves the plant room results, sorts them
    ''' into the file set's ResultSet, collects per-circuit results, then updates BRUKL and EPC
    ''' data. Cancellation is checked between steps, and e.Cancel sends the completed handler down
    ''' the error path.
    ''' </summary>
    Private Sub ResultThreadField_DoWork(sender As Object, e As DoWorkEventArgs) Handles ResultThreadField.DoWork
        Dim current As String = ""
        Try
            Select Case TaskType
                Case GenerationTask.TPDSimulate
                    'get results from model
                    current = "Retrieving results"
                    SendOutputMessage(current, HelperObjects.OutputInfoType.ImpTPD, ResultThreadField)
                    ' Reads from the open tpddoc, which is why Terminate waits until this worker's
                    ' completed handler.
                    Dim rco As Collection(Of TPDx.ResultContainer) = fileSetField.TPDxTemplate.Plantroom.RetrieveResults(tpddoc)
                    If ResultThreadField.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    'interpret BRUKL electric components here
                    current = "Interpretting results"
                    SendOutputMessage(current, HelperObjects.OutputInfoType.IntTPD, ResultThreadField)
                    ParseTPDResults(rco)
                    If ResultThreadField.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' Marked simulated only after the results were parsed without exception.
                    fileSetField.TPDxTemplate.HasSimulated = True

                    SendOutputMessage("Retrieving BRUKL information", HelperObjects.OutputInfoType.Info, Me.ResultThreadField)

                    ' Dictionary.Add throws on a repeated key, so each circuit object may appear
                    ' only once in Circuits.
                    Dim colBRUKLCircuitResults As New Dictionary(Of TPDx.BaseCircuit, System.Collections.ObjectModel.Collection(Of TPDx.ResultContainer))
                    For Each circuit As TPDx.BaseCircuit In fileSetField.TPDxTemplate.Plantroom.Circuits
                        Dim circuitresult As Collection(Of TPDx.ResultContainer) = circuit.RetrieveResults(tpddoc)
                        For Each res As TPDx.ResultContainer In circuitresult
                            ' Copies the circuit's monitoring flag onto every result, so
                            ' ParseTPDResults and the updates see it per result.
                            res.BRUKL_HVACMonitoring = circuit.BRUKL_HVACMonitoring
                        Next
                        colBRUKLCircuitResults.Add(circuit, circuitresult)
                    Next

                    Select Case BuildingType
                        Case GenBuildingType.Actual
                            current = "updating actual brukl/epc"
                            If projectField.Building.DoBuildingRegsCalcs Then
                                projectField.UpdateActualBRUKLDataFromTPD(tpddoc, colBRUKLCircuitResults)
                                ' Reads "FanCalc" from the application's per-user data registry
                                ' key, False when absent. The equivalent SFP calculation runs only
                                ' for the actual building, and only when building regulation
                                ' calculations run.
                                If CBool(Application.UserAppDataRegistry.GetValue("FanCalc", False)) Then projectField.Building.CalculateEquivalentSFP(tpddoc)
                            End If
                            If projectField.Building.DoEPCCalcs Then projectField.UpdateActualEPCDataFromTPD(tpddoc, colBRUKLCircuitResults)
                        Case GenBuildingType.Notional
                            current = "updating notional brukl/epc"
                            ' Notional and reference share the generic update methods and are told
                            ' apart by the epcAnalysis value.
                            If projectField.Building.DoBuildingRegsCalcs Then projectField.UpdateBRUKLDataFromTPD(epcAnalysis.Notional, tpddoc, colBRUKLCircuitResults)
                            If projectField.Building.DoEPCCalcs Then projectField.UpdateEPCDataFromTPD(epcAnalysis.Notional, tpddoc, colBRUKLCircuitResults)
                        Case GenBuildingType.Reference
                            current = "updating reference epc"
                            If projectField.Building.DoEPCCalcs Then projectField.UpdateEPCDataFromTPD(epcAnalysis.Reference, tpddoc, colBRUKLCircuitResults)
                    End Select

                    If ResultThreadField.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If
            End Select
        Catch ex As Exception
            ' The exception is logged and the worker ends as cancelled, so the completed handler
            ' takes the error path.
            SendOutputMessage("Failed at step: " & current & ", Error: " & ex.Message, HelperObjects.OutputInfoType.Err, ResultThreadField)
            e.Cancel = True
        End Try
    End Sub
    ''' <summary>
    ''' Cancellation here includes exceptions that DoWork turned into e.Cancel. On success,
    ''' Terminate releases tpddoc only now, after the results have been read.
    ''' </summary>
    Private Sub ResultThreadField_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles ResultThreadField.RunWorkerCompleted
        If e.Cancelled Then
            Terminate()
            OnError()
            NodeField.ParentForm.Errored()
            Exit Sub
        End If
        Terminate()
        CompleteTask()
    End Sub

    ''' <summary>
    ''' Called from both completed handlers and from WindowProc. It sets the progress image to 16,
    ''' one past the 0–15 scale used during work, and shows the tick. It then asks the parent form
    ''' to unqueue this task before calling its Run.
    ''' </summary>
    Public Sub CompleteTask()
        SetProgressBar(16)
        State = GenerationState.Completed
        SetState(HelperObjects.GenerationState.Completed)
        isRunningField = False
        isCompleteField = True
        NodeField.Image = NodeField.ParentForm.imgs.Images("tick")
        NodeField.ParentForm.UnQueueNext(Me.BuildingType, Me.TaskType, Me.SourceSet)
        NodeField.ParentForm.Run() 'required!!!!
    End Sub

    ''' <summary>
    ''' Rebuilds the file set's ResultSet from one simulation's results. Exceptions are rethrown
    ''' into ResultThreadField_DoWork, which ends the worker as cancelled.
    ''' </summary>
    Private Sub ParseTPDResults(ByVal results As Collection(Of TPDx.ResultContainer))

        Dim current As String = ""
        Try
            current = "Get first fuel source"
            Dim rs As ResultSet = fileSetField.ResultSet

            ' These lists are rebuilt entirely from the results below. Demand keeps only its
            ' equipment and lighting items.
            rs.Auxiliary.Clear()
            rs.Cooling.Clear()
            rs.DHW.Clear()
            rs.DisplacedElectricity.Clear()
            rs.Heating.Clear()
            rs.SolarPanel.Clear()

            ' Walks backwards so removing item i never shifts an item not yet visited. Example:
            ' [Lighting, Heating, Equipment] is checked at 2, 1, 0 and becomes [Lighting,
            ' Equipment].
            For i As Integer = rs.Demand.Count - 1 To 0 Step -1
                Dim di As DemandItem = rs.Demand(i)
                If Not (di.type = DemandType.Equipment Or di.type = DemandType.Lighting) Then rs.Demand.Remove(di)
            Next

            ' Lighting and equipment items are not rebuilt from results, so only their fuel source
            ' is reset to the plant room's grid electricity source.
            For Each li In rs.Lighting
                li.FuelSource = fileSetField.TPDxTemplate.Plantroom.GridSuppliedElectricitySource
            Next
            For Each li In rs.Equipment
                li.FuelSource = fileSetField.TPDxTemplate.Plantroom.GridSuppliedElectricitySource
            Next

            ' Each result becomes one ResultItem routed by its category. Categories not listed
            ' below are dropped.
            For Each result As TPDx.ResultContainer In results
                Dim ri As New ResultItem
                ri.HourlyValues = result.Values
                ri.FuelSource = result.FuelSource
                ri.SetObject(result.Obj)
                ri.HVACMonitoring = result.BRUKL_HVACMonitoring

                Select Case result.Type
                    Case TPDx.ResultCategoryType.BoilerDHWConsumption
                        rs.DHW.Add(ri)
                    Case TPDx.ResultCategoryType.BoilerHeatingConsumption
                        rs.Heating.Add(ri)
                    Case TPDx.ResultCategoryType.ChillerCoolingConsumption
                        rs.Cooling.Add(ri)
                    Case TPDx.ResultCategoryType.RACEvap_HEATING
                        rs.Heating.Add(ri)
                    Case TPDx.ResultCategoryType.RACEvap_CoolingSYSTEM
                        rs.Cooling.Add(ri)
                    Case TPDx.ResultCategoryType.HWGEN_DHWSTORAGE
                        rs.DHW.Add(ri)
                    Case TPDx.ResultCategoryType.ElecGroupDemand
                        ' The group name decides the routing. Example: "Zone Monitored Direct
                        ' Electric" goes to Heating as dhwgen with monitoring on, while any name
                        ' not ending in "Direct Electric" goes to Auxiliary.
                        Dim grp As TPDx.ElecGroup = result.Obj
                        Dim d As DemandItem
                        If grp.Name.EndsWith("Direct Electric") Then
                            d = New DemandItem(DemandType.Heating)
                            d.ComponentType = ResultComponentType.dhwgen
                            ri.ComponentType = ResultComponentType.dhwgen
                            If grp.Name.Contains("Monitored") Then ri.HVACMonitoring = True
                            rs.Heating.Add(ri)
                        Else
                            d = New DemandItem(DemandType.Auxiliary)
                            d.ComponentType = ResultComponentType.auxiliary
                            ri.ComponentType = ResultComponentType.auxiliary
                            rs.Auxiliary.Add(ri)
                        End If
                        ' Either branch also adds a demand item with the same hourly values.
                        d.HourlyValues = result.Values
                        rs.Demand.Add(d)
                    Case TPDx.ResultCategoryType.PLANTBOILER_GROUP
                        ri.ComponentType = ResultComponentType.gensystem
                        rs.Auxiliary.Add(ri)
                        Dim d As New DemandItem(DemandType.Auxiliary)
                        d.ComponentType = ResultComponentType.gensystem
                        d.HourlyValues = result.Values
                        rs.Demand.Add(d)
                    Case TPDx.ResultCategoryType.SOLARDRY_GROUP
                        ri.ComponentType = ResultComponentType.solardhw
                        rs.DisplacedElectricity.Add(ri)
                    Case TPDx.ResultCategoryType.PVGenerated
                        rs.SolarPanel.Add(ri)
                    Case TPDx.ResultCategoryType.SHWGenerated
                        ri.ComponentType = ResultComponentType.solarhw
                        rs.DisplacedElectricity.Add(ri)
                    Case TPDx.ResultCategoryType.TurbineGenerated
                        ri.ComponentType = ResultComponentType.Turbine
                        rs.DisplacedElectricity.Add(ri)

                    ' These categories add only a DemandItem. The ResultItem built above is not
                    ' stored.
                    Case TPDx.ResultCategoryType.HeatingDemand,
                        TPDx.ResultCategoryType.CoolingDemand,
                        TPDx.ResultCategoryType.CVHC_SOURCE

                        Dim dt As DemandType
                        Select Case result.Type
                            Case TPDx.ResultCategoryType.HeatingDemand
                                dt = DemandType.Heating
                            Case TPDx.ResultCategoryType.CoolingDemand
                                dt = DemandType.Cooling
                            Case TPDx.ResultCategoryType.CVHC_SOURCE
                                dt = DemandType.cvhc
                        End Select
                        ' The inner Select covers every value the outer Case admits, so dt is
                        ' always set here.
                        Dim d As New DemandItem(dt)
                        d.HourlyValues = result.Values
                        d.SetObject(result.Obj)
                        rs.Demand.Add(d)
                End Select
            Next

        Catch ex As Exception
            ' Logged and rethrown, so the caller does not carry on with a partly rebuilt ResultSet.
            SendOutputMessage("Failed on step:" & current & ", Error: " & ex.Message, HelperObjects.OutputInfoType.Err, ResultThreadField)
            Throw
        End Try
    End Sub

#End Region


    ' <summary>
    '   The CallWindowProc function passes message information to the specified window procedure.
    ' </summary>
    ' <remarks></remarks>
    <Runtime.InteropServices.DllImportAttribute("user32", EntryPoint:="CallWindowProcA", ExactSpelling:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function CallWindowProc( _
        ByVal lpPrevWndFunc As IntPtr, _
        ByVal hwnd As IntPtr, _
        ByVal Msg As IntPtr, _
        ByVal wParam As IntPtr, _
        ByVal lParam As IntPtr) As IntPtr
        ' Leave function empty - DllImport attribute forwards calls of 
        ' <see cref="CallWindowProc"/> to CallWindowProc in user32.dll
    End Function

    ''' <summary>
    ''' ANSI entry point whose new value is marshalled from a WindowProcDelegate to a function
    ''' pointer. The pointer stays callable only while the delegate object is referenced.
    ''' </summary>
    <Runtime.InteropServices.DllImportAttribute("user32", EntryPoint:="SetWindowLongPtrA", ExactSpelling:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function SetWindowLongPtrA( _
        ByVal hwnd As IntPtr, _
        ByVal nIndex As IntPtr, _
        ByVal dwNewLong As WindowProcDelegate) As IntPtr
        ' Leave function empty - DllImport attribute forwards calls 
        ' to SetWindowLongPtrA in user32.dll
    End Function
    ''' <summary>
    ''' Same signature as WindowProc, so myDelegate can refer to it.
    ''' </summary>
    Public Delegate Function WindowProcDelegate(ByVal hw As IntPtr, ByVal uMsg As IntPtr, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    Private Enum ResultCategory
        Unknown = 0
        Heating = 1
        Cooling = 2
        DHW = 3
        Lighting = 4
        Auxiliary = 5
        DispElec = 6
    End Enum


    ''' <summary>
    ''' These wParam values are compared in WindowProc's TBDSimulate branch for message 1025. They
    ''' are instance fields, not constants.
    ''' </summary>
    Dim SIMMSG_START As Integer = 0 ' wparam = 0, lparam = not used ' Starting simulation
    Dim SIMMSG_RANGE As Integer = 1 ' wparam = not used, lparam = range  ' Message indicates date range
    Dim SIMMSG_PRECOND As Integer = 2 ' wparam = 0=false,1=true, lparam = day number  ' Precon day (beginning of a simulation) 
    Dim SIMMSG_DAY As Integer = 3 ' wparam = 0=false,1=ture, lparam = day number  ' Actual Sim Day  0=precon
    Dim SIMMSG_SAVING As Integer = 4 ' wparam = not used, lparam = not used   ' Calculations complete, starting to save results to disk
    Dim SIMMSG_DONE As Integer = 5 ' wparam = not used, lparam = not used  ' All calculations are complete
    Dim SIMMSG_ERROR As Integer = 11 ' General simulation error - check system log (error 0x0B=11)
    Dim SIMMSG_CANCEL As Integer = 12 ' Simulation was cancelled with abortSimulation() or cancelSimulationNow() (error 0x0C=12)

    Const GWL_WNDPROC As Integer = -4
    ''' <summary>
    ''' Stops Hook from attaching a second WindowProc handler to a new interceptor.
    ''' </summary>
    Dim IsHooked As Boolean
    ''' <summary>
    ''' The procedure WindowProc forwards every message to through CallWindowProc while msgCtrl
    ''' exists.
    ''' </summary>
    Dim lpPrevWndProc As IntPtr
    ''' <summary>
    ''' Set by Hook to the interceptor's handle. It is passed to the engine calls, and WindowProc
    ''' ignores messages for any other handle.
    ''' </summary>
    Dim gHW As IntPtr
    ''' <summary>
    ''' A field reference keeps this delegate to WindowProc alive for as long as the object is, and
    ''' Hook returns it.
    ''' </summary>
    Private myDelegate As WindowProcDelegate = AddressOf WindowProc
    ''' <summary>
    ''' wParam values for message 1034 in the TBDGenerate branch. Only the first two produce an
    ''' event.
    ''' </summary>
    Dim MODCRTMSG_VALIDATINGFLOOR As Integer = 0
    Dim MODCRTMSG_CREATINGFLOOR As Integer = 1
    Dim MODCRTMSG_CHECKINGINTERSECTIONS As Integer = 2
    Dim MODCRTMSG_MERGINGFLOOR As Integer = 3

    ''' <summary>
    ''' Set by Run for TBDSimulate and read by PerformBuildingSimulation.
    ''' </summary>
    Dim tbdPath As String
    Dim tsdPath As String
    ''' <summary>
    ''' Created by Hook and disposed by Terminate or Dispose. While it exists, WindowProc forwards
    ''' messages.
    ''' </summary>
    Private msgCtrl As Form
    Private interceptor As EDSL.Controls.WinMessageInterceptor
    ''' <summary>
    ''' COM documents opened by the simulation methods. Terminate releases both and sets them to
    ''' Nothing.
    ''' </summary>
    Dim tbddoc As TBD.TBDDocument
    Dim tpddoc As TPD.TPDDoc
    Dim tpdxGenerationObject As TPDx.TPDCreationObject
    ''' <summary>
    ''' Progress counters for TPDGenerate, reset in DoWork and advanced in WindowProc.
    ''' </summary>
    Dim curcount As Integer
    Dim maxcount As Integer
    ''' <summary>
    ''' Set by PerformSystemsSimulation when it stops before the simulation starts. DoWork turns
    ''' this into "failed".
    ''' </summary>
    Dim tpdSimFailed As Boolean

    ''' <summary>
    ''' Receives engine messages and handles them according to TaskType. It logs task events,
    ''' updates state and progress, and ends the task on done, error or cancel messages. The bIs
    ''' flags make each stage event appear once per object.
    ''' </summary>
    Function WindowProc(ByVal hw As IntPtr, ByVal uMsg As IntPtr, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        Try
            ' Messages for other handles are answered with 0 and not forwarded.
            If hw <> gHW Then Return 0
            Select Case Me.TaskType
                Case GenerationTask.TBDGenerate
                    Select Case uMsg
                        ' wParam chooses the stage event. Values other than the two handled log
                        ' nothing.
                        Case 1034
                            Dim _canceled As Boolean = TheThread.CancellationPending
                            Select Case wParam
                                Case MODCRTMSG_VALIDATINGFLOOR
                                    If Not bIsValFloorT3D Then
                                        AddTaskEvent("Validating floors", 9)
                                        bIsValFloorT3D = True
                                    End If
                                Case MODCRTMSG_CREATINGFLOOR
                                    If Not bIsCrtFloorT3D Then
                                        AddTaskEvent("Creating floors", 9)
                                        bIsCrtFloorT3D = True
                                    End If
                            End Select
                        Case 1035
                            If Not bIsExportT3D Then
                                AddTaskEvent("Exporting to TBD", 9)
                                bIsExportT3D = True
                            End If
                        Case 1036
                            If Not bIsCalcShadT3D Then
                                AddTaskEvent("Calcuating shading data", 10)
                                bIsCalcShadT3D = True
                            End If
                            ' lParam is shown as the shading day number.
                            SetState($"Shading day {lParam}")
                        ' Messages 1074 to 1076 only change the node state. TBDGenerate still
                        ' finishes in ThreadField's completed handler.
                        Case 1074
                            AddTaskEvent("Export complete", 7)
                            SetState(HelperObjects.GenerationState.InProgress)
                        Case 1075
                            AddTaskEvent("Export cancelled", 2)
                            SetState(HelperObjects.GenerationState.Cancelled)
                        Case 1076
                            Select Case wParam
                                Case 0
                                    AddTaskEvent("Export failed", 2)
                                Case 1
                                    AddTaskEvent("Export failed - cannot create 3D model", 2)
                                Case 2
                                    AddTaskEvent("Export failed - cannot access TBD file", 2)
                                Case 3
                                    AddTaskEvent("Export failed - error in 3D model", 2)
                            End Select
                            SetState(HelperObjects.GenerationState.Errored)
                    End Select
                Case GenerationTask.TBDSimulate
                    If uMsg = 1025 Then
                        ' Cancellation pending on the worker is passed to the engine from here, on
                        ' each progress message.
                        If TheThread.CancellationPending Then CancelTBDSimulation()
                        Select Case wParam
                            Case SIMMSG_START
                                ' Resetting bIsPrecon lets a new simulation log "Preconditioning"
                                ' again.
                                bIsPrecon = False
                                SetState("Starting...")
                            Case SIMMSG_RANGE
                            Case SIMMSG_PRECOND
                                If Not bIsPrecon Then
                                    AddTaskEvent("Preconditioning", 9)
                                    bIsPrecon = True
                                End If
                                SetState("Precon " & lParam.ToString)
                            Case SIMMSG_DAY
                                If Not bIsSimTBD Then
                                    AddTaskEvent("Simulating", 10)
                                    bIsSimTBD = True
                                End If
                                SetState("Day " & lParam.ToString)
                                ' Progress updates only on days divisible by 23. Example: day 184
                                ' gives 184 / 365 × 15 ≈ 7.56, which becomes 8.
                                If lParam.ToInt32 Mod 23 = 0 Then
                                    SetProgressBar((lParam.ToInt32 / 365) * 15)
                                End If
                            Case SIMMSG_SAVING
                                AddTaskEvent("Saving", 6)
                                SetState("Saving...")
                            Case SIMMSG_DONE
                                ' tbddoc is released before CompleteTask starts the parent form's
                                ' next run.
                                Terminate()
                                AddTaskEvent("Simulation complete", 7)
                                CompleteTask()
                            ' Error and cancel both release the documents, mark the task errored
                            ' and notify the form.
                            Case SIMMSG_ERROR
                                Terminate()
                                AddTaskEvent("Error. Open the TBD and attempt simulation for more detail.", 2)
                                OnError()
                                NodeField.ParentForm.Errored()
                            Case SIMMSG_CANCEL
                                AddTaskEvent("Cancelled", 2)
                                Terminate()
                                OnError()
                                NodeField.ParentForm.Errored()
                        End Select
                    End If
                Case GenerationTask.TPDGenerate
                    Select Case uMsg
                        ' Systems model creation stages, reported in wParam.
                        Case 1126
                            Select Case wParam
                                Case 0
                                    SetState("Starting...")
                                    AddTaskEvent("Importing results", 12)
                                Case 1
                                    SetState("Opening TSD...")
                                Case 2
                                Case 3
                                    SetState("Opening TBD...")
                                Case 4
                                    AddTaskEvent("Importing zones", 13)
                                    SetState("Importing TBD Zones...")
                                Case 5
                                    AddTaskEvent("Importing calendar", 14)
                                    SetState("Importing TBD Calendar...")
                                Case 6
                                    AddTaskEvent("Importing design days", 15)
                                    SetState("Importing TBD Design Days...")
                                Case 7
                                    ' wParam 7 moves the creation object on to importing the TSDs.
                                    tpdxGenerationObject.TSDImport()
                                ' 11 and 12 only mark the task errored, without Terminate or
                                ' notifying the form.
                                Case 11
                                    OnError()
                                Case 12
                                    OnError()
                            End Select
                        Case 1337
                            Select Case wParam
                                Case 1000
                                    Console.WriteLine("Starting")
                                    SetState(HelperObjects.GenerationState.InProgress)
                                Case 1002
                                    Console.WriteLine("Importing TSDs")
                                    ' Example: with maxcount 23, the first TSD gives 5 / 23 × 15 ≈
                                    ' 3.26, which becomes 3.
                                    curcount += 5
                                    SetProgressBar((curcount / maxcount) * 15)
                                Case 1003
                                Case 1004
                                    If Not bSys Then
                                        AddTaskEvent("Generating systems", 13)
                                        bSys = True
                                    End If
                                    Console.WriteLine("Setting up System")
                                    curcount += 1
                                    SetProgressBar((curcount / maxcount) * 15)
                                Case 1005
                                    AddTaskEvent("Saving", 6)
                                    Console.WriteLine("Saving")
                                Case 1006
                                    ' lParam -1 ends TPDGenerate as errored. Any other value
                                    ' completes it.
                                    If lParam = -1 Then
                                        OnError()
                                        Terminate()
                                        NodeField.ParentForm.Errored()
                                    Else
                                        Terminate()
                                        CompleteTask()
                                        AddTaskEvent("Complete", 7)
                                        Console.WriteLine("Complete")
                                    End If
                            End Select
                    End Select
                Case GenerationTask.TPDSimulate
                    If uMsg = 1125 Then
                        ' Cancellation pending on the worker is passed to the systems engine on
                        ' each message.
                        If TheThread.CancellationPending Then CancelTPDSimulation()
                        Select Case wParam
                            Case 0
                                SetState("Creating File...")
                            Case 1
                            Case 2
                                SetState("Loading Required Data...")
                            Case 3
                            Case 4
                                ' From now on, wParam 7 counts simulated days and moves the
                                ' progress bar. Before this it shows sizing days.
                                bIsSimTPD = True
                                AddTaskEvent("Simulating", 10)
                                SetState("Commencing Simulation...")
                            Case 5
                                AddTaskEvent("Sizing", 16)
                                SetState("Sizing...")
                            Case 6
                            Case 7
                                Dim sday As String
                                ' lParam is an hour count. Example: 4380 gives 182.5 days, which
                                ' Math.Round rounds to even as 182. The progress is 4380 / 8760 ×
                                ' 15 = 7.5, which becomes 8.
                                Dim _rounded As Double = Math.Round(lParam.ToInt32 / 24)
                                sday = _rounded.ToString
                                If Not bIsSimTPD Then
                                    SetState("Sizing Day " & sday)
                                Else
                                    SetState("Simulating Day " & sday)
                                    SetProgressBar((lParam.ToInt32 / 8760) * 15)
                                End If
                            Case 8
                                ' The results are saved to the file and then read on
                                ' ResultThreadField, whose completed handler finishes the task.
                                tpddoc.Save()
                                ResultThreadField.RunWorkerAsync()
                            Case 9
                            Case 10
                            ' Both values take the error path.
                            Case 11, 13
                                Dim errnum As String = CStr(CInt(lParam))
                                AddTaskEvent("Error. Open TPD and attempt simulate for more detail.", 2)
                                Terminate()
                                OnError()
                                NodeField.ParentForm.Errored()
                            Case 12
                                AddTaskEvent("Cancelled", 2)
                                Terminate()
                                OnError()
                                NodeField.ParentForm.Errored()
                        End Select
                    End If
            End Select
            Dim result As Integer = 0
            ' Forwarding stops once Terminate has cleared msgCtrl, and the message then returns 0. A
            ' failed pass-on is not the task's error.
            If msgCtrl IsNot Nothing Then
                Try : result = CallWindowProc(lpPrevWndProc, hw, uMsg, wParam, lParam) : Catch : End Try
            End If
            Return result
        Catch ex As Exception
            If IsRunning Then
                AddTaskEvent("Error: " & ex.Message, 2)
                Terminate()
                OnError()
                NodeField.ParentForm.Errored()
            End If
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Opens the TBD file read-only and runs the building simulation with gHW, so progress reaches
    ''' WindowProc. It then rebuilds the building set's TSD list. It returns False on cancellation,
    ''' inaccessible file or failed simulate, and DoWork turns that into "failed".
    ''' </summary>
    Private Function PerformBuildingSimulation() As Boolean
        tbddoc = Nothing
        Retry.RetryAction(Sub() tbddoc = New TBD.TBDDocument, 5, 100)

        ' Each cancellation check releases the COM object before returning.
        If TheThread.CancellationPending Then
            FileAccess.ClearCOMObject(tbddoc)
            tbddoc = Nothing
            Return False
        End If

        ' Checks the file can be opened read-only before the engine opens it.
        If Not FileAccess.TryOpenFileReadOnly(tbdPath, False) Then
            Terminate()
            SetState(HelperObjects.GenerationState.Errored)
            Return False
        End If

        tbddoc.openReadOnly(tbdPath)

        If TheThread.CancellationPending Then
            FileAccess.ClearCOMObject(tbddoc)
            tbddoc = Nothing
            Return False
        End If

        ' Cleared before simulating, so a failed simulation leaves the list empty.
        buildingSetField.TSDFiles.Clear()

        ' Days 1 to 365, matching the 365-day progress scale in WindowProc.
        If tbddoc.simulate(1, 365, 0, -1, 0, 0, tsdPath, -1, gHW) Then

            ' With zero or one output group there is one TSD file. Example: 3 groups with tsdPath
            ' "b.tsd" give "b 1.tsd", "b 2.tsd" and "b 3.tsd".
            If buildingSetField.SourceSet.NumberOutputGroups = 0 Or buildingSetField.SourceSet.NumberOutputGroups = 1 Then
                Dim fd As New FileDetails
                fd.FilePath = tsdPath
                fd.LastModified = IO.File.GetLastWriteTime(fd.FilePath)
                buildingSetField.TSDFiles.Add(fd)
            Else
                For i As Integer = 1 To buildingSetField.SourceSet.NumberOutputGroups

                    Dim fd As New FileDetails
                    Dim s As String = tsdPath
                    s = s.Replace(".tsd", " " & i & ".tsd")
                    fd.FilePath = s
                    fd.LastModified = IO.File.GetLastWriteTime(fd.FilePath)

                    buildingSetField.TSDFiles.Add(fd)

                Next
            End If

        Else
            Terminate()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Opens the TPD file and starts the plant room simulation with gHW. After this, progress,
    ''' errors and completion arrive through WindowProc.
    ''' </summary>
    Private Sub PerformSystemsSimulation()
        Dim path As String = fileSetField.TPDFile.FilePath
        tpdSimFailed = False

        If Not FileAccess.TryOpenFile(path) Then
            Terminate()
            SetState(HelperObjects.GenerationState.Errored)
            tpdSimFailed = True
            Exit Sub
        End If

        tpddoc = New TPD.TPDDoc
        tpddoc.Open(path)

        ' State goes to Cancelled, but tpdSimFailed makes DoWork call OnError, which then sets
        ' Errored.
        If TheThread.CancellationPending Then
            Terminate()
            SetState(HelperObjects.GenerationState.Cancelled)
            tpdSimFailed = True
            Exit Sub
        End If
        ' Plant room 1 over hours 1 to 8760, matching the 8760-hour progress scale in WindowProc.
        tpddoc.EnergyCentre.GetPlantRoom(1).SimulateEx(1, 8760, 0, tpddoc.EnergyCentre.ExternalPollutant.Value, 10, 9, 0, gHW)

    End Sub

    ''' <summary>
    ''' Called from WindowProc when cancellation is pending, so tbddoc must still be open.
    ''' </summary>
    Public Sub CancelTBDSimulation()
        tbddoc.cancelSimulationNow()
    End Sub
    Public Sub CancelTPDSimulation()
        tpddoc.SetCancelSimulation()
    End Sub

    ''' <summary>
    ''' Releases both engine documents even when only one was opened. Disposing msgCtrl also stops
    ''' WindowProc forwarding messages.
    ''' </summary>
    Private Sub Terminate()
        FileAccess.ClearCOMObject(tbddoc)
        FileAccess.ClearCOMObject(tpddoc)
        tbddoc = Nothing
        tpddoc = Nothing
        If msgCtrl IsNot Nothing Then
            msgCtrl.Dispose()
            msgCtrl.Close()
            msgCtrl = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Once-per-object flags for stage events in WindowProc. Only bIsPrecon is reset, by
    ''' SIMMSG_START.
    ''' </summary>
    Dim bIsValFloorT3D As Boolean = False
    Dim bIsCrtFloorT3D As Boolean = False
    Dim bIsChkFloorT3D As Boolean = False
    Dim bIsMrgFloorT3D As Boolean = False
    Dim bIsCalcShadT3D As Boolean = False
    Dim bIsExportT3D As Boolean = False
    Dim bIsPrecon As Boolean = False
    Dim bIsSimTBD As Boolean = False
    Dim bIsSimTPD As Boolean = False
    Dim bSys As Boolean = False

    ''' <summary>
    ''' Creates the hidden window whose handle gHW is given to the engines. IsHooked is only ever
    ''' set here, so WindowProc is joined to it at most once per object.
    ''' </summary>
    Public Function Hook() As WindowProcDelegate

        ' While this form exists, WindowProc forwards messages.
        msgCtrl = New Form
        ' The engines' messages reach WindowProc through a managed message window (no user32 hook).
        interceptor = New EDSL.Controls.WinMessageInterceptor
        ' Every engine call receives this handle, and WindowProc compares against it.
        gHW = interceptor.Handle

        If IsHooked Then
            Console.WriteLine("Already hooked.")
        Else
            ' Converts each received Message into WindowProc's arguments. WindowProc's return
            ' value is not used.
            AddHandler interceptor.WindowMessageReceived, Sub(m) WindowProc(m.HWnd, New IntPtr(m.Msg), m.WParam, m.LParam)
            IsHooked = True
        End If

        Return Me.myDelegate

    End Function

End Class
