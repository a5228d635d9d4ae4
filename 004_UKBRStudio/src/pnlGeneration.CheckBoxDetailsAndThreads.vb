' Drives the generation panel's task matrix and the background work that brackets a generation
' run. CheckBoxDetails ties each matrix checkbox to a building type and a task, and turns its
' state into an image key and highlight colours. prepThread checks the project before a run: it
' cleans and saves the project, sets up the run folder, and checks shading, the constructions
' database, zone occupancy and the HVAC setup. When it finishes it calls Run if the checks pass,
' or Complete if they were cancelled. completedThread writes raw data dumps and BRUKL/EPC reports,
' then clears the matrix and calls Complete. Both workers send numeric progress codes that their
' ProgressChanged handlers turn into task events, and bUpdating makes guarded handlers ignore
' changes the code makes itself.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading
Imports EDSL.Controls
Imports UKBRData
Imports HelperObjects

Partial Public Class pnlGeneration
    Inherits System.Windows.Forms.UserControl

#Region "Definitions"

    ''' <summary>
    ''' Details of checkboxes in the main matrix
    ''' </summary>
    ''' <remarks></remarks>
    Private Class CheckBoxDetails
        ''' <summary>
        ''' Set only by DoHighlight, and true only while highlighted on a checkbox whose state is
        ''' not NA.
        ''' </summary>
        Public isHighlight As Boolean = False
        ''' <summary>
        ''' Main checkbox control
        ''' </summary>
        ''' <remarks></remarks>
        Public parent As CheckBox
        ''' <summary>
        ''' Corresponsing building type
        ''' </summary>
        ''' <remarks></remarks>
        Public building As GenBuildingType
        ''' <summary>
        ''' Task it controls
        ''' </summary>
        ''' <remarks></remarks>
        Public task As GenerationTask
        ''' <summary>
        ''' Checkstate equating to a CheckBoxState
        ''' </summary>
        ''' <remarks></remarks>
        Public state As CheckBoxState

        ''' <summary>
        ''' Checkstate for restoring after an invalid state
        ''' </summary>
        ''' <remarks></remarks>
        Public offstate As CheckBoxState = CheckBoxState.Skip

        ''' <summary>
        ''' Creates a new set of checkbox details
        ''' </summary>
        ''' <param name="par">Main checkbox control</param>
        ''' <param name="bldg">Corresponsing building type</param>
        ''' <param name="tsk">Task it controls</param>
        ''' <param name="st">Checkstate equating to a CheckBoxState</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal par As CheckBox, ByVal bldg As GenBuildingType, ByVal tsk As GenerationTask, ByVal st As CheckBoxState)
            ' Storing the details in the control's Tag lets code that only has the CheckBox get
            ' back to its building, task and state.
            parent = par
            par.Tag = Me
            building = bldg
            task = tsk
            ' The state field starts at Perform, the enum's zero value, so this first call always
            ' passes the NA guard in SetState, even when st is NA.
            SetState(st)
        End Sub

        ''' <summary>
        ''' Updates the state and the image key shown on the checkbox button. Once a checkbox
        ''' reaches NA, every later call is ignored, so NA is final for that instance.
        ''' </summary>
        Public Sub SetState(ByVal st As CheckBoxState)

            ' The guard tests the current state, not the new one. A change into NA is therefore
            ' applied, but any change out of NA is refused.
            If state = CheckBoxState.NA Then Return
            ' Perform is never stored as the restore state. For example, Done followed by Perform
            ' leaves offstate at Done, so the earlier state can be restored.
            If st <> CheckBoxState.Perform Then offstate = st
            state = st
            Select Case st
                Case CheckBoxState.Perform
                    parent.ImageKey = "do"
                Case CheckBoxState.Skip
                    parent.ImageKey = "dont"
                Case CheckBoxState.Done
                    parent.ImageKey = "done"
                Case CheckBoxState.Part
                    parent.ImageKey = "part"
                Case CheckBoxState.Invalid
                    parent.ImageKey = "inv"
                Case CheckBoxState.NA
                    parent.ImageKey = "na"
            End Select

        End Sub

        ''' <summary>
        ''' isHighlight is cleared first, so a failed highlight request on an NA checkbox leaves it
        ''' false. Turning the highlight off always restores Window colours, whatever the state.
        ''' </summary>
        Public Sub DoHighlight(ByVal val As Boolean)
            isHighlight = False
            If val Then
                If state <> CheckBoxState.NA Then
                    isHighlight = True
                    parent.BackColor = SystemColors.Highlight
                    ' CheckedBackColor is set as well, so a checked button shows the same colour
                    ' as an unchecked one.
                    parent.FlatAppearance.CheckedBackColor = SystemColors.Highlight
                End If
            Else
                parent.BackColor = SystemColors.Window
                parent.FlatAppearance.CheckedBackColor = SystemColors.Window
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Check box states
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum CheckBoxState
        ''' <summary>
        ''' Perform is value 0, which is the default state of a new CheckBoxDetails before SetState
        ''' runs.
        ''' </summary>
        Perform
        Skip
        Done
        Part
        Invalid
        NA
    End Enum

    ''' <summary>
    ''' Handler type for SimulationCompleteEvent, which Complete raises as its last step.
    ''' </summary>
    Public Delegate Sub SimulationCompleteEventEventHandler()

#End Region

#Region "Checkbox Control Events"

    ''' <summary>
    ''' Ignored during programmatic updates. Otherwise the selected item's Tag becomes the project's
    ''' current run and the stages are rebuilt for it.
    ''' </summary>
    Private Sub cmbExistingRun_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbExistingRun.SelectedIndexChanged
        If bUpdating Then Return
        frmMain.myProject.CurrentRun = cmbExistingRun.SelectedItem.Tag
        SetupStages(Nothing)
    End Sub

    ''' <summary>
    ''' Checks are reinitialised before the tree and stages are rebuilt, so those later steps see
    ''' the new source set's state.
    ''' </summary>
    Private Sub cmbSourceSets_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSourceSets.SelectedIndexChanged
        If bUpdating Then Return
        InitChecks()
        PopulateTree()
        SetupStages(Nothing)
    End Sub

#End Region

#Region "Preparation thread"


    ''' <summary>
    ''' The argument list is positional: the project, the clone flag, the run root, the clone name,
    ''' the existing run, then three check states passed as integers. Any failed check sets e.Cancel
    ''' and returns, and RunWorkerCompleted then calls Complete instead of Run.
    ''' </summary>
    Private Sub prepThread_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles prepThread.DoWork

        e.Cancel = False

        Dim args As List(Of Object) = CType(e.Argument, List(Of Object))
        Dim ws As Project = CType(args(0), Project)

        Dim CloneTbd As Boolean = CType(args(1), Boolean)
        Dim TbdRoot As String = CType(args(2), String)
        Dim CloneName As String = CType(args(3), String)
        Dim tRun As Run = CType(args(4), Run)

        ' The boxed value goes through CInt and is then converted implicitly to the CheckState
        ' enum.
        Dim actionTaskCalcU As CheckState = CInt(args(5))
        Dim actionTaskNotional As CheckState = CInt(args(6))
        Dim actionTaskActual As CheckState = CInt(args(7))

        ' Each semaphore starts with count 0 and maximum 1, so no waiter can enter until a Release
        ' call. The matching thread counters are reset to zero here.
        ws.Building.TCDAccess = New Semaphore(0, 1)
        ws.Building.TCDThreads = 0
        ws.Building.ActTBDAccess = New Semaphore(0, 1)
        ws.Building.ActTBDThreads = 0
        ws.Building.GALDAVIAAccess = New Semaphore(0, 1)
        ws.Building.GALDAVIAThreads = 0

        Try

            prepThread.ReportProgress(0)

            'Clean
            ws = ws.Clean
            ' ws now points to the cleaned project. Everything below, including the run list and
            ' current run, changes that object and not the one passed in.
            ws.SaveProject(True)

            If CloneTbd Then

                ' The new run is built on the cleaned project. Its directory is assigned only
                ' after the folder question below is settled.
                Dim nSet As Run = New Run(ws)

                Dim tName As String = IO.Path.Combine(TbdRoot, "Runs", CloneName)
                If Not IO.Directory.Exists(TbdRoot & "Runs") Then IO.Directory.CreateDirectory(TbdRoot & "Runs")
                If IO.Directory.Exists(tName) Then
                    prepThread.ReportProgress(1)

                    Dim res As MsgBoxResult
                    ' Automated tests always choose to overwrite, so no dialog blocks the worker.
                    If frmMain.AutomatedTest Then
                        res = MsgBoxResult.Yes
                    Else
                        res = MsgBox("Run folder already exists - overwrite?", MsgBoxStyle.YesNo)
                    End If

                    ' On overwrite, the existing folder is reused as it is. Only the first run
                    ' whose directory matches is removed from the project's run list.
                    If res = MsgBoxResult.Yes Then
                        ' newRun is built only to supply the directory string for the comparison,
                        ' and it is dropped afterwards.
                        Dim newRun As New Run(frmMain.myProject)
                        newRun.RunDirectory = tName

                        For Each rn As Run In ws.Runs
                            If rn.RunDirectory = newRun.RunDirectory Then
                                ws.Runs.Remove(rn)
                                rn = Nothing
                                ' Leaving the loop right after Remove avoids carrying on over a
                                ' collection that was just changed.
                                Exit For
                            End If
                        Next

                        newRun = Nothing
                    Else
                        ' Declining the overwrite cancels preparation, and nothing is added to the
                        ' run list.
                        e.Cancel = True
                        Return
                    End If
                Else
                    IO.Directory.CreateDirectory(tName)
                End If

                ' The new run gets the folder and then becomes both a member of the run list and
                ' the current run.
                nSet.RunDirectory = tName

                'add it to the run collection and set it as the current run
                ws.Runs.Add(nSet)
                ws.CurrentRun = nSet

            Else

                'use the existing run
                ws.CurrentRun = tRun

            End If

            'check for sourceset shading
            For Each ss As SourceSet In ws.Building.SourceSets
                ' A source set with a step size of zero or less stops preparation. Its source TBD
                ' file name is passed as UserState, and the progress handler puts it into the
                ' error text for code 2.
                If ss.ShadowStepSize <= 0 Then
                    prepThread.ReportProgress(2, ss.SourceTBD.FileName)
                    e.Cancel = True
                    Return
                End If
            Next

            'Calculate Ufactor Losses
            If actionTaskCalcU = CheckState.Checked Then
                ws.Building.CalcWeightedUValue(Nothing)
            End If


            ' The constructions database is checked only when a notional or actual task is ticked.
            ' Every tick box is read, because Or does not short-circuit.
            If actionTaskNotional = CheckState.Checked Or actionTaskActual = CheckState.Checked Then

                'Check TCD for constructions
                Dim missingconstructions As New Collection(Of String)
                ' These are the names expected in the database. Each one found is removed from the
                ' list, so any names left at the end are the missing ones.
                missingconstructions.Add("Notional Ground Floor")
                missingconstructions.Add("Notional Exposed Floor")
                missingconstructions.Add("Notional External Wall 1")
                missingconstructions.Add("Notional Internal Partition")
                missingconstructions.Add("Notional Internal Floor")
                missingconstructions.Add("Notional Frame")
                missingconstructions.Add("Notional Roof 1")
                missingconstructions.Add("Notional Pedestrian Door")
                missingconstructions.Add("Notional Vehicle Door")
                missingconstructions.Add("Notional External Wall 2")
                missingconstructions.Add("Notional Roof 2")
                missingconstructions.Add("Notional Side Lit Glazing")
                missingconstructions.Add("Notional Roof Lit Glazing")
                missingconstructions.Add("Reference Ground Floor")
                missingconstructions.Add("Reference Floor")
                missingconstructions.Add("Reference External Wall")
                missingconstructions.Add("Reference Internal Wall")
                missingconstructions.Add("Reference Internal Window")
                missingconstructions.Add("Reference Internal Floor")
                missingconstructions.Add("Reference Frame")
                missingconstructions.Add("Reference Roof")
                missingconstructions.Add("Reference Pedestrian Door")
                missingconstructions.Add("Reference Vehicle Access Door")
                missingconstructions.Add("Reference Display Window")
                missingconstructions.Add("Reference Glazing 1")
                missingconstructions.Add("Reference Glazing 2")
                missingconstructions.Add("Reference Glazing 3")

                Dim TCD As TCD.Document = Nothing

                ' Creating the document object goes through the retry helper, which allows another
                ' attempt if the first creation fails.
                Retry.RetryAction(
                    Sub()
                        TCD = New TCD.Document
                    End Sub, 5, 100)

                ' On each early exit the document is closed and its COM object released before
                ' cancelling. Code 4 is logged as "unable to be opened".
                If Not FileAccess.TryOpenFileReadOnly(ws.Building.TCDPath, False) Then
                    TCD.close()
                    FileAccess.ClearCOMObject(TCD)
                    TCD = Nothing
                    prepThread.ReportProgress(4)
                    e.Cancel = True
                    Return
                End If

                ' Code 5 is logged as "not found" when the read-only open fails.
                If Not TCD.openReadOnly(ws.Building.TCDPath) Then
                    TCD.close()
                    FileAccess.ClearCOMObject(TCD)
                    TCD = Nothing
                    prepThread.ReportProgress(5)
                    e.Cancel = True
                    Return
                End If

                'compile any missing constructions
                Dim root As TCD.ConstructionFolder = TCD.constructionRoot
                ' Folders and constructions are indexed from 1. Each loop ends when the indexer
                ' returns Nothing.
                Dim i As Integer = 1
                Dim folder As TCD.ConstructionFolder = root.childFolders(i)
                While Not folder Is Nothing
                    Select Case folder.name
                        ' Only constructions in these two folders count. A name found in any other
                        ' folder does not satisfy the list.
                        Case "Notional Constructions", "Reference Constructions"
                            Dim j As Integer = 1
                            Dim construction As TCD.Construction = folder.constructions(j)
                            While Not construction Is Nothing
                                ' Removing a name that is not in the list, such as an extra
                                ' construction, leaves the list unchanged.
                                missingconstructions.Remove(construction.name)
                                j += 1
                                construction = folder.constructions(j)
                            End While
                    End Select
                    i += 1
                    folder = root.childFolders(i)
                End While

                ' The database is released before the result is judged, so the COM object is freed
                ' on both the pass path and the fail path.
                TCD.close()
                FileAccess.ClearCOMObject(TCD)
                TCD = Nothing

                'check if any are missing
                If missingconstructions.Count > 0 Then
                    prepThread.ReportProgress(3)
                    e.Cancel = True
                    Return
                End If

            End If

            ' For each HVAC zone whose GUID matches a model zone: if it has a system but no
            ' activity, it is a violation; if it has a system and an activity, the building counts
            ' as treated. Zones with no system, or with no matching model zone, affect neither
            ' outcome.
            Dim unoccupiedViolations As New Collection(Of String)
            Dim TreatedZone As Boolean = False
            Dim currentProject As Project = ws

            For Each TPDxZone In currentProject.Building.TPDxSource.Zones

                Dim modelZone = currentProject.Building.GetZoneByGUID(TPDxZone.GUID)
                If Not modelZone Is Nothing Then

                    Dim Activity As HelperClasses.ActivityData = currentProject.ActivityLookupv4_1d(modelZone.ActivityID)

                    If Not TPDxZone.System Is Nothing Then
                        If Activity Is Nothing Then
                            unoccupiedViolations.Add(TPDxZone.Name)
                        Else
                            TreatedZone = True
                        End If
                    End If

                End If


            Next

            ' Code 6 is logged, then a message box lists every violating zone name, one per line,
            ' before cancelling.
            If unoccupiedViolations.Count > 0 Then 'checks for unoccupied zones on system
                prepThread.ReportProgress(6)
                Dim Message As String = "The following zones are unoccupied and unheated, yet are applied to a system:" + vbCrLf
                For Each vio In unoccupiedViolations
                    Message &= vio + vbCrLf
                Next
                MessageBox.Show(Message, "Error: Cannot proceed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Cancel = True
                Return
            End If

            ' At least one zone must be both on a system and have an activity. Otherwise code 7 is
            ' logged and preparation is cancelled.
            If TreatedZone = False Then
                prepThread.ReportProgress(7)
                e.Cancel = True
                Return
            End If

            ' A run with no HVAC setup takes the building's setup. A different setup object,
            ' compared by reference with Is, needs confirmation: Yes rebinds the run and No
            ' cancels.
            If ws.CurrentRun.TPDxSource Is Nothing Then
                ws.CurrentRun.TPDxSource = ws.Building.TPDxSource
            ElseIf Not ws.CurrentRun.TPDxSource Is ws.Building.TPDxSource Then
                If MsgBox("Selected HVAC setup does not match the original setup specified for this run." & vbCrLf &
                    "Original Setup: " & ws.CurrentRun.TPDxSource.Name & vbCrLf &
                    "Active Setup: " & ws.Building.TPDxSource.Name & vbCrLf & vbCrLf &
                    "Continue anyway?", MsgBoxStyle.YesNo, "HVAC Setup Mismatch") = MsgBoxResult.Yes Then
                    ws.CurrentRun.TPDxSource = ws.Building.TPDxSource
                Else
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            ' Any exception shows the failing method, the stack trace and the message, then
            ' cancels. As a result the worker always finishes through the cancelled or normal
            ' path.
            MsgBox("Unexpected error starting tasks: " & vbCrLf & vbCrLf & ex.TargetSite.Name & vbCrLf & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf & ex.Message)
            e.Cancel = True
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the thread that started the worker and turns prepThread's codes 0 to 7 into task
    ''' events. Code 2 reads the file name from UserState.
    ''' </summary>
    Private Sub prepThread_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles prepThread.ProgressChanged
        Select Case e.ProgressPercentage
            Case 0
                AddTaskEvent("Starting", OutputInfoType.Start, -1, -1, Nothing)
            Case 1
                AddTaskEvent("Run folder already exists", OutputInfoType.Err, -1, -1, Nothing)
            Case 2
                AddTaskEvent("No shading data in Source TBD """ + e.UserState + """", OutputInfoType.Err, -1, -1, Nothing)
            Case 3
                AddTaskEvent("Constructions database missing expected constructions", OutputInfoType.Err, -1, -1, Nothing)
            Case 4
                AddTaskEvent("Constructions database unable to be opened", OutputInfoType.Err, -1, -1, Nothing)
            Case 5
                AddTaskEvent("Constructions database not found", OutputInfoType.Err, -1, -1, Nothing)
            Case 6
                AddTaskEvent("Unoccupied and Unheated zone applied to a system.", OutputInfoType.Err, -1, -1, Nothing)
            Case 7
                AddTaskEvent("Building has no treated zones.", OutputInfoType.Err, -1, -1, Nothing)

        End Select
    End Sub

    ''' <summary>
    ''' Cancelled reflects e.Cancel set in DoWork. Exceptions are caught there, so this choice
    ''' covers every way the preparation ends.
    ''' </summary>
    Private Sub prepThread_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles prepThread.RunWorkerCompleted
        If e.Cancelled Then
            Complete()
        Else
            Run()
        End If

    End Sub
#End Region

#Region "Completed thread"

    ''' <summary>
    ''' Positional arguments: the project, the task list, then the BRUKL, EPC and SFP check states
    ''' as integers. Index 6 is the reports panel, and index 5 is not read here.
    ''' </summary>
    Private Sub completedThread_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles completedThread.DoWork
        Dim args As List(Of Object) = CType(e.Argument, List(Of Object))
        Dim ws As Project = CType(args(0), Project)
        Dim tasks As Collection(Of generationObject) = CType(args(1), Collection(Of generationObject))
        Dim makeBRUKL As CheckState = CInt(args(2))
        Dim makeEPC As CheckState = CInt(args(3))
        Dim SFP As CheckState = CInt(args(4))
        Dim rpts As pnlReports = CType(args(6), pnlReports)

        Dim currentRun As Run = ws.CurrentRun
        Dim au As FileSet = currentRun.ActualFileSet
        Dim nt As FileSet = currentRun.NotionalFileSet
        Dim r As FileSet = currentRun.ReferenceFileSet
        Dim rDir As String = currentRun.RunDirectory

        ' Only the first GenDoc task is acted on, since both the Exit For and the Return end the
        ' loop. With no GenDoc task, nothing is written.
        For Each task As generationObject In tasks
            If task.TaskType = GenerationTask.GenDoc Then
                'do the raw data dump first
                completedThread.ReportProgress(0)
                ' Each dump is written only if that file set has results, and the Reports folder
                ' is created on first need.
                If Not au.ResultSet Is Nothing Then
                    If Not IO.Directory.Exists(IO.Path.Combine(rDir, "Reports")) Then IO.Directory.CreateDirectory(IO.Path.Combine(rDir, "Reports"))
                    au.ResultSet.RawDataDump(IO.Path.Combine(rDir, "Reports", "actual_data_dump.csv"), "Actual Data Dump")
                End If
                If Not nt.ResultSet Is Nothing Then
                    If Not IO.Directory.Exists(IO.Path.Combine(rDir, "Reports")) Then IO.Directory.CreateDirectory(IO.Path.Combine(rDir, "Reports"))
                    nt.ResultSet.RawDataDump(IO.Path.Combine(rDir, "Reports", "notional_data_dump.csv"), "Notional Data Dump")
                End If

                If Not r.ResultSet Is Nothing Then
                    If Not IO.Directory.Exists(IO.Path.Combine(rDir, "Reports")) Then IO.Directory.CreateDirectory(IO.Path.Combine(rDir, "Reports"))
                    r.ResultSet.RawDataDump(IO.Path.Combine(rDir, "Reports", "reference_data_dump.csv"), "Reference Data Dump")
                End If

                ' Work goes past the dumps only when both actual and notional results exist and
                ' both BRUKL and EPC are ticked. For example, with BRUKL ticked but EPC unticked,
                ' only the dumps are produced.
                If Not (au.ResultSet IsNot Nothing And nt.ResultSet IsNot Nothing And makeBRUKL = CheckState.Checked And makeEPC = CheckState.Checked) Then Exit For

                ' Both flags come from the per-user application registry and default to False when
                ' unset.
                Dim PumpCalc As Boolean = Application.UserAppDataRegistry.GetValue("PumpCalc", False)
                Dim FanCalc As Boolean = Application.UserAppDataRegistry.GetValue("FanCalc", False)


                If ws.Building.DoBuildingRegsCalcs Then
                    ' A BRUKL is created only when neither the pump flag nor the fan flag is set.
                    ' Otherwise any existing BRUKL documents for the actual file set are cleared.
                    If Not PumpCalc And Not FanCalc Then
                        ws.AutomatedTest = frmMain.AutomatedTest
                        completedThread.ReportProgress(1)
                        ws.CreateBRUKL(au, True)
                        ws.ClearEquivalentSFPDoc(au)
                    Else
                        ws.ClearBRUKLDocs(au)
                    End If


                    If Not IO.Directory.Exists(IO.Path.Combine(rDir, "Reports")) Then IO.Directory.CreateDirectory(IO.Path.Combine(rDir, "Reports"))


                    ' The auxiliary energy report is exported as both PDF and XLS whether or not a
                    ' BRUKL was made. The benchmark export also needs the registry flag, a
                    ' reference file set and the reference document checkbox.
                    rpts.Export(4, 5, currentRun, IO.Path.Combine(rDir, "Reports", "SBEM Auxiliary Energy Calc"), "pdf")
                    rpts.Export(4, 5, currentRun, IO.Path.Combine(rDir, "Reports", "SBEM Auxiliary Energy Calc"), "xls")
                    If CBool(Application.UserAppDataRegistry.GetValue("Benchmark", False)) AndAlso (Not currentRun.ReferenceFileSet Is Nothing And chkRefGenDoc.CheckState = CheckState.Checked) Then
                        rpts.Export(4, 101, currentRun, IO.Path.Combine(rDir, "Reports", "Benchmark Case Report"), "xls")
                    End If


                End If

                ' The EPC path needs reference results, the SFP tick and EPC calculations enabled.
                ' The EPC itself is built from the actual file set, and code 3 is logged instead
                ' when either flag is set.
                If Not r.ResultSet Is Nothing And SFP = CheckState.Checked Then
                    If ws.Building.DoEPCCalcs Then

                        If (PumpCalc Or FanCalc) = False Then
                            completedThread.ReportProgress(2)
                            ws.AutomatedTest = frmMain.AutomatedTest
                            ws.CreateEPC(au)
                        Else
                            completedThread.ReportProgress(3)
                        End If
                    End If
                End If

                Return

            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns completedThread's codes 0 to 3 into task events on the thread that started the worker.
    ''' </summary>
    Private Sub completedThread_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles completedThread.ProgressChanged
        Select Case e.ProgressPercentage
            Case 0
                AddTaskEvent("Performing Raw Data Dump", OutputInfoType.BRUKL, -2, -2, Nothing)
            Case 1
                AddTaskEvent("Creating BRUKL", OutputInfoType.BRUKL, -2, -2, Nothing)
            Case 2
                AddTaskEvent("Creating EPC", OutputInfoType.EPC, -2, -2, Nothing)
            Case 3
                AddTaskEvent("Cannot Create EPC with DSM Fans", OutputInfoType.Err, -2, -2, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Every matrix checkbox is unchecked with bUpdating set, so handlers that test it ignore these
    ''' changes. Complete then unlocks the UI.
    ''' </summary>
    Private Sub completedThread_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles completedThread.RunWorkerCompleted
        AddTaskEvent("Completed", OutputInfoType.Pass, -2, -2, Nothing)
        bUpdating = True
        For Each detail As CheckBoxDetails In chkDetails
            detail.parent.Checked = False
        Next
        bUpdating = False
        Complete()
    End Sub

#End Region

#Region "Completed Checks"

    ''' <summary>Gives the generation controls, the main window and the wizard back after a run ends or is cancelled.</summary>
    Private Sub UnlockGenerationControls()
        isRunning = False
        grpGen.Enabled = True
        grpRun.Enabled = True
        cmbCores.Enabled = True
        btnGenerate.Enabled = True
        btnAbort.Enabled = False
        frmMain.UnlockControls()
        frmMain.UKBRWizard.UnlockControls()
    End Sub

    ''' <summary>
    ''' Shared end point for a cancelled preparation and a finished completion pass. The event is
    ''' raised last, so subscribers see the refreshed file list, runs and tree.
    ''' </summary>
    Private Sub Complete()

        UnlockGenerationControls()
        frmMain.PopulateFileList()
        PopulateRuns()
        PopulateTree()

        radOverwrite.Checked = True
        RaiseEvent SimulationCompleteEvent()

    End Sub

#End Region

    ''' <summary>
    ''' Prepares the panel, ticks the listed task checkboxes on Instance, and makes sure a current
    ''' run exists to take the given directory. It then starts generation by calling the button
    ''' handler directly with no sender or event arguments.
    ''' </summary>
    Public Sub SimulateStudioProject(ByVal rundirectory As String)
        Init()
        Instance.chkActGenDoc.Checked = True
        Instance.chkActGenSys.Checked = True
        Instance.chkActGenTbd.Checked = True
        Instance.chkActRes.Checked = True
        Instance.chkActSimSys.Checked = True
        Instance.chkActSimTbd.Checked = True
        Instance.chkNotGenDoc.Checked = True
        Instance.chkNotGenSys.Checked = True
        Instance.chkNotRes.Checked = True
        Instance.chkNotSimSys.Checked = True
        Instance.chkNotSimTbd.Checked = True
        Instance.chkRefGenDoc.Checked = True
        Instance.chkRefGenSys.Checked = True
        Instance.chkRefGenTbd.Checked = True
        Instance.chkRefRes.Checked = True
        Instance.chkRefSimSys.Checked = True
        Instance.chkRefSimTbd.Checked = True
        If frmMain.myProject.CurrentRun Is Nothing Then
            frmMain.myProject.CurrentRun = New Run(frmMain.myProject)
        End If
        frmMain.myProject.CurrentRun.RunDirectory = rundirectory

        btnGenerate_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Disposes the report generator and drops the field's reference to it.
    ''' </summary>
    Public Sub CleanupResources()
        rptGen.Dispose()
        rptGen = Nothing
    End Sub
End Class
