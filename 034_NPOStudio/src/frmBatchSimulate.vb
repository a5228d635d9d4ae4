' Runs a batch of building-file simulations in the background and shows each one's progress as a
' row in a tree list. Init gathers the .tbd or .tpd files from the project's proposed list and its
' four baseline lists into SimulationNode rows. The Simulate button calls RunSims once per chosen
' slot, and each call starts one SimulationObj on the next checked row. Each SimulationObj opens
' its file on a BackgroundWorker and gives the engine a message-window handle; the engine's
' progress messages come back through WindowProc, which updates the row via SetState. When a run
' ends, Terminate counts it and calls RunSims again, so slots refill until every checked row is
' done, and then the form resets.
Imports TBD
Imports TPD
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports NPOData
Imports System.Threading
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports EDSL.Controls.Tree

Public Class frmBatchSimulate

    ' Our resource manager so we can get at our string Resources
    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager
    ''' <summary>
    ''' Chooses between .tbd and .tpd files for the whole form; the constructor sets it once, and
    ''' Init and every SimulationObj read it.
    ''' </summary>
    Public IsTBD As Boolean
    ''' <summary>
    ''' Number of simulations run at once, fixed when a batch starts; it stays zero until then, and
    ''' btnCancel_Click checks it before collecting garbage on exit.
    ''' </summary>
    Private cores As Integer
    ''' <summary>
    ''' Ordinal, among checked rows only, of the next simulation to start; RunSims passes it to
    ''' GetCheckedNode and then increments it.
    ''' </summary>
    Private currentSim As Integer
    Private totalSim As Integer
    ''' <summary>
    ''' Terminate increments this as each run ends; a cancel pushes it past totalSim so that no
    ''' further run starts.
    ''' </summary>
    Private completedSim As Integer
    Public isRunning As Boolean
    ''' <summary>
    ''' Set when the user aborts; at the finish it suppresses the info labels and the beep, and
    ''' leaves Simulate enabled.
    ''' </summary>
    Private bCancel As Boolean = False
    Private simModel As TreeModel = New TreeModel()
    ''' <summary>
    ''' Runs now in progress: RunSims adds each one before starting it and Terminate removes it, and
    ''' a batch only finishes once this is empty.
    ''' </summary>
    Private _runningSims As Collection(Of SimulationObj) = New Collection(Of SimulationObj)()
    ''' <summary>
    ''' Set once the finish branch of RunSims has run, so that later calls from other slots return
    ''' at once; btnSimulate_Click clears it.
    ''' </summary>
    Private bReq As Boolean = False

    ''' <summary>
    ''' The UI culture is set before InitializeComponent so that both the designer resources and
    ''' every later rm.GetString resolve in the chosen language.
    ''' </summary>
    Public Sub New(ByVal tbdsim As Boolean)

        ' This call is required by the designer.
        Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(NPOStudio.npostudioGlobals.OurLanguage())

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        btnCancel.Text = rm.GetString("LBL_Exit")
        btnSimulate.Text = rm.GetString("LBL_Simulate")
        lblSims.Text = rm.GetString("STR_NoSimultaneousSimulations")

        CancelToolStripMenuItem.Text = rm.GetString("LBL_Cancel")

        tcolFile.Header = rm.GetString("LBL_File")
        tcolStatus.Header = rm.GetString("LBL_Status")
        tcolProg.Header = rm.GetString("LBL_Progress")
        Me.Text = rm.GetString("LBL_BatchSimulator")

        lblInfo1.Text = rm.GetString("STR_TasksCompleted")
        lblInfo2.Text = rm.GetString("STR_TasksCompleted")

        ' The info labels stay hidden until a batch completes without a cancel.
        ShowInfoLabels(False)

        IsTBD = tbdsim

        ' Set the number of processors in the box.
        cmbSims.Items.Clear()
        ' Items are "1" to N, where N is the processor count, so index i means i + 1 simultaneous
        ' runs; with 8 processors the list is 1 to 8 and index 7 means 8.
        For i As Integer = 1 To System.Environment.ProcessorCount
            cmbSims.Items.Add(i.ToString())
        Next

    End Sub

    Private Sub OnSimulatorLoad(ByVal sender As Object, ByVal e As EventArgs) _
        Handles MyBase.Load
        Me.Init()
    End Sub

    ''' <summary>
    ''' In full mode this rebuilds every row from the project; with bPostRun it only resets the
    ''' counters and unlocks the rows after a batch.
    ''' </summary>
    Public Sub Init(Optional bPostRun As Boolean = False)

        btnSimulate.Enabled = True
        Me.isRunning = False
        cores = 0
        currentSim = 0
        totalSim = 0
        completedSim = 0

        If bPostRun Then
            ' IsRunning is cleared first because the DoSimulation setter ignores writes while
            ' IsRunning is true; in the other order the rows would stay checked.
            For Each n As SimulationNode In simModel.Nodes
                n.IsRunning = False
                n.DoSimulation = False
            Next

            ' It returns before the rebuild, so the rows and their final statuses remain on view
            ' after a run.
            tvwBatchSim.Invalidate()
            Exit Sub
        End If

        tvwBatchSim.Model = simModel
        ' Clearing both lists makes a repeated Init start from empty instead of appending
        ' duplicate rows.
        If _runningSims.Count > 0 Then _runningSims.Clear()
        If simModel.Nodes.Count > 0 Then simModel.Nodes.Clear()

        ' The default is the last item, i.e. one run per processor.
        cmbSims.SelectedIndex = System.Environment.ProcessorCount - 1

        Dim allFiles As Collection(Of FileDetails) = New Collection(Of FileDetails)

        For Each fTBD As FileDetails In frmMain.myProject.ProposedFiles
            ' EndsWith here is case-sensitive, so a name ending in ".TBD" is not picked up; the
            ' same filter is repeated for all five lists.
            If fTBD.FileName.EndsWith(".tbd") OrElse fTBD.FileName.EndsWith(".tpd") Then allFiles.Add(fTBD)
        Next

        For Each fTBD As FileDetails In frmMain.myProject.Baseline0Files
            If fTBD.FileName.EndsWith(".tbd") OrElse fTBD.FileName.EndsWith(".tpd") Then allFiles.Add(fTBD)
        Next

        For Each fTBD As FileDetails In frmMain.myProject.Baseline90Files
            If fTBD.FileName.EndsWith(".tbd") OrElse fTBD.FileName.EndsWith(".tpd") Then allFiles.Add(fTBD)
        Next

        For Each fTBD As FileDetails In frmMain.myProject.Baseline180Files
            If fTBD.FileName.EndsWith(".tbd") OrElse fTBD.FileName.EndsWith(".tpd") Then allFiles.Add(fTBD)
        Next

        For Each fTBD As FileDetails In frmMain.myProject.Baseline270Files
            If fTBD.FileName.EndsWith(".tbd") OrElse fTBD.FileName.EndsWith(".tpd") Then allFiles.Add(fTBD)
        Next

        ' Only files of the type matching IsTBD become rows; each row keeps its FileDetails in Tag
        ' and starts checked, with the first green progress image.
        For Each s As FileDetails In allFiles
            If IsTBD Then
                If s.FileName.EndsWith(".tbd") Then
                    Dim sim As New SimulationNode()
                    Dim text As String = s.FileName

                    sim.Tag = s
                    sim.FileName = text
                    sim.Progress = imgProgGreen.Images(0)
                    sim.DoSimulation = True
                    ' The result path is the input path with ".tbd" replaced by ".tsd", the same
                    ' rule RunSim uses; an existing result only changes the status text, and the
                    ' row stays checked.
                    If System.IO.File.Exists(s.FilePath.Replace(".tbd", ".tsd")) Then
                        sim.Status = rm.GetString("LBL_WarningTSDFileAlreadyExists")
                    Else
                        sim.Status = rm.GetString("LBL_Idle")
                    End If

                    simModel.Nodes.Add(sim)
                End If
            Else
                If s.FileName.EndsWith(".tpd") Then
                    Dim sim As New SimulationNode()
                    Dim text As String = s.FileName

                    sim.Tag = s
                    sim.FileName = text
                    sim.Progress = imgProgGreen.Images(0)
                    sim.DoSimulation = True
                    sim.Status = rm.GetString("LBL_Idle")

                    simModel.Nodes.Add(sim)
                End If
            End If
        Next
    End Sub

    Private Sub btnSimulate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSimulate.Click

        bReq = False
        bCancel = False
        totalSim = 0

        ' Setting IsRunning on every row locks its check state for the whole run, because the
        ' DoSimulation setter ignores changes while it is true.
        For Each n As SimulationNode In simModel.Nodes
            If n.DoSimulation Then
                totalSim += 1
                n.Status = rm.GetString("LBL_Pending")
            Else
                n.Status = rm.GetString("LBL_Omitted")
            End If
            n.IsRunning = True
        Next

        btnSimulate.Enabled = False
        cmbSims.Enabled = False

        btnCancel.Text = rm.GetString("LBL_AbortSimulations")

        Me.isRunning = True

        ' For example, selected index 3 gives 4 runs at once.
        cores = cmbSims.SelectedIndex + 1

        completedSim = 0

        ' Each call starts at most one run. If totalSim is 0, the first call finds completedSim 0
        ' >= 0 with nothing running, finishes at once and sets bReq, and the remaining calls
        ' return.
        For i As Integer = 1 To cores
            RunSims(Me)
        Next

    End Sub

    ''' <summary>
    ''' Shared and given the form instance, because both the button and each SimulationObj's
    ''' Terminate call it to either start the next row or finish the batch.
    ''' </summary>
    Public Shared Sub RunSims(ByVal instance As frmBatchSimulate)

        ' Our resource manager so we can get at our string Resources
        Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

        If instance.bReq Then Exit Sub

        ' After a cancel, completedSim is totalSim + 1, so this branch waits only for _runningSims
        ' to empty as the last cancelled run terminates.
        If instance.completedSim >= instance.totalSim Then
            If instance._runningSims.Count > 0 Then Exit Sub
            instance.bReq = True

            System.GC.Collect()

            ' All done. Reset our button and add any output to the folder etc.
            instance.btnSimulate.Enabled = True
            instance.btnCancel.Enabled = True
            instance.btnCancel.Text = rm.GetString("LBL_Exit")
            instance.isRunning = False

            If instance.bCancel = False Then instance.ShowInfoLabels(True)
            ' Init(True) re-enables Simulate, so the disabling below has to come after it.
            instance.Init(True)

            ' After a batch that was not cancelled, Simulate stays disabled and a beep signals the
            ' end; after a cancel it is left enabled.
            If instance.bCancel = False Then
                instance.btnSimulate.Enabled = False
                System.Media.SystemSounds.Beep.Play()
            End If
        ElseIf instance.currentSim < instance.totalSim Then
            Dim sim As SimulationObj = New SimulationObj()
            ' It is added before RunSim starts, so Terminate's Remove and the finish check both
            ' see it.
            instance._runningSims.Add(sim)

            Dim node As SimulationNode = instance.GetCheckedNode(instance.currentSim)
            Dim fd As FileDetails = node.Tag
            ' The row's position in the model, not the checked ordinal: with rows [unchecked,
            ' checked], currentSim 0 gives Index 1. SetState and the context menu find the row by
            ' this.
            Dim index As Integer = (node.Index)
            sim.RunSim(fd, index, instance)

            instance.currentSim += 1
        End If

    End Sub

    Private Sub ShowInfoLabels(show As Boolean)
        lblInfo1.Visible = show
        lblInfo2.Visible = show

    End Sub

    ''' <summary>
    ''' Walks the rows, counting only checked ones, and returns the row whose count equals index.
    ''' With rows [checked, unchecked, checked], index 1 returns the third row; it returns Nothing
    ''' if there are too few checked rows.
    ''' </summary>
    Public Function GetCheckedNode(index As Integer) As SimulationNode
        Dim cnt As Integer = -1
        For Each n As SimulationNode In simModel.Nodes
            If n.DoSimulation Then cnt += 1
            If cnt = index Then
                Return n
            End If
        Next

        Return Nothing
    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        If isRunning Then
            bCancel = True
            ' Pushing completedSim past totalSim stops RunSims starting new runs, while each
            ' cancelled run's Terminate still empties the list and triggers the finish.
            completedSim = totalSim + 1

            ' Cancel any in progress simulations.
            For i As Integer = 0 To _runningSims.Count - 1
                Dim sim As SimulationObj = _runningSims(i)
                sim.CancelSimulation()
            Next
        Else
            If cores <> 0 Then System.GC.Collect()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The cancel menu appears only on a right click over a selected row that has an active run.
    ''' </summary>
    Private Sub OnContextMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not e.Button = MouseButtons.Right Then Exit Sub

        If tvwBatchSim.SelectedNodes.Count = 0 Then Exit Sub
        ' The selected row's Tag is looked up in the model's node list, giving the same position
        ' that _listIndex stores.
        Dim index As Integer = simModel.Nodes.IndexOf(tvwBatchSim.SelectedNodes(0).Tag)
        Dim isScheduled As Boolean = False
        For i As Integer = 0 To _runningSims.Count - 1
            If _runningSims(i)._listIndex = index Then
                isScheduled = True
                Exit For
            End If
        Next

        If isScheduled Then contextCancel.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
    End Sub

    ''' <summary>
    ''' This cancels only the run for the selected row; the others continue, and when it ends
    ''' RunSims refills its slot with the next row.
    ''' </summary>
    Private Sub CancelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelToolStripMenuItem.Click

        Dim index As Integer = simModel.Nodes.IndexOf(tvwBatchSim.SelectedNodes(0).Tag)
        For i As Integer = 0 To _runningSims.Count - 1
            If _runningSims(i)._listIndex = index Then
                _runningSims(i).CancelSimulation()
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Drives one file's simulation: RunSim sets it up and starts the worker, DoWork calls the
    ''' engine, engine messages reach WindowProc on the UI thread, and a terminal message calls
    ''' Terminate.
    ''' </summary>
    Public Class SimulationObj

        ' Our resource manager so we can get at our string Resources
        Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

        ''' <summary>
        ''' These are the wParam codes of &amp;H401 messages that WindowProc matches; START and
        ''' RANGE are received but ignored.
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
        ''' The worker runs the engine call; its ProgressChanged event is used only to report a file
        ''' that could not be opened.
        ''' </summary>
        WithEvents _thread As BackgroundWorker = New BackgroundWorker()
        Private _parentWindow As frmBatchSimulate
        Private _file As FileDetails
        Private _newPath As String
        ''' <summary>
        ''' Position of this run's row in simModel.Nodes; it is public so the form can find the run
        ''' for a selected row.
        ''' </summary>
        Public _listIndex As Integer
        ''' <summary>
        ''' A hidden form created on the UI thread in RunSim; BeginInvoke on it moves engine
        ''' messages onto that thread.
        ''' </summary>
        Private _control As Form
        Dim tbddoc As TBDDocument
        Dim tpddoc As TPDDoc
        ''' <summary>
        ''' It turns True on &amp;H465 wParam 4; before that, wParam 7 progress shows as Sizing, and
        ''' afterwards as Day or Pre.
        ''' </summary>
        Dim bIsSimTPD As Object = False
        ''' <summary>
        ''' Set by CancelSimulation; it makes WindowProc end the run on the next engine message.
        ''' </summary>
        Private _cancel As Boolean = False

        Public Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" _
                                                (ByVal lpPrevWndFunc As IntPtr, _
                                                 ByVal hwnd As IntPtr, _
                                                 ByVal Msg As IntPtr, _
                                                 ByVal wParam As IntPtr, _
                                                 ByVal lParam As IntPtr) As IntPtr

        ' ____________________________________________________________________
        ' SetWindowLong: This call does all of the magic of hooking and
        ' unhooking.  It is an API call that is used in a non-standard way
        ' to let us set our own function as the WindowProcessing function
        ' for a given window.
        ' --------------------------------------------------------------------
        Public Declare Function SetWindowLongPtrA Lib "user32" _
                                (ByVal hwnd As IntPtr, _
                                 ByVal nIndex As IntPtr, _
                                 ByVal dwNewLong As WindowProcDelegate) As IntPtr

        Private Const GWL_WNDPROC As Integer = (-4)
        Private IsHooked As Boolean
        Private lpPrevWndProc As IntPtr
        ''' <summary>
        ''' This is the handle passed to the engine; RunSim first sets it to the hidden form's
        ''' handle and Hook then replaces it with the interceptor's handle.
        ''' </summary>
        Private gHW As IntPtr
        ' ____________________________________________________________________
        ' Hook: Hook is a fancy word for connecting our own function to the
        ' Windows message processing function for a window.  This allows our
        ' function to get every message BEFORE the default window processing
        ' function does.
        ' --------------------------------------------------------------------
        Public Delegate Function WindowProcDelegate(ByVal hw As IntPtr, _
                                                   ByVal uMsg As IntPtr, _
                                                   ByVal wParam As IntPtr, _
                                                   ByVal lParam As IntPtr) As IntPtr

        ''' <summary>
        ''' Built once and reused for every BeginInvoke from the interceptor handler.
        ''' </summary>
        Private myDelegate As New WindowProcDelegate(AddressOf WindowProc)

        ''' <summary>
        ''' _min, _max, _currentState and _curimage hold SetState's progress scale between calls;
        ''' _curimage is the last image index shown, so the image changes only when the step
        ''' changes.
        ''' </summary>
        Private _min As Integer
        Private _max As Integer
        Private _currentState As String
        Private _curimage As Integer

        ''' <summary>
        ''' Runs on the UI thread and maps each engine message and its wParam to a row status; the
        ''' done, error and cancel codes end the run through Terminate.
        ''' </summary>
        Public Function WindowProc(ByVal hw As IntPtr, _
                                   ByVal uMsg As IntPtr, _
                                   ByVal wParam As IntPtr, _
                                   ByVal lParam As IntPtr) As IntPtr ' WM_Start, WM_Step, WM_Info, WM_Done
            Dim Result As IntPtr

            ' If cancelled, return progress window window to orig
            If (_cancel) Then

                ' After a cancel, any engine message asks the engine once more to stop, marks the
                ' row Cancelled and ends the run; exceptions from the engine call are ignored so
                ' the row still ends.
                If (uMsg = &H401 OrElse uMsg = &H465) Then

                    Try
                        If (_parentWindow.IsTBD) Then
                            Dim itbd As TBD.ITBD = tbddoc
                            itbd.cancelSimulationNow()
                        Else
                            Dim itpd As TPD.ITPD = tpddoc
                            itpd.SetCancelSimulation()
                        End If
                    Catch ex As Exception

                    End Try
                    SetState(rm.GetString("LBL_Cancelled"), 0)
                    Terminate()

                    Return Nothing
                End If
            End If

            ' Every window that does processing of Windows messages has a 
            ' WindowProc (Windows callback function).  What I've done here is
            ' to intercept that function for this Window (my Form).

            ' Once intercepted, you test the uMsg value for one that you want
            ' to process.

            ' All Windows messages are documented in the Platform SDK, and
            ' the VB equivalent constants can be found in the API Text Viewer.

            Select Case uMsg

                Case &H401 ' TBD
                    Select Case wParam
                        Case SIMMSG_START, SIMMSG_RANGE
                        Case SIMMSG_PRECOND
                            SetState(Me.rm.GetString("LBL_Pre"), lParam.ToInt32())
                        Case SIMMSG_DAY
                            SetState(Me.rm.GetString("LBL_Day"), lParam.ToInt32())
                        Case SIMMSG_SAVING
                            SetState(Me.rm.GetString("LBL_SavingDotDotDot"), 0)
                        Case SIMMSG_DONE
                            SetState(Me.rm.GetString("LBL_Complete"), 0)
                            AddToProject()
                            Terminate()
                        Case SIMMSG_ERROR
                            ' taskThread_OnError also sends lParam 100, so a file that could not
                            ' be opened gets this same status.
                            If lParam.ToInt32() = 100 Then
                                SetState(Me.rm.GetString("STR_ErrorTBDFileAlreadyOpen"), 0)
                            Else
                                SetState(Me.rm.GetString("STR_ErrorSeeLogFile"), 0)
                            End If
                            Terminate()

                        Case SIMMSG_CANCEL
                            SetState(rm.GetString("LBL_Cancelled"), 0)
                            Terminate()
                    End Select
                Case &H465
                    Select Case wParam
                        Case 0
                        Case 1
                        Case 2
                        Case 3
                        Case 4
                            bIsSimTPD = True
                        Case 5
                            SetState(Me.rm.GetString("LBL_Sizing"), 0)
                        Case 6
                        Case 7
                            ' lParam is divided by 24: 4380 gives 182.5, which CInt rounds to even
                            ' as 182, and -720 gives -30, shown as Pre 336.
                            Dim d As Integer = CInt(lParam.ToInt32() / 24)
                            If Not bIsSimTPD Then
                                SetState(Me.rm.GetString("LBL_Sizing"), d)
                            Else
                                If d >= 0 Then
                                    SetState(Me.rm.GetString("LBL_Day"), d)
                                Else
                                    SetState(Me.rm.GetString("LBL_Pre"), 366 + d)
                                End If
                            End If
                        ' A TPD run saves its document before ending; AddToProject is not called
                        ' here, and it only acts for TBD runs anyway.
                        Case 8
                            SetState(Me.rm.GetString("LBL_Complete"), 0)
                            Dim pd As TPD.ITPD = tpddoc
                            pd.Save()
                            Terminate()

                        Case 11, 13
                            SetState(Me.rm.GetString("STR_ErrorOpenTPDAndAttemptSimulate"), 0)
                            Terminate()

                        Case 12
                            SetState(Me.rm.GetString("LBL_Cancelled"), 0)
                            Terminate()
                    End Select
                Case Else

                    Return Nothing
            End Select

            If _thread IsNot Nothing Then
                Result = IntPtr.Zero
            End If

            Return Result

        End Function

        ''' <summary>
        ''' _cancel is set first in both branches, so the next engine message goes through
        ''' WindowProc's cancel path; if no document exists yet, only the status changes here.
        ''' </summary>
        Public Sub CancelSimulation()
            _cancel = True

            If _parentWindow.IsTBD Then
                If tbddoc IsNot Nothing Then
                    Dim itbd As TBD.ITBD = tbddoc
                    itbd.cancelSimulationNow()
                    SetState(rm.GetString("LBL_CancellingDotDotDot"), 0)
                Else
                    SetState(rm.GetString("LBL_Cancelled"), 0)
                End If
            Else
                If tpddoc IsNot Nothing Then
                    Dim itpd As TPD.ITPD = tpddoc
                    itpd.SetCancelSimulation()
                    SetState(rm.GetString("LBL_CancellingDotDotDot"), 0)
                Else
                    SetState(rm.GetString("LBL_Cancelled"), 0)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Adds the run's .tsd result to the project list that matches the source file's NPOType;
        ''' it acts only in TBD mode.
        ''' </summary>
        Private Sub AddToProject()

            If _parentWindow.IsTBD Then
                Dim fResults As New FileDetails(_file.FilePath.Replace(".tbd", ".tsd"))
                fResults.NPOType = _file.NPOType

                Select Case _file.NPOType
                    Case NPOType.Proposed
                        For Each f As FileDetails In frmMain.myProject.ProposedFiles
                            ' If that list already holds any .tsd entry, nothing is added; the
                            ' same check is repeated for each list.
                            If f.FilePath.EndsWith(".tsd") Then Exit Sub
                        Next
                        frmMain.myProject.ProposedFiles.Add(fResults)
                        Exit Sub
                    Case NPOType.Baseline0
                        For Each f As FileDetails In frmMain.myProject.Baseline0Files
                            If f.FilePath.EndsWith(".tsd") Then Exit Sub
                        Next
                        frmMain.myProject.Baseline0Files.Add(fResults)
                        Exit Sub
                    Case NPOType.Baseline90
                        For Each f As FileDetails In frmMain.myProject.Baseline90Files
                            If f.FilePath.EndsWith(".tsd") Then Exit Sub
                        Next
                        frmMain.myProject.Baseline90Files.Add(fResults)
                        Exit Sub
                    Case NPOType.Baseline180
                        For Each f As FileDetails In frmMain.myProject.Baseline180Files
                            If f.FilePath.EndsWith(".tsd") Then Exit Sub
                        Next
                        frmMain.myProject.Baseline180Files.Add(fResults)
                        Exit Sub
                    Case NPOType.Baseline270
                        For Each f As FileDetails In frmMain.myProject.Baseline270Files
                            If f.FilePath.EndsWith(".tsd") Then Exit Sub
                        Next
                        frmMain.myProject.Baseline270Files.Add(fResults)

                End Select

            End If
        End Sub

        ''' <summary>
        ''' The order matters: the run is removed and counted before RunSims is called, so when it
        ''' is the last one the finish check sees an empty list.
        ''' </summary>
        Private Sub Terminate()
            ' Terminate the TBD thread and signal DONE.
            If _parentWindow.IsTBD Then
                EDSL.Controls.FileAccess.ClearCOMObject(Me.tbddoc)

            Else
                EDSL.Controls.FileAccess.ClearCOMObject(Me.tpddoc)

            End If

            _parentWindow._runningSims.Remove(Me)
            _parentWindow.completedSim += 1

            If _control IsNot Nothing Then _control.Dispose()
            _control = Nothing

            If _thread IsNot Nothing Then _thread.Dispose()
            _thread = Nothing

            Me.Finalize()

            ' This call chains the next row into the freed slot; without it the batch would stop
            ' after the first round of runs.
            frmBatchSimulate.RunSims(_parentWindow)
        End Sub

        ''' <summary>
        ''' IsHooked is per object, so a second Hook on the same run only shows a message.
        ''' </summary>
        Public Sub Hook()
            If IsHooked Then
                MessageBox.Show(rm.GetString("STR_AlreadyHooked"))
                Exit Sub
            End If

            ' The managed equivalent of hooking the window: a message window, whose handle the engine is given,
            ' hands its progress messages to WindowProc on the hidden form's thread.
            Dim interceptor As New EDSL.Controls.WinMessageInterceptor()
            ' Only the two engine message ids are passed on; BeginInvoke queues WindowProc on
            ' _control's thread, so the tree is updated on the UI thread and the sender is not
            ' held up.
            AddHandler interceptor.WindowMessageReceived, Sub(m) If m.Msg = &H401 OrElse m.Msg = &H465 Then _control.BeginInvoke(myDelegate, m.HWnd, New IntPtr(m.Msg), m.WParam, m.LParam)
            ' The engine receives this handle through gHW, replacing the form handle set in
            ' RunSim.
            gHW = New IntPtr(interceptor.getHandle())
            IsHooked = True
        End Sub

        ''' <summary>
        ''' This is called on the UI thread, so RunWorkerAsync binds ProgressChanged to that thread
        ''' and the hidden form is created there.
        ''' </summary>
        Public Sub RunSim(ByVal file As FileDetails, ByVal listIndex As Integer, ByVal parentWindow As frmBatchSimulate)

            _file = file
            If parentWindow.IsTBD Then _newPath = _file.FilePath.Replace(".tbd", ".tsd")
            _listIndex = listIndex
            _parentWindow = parentWindow

            _thread.WorkerReportsProgress = True

            ' SetState reads _parentWindow and _listIndex, so both must be assigned before this
            ' call.
            SetState(rm.GetString("LBL_Starting"), 0)

            ' Initialize the control window:
            ' -- Assign an instance of our custom control class
            ' -- Set the text in the control
            ' ------------------------------------------------------------
            _control = New Form()

            ' ____________________________________________________________________
            ' Hook the form's window to our Window Procedure
            ' --------------------------------------------------------------------
            gHW = _control.Handle
            ' Reading _control.Handle above creates the hidden window, which the BeginInvoke in
            ' Hook's handler needs.
            Hook()

            ' ____________________________________________________________________
            ' Start the primary thread
            ' --------------------------------------------------------------------
            _thread.RunWorkerAsync()
        End Sub

        ''' <summary>
        ''' Runs on the worker thread, and the COM document is created there; progress arrives only
        ''' as window messages to gHW.
        ''' </summary>
        Private Sub taskThread_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _thread.DoWork

            ' Set the thread CultureInfo to our language. This fixes a problem where the progress reporting broke and instead of
            ' reporting progress window updates to the correct window, a new progress window would be opened up for every simulation we did.
            System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(NPOStudio.npostudioGlobals.OurLanguage())

            If _parentWindow.IsTBD Then

                ' ____________________________________________________________________
                ' Here is where the "real work" of the thread takes place
                ' --------------------------------------------------------------------
                tbddoc = New TBDDocumentClass()
                ' If the file cannot be opened, ReportProgress raises ProgressChanged on the UI
                ' thread, which reports the error and ends the run.
                If EDSL.Controls.FileAccess.CheckFileOpenable(_file.FilePath) Then
                    Dim itbd As TBD.ITBD = tbddoc
                    itbd.openReadOnly(_file.FilePath)
                Else
                    _thread.ReportProgress(0)
                    Exit Sub
                End If

                Dim i As TBD.ITBD = tbddoc
                i.simulate(1, 365, 0, 0, 0, 0, _newPath, -1, Me.gHW)
            Else
                tpddoc = New TPD.TPDDocClass()
                If EDSL.Controls.FileAccess.CheckFileOpenable(_file.FilePath) Then
                    Dim itpd As TPD.ITPD = tpddoc
                    itpd.Open(_file.FilePath)
                Else
                    _thread.ReportProgress(0)
                    Exit Sub
                End If

                ' The tank flag is ORed in, so the energy centre's existing flags are kept.
                Dim tecf = TPD.tpdEnergyCentreFlags.tpdECPrTank
                Dim rex As Integer = tpddoc.EnergyCentre.Flags
                tpddoc.EnergyCentre.Flags = rex Or tecf
                tpddoc.EnergyCentre.GetPlantRoom(1).Simulate(1, 8760, Me.gHW)
            End If
        End Sub

        ''' <summary>
        ''' 1025 equals &amp;H401, and SIMMSG_ERROR with lParam 100 selects the "already open"
        ''' status and Terminate.
        ''' </summary>
        Private Sub taskThread_OnError(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) _
        Handles _thread.ProgressChanged
            WindowProc(gHW, 1025, SIMMSG_ERROR, 100)
        End Sub

        ''' <summary>
        ''' Picks a case by comparing the text against localized resource strings, updates the row's
        ''' status, and for numeric progress scales args onto image indices 0 to 15.
        ''' </summary>
        Private Sub SetState(ByVal state As String, ByVal args As Object)
            Dim sim As SimulationNode = _parentWindow.simModel.Nodes(_listIndex)
            Select Case True
                Case state = rm.GetString("LBL_Starting")
                    sim.Status = state
                    _currentState = state

                Case state = rm.GetString("LBL_Day"), state = rm.GetString("LBL_Sizing")
                    _currentState = state
                    sim.Status = state & " " & args.ToString()
                    ' Day 182 gives 182 / 365 * 15 = 7.48, stored as 7; day 365 gives 15.
                    Dim iimage As Integer = (args / 365) * 15
                    If iimage < 0 Then iimage = 0
                    If iimage <> _curimage Then
                        _curimage = iimage
                        sim.Progress = _parentWindow.imgProgGreen.Images(_curimage)
                    End If

                Case state = rm.GetString("LBL_Pre")
                    If _currentState <> state Then
                        _currentState = state
                        _min = args
                        _max = 365
                    End If

                    ' The scale starts at the first Pre value seen: from 300, an args of 333 gives
                    ' (33 / 66) * 15 = 7.5, which rounds to even as 8, from the blue set.
                    If _min = 0 Then _min = args

                    sim.Status = state & " " & args.ToString()
                    Dim iimage As Integer = ((args - _min) / (366 - _min)) * 15
                    If iimage < 0 Then iimage = 0
                    If iimage <> _curimage Then
                        _curimage = iimage
                        sim.Progress = _parentWindow.imgProgBlu.Images(_curimage)
                    End If

                Case state = rm.GetString("LBL_Saving"), state = rm.GetString("LBL_SavingDotDotDot")
                    _currentState = state
                    sim.Status = state

                Case state = rm.GetString("LBL_SizingBaselineDesignAirflowRates")
                    _currentState = state
                    sim.Status = state

                Case state = rm.GetString("LBL_Cancel"), state = rm.GetString("LBL_Cancelled"), state = rm.GetString("LBL_CancellingDotDotDot")
                    _currentState = state
                    sim.Status = state

                Case state = rm.GetString("STR_ErrorTBDFileAlreadyOpen"), state = rm.GetString("STR_ErrorSeeLogFile"), state = rm.GetString("STR_ErrorOpenTPDAndAttemptSimulate")
                    _currentState = state
                    sim.Status = state

                Case state = rm.GetString("LBL_Complete")
                    _currentState = state
                    sim.Status = state
                    ' Completion uses index 16, one past the top of the 0 to 15 scale.
                    sim.Progress = _parentWindow.imgProgGreen.Images(16)

                Case state = rm.GetString("LBL_Parsing")
                    Dim iimage As Integer
                    If _currentState <> state Then
                        _currentState = state
                        ' The maximum is read from the digits after the first "f" in the state
                        ' text, and only when the state changes.
                        Dim j As Integer = Integer.Parse(state.Split("f"c)(1))
                        _max = j
                    End If
                    _currentState = state
                    sim.Status = state
                    iimage = (args / _max) * 15
                    If iimage < 0 Then iimage = 0
                    If iimage <> _curimage Then
                        _curimage = iimage
                        sim.Progress = _parentWindow.imgProgYel.Images(_curimage)
                    End If
            End Select

            ' The tree is repainted after every update so the row's new status and image are
            ' shown.
            _parentWindow.tvwBatchSim.Invalidate()

        End Sub

    End Class

    Public Class SystemsObj


    End Class

    ''' <summary>
    ''' A row of the batch tree, holding the check state, file name, status text and progress image
    ''' that the tree columns show.
    ''' </summary>
    Public Class SimulationNode
        Inherits Node

        Private _isRunning As Boolean
        Private _doSim As Boolean
        Private _fileIcon As Image
        Private _filename As String
        Private _status As String
        Private _progress As Image

        Public Property IsRunning() As Boolean
            Get
                Return Me._isRunning
            End Get
            Set(ByVal value As Boolean)
                Me._isRunning = value
            End Set
        End Property

        Public Property DoSimulation() As Boolean
            Get
                Return Me._doSim
            End Get
            Set(ByVal value As Boolean)
                ' Writes are ignored while IsRunning is true, which locks a row's check state
                ' during a batch; Init clears IsRunning first to unlock it.
                If Not Me.IsRunning Then Me._doSim = value
            End Set
        End Property

        Public Property FileIcon() As Image
            Get
                Return Me._fileIcon
            End Get
            Set(ByVal value As Image)
                Me._fileIcon = value
            End Set
        End Property

        Public Property FileName() As String
            Get
                Return Me._filename
            End Get
            Set(ByVal value As String)
                Me._filename = value
            End Set
        End Property

        Public Property Status() As String
            Get
                Return Me._status
            End Get
            Set(ByVal value As String)
                Me._status = value
            End Set
        End Property

        Public Property Progress() As Image
            Get
                Return Me._progress
            End Get
            Set(ByVal value As Image)
                Me._progress = value
            End Set
        End Property
    End Class

End Class
