' Runs one step of a building-regulations generation pipeline for one building type (actual,
' notional or reference) and reports its progress and outcome to a tree node and that node's
' parent form. Run chooses the file set and file paths, then starts a BackgroundWorker whose
' DoWork dispatches on the task type and passes messages back through ReportProgress. The
' simulation and TPD engines report through window messages sent to the handle created by Hook,
' and WindowProc finishes those tasks itself. For a TPD simulation, the save message starts a
' second worker that parses the results into the file set's ResultSet. Every successful path ends
' in CompleteTask, which asks the parent form to unqueue this step and run the next one; failures
' go through OnError and the form's Errored.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports System.Threading
Imports EDSL.Controls
Imports TBD
Imports TPD
Imports UKBRStudio2021.HelperObjects
Imports UKBRData2021
Imports CircType = UKBRData2021.ResultComponentType
Imports TPDx2021

''' <summary>
''' One instance covers one task, one building type and one source set; gHW must be set by Hook
''' before any engine call in Run's worker can notify this object.
''' </summary>
Public Class generationObject
#Region "Declare Variables"

    ''' <summary>
    ''' The owning tree node holds the visible state: State reads it and every SetState overload
    ''' writes to it, so this object keeps no state value of its own.
    ''' </summary>
    Private NodeField As generationNode
    Private TaskField As GenerationTask
    Private BuildingTypeField As GenBuildingType

    ''' <summary>
    ''' fileSetField is assigned only in Run, from the project's current run and chosen by building
    ''' type; every task reads or writes that file set afterwards.
    ''' </summary>
    Private projectField As Project
    Private buildingSetField As BuildingSet
    Private fileSetField As UKBRData2021.FileSet
    Private PrereqField As Integer
    ''' <summary>
    ''' isAbortedField is set by Abort while running and by OnError. Run exits at once when it is
    ''' set, so an errored or aborted object cannot be restarted.
    ''' </summary>
    Private isRunningField As Boolean
    Private isCompleteField As Boolean
    Private isAbortedField As Boolean

    ''' <summary>
    ''' Only the second constructor sets sourceSetField. TBD generation, simulation lookup and
    ''' AddTaskEvent all read it; it is Nothing when another constructor was used.
    ''' </summary>
    Private sourceSetField As UKBRData2021.SourceSet
    Private rptGen As pnlReports

    Private lastErrorField As Exception

    Private sourceSetColField As Collection(Of UKBRData2021.SourceSet)

    ''' <summary>
    ''' Created during TPD generation and kept so that Abort can call AbortTask and WindowProc can
    ''' call TSDImport while the engine runs.
    ''' </summary>
    Private tpdxGenerationObject As TPDCreationObject
    ''' <summary>
    ''' Written only by PerformSystemsSimulation and read right after that call in DoWork to decide
    ''' the TPD simulation's success.
    ''' </summary>
    Private tpdSimFailed As Boolean

#End Region

#Region " Component Linking "

    ''' <summary>
    ''' ThreadField runs the task itself. ResultThreadField runs only after a TPD simulation has
    ''' saved, to read and interpret results. Both report through the same ProgressChanged handler.
    ''' </summary>
    Private WithEvents ThreadField As New BackgroundWorker
    Private WithEvents ResultThreadField As New BackgroundWorker

    Private ReadOnly Property TheThread() As BackgroundWorker
        Get
            Return ThreadField
        End Get
    End Property

#End Region



    ''' <summary>
    ''' Closes and releases only the hidden message form; Terminate is what also releases the TBD
    ''' and TPD documents.
    ''' </summary>
    Public Sub Dispose()

        If msgCtrl IsNot Nothing Then
            msgCtrl.Dispose()
            msgCtrl.Close()
            msgCtrl = Nothing
        End If



    End Sub

    Private Enum ResultCategory
        Unknown = 0
        Heating = 1
        Cooling = 2
        DHW = 3
        Lighting = 4
        Auxiliary = 5
        DispElec = 6
    End Enum

    Public Property PreReq() As Integer
        Get
            Return PrereqField
        End Get
        Set(value As Integer)
            PrereqField = value
        End Set
    End Property

    ''' <summary>
    ''' Packs the text and its type into a 1-based VB Collection and reports it with progress value
    ''' -1, which ThreadField_ProgressChanged recognises as a task event rather than a bar level.
    ''' The worker passed in must have WorkerReportsProgress set, which every constructor does for
    ''' both workers.
    ''' </summary>
    Private Sub SendOutputMessage(msg As String, type As OutputInfoType, _thread As BackgroundWorker)
        Dim msgData As New Collection
        msgData.Add(msg)
        msgData.Add(type)
        _thread.ReportProgress(-1, msgData)
    End Sub


    Public ReadOnly Property SourceSet() As UKBRData2021.SourceSet
        Get
            Return sourceSetField
        End Get
    End Property
    Public ReadOnly Property SourceSets() As Collection(Of UKBRData2021.SourceSet)
        Get
            Return sourceSetColField
        End Get
    End Property

    ''' <summary>
    ''' All three constructors enable progress reporting and cancellation on both workers:
    ''' ReportProgress throws without the first, and CancelAsync in Abort throws without the second.
    ''' This form leaves both source-set fields Nothing.
    ''' </summary>
    Public Sub New(parentNode As generationNode, pre As Integer, project As Project, task As GenerationTask, buildingtype As GenBuildingType, _rptGen As pnlReports)
        MyBase.New()

        NodeField = parentNode
        TaskField = task
        BuildingTypeField = buildingtype
        PrereqField = pre
        projectField = project
        rptGen = _rptGen

        TheThread.WorkerReportsProgress = True
        TheThread.WorkerSupportsCancellation = True
        ResultThreadField.WorkerReportsProgress = True
        ResultThreadField.WorkerSupportsCancellation = True
    End Sub

    ''' <summary>
    ''' Takes a single source set, which Run uses to find the matching building set for a TBD
    ''' simulation and DoWork passes to the TBD generate calls.
    ''' </summary>
    Public Sub New(parentNode As generationNode, pre As Integer, project As Project, task As GenerationTask, buildingtype As GenBuildingType, src As UKBRData2021.SourceSet, _rptGen As pnlReports)
        MyBase.New()

        NodeField = parentNode
        TaskField = task
        BuildingTypeField = buildingtype
        PrereqField = pre
        projectField = project
        sourceSetField = src
        rptGen = _rptGen

        TheThread.WorkerReportsProgress = True
        TheThread.WorkerSupportsCancellation = True
        ResultThreadField.WorkerReportsProgress = True
        ResultThreadField.WorkerSupportsCancellation = True
    End Sub

    ''' <summary>
    ''' Takes a collection of source sets, which is exposed only through SourceSets; SourceSet stays
    ''' Nothing, so task events from this object carry no source set.
    ''' </summary>
    Public Sub New(parentNode As generationNode, pre As Integer, project As Project, task As GenerationTask, buildingtype As GenBuildingType, srcCol As Collection(Of UKBRData2021.SourceSet), _rptGen As pnlReports)
        MyBase.New()

        NodeField = parentNode
        TaskField = task
        BuildingTypeField = buildingtype
        PrereqField = pre
        projectField = project
        sourceSetColField = srcCol
        rptGen = _rptGen

        TheThread.WorkerReportsProgress = True
        TheThread.WorkerSupportsCancellation = True
        ResultThreadField.WorkerReportsProgress = True
        ResultThreadField.WorkerSupportsCancellation = True
    End Sub


    ''' <summary>
    ''' Forwards to the node; DoWork's progress value -10 reaches here with the error id and
    ''' lastErrorField as details.
    ''' </summary>
    Public Sub ShowError(errorID As Integer, Optional ByRef details As Exception = Nothing)
        NodeField.ShowError(errorID, details)
    End Sub

    ''' <summary>
    ''' While running, flags the abort and requests cancellation of both workers and the TPDx task.
    ''' The engines notice only when WindowProc next checks CancellationPending. When not running,
    ''' the node is marked Cancelled unless already Completed, but isAbortedField is left False, so
    ''' a later Run still proceeds.
    ''' </summary>
    Public Sub Abort()
        If IsRunning Then
            isAbortedField = True
            TheThread.CancelAsync()
            ResultThreadField.CancelAsync()
            If tpdxGenerationObject IsNot Nothing Then
                tpdxGenerationObject.AbortTask()
            End If
        Else
            If State <> GenerationState.Completed Then
                SetState(GenerationState.Cancelled)
            End If
        End If
    End Sub

    Public Property State() As GenerationState
        Get
            Return NodeField.StateEnum
        End Get
        Set(value As GenerationState)
            SetState(value)
        End Set
    End Property

    Public ReadOnly Property TaskType() As GenerationTask
        Get
            Return TaskField
        End Get
    End Property


    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return isRunningField
        End Get
    End Property

    Public ReadOnly Property IsComplete() As Boolean
        Get
            Return isCompleteField
        End Get
    End Property

    Private ReadOnly Property IsAborted() As Boolean
        Get
            Return isAbortedField
        End Get
    End Property

    Public ReadOnly Property BuildingType() As GenBuildingType
        Get
            Return BuildingTypeField
        End Get
    End Property

    ''' <summary>
    ''' Sets one of the fixed states on the node; the String overload below shows free text such as
    ''' "Day 12" instead.
    ''' </summary>
    Private Sub SetState(state As GenerationState)
        NodeField.SetState(state)
    End Sub

    Private Sub SetState(message As String)
        NodeField.SetCustomState(message)
    End Sub

    ''' <summary>
    ''' Bar indices run from 0 to 15 for progress, and CompleteTask sets 16. For example, TBD day
    ''' 184 gives CInt(184 / 365 * 15) = CInt(7.56) = 8.
    ''' </summary>
    Private Sub SetProgressBar(index As Integer)
        NodeField.SetProgImgIndex(index)
    End Sub

    ''' <summary>
    ''' Needs Hook to have run first so that gHW is valid. It selects the file set and paths on the
    ''' calling thread and then starts ThreadField, and RunWorkerAsync throws if that worker is
    ''' still busy.
    ''' </summary>
    Public Sub Run()
        If IsAborted Then Exit Sub
        ' set start parameters
        isRunningField = True
        SetState(GenerationState.InProgress)

        '/////// Set file set ////////
        Select Case BuildingType
            ' A building type outside these three cases leaves fileSetField unchanged, and it is
            ' Nothing on an object's first run.
            Case GenBuildingType.Actual
                fileSetField = projectField.CurrentRun.ActualFileSet
            Case GenBuildingType.Notional
                fileSetField = projectField.CurrentRun.NotionalFileSet
            Case GenBuildingType.Reference
                fileSetField = projectField.CurrentRun.ReferenceFileSet
        End Select

        '/////// Set buildingset and appropriate paths ////////
        Select Case TaskType
            Case GenerationTask.TBDSimulate
                ' Matches by reference (Is), so the building set must hold this same SourceSet
                ' instance. If none matches, tbdPathField and tsdPath stay as before and the
                ' simulation later fails to open the file.
                For Each b As UKBRData2021.BuildingSet In fileSetField.BuildingSet
                    If b.SourceSet Is sourceSetField Then
                        buildingSetField = b
                        tbdPathField = b.TBDFile.FilePath
                        ' String.Replace is case-sensitive and replaces every occurrence:
                        ' "Run1\Actual.tbd" becomes "Run1\Actual.tsd", but "Actual.TBD" is left
                        ' unchanged.
                        tsdPath = tbdPathField.Replace(".tbd", ".tsd")
                        Exit For
                    End If
                Next
            Case GenerationTask.TPDGenerate
                ' The TPD path is the first building set's TBD path with ".tbd" replaced by ".tpd".
                Dim path As String = fileSetField.BuildingSet.First.TBDFile.FilePath.Replace(".tbd", ".tpd")
                ' Writing the path here lets tpdPath and PerformSystemsSimulation find the same
                ' file later through fileSetField.TPDFile.
                fileSetField.TPDFile.FilePath = path
        End Select


        ' run it
        TheThread.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Marks the node Errored and sets all three flags. Setting isAbortedField stops
    ''' RunWorkerCompleted from completing the task and stops Run from restarting it.
    ''' </summary>
    Private Sub OnError()
        SetState(GenerationState.Errored)

        isRunningField = False
        isCompleteField = True
        isAbortedField = True

    End Sub

    ''' <summary>
    ''' Runs on a pool thread. Each case sets success, and the final If turns it into e.Result
    ''' "success" or "failed" for ThreadField_RunWorkerCompleted. Only TBDGenerate, TBDResults and
    ''' GenDoc complete there; the other tasks finish from WindowProc or ResultThreadField.
    ''' </summary>
    Private Sub ThreadField_DoWork(sender As Object, e As DoWorkEventArgs) Handles ThreadField.DoWork

        Dim success As Boolean = True
        SendOutputMessage("Starting", OutputInfoType.Start, ThreadField)

        Select Case TaskType
            Case GenerationTask.TBDGenerate
                Select Case BuildingType

                    Case GenBuildingType.Actual
                        ' Each generate call receives the worker so that it can report progress
                        ' itself; its Boolean result decides success.
                        success = projectField.Building.GenerateActual(sourceSetField, TheThread, Nothing) ' prepare the tbd

                    Case GenBuildingType.Notional
                        success = projectField.Building.GenerateNotional(sourceSetField, TheThread, gHW, Nothing, Nothing, False) ' prepare the tbd
                    Case GenBuildingType.Reference
                        success = projectField.Building.GenerateReference(sourceSetField, TheThread) ' prepare the tbd
                End Select
                If success = False Then
                    ' Kept so that a progress report of -10 can show the building's exception
                    ' through ShowError.
                    lastErrorField = projectField.Building.LastException
                End If

            Case GenerationTask.TBDSimulate
                ' Returning from PerformBuildingSimulation does not complete the task: completion
                ' or failure arrives later as WindowProc handles the simulation messages.
                If Not PerformBuildingSimulation() Then success = False

            Case GenerationTask.TBDResults

                ' import tsd data
                SendOutputMessage("Retrieving TSD data", OutputInfoType.ImpTSD, ThreadField)
                fileSetField.RetrieveTSDData(ThreadField)

                ' create directory for outputs
                If BuildingType = GenBuildingType.Actual Then ' 15/02/11 added, to solve the problem when solar gain check does not produce 2 pdfs.
                    ' Only the actual building produces the report exports. Each one is written
                    ' under the run's Reports folder, which is created first if it is missing, and
                    ' each Export call receives a path without an extension plus the format as a
                    ' separate argument.
                    Dim rs As UKBRData2021.Run = fileSetField.ParentRun
                    If Not IO.Directory.Exists(IO.Path.Combine(rs.RunDirectory, "Reports")) Then IO.Directory.CreateDirectory(IO.Path.Combine(rs.RunDirectory, "Reports"))

                    ' Create the reports, put in folder. Use Actual because TP5A will work codewise
                    SendOutputMessage("Creating Solar Gain Check Documents", OutputInfoType.ImpTSD, ThreadField)
                    rptGen.Export(ReportType.TBDResults, 30, rs.Parent, IO.Path.Combine(rs.RunDirectory, "Reports", "Solar Gain Check"), "pdf")
                    rptGen.Export(ReportType.TBDResults, 30, rs.Parent, IO.Path.Combine(rs.RunDirectory, "Reports", "Solar Gain Check"), "xls")

                    SendOutputMessage("Creating Input Summary", OutputInfoType.ImpTSD, ThreadField)
                    rptGen.Export(ReportType.TBDResults, -1, rs.Parent, IO.Path.Combine(rs.RunDirectory, "Reports", "Input Summary"), "pdf")

                    SendOutputMessage("Creating System and Plant Summary", OutputInfoType.ImpTSD, ThreadField)
                    rptGen.Export(ReportType.TBDResults, -2, rs.Parent, IO.Path.Combine(rs.RunDirectory, "Reports", "System and Plant Summary"), "pdf")

                    SendOutputMessage("Creating Zone and System Assignment Summary", OutputInfoType.ImpTSD, ThreadField)
                    rptGen.Export(ReportType.TBDResults, -3, rs.Parent, IO.Path.Combine(rs.RunDirectory, "Reports", "Zone and System Assignment"), "pdf")

                End If

                If ResultThreadField.CancellationPending Then e.Cancel = True

            Case GenerationTask.TPDGenerate
                Dim tpdxDoc As Model = Nothing

                SendOutputMessage("Sizing flowrates", OutputInfoType.ImpTSD, ThreadField)

                ' set up the tpd
                Select Case BuildingType
                    Case GenBuildingType.Actual
                        ' Only the actual model is also written to disk before use; the notional
                        ' and reference models are prepared in memory only.
                        tpdxDoc = projectField.Building.PrepareActualTPDx(fileSetField, ThreadField)

                        'Export a copy of the unused TPDx file incase it is needed for testing / debugging
                        Dim rs As UKBRData2021.Run = fileSetField.ParentRun
                        ' The file sits in the run directory and is named after it: a run
                        ' directory name "Run3" gives "Run3_actual.tpdx2021".
                        Dim strPath As String = IO.Path.Combine(rs.RunDirectory, rs.GetRunDirectoryName & "_actual.tpdx2021")
                        tpdxDoc.ExportTPDxModel(strPath, tpdxDoc)

                    Case GenBuildingType.Notional
                        tpdxDoc = projectField.Building.PrepareNotionalTPDx(fileSetField, ThreadField, Nothing)

                    Case GenBuildingType.Reference
                        tpdxDoc = projectField.Building.PrepareReferenceTPDx(fileSetField, ThreadField)

                End Select
                ' ** Check if cancel button has been clicked ***
                If ThreadField.CancellationPending = True Then
                    success = False
                    Exit Select
                End If

                ' Three flags summarise the systems against the project's SHELL_AND_CORE answer.
                ' hasShell is set when the answer is "YES" and a system's assumed type is Core.
                ' hasCore is set when the answer is "NO" and a system is Shell. hasNoShell stays
                ' True unless the answer is "YES" and some system is Core or CoreShell.
                Dim hasShell As Boolean = False
                Dim hasCore As Boolean = False
                Dim hasNoShell As Boolean = True
                For Each h As TPDx2021.HVACSystem In projectField.Building.TPDxSource.Systems
                    If h Is Nothing = False Then
                        Dim thisSystem As BRUKL_System = CType(h.RegsObject, BRUKL_System)
                        If projectField.BRUKLData.Compliance.SHELL_AND_CORE = "YES" And thisSystem.ShellAssumed.Type = ShellAssumedType.Core Then
                            hasShell = True
                        ElseIf projectField.BRUKLData.Compliance.SHELL_AND_CORE = "NO" And thisSystem.ShellAssumed.Type = ShellAssumedType.Shell Then
                            hasCore = True
                        End If

                        If projectField.BRUKLData.Compliance.SHELL_AND_CORE = "YES" AndAlso (thisSystem.ShellAssumed.Type = ShellAssumedType.Core Or thisSystem.ShellAssumed.Type = ShellAssumedType.CoreShell) Then
                            hasNoShell = False
                        End If
                    End If

                Next

                ' hasShell fails the task, hasCore only posts a warning and keeps success, and an
                ' as-built shell-and-core building fails when hasNoShell holds. For example,
                ' answer "YES", stage AsBuilt and two Shell systems leave hasShell False and
                ' hasNoShell True, so the task fails.
                If hasShell = True Then
                    SendOutputMessage("Building is defined as Shell and Core but one or more systems are defined as N/A. This is not permitted.", OutputInfoType.Err, ThreadField)
                    success = False : Exit Select
                Else
                    If hasCore = True Then
                        SendOutputMessage("Building is not defined as Shell and Core but one or more systems are defined as shell. This setting will have no effect.", OutputInfoType.Err, ThreadField)
                    End If
                    If projectField.BRUKLData.Compliance.SHELL_AND_CORE = "YES" And projectField.BRUKLData.Compliance.eBR_STAGE = brStageType.AsBuilt Then
                        If hasNoShell Then
                            SendOutputMessage("Building is defined as As Built - Shell and Core but all systems are defined as shell. This is not permitted.", OutputInfoType.Err, ThreadField)
                            success = False : Exit Select
                        End If
                    End If
                End If

                ' WindowProc advances curcount by 5 per TSD message and by 1 per system message.
                ' With 4 TSDs and 10 systems, maxcount is 30, and after the four TSD messages the
                ' bar is at CInt(20 / 30 * 15) = 10.
                curcount = 0
                maxcount = (tpdxDoc.TSDs.Count * 5) + tpdxDoc.Systems.Count

                SendOutputMessage("Importing TSDs...", OutputInfoType.ImpTSD, ThreadField)

                ' The creation object gets gHW, so its progress and final messages reach
                ' WindowProc. Success or failure for this task is decided there when the final
                ' message arrives, not by this method returning.
                tpdxGenerationObject = tpdxDoc.GetCreationObject(gHW)
                tpdxGenerationObject.PerformTask()

                If ThreadField.CancellationPending Then success = False

            Case GenerationTask.TPDSimulate

                ' tpdSimFailed reports only a failed open or an early cancel; the simulation's own
                ' outcome arrives through WindowProc.
                PerformSystemsSimulation()
                If tpdSimFailed Then success = False

            Case GenerationTask.GenDoc
                ' strLastTask names the step in progress, so a caught exception is reported with
                ' its step and turned into a failed result instead of reaching RunWorkerCompleted
                ' as e.Error.
                Dim strLastTask As String = ""
                Try

                    Select Case BuildingType
                        Case GenBuildingType.Actual
                            ' get actual results
                            strLastTask = "Updating actual brukl/epc"
                            SendOutputMessage(strLastTask, OutputInfoType.BRUKL, ThreadField)
                            If projectField.Building.DoBuildingRegsCalcs Then
                                projectField.UpdateActualBRUKLData(fileSetField, Nothing)
                            End If
                            If projectField.Building.DoEPCCalcs Then
                                projectField.UpdateActualEPCData(fileSetField, Nothing)
                            End If

                        Case GenBuildingType.Notional
                            ' get notional results
                            strLastTask = "Updating notional brukl/epc"
                            SendOutputMessage(strLastTask, OutputInfoType.BRUKL, ThreadField)

                            If projectField.Building.DoBuildingRegsCalcs Then
                                projectField.UpdateNotionalBRUKLData(fileSetField, Nothing)
                            End If
                            If projectField.Building.DoEPCCalcs Then
                                projectField.UpdateNotionalEPCData(fileSetField, Nothing)
                            End If

                        Case GenBuildingType.Reference
                            ' get reference results
                            strLastTask = "Updating reference epc"
                            SendOutputMessage(strLastTask, OutputInfoType.BRUKL, ThreadField)

                            ' The reference building has no BRUKL update, so only the EPC
                            ' calculation flag matters here.
                            If projectField.Building.DoEPCCalcs Then projectField.UpdateReferenceEPCData(fileSetField)
                    End Select

                Catch ex As Exception

                    success = False
                    SendOutputMessage("Failed at step: " & strLastTask & ", Error: " & ex.Message, OutputInfoType.Err, ThreadField)

                End Try

        End Select


        If success Then
            e.Result = "success"
        Else
            OnError()
            e.Result = "failed"
        End If

    End Sub
    ''' <summary>
    ''' The progress value is used as a message code: -1 carries a text and type collection, -10
    ''' carries an error id, and any other value is a bar index. The handler serves both workers.
    ''' </summary>
    Private Sub ThreadField_ProgressChanged(sender As Object,
                                            e As ProgressChangedEventArgs) Handles ThreadField.ProgressChanged, ResultThreadField.ProgressChanged
        If e.ProgressPercentage = -1 Then 'add event
            Dim o As Collection = CType(e.UserState, Collection)
            ' The VB Collection is 1-based, so items 1 and 2 are the text and type in the order
            ' SendOutputMessage added them.
            Dim str As String = o(1)
            Dim type As Integer = o(2)
            AddTaskEvent(str, type)
        ElseIf e.ProgressPercentage = -10 Then 'show gen error
            ShowError(CInt(e.UserState), lastErrorField)
        Else 'set level
            SetProgressBar(e.ProgressPercentage)
        End If
    End Sub

    ''' <summary>
    ''' The building type, task and source set let the parent form file the event under the right
    ''' step.
    ''' </summary>
    Private Sub AddTaskEvent(str As String, type As Integer)
        NodeField.ParentForm.AddTaskEvent(str, type, BuildingType, TaskType, SourceSet)
    End Sub

    Private Sub ThreadField_RunWorkerCompleted(sender As Object,
                                               e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles ThreadField.RunWorkerCompleted
        ' OrElse matters here: reading e.Result throws when the worker raised an error or was
        ' cancelled, so those cases must be caught before the result is compared.
        If e.Error IsNot Nothing OrElse e.Cancelled OrElse e.Result = "failed" Then
            OnError()
            NodeField.ParentForm.Errored()
            Exit Sub
        End If

        ' Only these three task types finish when the worker ends; an aborted object is left
        ' without completion so that the queue does not advance.
        If ((TaskType = GenerationTask.TBDGenerate) Or
        (TaskType = GenerationTask.GenDoc) Or (TaskType = GenerationTask.TBDResults)) And Not IsAborted Then
            Terminate()
            CompleteTask()
        End If
    End Sub

    ''' <summary>
    ''' Started by WindowProc once the TPD file has been saved. It reads the plant room results,
    ''' rebuilds the ResultSet, marks the template as simulated, gathers each circuit's results with
    ''' its monitoring flag, and then updates BRUKL or EPC data for the building type. Any exception
    ''' or cancellation sets e.Cancel, which the completion handler treats as an error.
    ''' </summary>
    Private Sub ResultThreadField_DoWork(sender As Object, e As DoWorkEventArgs) Handles ResultThreadField.DoWork
        Dim strLastTask As String = ""
        Try
            Select Case TaskType
                Case GenerationTask.TPDSimulate
                    ' get results
                    strLastTask = "Retrieving results"
                    SendOutputMessage(strLastTask, OutputInfoType.ImpTPD, ResultThreadField)
                    ' tpddoc must still be open here, which is why the save handler in WindowProc
                    ' does not call Terminate before starting this worker.
                    Dim res As Collection(Of TPDx2021.ResultContainer) = fileSetField.TPDxTemplate.Plantroom.RetrieveResults(tpddoc)
                    If ResultThreadField.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    ' interpret results
                    strLastTask = "Interpretting results"
                    SendOutputMessage(strLastTask, OutputInfoType.IntTPD, ResultThreadField)
                    ParseTPDResults(res)
                    If ResultThreadField.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    '// Assumes that the results have been gathered successfully

                    fileSetField.TPDxTemplate.HasSimulated = True

                    ' Add compliance monitoring
                    SendOutputMessage("Retrieving BRUKL information", OutputInfoType.Info, ResultThreadField)

                    ' Keyed by circuit instance; Dictionary.Add throws if the same circuit occurs
                    ' twice, and the catch below then turns that into a cancelled, errored task.
                    Dim circuitResults As New Dictionary(Of BaseCircuit, Collection(Of ResultContainer))

                    For Each bc As BaseCircuit In fileSetField.TPDxTemplate.Plantroom.Circuits
                        Dim results As Collection(Of ResultContainer) = bc.RetrieveResults(tpddoc)
                        For Each rc As ResultContainer In results
                            ' Every result of a circuit inherits that circuit's monitoring flag
                            ' before the BRUKL and EPC updates read it.
                            rc.BRUKL_HVACMonitoring = bc.BRUKL_HVACMonitoring
                        Next
                        circuitResults.Add(bc, results) 'add to results dictionary

                    Next

                    ' process
                    Select Case BuildingType
                        Case GenBuildingType.Actual
                            ' update data
                            strLastTask = "updating actual brukl/epc"
                            If projectField.Building.DoBuildingRegsCalcs Then
                                projectField.UpdateActualBRUKLDataFromTPD(tpddoc, circuitResults, Nothing)
                                ' The equivalent SFP calculation runs only for the actual building
                                ' and only when the user's "FanCalc" registry value is set, with
                                ' False as the default when it is absent.
                                If System.Windows.Forms.Application.UserAppDataRegistry.GetValue("FanCalc", False) Then
                                    projectField.Building.CalculateEquivalentSFP(tpddoc)
                                End If
                            End If
                            If projectField.Building.DoEPCCalcs Then
                                projectField.UpdateActualEPCDataFromTPD(tpddoc, circuitResults, Nothing)
                            End If

                        Case GenBuildingType.Notional
                            ' update data
                            strLastTask = "updating notional brukl/epc"
                            If projectField.Building.DoBuildingRegsCalcs Then
                                projectField.UpdateBRUKLDataFromTPD(EPCAnalysis.Notional, tpddoc, circuitResults, Nothing)
                            End If
                            If projectField.Building.DoEPCCalcs Then
                                projectField.UpdateEPCDataFromTPD(EPCAnalysis.Notional, tpddoc, circuitResults, Nothing)
                            End If

                        Case GenBuildingType.Reference
                            ' update data

                            strLastTask = "updating reference epc"
                            If projectField.Building.DoEPCCalcs Then
                                projectField.UpdateEPCDataFromTPD(EPCAnalysis.Reference, tpddoc, circuitResults, Nothing)
                            End If

                    End Select

                    If ResultThreadField.CancellationPending Then e.Cancel = True

            End Select
        Catch ex As Exception
            SendOutputMessage("Failed at step: " & strLastTask & ", Error: " & ex.Message, OutputInfoType.Err, ResultThreadField)
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Terminate runs on both paths so that the TPD document and hidden form are released whether
    ''' the results succeeded or not.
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
    ''' Called from both workers' completion handlers and from WindowProc's done messages. After
    ''' setting bar 16, the Completed state, the flags and the tick image, it removes this step from
    ''' the form's queue and runs the form, which starts the next queued step.
    ''' </summary>
    Public Sub CompleteTask()
        SetProgressBar(16)

        State = GenerationState.Completed

        SetState(GenerationState.Completed)
        isRunningField = False
        isCompleteField = True

        NodeField.Image = NodeField.ParentForm.imgs.Images("tick")
        NodeField.ParentForm.UnQueueNext(BuildingType, TaskType, SourceSet)
        NodeField.ParentForm.Run()
    End Sub

    ''' <summary>
    ''' Rebuilds the file set's ResultSet from the TPD results. Every category list is cleared
    ''' except Lighting and Equipment, and demand items other than lighting and equipment are
    ''' removed. Lighting and equipment are then pointed at the plant room's grid electricity, and
    ''' each result container is sorted into the lists by its category type.
    ''' </summary>
    Private Sub ParseTPDResults(results As Collection(Of ResultContainer))
        Dim strLastTask As String = ""

        Try
            strLastTask = "Get first fuel source"

            Dim resultSet As UKBRData2021.ResultSet = fileSetField.ResultSet
            With resultSet
                .Auxiliary.Clear()
                .Cooling.Clear()
                .DHW.Clear()
                .DisplacedElectricity.Clear()
                .DisplacedElectricityLimited.Clear()
                .Heating.Clear()
                .SolarPanel.Clear()
                .AuxiliaryReference.Clear()
                .HeatingDemandIncludingDistributionEff.Clear()
                ' Walking backwards keeps Remove from shifting entries that have not yet been
                ' visited. For [Heating, Lighting, Cooling], index 2 removes Cooling, index 1
                ' keeps Lighting, and index 0 removes Heating.
                For i As Integer = (.Demand.Count - 1) To 0 Step -1
                    Dim demItem As DemandItem = CType(.Demand(i), DemandItem)
                    If Not (demItem.Type = DemandType.Lighting Or demItem.Type = DemandType.Equipment) Then
                        .Demand.Remove(demItem)
                    End If
                Next

                For Each lr As IResultItem In .Lighting.Collection
                    CType(lr, ResultItem).FuelSource = fileSetField.TPDxTemplate.Plantroom.GridSuppliedElectricitySource
                Next


                For Each lr As IResultItem In .Equipment.Collection
                    CType(lr, ResultItem).FuelSource = fileSetField.TPDxTemplate.Plantroom.GridSuppliedElectricitySource
                Next


                For Each r As ResultContainer In results
                    ' rs and limrs share the same hourly values, fuel source and object, but they
                    ' go into separate lists, so the Limited displaced-electricity list holds its
                    ' own item objects.
                    Dim rs As ResultItem = New ResultItem
                    Dim limrs As ResultItem = New ResultItem

                    rs.HourlyValues = r.Values
                    rs.FuelSource = r.FuelSource
                    rs.SetObject(r.Obj)

                    limrs.HourlyValues = r.Values
                    limrs.FuelSource = r.FuelSource
                    limrs.SetObject(r.Obj)
                    ' Set hvac monitoring for loads and fans:
                    If Not (r.Type = ResultCategoryType.PVGenerated Or r.Type = ResultCategoryType.SpaceCooling Or r.Type = ResultCategoryType.DomesticHotWater) Then
                        If (BuildingType = GenBuildingType.Actual) Then
                            rs.HVACMonitoring = r.BRUKL_HVACMonitoring
                        ElseIf BuildingType = GenBuildingType.Notional Then
                            rs.HVACMonitoring = True
                        ElseIf BuildingType = GenBuildingType.Reference Then
                            rs.HVACMonitoring = False
                        End If

                    Else
                        rs.HVACMonitoring = False

                    End If
                    limrs.HVACMonitoring = rs.HVACMonitoring

                    ' The category decides the target lists. Consumption and distribution-boundary
                    ' results feed Heating, Cooling or DHW; electric groups and fans also add
                    ' demand items; displaced-electricity categories go to both displaced lists;
                    ' plain demands go only to Demand; and unlisted categories are skipped.
                    Select Case r.Type
                        Case ResultCategoryType.BoilerDHWConsumption
                            .DHW.Add(rs)

                        Case ResultCategoryType.BoilerHeatingConsumption
                            .Heating.Add(rs)
                        Case ResultCategoryType.ChillerCoolingConsumption
                            .Cooling.Add(rs)
                        Case ResultCategoryType.DistBoundaryHeatingPositive
                            .Heating.Add(rs)
                        Case ResultCategoryType.DistBoundaryCoolingPositive
                            .Cooling.Add(rs)
                        Case ResultCategoryType.DistBoundaryDHWPositive
                            .DHW.Add(rs)
                        Case ResultCategoryType.ElecGroupDemand
                            Dim g As TPDx2021.ElecGroup = CType(r.Obj, TPDx2021.ElecGroup)
                            Dim ds As DemandItem
                            ' The electric group's name decides its role. For example, "Zone A
                            ' Monitored Direct Electric" ends with "Direct Electric" and contains
                            ' "Monitored", so it is counted as monitored heating. A name without
                            ' that ending becomes auxiliary consumption.
                            If g.Name.EndsWith("Direct Electric") Then
                                ds = New DemandItem(DemandType.Heating, r.Values, r.Obj)
                                ds.ComponentType = CircType.Direct
                                rs.ComponentType = CircType.Direct
                                If g.Name.Contains("Monitored") Then
                                    rs.HVACMonitoring = True
                                End If
                                .Heating.Add(rs)
                                .HeatingDemandIncludingDistributionEff.Add(ds)
                            Else
                                ' This constructor receives no values, so the shared HourlyValues
                                ' assignment after the If supplies them for both branches.
                                ds = New DemandItem(DemandType.Auxiliary)
                                ds.ComponentType = CircType.Auxiliary
                                rs.ComponentType = CircType.Auxiliary
                                .Auxiliary.Add(rs)
                                .AuxiliaryReference.Add(rs)
                            End If
                            ds.HourlyValues = r.Values
                            .Demand.Add(ds)
                        Case ResultCategoryType.FanGroup
                            rs.ComponentType = CircType.Fan
                            .Auxiliary.Add(rs)
                            ' Fan and auxiliary results are added to both Auxiliary and
                            ' AuxiliaryReference as the same object, so a change to one list's
                            ' item shows in the other.
                            .AuxiliaryReference.Add(rs)
                            Dim ds As New DemandItem(DemandType.Auxiliary, r.Values, r.Obj)
                            ds.ComponentType = CircType.Fan
                            ds.HVACMonitoring = rs.HVACMonitoring
                            .Demand.Add(ds)
                        Case ResultCategoryType.SpaceCooling
                            rs.ComponentType = CircType.DispChillers
                            limrs.ComponentType = CircType.DispChillers
                            .DisplacedElectricity.Add(rs)
                            .DisplacedElectricityLimited.Add(limrs)
                        Case ResultCategoryType.PVGenerated
                            .SolarPanel.Add(rs)
                        Case ResultCategoryType.DomesticHotWater
                            rs.ComponentType = CircType.DHW
                            limrs.ComponentType = CircType.DHW
                            .DisplacedElectricity.Add(rs)
                            .DisplacedElectricityLimited.Add(limrs)
                        Case ResultCategoryType.SpaceHeating
                            rs.ComponentType = CircType.Heating
                            limrs.ComponentType = CircType.Heating
                            .DisplacedElectricity.Add(rs)
                            .DisplacedElectricityLimited.Add(limrs)
                            'Constraints
                        Case ResultCategoryType.HeatingDemand, ResultCategoryType.CoolingDemand, ResultCategoryType.DHWDemand
                            Dim dt As DemandType
                            Select Case r.Type
                                Case ResultCategoryType.HeatingDemand
                                    dt = DemandType.Heating
                                Case ResultCategoryType.CoolingDemand
                                    dt = DemandType.Cooling
                                Case ResultCategoryType.DHWDemand
                                    dt = DemandType.DHW
                            End Select

                            Dim ds As New DemandItem(dt, r.Values, r.Obj)

                            .Demand.Add(ds)
                        Case ResultCategoryType.DirectHeating
                            Dim ds As New DemandItem(DemandType.Heating, r.Values, r.Obj)
                            .HeatingDemandIncludingDistributionEff.Add(ds)
                        Case Else
                            ' Continue For moves on to the next result, so an unrecognised
                            ' category adds nothing.
                            Continue For
                    End Select
                Next
            End With

        Catch ex As Exception
            ' The step is reported and then rethrown, so the caller's catch also reports it and
            ' cancels the result worker.
            SendOutputMessage("Failed on step:" & strLastTask & ", Error: " & ex.Message, OutputInfoType.Err, ResultThreadField)
            Throw
        End Try

    End Sub

#Region "TBD Generation"

    ''' <summary>
    ''' Set by Run only for TBD simulation; it is the file opened read-only and the base for
    ''' tsdPath.
    ''' </summary>
    Private tbdPathField As String
    Public ReadOnly Property tbdPath As String
        Get
            Return tbdPathField
        End Get
    End Property

    ''' <summary>
    ''' The TBD path with ".tbd" replaced. With several output groups, the engine's numbered files
    ''' are derived from it after simulating.
    ''' </summary>
    Private tsdPath As String

    ''' <summary>
    ''' Reads through fileSetField, so it is only valid after Run has selected a file set, and for
    ''' TPD generation after Run has assigned the path.
    ''' </summary>
    Public ReadOnly Property tpdPath() As String
        Get
            Return fileSetField.TPDFile.FilePath
        End Get
    End Property

#Region "Messages"
    ''' <summary>
    ''' wParam values that WindowProc compares for the TBD simulation message; as instance fields,
    ''' they are compared at run time rather than as constants.
    ''' </summary>
    Private SIMMSG_START As Integer = 0
    Private SIMMSG_RANGE As Integer = 1
    Private SIMMSG_PRECOND As Integer = 2
    Private SIMMSG_DAY As Integer = 3
    Private SIMMSG_SAVING As Integer = 4
    Private SIMMSG_DONE As Integer = 5
    Private SIMMSG_ERROR As Integer = 11
    Private SIMMSG_CANCEL As Integer = 12

    ''' <summary>
    ''' wParam values that WindowProc compares for the 3D model-creation change message during TBD
    ''' generation.
    ''' </summary>
    Private MODCRTMSG_VALIDATINGFLOOR As Integer = 0
    Private MODCRTMSG_CREATINGFLOOR As Integer = 1
    Private MODCRTMSG_CHECKINGINTERSECTIONS As Integer = 2
    Private MODCRTMSG_MERGINGFLOOR As Integer = 3

#End Region
    ''' <summary>
    ''' Created by Hook. While it exists, WindowProc passes messages on to the previous procedure,
    ''' and Terminate or Dispose close it and set it to Nothing.
    ''' </summary>
    Private msgCtrl As Form
    ''' <summary>
    ''' The open engine documents. Terminate releases both, and the cancel methods need them still
    ''' open.
    ''' </summary>
    Private tbddoc As TBDDocument
    Private tpddoc As TPDDoc
    Private curcount As Integer
    Private maxcount As Integer
#Region "Unmanaged hook"
    ''' <summary>
    ''' Matches a window procedure's signature; Hook returns an instance of it bound to WindowProc.
    ''' </summary>
    Public Delegate Function WindowProcDelegate(ByVal hw As IntPtr, ByVal uMsg As IntPtr,
                                                    ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    ''' <summary>
    ''' Used only to pass each handled message on to lpPrevWndProc after WindowProc has acted on it.
    ''' </summary>
    <DllImport("user32", EntryPoint:="CallWindowProcA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Shared Function CallWindowProc(
              ByVal lpPrevWndFunc As IntPtr,
              ByVal hwnd As IntPtr,
              ByVal Msg As IntPtr,
              ByVal wParam As IntPtr,
              ByVal lParam As IntPtr) As IntPtr
    End Function

    <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Shared Function SetWindowLongPtrA(
              ByVal hwnd As IntPtr,
              ByVal nIndex As IntPtr,
              ByVal dwNewLong As WindowProcDelegate) As IntPtr
    End Function
    Private Const GWL_WNDPROC As Int32 = (-4)

    ''' <summary>
    ''' Guards the handler on the interceptor so that only the first Hook call attaches it.
    ''' </summary>
    Private IsHooked As Boolean = False
    Private interceptor As EDSL.Controls.WinMessageInterceptor
    Private lpPrevWndProc As IntPtr
    Private gHW As IntPtr
    ''' <summary>
    ''' Created once per object and kept in a field, so the delegate that Hook hands out stays
    ''' referenced as long as this object does.
    ''' </summary>
    Private myDelegate As WindowProcDelegate = New WindowProcDelegate(AddressOf WindowProc)

    ''' <summary>
    ''' Each flag makes a one-time task event from repeated engine messages. Only bIsPrecon is
    ''' reset, on simulation start; the rest stay True for the object's lifetime.
    ''' </summary>
    Private bIsValFloorT3D As Boolean = False
    Private bIsCrtFloorT3D As Boolean = False
    Private bIsChkFloorT3D As Boolean = False
    Private bIsMrgFloorT3D As Boolean = False
    Private bIsCalcShadT3D As Boolean = False
    Private bIsExportT3D As Boolean = False
    Private bIsPrecon As Boolean = False
    Private bIsSimTBD As Boolean = False
    Private bIsSimTPD As Boolean = False
    Private bSys As Boolean = False

    ''' <summary>
    ''' Ignores messages for other handles, then dispatches on this object's task, then on the
    ''' message number, then on wParam. Several branches end the task here with Terminate followed
    ''' by CompleteTask or OnError. Any exception in the handlers is reported and fails the task
    ''' only while it is still running.
    ''' </summary>
    Public Function WindowProc(ByVal hw As IntPtr, ByVal uMsg As IntPtr,
                                   ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        Try
            If (hw <> gHW) Then
                Return Nothing
            End If
            Select Case TaskType
                Case GenerationTask.TBDGenerate

                    Select Case uMsg
                        Case 1034 'MODCRTMSG_CHANGE
                            If (TheThread.CancellationPending = True) Then
                            End If

                            Select Case wParam
                                ' Only validating and creating floors produce events; other
                                ' model-creation wParam values pass through without action.
                                Case MODCRTMSG_VALIDATINGFLOOR
                                    If (bIsValFloorT3D = False) Then
                                        AddTaskEvent("Validating floors", OutputInfoType.Custom4Minor)
                                        bIsValFloorT3D = True
                                    End If
                                Case MODCRTMSG_CREATINGFLOOR
                                    If (bIsCrtFloorT3D = False) Then
                                        AddTaskEvent("Creating floors", OutputInfoType.Custom4Minor)
                                        bIsCrtFloorT3D = True
                                    End If
                            End Select
                        Case 1035 'MODCRTMSG_EXPORT_TO_TBD
                            If (bIsExportT3D = False) Then
                                AddTaskEvent("Exporting to TBD", OutputInfoType.Custom4Minor)
                                bIsExportT3D = True
                            End If
                        Case 1036 'MODCRTMSG_SHADING_CALC
                            If (bIsCalcShadT3D = False) Then
                                AddTaskEvent("Calculating shading data", OutputInfoType.Custom5)
                                bIsCalcShadT3D = True
                            End If
                            ' lParam carries the shading day and is shown as free-text state on
                            ' every message, while the task event appears only once.
                            SetState(String.Format("Shading day {0}", lParam))
                        Case 1074 'MODCRTMSG_EXPORTED
                            AddTaskEvent("Export complete", OutputInfoType.Custom9)
                            SetState(GenerationState.InProgress)

                        Case 1075 'MODCRTMSG_CANCEL
                            AddTaskEvent("Export cancelled", OutputInfoType.Err)
                            SetState(GenerationState.Cancelled)
                        Case 1076 'MODCRTMSG_EXPORT_ERROR
                            Select Case wParam
                                Case 0
                                    AddTaskEvent("Export failed", OutputInfoType.Err)
                                Case 1
                                    AddTaskEvent("Export failed - cannot create 3D model", OutputInfoType.Err)
                                Case 2
                                    AddTaskEvent("Export failed - cannot access TBD file", OutputInfoType.Err)
                                Case 3
                                    AddTaskEvent("Export failed - error in 3D model", OutputInfoType.Err)
                            End Select
                            SetState(GenerationState.Errored)

                    End Select

                Case GenerationTask.TBDSimulate

                    Select Case uMsg
                        ' While a cancel is pending, every simulation message asks the TBD engine
                        ' to stop, so cancellation waits for the engine's next message.
                        Case 1025 'MSG_SIMULATION
                            If (TheThread.CancellationPending = True) Then
                                CancelTBDSimulation()
                            End If

                            Select Case wParam
                                Case SIMMSG_START
                                    bIsPrecon = False
                                    SetState("Starting...")

                                Case SIMMSG_RANGE ' (nothing currently)

                                Case SIMMSG_PRECOND
                                    If (bIsPrecon = False) Then
                                        AddTaskEvent("Preconditioning", OutputInfoType.Custom4Minor)
                                        bIsPrecon = True
                                    End If

                                    SetState("Precon " + lParam.ToString())

                                Case SIMMSG_DAY
                                    If (bIsSimTBD = False) Then
                                        AddTaskEvent("Simulating", OutputInfoType.Custom5)
                                        bIsSimTBD = True
                                    End If

                                    SetState("Day " + lParam.ToString())

                                    ' The bar moves every 23rd day. Day 184 passes the test (184 =
                                    ' 23 × 8) and gives CInt(184 / 365 * 15) = CInt(7.56) = 8.
                                    If lParam.ToInt32 Mod 23 = 0 Then
                                        SetProgressBar(CInt(lParam.ToInt32 / 365 * 15)) 'not thread safe

                                    End If
                                Case SIMMSG_SAVING
                                    AddTaskEvent("Saving", OutputInfoType.Custom6)
                                    SetState("Saving...")

                                Case SIMMSG_DONE
                                    ' Terminate runs before CompleteTask so that the TBD document
                                    ' and hidden form are released before the queue starts the
                                    ' next step.
                                    Terminate()
                                    AddTaskEvent("Simulation complete", OutputInfoType.Custom9)
                                    CompleteTask()
                                Case SIMMSG_ERROR
                                    Terminate()
                                    AddTaskEvent("Error. Double click to open the TBD and attempt simulation for more detail.", OutputInfoType.Err)
                                    OnError()
                                    NodeField.ParentForm.Errored()

                                Case SIMMSG_CANCEL
                                    AddTaskEvent("Cancelled", OutputInfoType.Err)
                                    Terminate()
                                    OnError()
                                    NodeField.ParentForm.Errored()

                            End Select
                    End Select

                Case GenerationTask.TPDGenerate
                    Select Case uMsg
                        Case 1126
                            Select Case wParam
                                Case 0
                                    SetState("Starting...")
                                    AddTaskEvent("Importing results", OutputInfoType.Custom12)
                                Case 1
                                    SetState("Opening TSD...")
                                Case 2
                                Case 3
                                    SetState("Opening TBD...")
                                Case 4
                                    AddTaskEvent("Importing zones", OutputInfoType.Custom13)
                                    SetState("Importing TBD Zones...")
                                Case 5
                                    AddTaskEvent("Importing calendar", OutputInfoType.Custom14)
                                    SetState("Importing TBD Calendar...")
                                Case 6
                                    AddTaskEvent("Importing design days", OutputInfoType.Custom15)
                                    SetState("Importing TBD Design Days...")
                                Case 7
                                    ' This wParam hands control back to the creation object to
                                    ' import the TSD data on this thread.
                                    tpdxGenerationObject.TSDImport()
                                Case 11
                                    OnError()
                                Case 12
                                    OnError()
                            End Select
                        Case 1337
                            Select Case wParam
                                Case 1000
                                    SetState(GenerationState.InProgress)
                                Case 1002
                                    ' Each TSD message adds 5 and each system message adds 1,
                                    ' matching the weights used for maxcount in DoWork.
                                    curcount += 5
                                    SetProgressBar(CInt(curcount / maxcount * 15))
                                Case 1003
                                Case 1004
                                    If Not bSys Then
                                        AddTaskEvent("Generating systems", OutputInfoType.Custom13)
                                        bSys = True
                                    End If
                                    curcount += 1
                                    SetProgressBar(CInt(curcount / maxcount * 15))
                                Case 1005
                                    AddTaskEvent("Saving", OutputInfoType.Custom6)
                                Case 1006
                                    ' lParam -1 on the final message means failure; any other
                                    ' value completes the task and advances the queue.
                                    If lParam = -1 Then
                                        OnError()
                                        Terminate()
                                        NodeField.ParentForm.Errored()
                                    Else
                                        Terminate()
                                        CompleteTask()
                                        AddTaskEvent("Complete", OutputInfoType.Custom9)
                                    End If
                            End Select
                    End Select
                Case GenerationTask.TPDSimulate
                    Select Case uMsg
                        Case 1125 'TPDMSG_CREATE_TEMPLATE
                            If TheThread.CancellationPending = True Then
                                CancelTPDSimulation()
                            End If

                            Select Case wParam
                                Case 0 'create file
                                    SetState("Creating File...")
                                Case 1
                                Case 2
                                    ' done
                                    SetState("Loading Required Data...")
                                Case 3
                                Case 4 ' simulation
                                    bIsSimTPD = True
                                    AddTaskEvent("Simulating", OutputInfoType.Custom5)
                                    SetState("Commencing Simulation...")
                                Case 5 'sizing
                                    AddTaskEvent("Sizing", OutputInfoType.Custom16)

                                    SetState("Sizing...")
                                Case 6
                                Case 7 'Day
                                    ' lParam is an hour count. Hour 4380 gives Math.Round(182.5) =
                                    ' 182, since .NET rounds halves to even, and the bar is set to
                                    ' CInt(4380 / 8760 * 15) = CInt(7.5) = 8.
                                    Dim simday As String = Math.Round(lParam.ToInt32 / 24).ToString
                                    ' Day messages that arrive before the simulating message count
                                    ' as sizing days and leave the bar alone.
                                    If Not bIsSimTPD Then
                                        SetState("Sizing Day " & simday)
                                    Else
                                        SetState("Simulating Day " & simday)
                                        SetProgressBar(CInt(lParam.ToInt32 / 8760 * 15)) 'not thread safe

                                    End If
                                Case 8 ' Save
                                    ' Results are read from the saved document on the second
                                    ' worker. The document stays open until that worker's
                                    ' completion handler calls Terminate.
                                    tpddoc.Save()
                                    ResultThreadField.RunWorkerAsync()
                                Case 11, 13 'error, warning
                                    Dim errCode As String = CStr(CInt(lParam))
                                    AddTaskEvent("Error. Double click to open the TPD and attempt simulation for more detail.", OutputInfoType.Err)
                                    Terminate()
                                    OnError()
                                    NodeField.ParentForm.Errored()
                                Case 12 'cancelled
                                    AddTaskEvent("Cancelled", OutputInfoType.Err)
                                    Terminate()
                                    OnError()
                                    NodeField.ParentForm.Errored()
                            End Select
                    End Select

            End Select
            ' Messages are passed to the previous window procedure only while the hidden form
            ' exists. Terminate can be called above while handling this same message and sets
            ' msgCtrl to Nothing, so that message then returns 0 instead of reaching the destroyed
            ' window. A failed pass-on is not the task's error.
            Dim ret As Int32 = 0
            If (msgCtrl IsNot Nothing) Then
                Try : ret = CallWindowProc(lpPrevWndProc, hw, uMsg, wParam, lParam) : Catch : End Try
            End If
            Return ret

        Catch ex As Exception
            If IsRunning Then
                AddTaskEvent("Error: " & ex.Message, OutputInfoType.Err)
                Terminate()
                OnError()
                NodeField.ParentForm.Errored()
            End If
        End Try
        Return Nothing
    End Function

#End Region
    ''' <summary>
    ''' Creates the TBD COM document, opens the input read-only, clears the old TSD list and runs
    ''' the simulation with gHW, so progress and the final done or error message arrive in
    ''' WindowProc. It returns False on cancellation, on an unopenable file or on a failed simulate
    ''' call.
    ''' </summary>
    Private Function PerformBuildingSimulation() As Boolean
        'Create TBD document
        tbddoc = Nothing
        ' Creation goes through Retry.RetryAction with the given arguments, so tbddoc is Nothing
        ' only if every attempt fails.
        Retry.RetryAction(Sub()
                              tbddoc = New TBDDocumentClass
                          End Sub, 5, 100)

        ' Cancelling before the file is opened releases the new COM object; DoWork then reports
        ' failure.
        If TheThread.CancellationPending Then
            FileAccess.ClearCOMObject(tbddoc)
            tbddoc = Nothing
            Return False
        End If

        'Open input file
        If Not FileAccess.TryOpenFileReadOnly(tbdPathField, frmMain.AutomatedTest) Then
            Terminate()
            SetState(GenerationState.Errored)
            Return False
        End If

        tbddoc.openReadOnly(tbdPathField)

        If TheThread.CancellationPending Then
            FileAccess.ClearCOMObject(tbddoc)
            tbddoc = Nothing
            Return False
        End If

        ' Clear the results paths
        buildingSetField.TSDFiles.Clear()

        ' do the actual building simulation
        If tbddoc.simulate(1, 365, 0, -1, 0, 0, tsdPath, -1, gHW) Then

            ' add result path to collection
            If buildingSetField.SourceSet.NumberOutputGroups = 0 Or buildingSetField.SourceSet.NumberOutputGroups = 1 Then
                Dim rp As New FileDetails
                rp.FilePath = tsdPath
                rp.LastModified = IO.File.GetLastWriteTime(rp.FilePath)
                buildingSetField.TSDFiles.Add(rp)

            Else
                For i As Integer = 1 To buildingSetField.SourceSet.NumberOutputGroups
                    Dim rp As New FileDetails
                    Dim rsp As String = tsdPath
                    rsp = rsp.Replace(".tsd", Chr(32) & i & ".tsd")
                    rp.FilePath = rsp
                    rp.LastModified = IO.File.GetLastWriteTime(rp.FilePath)
                    buildingSetField.TSDFiles.Add(rp)
                Next
            End If

        Else
            Terminate()
            Return False
        End If

        Return True

    End Function
    ''' <summary>
    ''' Opens the TPD file named by the file set, creates the TPD COM document and starts the
    ''' plant-room simulation with gHW as the window to notify.
    ''' </summary>
    Private Sub PerformSystemsSimulation()
        Dim tpdPath As String = fileSetField.TPDFile.FilePath
        tpdSimFailed = False

        ' Open the TPD Document
        If Not FileAccess.TryOpenFile(tpdPath) Then
            Terminate()

            SetState(GenerationState.Errored)
            tpdSimFailed = True

            Exit Sub
        End If

        tpddoc = Nothing
        ' Same creation pattern as for the TBD document; the open happens only after the file
        ' check above has passed.
        Retry.RetryAction(Sub()
                              tpddoc = New TPDDocClass
                          End Sub, 5, 100)

        tpddoc.Open(tpdPath)


        ' A cancel requested during creation or opening releases the document and marks the node
        ' Cancelled before the simulation starts.
        If TheThread.CancellationPending = True Then
            Terminate()
            SetState(GenerationState.Cancelled)
            tpdSimFailed = True

            Exit Sub
        End If

        ' Hours 1 to 8760 cover a full year (365 × 24). Progress and completion arrive in
        ' WindowProc as message 1125; a failed open or a cancel sets tpdSimFailed, so DoWork reports
        ' the failure for TPDSimulate.
        tpddoc.EnergyCentre.GetPlantRoom(1).SimulateEx(1, 8760, 744, tpddoc.EnergyCentre.ExternalPollutant.Value, 10.0, 9, 0, gHW)
    End Sub

    ''' <summary>
    ''' Called from WindowProc while a cancel is pending; tbddoc must still be open, which holds
    ''' until Terminate runs.
    ''' </summary>
    Public Sub CancelTBDSimulation()
        tbddoc.cancelSimulationNow()
    End Sub
    ''' <summary>
    ''' Called from WindowProc on each template message while a cancel is pending; it needs tpddoc
    ''' to be open.
    ''' </summary>
    Public Sub CancelTPDSimulation()
        tpddoc.SetCancelSimulation()
    End Sub

    ''' <summary>
    ''' Releases both engine documents and the hidden form. It is called on every completion and
    ''' error path, sometimes twice for the same message, and the msgCtrl check means that a second
    ''' call skips the form.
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
    ''' Each call creates a new hidden form and interceptor and points gHW at the new interceptor's
    ''' handle. The handler that converts each message for WindowProc is attached only on the first
    ''' call, because IsHooked stays True afterwards.
    ''' </summary>
    Public Function Hook() As WindowProcDelegate
        msgCtrl = New System.Windows.Forms.Form

        ' gHW is the handle given to the TBD, TPD and TPDx engines as the window to notify; their
        ' progress messages reach WindowProc through a managed message window (no user32 hook).
        interceptor = New EDSL.Controls.WinMessageInterceptor
        gHW = interceptor.Handle
        If IsHooked Then
            Console.WriteLine("Already hooked.")
        Else
            ' The message number is wrapped in an IntPtr to match WindowProc's signature, while
            ' the handle, wParam and lParam are passed unchanged.
            AddHandler interceptor.WindowMessageReceived, Sub(m) WindowProc(m.HWnd, New IntPtr(m.Msg), m.WParam, m.LParam)
            IsHooked = True
        End If

        Return myDelegate
    End Function
#End Region
End Class
