' Runs the generation queue behind this panel. The Generate button locks the UI and hands the run
' settings to a background worker, and the queued generation objects are then started a few at a
' time. Run is called again as tasks finish: it starts Ready tasks up to the chosen core count,
' UnQueueNext clears finished prerequisites so queued tasks become Ready, and TasksComplete passes
' the finished list to a second worker. NumRunningTasks, numThreads, tasks and isRunning are
' shared by these methods, while AddTaskEvent files each message in the output tree under its
' task, building type and source set.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports UKBRData
Imports EDSL.Controls
Partial Public Class pnlGeneration
    Inherits System.Windows.Forms.UserControl

#Region " Variables "

#End Region

#Region " Controls "

#Region " Generation Tab "

#Region " Generate "

    ''' <summary>
    ''' Starts a run: locks every control that could change the settings mid-run, checks for running
    ''' TAS processes, then hands the run settings to prepThread so the UI thread stays responsive.
    ''' </summary>
    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click
        'Enable the background working to perform the generation
        NumRunningTasks = 0
        isRunning = True
        grpGen.Enabled = False
        grpRun.Enabled = False
        cmbCores.Enabled = False
        btnGenerate.Enabled = False
        btnAbort.Enabled = True
        ' The main form and the wizard are locked too, so the project cannot be edited while tasks
        ' read it.
        frmMain.LockControls()
        frmMain.UKBRWizard.LockControls()

        ' Combo index 0 means one core, so index 2 gives numThreads = 3, the cap Run uses for
        ' tasks running at once.
        numThreads = cmbCores.SelectedIndex + 1

        ' Clearing the output tree means AddTaskEvent builds new root nodes for this run rather
        ' than adding to last run's.
        tvwOutput.Nodes.Clear()

        'Population the temporary building data
        txtNewRun.Text = txtNewRun.Text.TrimEnd({" "c})

        ' Open TAS processes are only offered to the user when not under automated test, since a
        ' dialog would stall an unattended run.
        Dim pl As List(Of Process) = FileAccess.GetTasProcesses
        Dim cancel As Boolean = False
        If Not frmMain.AutomatedTest AndAlso pl.Count > 0 Then
            Dim frm As Form = New frmProcessesOLD(New Collection(Of Process)(pl), False, "")
            cancel = frm.ShowDialog = DialogResult.Cancel
        End If
        ' Cancelling the processes dialog leaves prepThread unstarted, so the controls locked
        ' above have to be given back here.
        If cancel Then
            'Restore the controls so generation can be started again
            UnlockGenerationControls()
        Else
            prepThread.WorkerReportsProgress = True

            ' The argument list is positional, so the order of these Add calls fixes what each
            ' index holds for the worker.
            Dim objs As New List(Of Object)
            objs.Add(frmMain.myProject)
            objs.Add(radNew.Checked)
            objs.Add(FileDetails.ProjectDirectory)
            objs.Add(txtNewRun.Text)
            ' With no existing run selected, an empty Run fills that position so the list keeps
            ' the same length and order.
            If cmbExistingRun.SelectedItem IsNot Nothing Then
                objs.Add(cmbExistingRun.SelectedItem.Tag)
            Else
                objs.Add(New Run)
            End If
            objs.Add(chkActGenTbd.CheckState)
            objs.Add(chkNotGenTbd.CheckState)
            objs.Add(chkRefGenTbd.CheckState)

            prepThread.RunWorkerAsync(objs)
        End If

    End Sub

    ''' <summary>
    ''' Adds one time-stamped message to the output tree, under a root node for its task, building
    ''' type and source set, creating that root on first use.
    ''' </summary>
    Public Sub AddTaskEvent(msg As String, type As HelperObjects.OutputInfoType, bld As HelperObjects.GenBuildingType, tsk As HelperObjects.GenerationTask, ss As SourceSet)
        'Select the icon to be used
        Dim s As String = "line"

        ' Position of the source set in the building's list, shown 1-based in TBD root titles; if
        ' the lookup throws, it stays 0 and the title reads (1).
        Dim i As Integer = 0


        Try
            i = frmMain.myProject.Building.SourceSets.IndexOf(ss)
        Catch ex As Exception

        End Try

        ' The Icons user setting turns on per-type icons; it reads as False when unset, and then
        ' every message uses the plain line icon except errors.
        If Application.UserAppDataRegistry.GetValue("Icons", False) Then
            Select Case type
                Case HelperObjects.OutputInfoType.Info
                    s = "info"
                Case HelperObjects.OutputInfoType.Pass
                    s = "pass"
                Case HelperObjects.OutputInfoType.Fail
                    s = "fail"
                Case HelperObjects.OutputInfoType.ICAlter
                    s = "icalter"
                Case HelperObjects.OutputInfoType.Alpha
                    s = "alpha"
                Case HelperObjects.OutputInfoType.Err
                    s = "error"
                Case HelperObjects.OutputInfoType.Lock
                    s = "lock"
                Case HelperObjects.OutputInfoType.Save
                    s = "save"
                Case HelperObjects.OutputInfoType.BRUKL
                    s = "report"
                Case HelperObjects.OutputInfoType.Cal
                    s = "cal"
                Case HelperObjects.OutputInfoType.DDay
                    s = "dday"
                Case HelperObjects.OutputInfoType.Done
                    s = "done"
                Case HelperObjects.OutputInfoType.EPC
                    s = "report"
                Case HelperObjects.OutputInfoType.ImpTPD
                    s = "tpdimp"
                Case HelperObjects.OutputInfoType.ImpTSD
                    s = "tsdimp"
                Case HelperObjects.OutputInfoType.IntTPD
                    s = "inttpd"
                Case HelperObjects.OutputInfoType.Precon
                    s = "precon"
                Case HelperObjects.OutputInfoType.Sim
                    s = "sim"
                Case HelperObjects.OutputInfoType.Size
                    s = "size"
                Case HelperObjects.OutputInfoType.Start
                    s = "start"
                Case HelperObjects.OutputInfoType.TSD
                    s = "tsdimp"
                Case HelperObjects.OutputInfoType.Zone
                    s = "zone"
                Case HelperObjects.OutputInfoType.DLF
                    s = "dlf"
                Case HelperObjects.OutputInfoType.IC
                    s = "ic"
                Case HelperObjects.OutputInfoType.Export3D
                    s = "3d"
                Case HelperObjects.OutputInfoType.BE
                    s = "be"
            End Select
        Else
            If type = HelperObjects.OutputInfoType.Err Then
                s = "error"
            End If
        End If

        'Find the parent node of the event
        Dim root As HelperObjects.OutputNode = Nothing

        ' Scans every top-level node for a matching root. Nodes that are not OutputNode make
        ' DirectCast throw, and the catch skips them. The source set is matched by reference, and
        ' a later match overwrites an earlier one.
        For Each r As TreeNode In tvwOutput.Nodes
            'Root is a parent node
            Try
                With DirectCast(r, HelperObjects.OutputNode)
                    If .TaskType = tsk And .BuildingType = bld And .SourceSet Is ss Then
                        root = DirectCast(r, HelperObjects.OutputNode)
                    End If
                End With
            Catch ex As Exception
                'Do nothing
            End Try
        Next

        'If the root node cannot be found, create a new one and add it to the tree
        If root Is Nothing Then
            root = New HelperObjects.OutputNode(bld, tsk, ss)
            Select Case tsk
                Case HelperObjects.GenerationTask.Finalise
                    root.Text = "Finalising"
                    root.ImageKey = "done"
                Case HelperObjects.GenerationTask.Prepare
                    root.Text = "Preparation"
                    root.ImageKey = "folder"
                Case HelperObjects.GenerationTask.TBDGenerate
                    ' TBD generation and simulation run once per source set, so their titles carry
                    ' the source set number to tell the roots apart, e.g. "Actual TBD Simulation
                    ' (2)".
                    Select Case bld
                        Case HelperObjects.GenBuildingType.Actual
                            root.Text = "Actual TBD Generation (" & (i + 1).ToString & ")"
                        Case HelperObjects.GenBuildingType.Notional
                            root.Text = "Notional TBD Generation (" & (i + 1).ToString & ")"
                        Case HelperObjects.GenBuildingType.Reference
                            root.Text = "Reference TBD Generation (" & (i + 1).ToString & ")"
                    End Select
                    root.ImageKey = "tbdnew"
                Case HelperObjects.GenerationTask.TBDSimulate
                    Select Case bld
                        Case HelperObjects.GenBuildingType.Actual
                            root.Text = "Actual TBD Simulation (" & (i + 1).ToString & ")"
                        Case HelperObjects.GenBuildingType.Notional
                            root.Text = "Notional TBD Simulation (" & (i + 1).ToString & ")"
                        Case HelperObjects.GenBuildingType.Reference
                            root.Text = "Reference TBD Simulation (" & (i + 1).ToString & ")"
                    End Select
                    root.ImageKey = "tbdsim"
                Case HelperObjects.GenerationTask.TBDResults
                    Select Case bld
                        Case HelperObjects.GenBuildingType.Actual
                            root.Text = "Actual Results Retrieval"
                        Case HelperObjects.GenBuildingType.Notional
                            root.Text = "Notional Results Retrieval"
                        Case HelperObjects.GenBuildingType.Reference
                            root.Text = "Reference Results Retrieval"
                    End Select
                    root.ImageKey = "tbdsim"
                Case HelperObjects.GenerationTask.TPDGenerate
                    Select Case bld
                        Case HelperObjects.GenBuildingType.Actual
                            root.Text = "Actual TPD Generation"
                        Case HelperObjects.GenBuildingType.Notional
                            root.Text = "Notional TPD Generation"
                        Case HelperObjects.GenBuildingType.Reference
                            root.Text = "Reference TPD Generation"
                    End Select
                    root.ImageKey = "tpdnew"
                Case HelperObjects.GenerationTask.TPDSimulate
                    Select Case bld
                        Case HelperObjects.GenBuildingType.Actual
                            root.Text = "Actual TPD Simulation"
                        Case HelperObjects.GenBuildingType.Notional
                            root.Text = "Notional TPD Simulation"
                        Case HelperObjects.GenBuildingType.Reference
                            root.Text = "Reference TPD Simulation"
                    End Select
                    root.ImageKey = "tpdsim"
                Case HelperObjects.GenerationTask.GenDoc
                    Select Case bld
                        Case HelperObjects.GenBuildingType.Actual
                            root.Text = "Actual Documentation"
                        Case HelperObjects.GenBuildingType.Notional
                            root.Text = "Notional Documentation"
                        Case HelperObjects.GenBuildingType.Reference
                            root.Text = "Reference Documentation"
                    End Select
                    root.ImageKey = "report"
            End Select
            ' The selected image is set to match so the icon does not change when the node is
            ' clicked.
            root.SelectedImageKey = root.ImageKey

            tvwOutput.Nodes.Add(root)
        End If

        'Add a new event to the root node.
        Try
            Dim dtm As Date = Date.Now
            Dim strTime As String = dtm.ToString("HH:mm:ss")

            ' Messages are stamped with the local time of arrival, e.g. "Started [14:03:07]".
            Dim child As TreeNode = root.Nodes.Add(msg & " [" & strTime & "]")
            child.ImageKey = s
            child.SelectedImageKey = s

            ' Selecting the newest child keeps the latest message in view.
            tvwOutput.SelectedNode = child
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Scheduler pass, called again as each task ends: it counts that task as no longer running,
    ''' starts Ready tasks until numThreads are running, then either finishes the run or reports
    ''' that it is stuck.
    ''' </summary>
    Public Sub Run()
        ' The guard keeps the count from going below zero on the first call, when nothing has
        ' started yet.
        If NumRunningTasks > 0 Then
            NumRunningTasks -= 1
        End If

        Dim completed As Integer = 0

        ' Tasks start in list order. With numThreads = 2 and one task still running, the loop
        ' starts the first Ready task it finds and then stops at the next task.
        For Each gen As generationObject In tasks
            If NumRunningTasks <> numThreads Then
                ' Only Ready tasks start; UnQueueNext moves Queued tasks to Ready once their
                ' prerequisites are cleared.
                If gen.State = HelperObjects.GenerationState.Ready And Not gen.IsComplete And Not gen.IsRunning Then
                    gen.Run()
                    NumRunningTasks += 1
                End If
            Else
                ' Leaving early also stops the completion count, so tasks after this point are not
                ' counted and TasksComplete cannot fire on this pass.
                Exit For
            End If

            If gen.IsComplete Then
                completed += 1
            End If
        Next

        ' An empty task list also gives 0 = 0 and goes straight to completion.
        If completed = tasks.Count Then
            TasksComplete()
            Exit Sub
        End If

        ' Nothing running and not everything complete means no remaining task can become Ready, so
        ' the locks from btnGenerate_Click are released and the user is told why.
        If NumRunningTasks = 0 Then
            'Tasks have ended but could not complete
            isRunning = False
            grpGen.Enabled = True
            grpRun.Enabled = True
            cmbCores.Enabled = True
            btnGenerate.Enabled = True
            btnAbort.Enabled = False
            frmMain.UnlockControls()
            frmMain.UKBRWizard.UnlockControls()

            frmMain.PopulateFileList()
            PopulateRuns()

            AddTaskEvent("Unable to proceed further. Some tasks could not be run due to prerequisites not being filled.", HelperObjects.OutputInfoType.Err, HelperObjects.GenBuildingType.Unknown, HelperObjects.GenerationTask.Prepare, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Hands the project, the finished tasks, the documentation choices, the chkDetails control
    ''' itself and the report view to completedThread, in this positional order.
    ''' </summary>
    Private Sub TasksComplete()
        'All tasks have been completed successfully
        Dim objs As New List(Of Object)
        objs.Add(frmMain.myProject)
        objs.Add(tasks)
        objs.Add(chkActGenDoc.CheckState)
        objs.Add(chkNotGenDoc.CheckState)
        objs.Add(chkRefGenDoc.CheckState)
        objs.Add(chkDetails)
        objs.Add(frmMain.ReportView)

        completedThread.WorkerReportsProgress = True
        completedThread.RunWorkerAsync(objs)
    End Sub

    ''' <summary>
    ''' Called when a task finishes. It maps the task's building and task type to its prerequisite
    ''' flag, clears that flag from the tasks waiting on it, and promotes any Queued task left with
    ''' no prerequisites to Ready for the next Run pass.
    ''' </summary>
    Public Sub UnQueueNext(_buildtype As HelperObjects.GenBuildingType, _tasktype As HelperObjects.GenerationTask, _ss As SourceSet)
        Dim pre As HelperObjects.TaskPrereq = Nothing

        ' Finalise, Prepare and GenDoc have no case here, so pre stays 0, the And tests below are
        ' false, and only the final Ready check has any effect.
        Select Case _tasktype
            Case HelperObjects.GenerationTask.TBDGenerate
                Select Case _buildtype
                    Case HelperObjects.GenBuildingType.Actual
                        pre = HelperObjects.TaskPrereq.ActTBDGen
                    Case HelperObjects.GenBuildingType.Notional
                        pre = HelperObjects.TaskPrereq.NotTBDGen
                    Case HelperObjects.GenBuildingType.Reference
                        pre = HelperObjects.TaskPrereq.RefTBDGen
                End Select
            Case HelperObjects.GenerationTask.TBDSimulate
                Select Case _buildtype
                    Case HelperObjects.GenBuildingType.Actual
                        pre = HelperObjects.TaskPrereq.ActTBDSim
                    Case HelperObjects.GenBuildingType.Notional
                        pre = HelperObjects.TaskPrereq.NotTBDSim
                    Case HelperObjects.GenBuildingType.Reference
                        pre = HelperObjects.TaskPrereq.RefTBDSim
                End Select
            Case HelperObjects.GenerationTask.TBDResults
                Select Case _buildtype
                    Case HelperObjects.GenBuildingType.Actual
                        pre = HelperObjects.TaskPrereq.ActTBDRes
                    Case HelperObjects.GenBuildingType.Notional
                        pre = HelperObjects.TaskPrereq.NotTBDRes
                    Case HelperObjects.GenBuildingType.Reference
                        pre = HelperObjects.TaskPrereq.RefTBDRes
                End Select
            Case HelperObjects.GenerationTask.TPDGenerate
                Select Case _buildtype
                    Case HelperObjects.GenBuildingType.Actual
                        pre = HelperObjects.TaskPrereq.ActTPDGen
                    Case HelperObjects.GenBuildingType.Notional
                        pre = HelperObjects.TaskPrereq.NotTPDGen
                    Case HelperObjects.GenBuildingType.Reference
                        pre = HelperObjects.TaskPrereq.RefTPDGen
                End Select
            Case HelperObjects.GenerationTask.TPDSimulate
                Select Case _buildtype
                    Case HelperObjects.GenBuildingType.Actual
                        pre = HelperObjects.TaskPrereq.ActTPDSim
                    Case HelperObjects.GenBuildingType.Notional
                        pre = HelperObjects.TaskPrereq.NotTPDSim
                    Case HelperObjects.GenBuildingType.Reference
                        pre = HelperObjects.TaskPrereq.RefTPDSim
                End Select
        End Select

        For Each Task As generationObject In tasks
            ' TBD generation and simulation are per source set, so a finished step only clears the
            ' flag for tasks on that same source set instance.
            If Task.TaskType = HelperObjects.GenerationTask.TBDGenerate Or Task.TaskType = HelperObjects.GenerationTask.TBDSimulate Then
                If (Task.PreReq And pre) And (Task.SourceSet Is _ss) Then
                    Task.PreReq -= pre
                End If
            ElseIf Task.TaskType = HelperObjects.GenerationTask.TBDResults Then
                If (Task.PreReq And pre) Then
                    If Task.SourceSets.Contains(_ss) Then
                        Task.SourceSets.Remove(_ss)
                    End If

                    If Task.SourceSets.Count = 0 Then
                        Task.PreReq -= pre
                    End If
                End If
            Else
                ' Every other task type loses the flag as soon as any matching step finishes.
                If Task.PreReq And pre Then
                    Task.PreReq -= pre
                End If
            End If

            ' Only Queued tasks are promoted, so tasks already running, complete or in another
            ' state keep their state.
            If Task.PreReq = 0 And Task.State = HelperObjects.GenerationState.Queued Then
                Task.State = HelperObjects.GenerationState.Ready
            End If
        Next
    End Sub

    Private Sub btnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        tvwTasks.ExpandAll()
    End Sub

    Private Sub btnCollapse_Click(sender As Object, e As EventArgs) Handles btnCollapse.Click
        tvwTasks.CollapseAll()
    End Sub

    ''' <summary>
    ''' Asks every task to abort and disables the button so it is not pressed twice; the UI is
    ''' restored later by Errored, once no task is still active.
    ''' </summary>
    Private Sub btnAbort_Click(sender As Object, e As EventArgs) Handles btnAbort.Click
        AddTaskEvent("Attempting to abort tasks", HelperObjects.OutputInfoType.Info, HelperObjects.GenBuildingType.Finalise, HelperObjects.GenerationTask.Finalise, Nothing)

        btnAbort.Enabled = False

        For Each task As generationObject In tasks
            task.Abort()
        Next
    End Sub

    ''' <summary>
    ''' Switches between naming a new run and picking an existing one. Choosing an existing run also
    ''' makes it the project's current run.
    ''' </summary>
    Private Sub radNew_CheckedChanged(sender As Object, e As EventArgs) Handles radNew.CheckedChanged
        'Enable or disable the appropriate textboxes
        If radNew.Checked Then
            txtNewRun.Enabled = True
            cmbExistingRun.Enabled = False
        Else
            If cmbExistingRun.SelectedItem IsNot Nothing Then
                frmMain.myProject.CurrentRun = cmbExistingRun.SelectedItem.Tag
            End If
            txtNewRun.Enabled = False
            cmbExistingRun.Enabled = True
        End If
        ' bUpdating is set during batch checkbox changes in lblBuilding_MouseClick, which then
        ' rebuilds the stages and tree once itself.
        If Not bUpdating Then
            SetupStages(Nothing)

            PopulateTree()
        End If
    End Sub

    Private Sub cmbCores_MouseHover(sender As Object, e As EventArgs) Handles cmbCores.MouseHover
        ttGen.Show("The maximum number of cores the application is permitted to use to perform tasks.", DirectCast(sender, IWin32Window))
    End Sub

#End Region

    ''' <summary>
    ''' Restores the UI after an abort or failure, but only once no task is Custom, InProgress,
    ''' Queued or Ready. Earlier calls return early, so the last task to stop does the restore.
    ''' </summary>
    Public Sub Errored()
        For Each tsk As generationObject In tasks
            If tsk.State = HelperObjects.GenerationState.Custom Or tsk.State = HelperObjects.GenerationState.InProgress Or tsk.State = HelperObjects.GenerationState.Queued Or tsk.State = HelperObjects.GenerationState.Ready Then
                Exit Sub
            End If
        Next

        Try
            'Tasks have ended but could not complete
            isRunning = False
            grpGen.Enabled = True
            grpRun.Enabled = True
            cmbCores.Enabled = True
            btnGenerate.Enabled = True
            btnAbort.Enabled = False
            frmMain.UnlockControls()
            frmMain.UKBRWizard.UnlockControls()

            frmMain.PopulateFileList()
            PopulateRuns()
            PopulateTree()

            AddTaskEvent("Aborted", HelperObjects.OutputInfoType.Fail, HelperObjects.GenBuildingType.Finalise, HelperObjects.GenerationTask.Finalise, Nothing)

            ' After an abort the run option goes back to overwrite.
            radOverwrite.Checked = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

#End Region

#Region " Methods "

    ''' <summary>
    ''' Clicking a row or column label toggles all highlighted checkboxes together, each set to the
    ''' opposite of the first one's state. If the first is checked, all are unchecked.
    ''' </summary>
    Private Sub lblBuilding_MouseClick(sender As Object, e As MouseEventArgs) Handles lblRef.MouseClick, lblNot.MouseClick, lblAct.MouseClick, lblBuilding.MouseClick, lblGenTBD.MouseClick, lblSimTBD.MouseClick, lblGenTPD.MouseClick, lblSimTPD.MouseClick, lblGenDoc.MouseClick, lblRetRes.MouseClick
        Dim check As Boolean = True
        ' bUpdating stops handlers such as radNew_CheckedChanged from rebuilding the stages and
        ' tree for each checkbox; SetupStages and PopulateTree then run once after the batch.
        bUpdating = True

        If chkHighlighted.Count > 0 Then
            check = Not chkHighlighted.First.Checked
        End If

        For Each mychk As CheckBox In chkHighlighted
            mychk.Checked = check
        Next

        SetupStages(Nothing)

        bUpdating = False

        PopulateTree()

        ' The highlight is applied again after the tree rebuild, for the clicked label.
        LabelHighlight(sender)
    End Sub

#End Region

End Class
