' Generates a TPD file from the project. Initialise settles the output path and builds a tree of
' export steps, and btnGenerate_Click starts a TPDCreationObject that reports progress as window
' messages. Those messages reach WindowProc because Hook swaps the WindowTarget of a hidden Form
' for a WindowHook, and that form's handle is what the creation object is given. WindowProc turns
' selected message codes into ItemDone calls, which tick off tree nodes in order through the
' shared nodeIndex and send the host form to its last page once all nodes are done. Initialise
' must run before Generate, and _control must exist before Hook.
Option Strict On
Option Explicit On
Imports EDSL.Controls.Tree
Imports System.Runtime.InteropServices
Imports System.IO

<ComVisible(False)>
Public Class pnlStageExport
    Inherits pnlBase
    ''' <summary>
    ''' Set by Initialise; the tree, the path prompt and the generator all read and update this one
    ''' project object.
    ''' </summary>
    Private TheProject As Model
    Private systemModelField As TreeModel
    ''' <summary>
    ''' Index into tvwSystems.Root.Children of the step now in progress; reset to 0 by each Generate
    ''' and advanced only by ItemDone.
    ''' </summary>
    Private nodeIndex As Integer
    ''' <summary>
    ''' Created on each Generate click; WindowProc calls TSDImport on it, so it must exist before
    ''' the hooked window receives messages.
    ''' </summary>
    Private tpdxGenObject As TPDCreationObject

    ''' <summary>The hidden window's message procedure replaced by WindowProc, as the window's own target (no user32 here).</summary>
    Private Class WindowHook
        Implements IWindowTarget
        ''' <summary>
        ''' Both fields must be set before the window gets a message, because OnMessage calls Proc
        ''' and OnHandleChange calls Prev with no null check.
        ''' </summary>
        Public Prev As IWindowTarget, Proc As WindowProcDelegate
        Public Sub OnHandleChange(newHandle As IntPtr) Implements IWindowTarget.OnHandleChange
            ' Passing handle changes on lets the replaced target keep following the window's
            ' handle.
            Prev.OnHandleChange(newHandle)
        End Sub
        Public Sub OnMessage(ByRef m As Message) Implements IWindowTarget.OnMessage
            ' The result is whatever WindowProc returns, which is the previous target's result for
            ' the same message.
            m.Result = Proc(m.HWnd, New IntPtr(m.Msg), m.WParam, m.LParam)
        End Sub
    End Class
    Private lpPrevWndProc As IWindowTarget 'the original procedure
    Private gHW As IntPtr 'window handle of subclassed window
    Private IsHooked As Boolean 'flag to check if already hooked
    ''' <summary>
    ''' Held in a field so the delegate stays alive while native code calls it; a delegate that is
    ''' only local could be collected after Hook returns.
    ''' </summary>
    Dim myDelegate As WindowProcDelegate = AddressOf WindowProc 'new delegate
    Public Delegate Function WindowProcDelegate(ByVal hw As IntPtr, ByVal uMsg As IntPtr, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    ''' <summary>
    ''' Created per Generate click; its handle is the window whose messages the hook intercepts.
    ''' </summary>
    Dim _control As Form

    ''' <summary>
    ''' The path and tree are prepared only once the panel has a parent; without one it does nothing
    ''' but still returns True.
    ''' </summary>
    Public Overrides Function Initialise(proj As Model) As Boolean
        TheProject = proj

        If Me.Parent IsNot Nothing Then
            'principle for this stage is that if a tpd filename has already been set, set that file to be overwritten,
            'otherwise use project name to create one
            Dim tpdFilePath As String
            tpdFilePath = TheProject.TPDFilePath
            ' An existing TPD path is kept as is; a path is derived only when none is set and the
            ' project has been saved to a file.
            If tpdFilePath = "" AndAlso TheProject.Path <> "" Then
                Dim ProjectFileName As String
                ProjectFileName = TheProject.Path
                Dim ProjectFileExtension As String
                ProjectFileExtension = Path.GetExtension(ProjectFileName)
                ' ChangeExtension swaps only the file's own extension, or adds one if missing. For example,
                ' "C:\jobs\site.xml" becomes "C:\jobs\site.tpd".
                tpdFilePath = Path.ChangeExtension(ProjectFileName, ".tpd")
                TheProject.TPDFilePath = tpdFilePath
            End If

            ' With no path, for example for an unsaved new project, the file group stays hidden.
            If tpdFilePath = "" Then
                grpFile.Visible = False
            Else
                grpFile.Visible = True
                txtFile.Text = tpdFilePath
            End If

            Call PopulateTree()

        End If
        Return True


    End Function

    ''' <summary>
    ''' Accepts the page unconditionally; this page adds no checks.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        Return True
    End Function

    Public Sub New()
        ' Set before InitializeComponent so that designer resources and the RM lookups below load
        ' in OurLanguage.
        System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(OurLanguage)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        colSystem.Header = RM.GetString("LBL_System")
        colAction.Header = RM.GetString("LBL_CurrentStatus")
        btnGenerate.Text = RM.GetString("LBL_Generate")
        lblFile.Text = RM.GetString("LBL_SystemsFileToBeCreatedOverwritten")
        dlgOpen.Filter = FmtStr("FMT_TPDFilesFilter", "(*.tpd)|*.tpd")
        dlgSave.Filter = FmtStr("FMT_TPDFilesFilter", "(*.tpd)|*.tpd")

    End Sub

    ''' <summary>
    ''' The order of nodes added here is the order in which ItemDone ticks them off. There are
    ''' eleven fixed nodes plus one per TSD, so two TSDs give thirteen steps.
    ''' </summary>
    Private Sub PopulateTree()
        systemModelField = New TreeModel()
        Dim mySystemNode As New SystemNode

        mySystemNode.Text = RM.GetString("LBL_CreateTPDFile")
        mySystemNode.Image = imgsIcons.Images("line")
        mySystemNode.CurrentAction = RM.GetString("LBL_Idle")
        systemModelField.Nodes.Add(mySystemNode)

        'go through all the tsds and add into tree
        'make sure they exist in the directory - sometimes they aren't
        For i As Integer = 0 To TheProject.TSDs.Count - 1
            Dim tsdfilename As String = TheProject.TSDs(i)
            mySystemNode = New SystemNode
            ' A missing TSD is looked for by name in the project directory. For example, a missing
            ' "D:\old\a.tsd" with project directory "C:\jobs" becomes "C:\jobs\a.tsd", and the
            ' project entry is rewritten. If neither exists, the original name is shown.
            If Not File.Exists(tsdfilename) Then
                'see if it exists in the project directory and fix the project if it does
                Dim othertsdfilename As String = Path.GetFileName(tsdfilename)
                Dim curtsdfilename As String = Path.Combine(Model.ProjectDirectory, othertsdfilename)
                If File.Exists(curtsdfilename) Then
                    TheProject.TSDs(i) = curtsdfilename
                    tsdfilename = curtsdfilename
                End If

            End If
            mySystemNode.Text = FmtStr("FMT_ImportFilepath", FileNameFromPath(tsdfilename))

            mySystemNode.Image = imgsIcons.Images("line")
            mySystemNode.CurrentAction = RM.GetString("LBL_Idle")
            systemModelField.Nodes.Add(mySystemNode)

        Next

        mySystemNode = New SystemNode

        mySystemNode.Text = RM.GetString("LBL_DesignConditions")
        mySystemNode.Image = imgsIcons.Images("line")
        mySystemNode.CurrentAction = RM.GetString("LBL_Idle")
        systemModelField.Nodes.Add(mySystemNode)

        mySystemNode = New SystemNode

        mySystemNode.Text = RM.GetString("LBL_FuelSources")
        mySystemNode.Image = imgsIcons.Images("line")
        mySystemNode.CurrentAction = RM.GetString("LBL_Idle")
        systemModelField.Nodes.Add(mySystemNode)

        mySystemNode = New SystemNode
        mySystemNode.Text = RM.GetString("LBL_ElectricalGroups")
        mySystemNode.Image = imgsIcons.Images("line")
        mySystemNode.CurrentAction = RM.GetString("LBL_Idle")
        systemModelField.Nodes.Add(mySystemNode)

        mySystemNode = New SystemNode
        mySystemNode.Text = RM.GetString("LBL_Renewables")
        mySystemNode.Image = imgsIcons.Images("line")
        mySystemNode.CurrentAction = RM.GetString("LBL_Idle")
        systemModelField.Nodes.Add(mySystemNode)

        mySystemNode = New SystemNode
        mySystemNode.Text = RM.GetString("LBL_HeatingGroups")
        mySystemNode.Image = imgsIcons.Images("line")
        mySystemNode.CurrentAction = RM.GetString("LBL_Idle")
        systemModelField.Nodes.Add(mySystemNode)

        mySystemNode = New SystemNode
        mySystemNode.Text = RM.GetString("LBL_DHWGroups")
        mySystemNode.Image = imgsIcons.Images("line")
        mySystemNode.CurrentAction = RM.GetString("LBL_Idle")
        systemModelField.Nodes.Add(mySystemNode)

        mySystemNode = New SystemNode
        mySystemNode.Text = RM.GetString("LBL_CoolingGroups")
        mySystemNode.Image = imgsIcons.Images("line")
        mySystemNode.CurrentAction = RM.GetString("LBL_Idle")
        systemModelField.Nodes.Add(mySystemNode)

        mySystemNode = New SystemNode
        mySystemNode.Text = RM.GetString("LBL_AirHandling")
        mySystemNode.Image = imgsIcons.Images("line")
        mySystemNode.CurrentAction = RM.GetString("LBL_Idle")
        systemModelField.Nodes.Add(mySystemNode)

        mySystemNode = New SystemNode
        mySystemNode.Text = RM.GetString("LBL_WaterHandling")
        mySystemNode.Image = imgsIcons.Images("line")
        mySystemNode.CurrentAction = RM.GetString("LBL_Idle")
        systemModelField.Nodes.Add(mySystemNode)

        mySystemNode = New SystemNode

        mySystemNode.Text = RM.GetString("LBL_SaveProject")
        mySystemNode.Image = imgsIcons.Images("line")
        mySystemNode.CurrentAction = RM.GetString("LBL_Idle")
        systemModelField.Nodes.Add(mySystemNode)

        ' Replaces any earlier model, so calling Initialise again resets every step to Idle.
        tvwSystems.Model = systemModelField
    End Sub

    ''' <summary>
    ''' Tree row whose CurrentAction moves from Idle to InProgress to Completed as the export
    ''' advances.
    ''' </summary>
    <ComVisible(False)>
    Private Class SystemNode
        Inherits Node

        Public Property CurrentAction As String
        Public Property StateImage As System.Drawing.Image

    End Class

    Private Sub btnFile_Click(sender As Object, e As EventArgs) Handles btnFile.Click
        'select default directory and just the filename not including extension
        Dim delimiterString As String = Path.DirectorySeparatorChar

        Dim myString() As String
        myString = Split(TheProject.TPDFilePath, delimiterString)

        Dim tempString As String
        ' Keeps only the last part after the separator and drops four characters for ".tpd". For example,
        ' "C:\jobs\site.tpd" gives "site". A name of four characters or fewer is kept whole.
        tempString = myString(UBound(myString))
        'remove the last four characters (the .tpd extension)
        If Len(tempString) > 4 Then
            tempString = Strings.Left(tempString, Len(tempString) - 4)
        End If
        dlgSave.FileName = tempString
        ' Only an OK result updates the text box and the project; a cancel leaves both unchanged.
        If dlgSave.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtFile.Text = dlgSave.FileName
            TheProject.TPDFilePath = dlgSave.FileName
        End If
    End Sub

    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click
        Dim proceed As Boolean

        ' The prompt appears only when the file already exists, and any answer but No goes ahead.
        If File.Exists(TheProject.TPDFilePath) Then
            Dim myanswer = MessageBox.Show("This will overwrite the TPD file. Continue?", "Overwrite TPD",
                                           MessageBoxButtons.YesNo)
            proceed = myanswer <> System.Windows.Forms.DialogResult.No
        Else
            proceed = True
        End If
        If proceed Then
            ' Starts from the first node, the create-file step, on every run.
            nodeIndex = 0

            DirectCast(tvwSystems.Root.Children(nodeIndex).Tag, SystemNode).CurrentAction = RM.GetString("LBL_InProgress")
            _control = New Form
            ' Reading Handle forces the window to be created, so a valid handle exists before it
            ' is hooked and passed on.
            gHW = _control.Handle

            ' Hook runs before the creation object is built, so messages sent to this window
            ' during PerformTask already reach WindowProc.
            Call Hook()
            tpdxGenObject = New TPDCreationObject(CInt(gHW), TheProject)
            tpdxGenObject.PerformTask()

            btnGenerate.Text = RM.GetString("LBL_Generating")
            ' The button stays disabled; nothing here enables it again after the run.
            btnGenerate.Enabled = False

        End If
    End Sub


    ''' <summary>
    ''' Called through WindowHook.OnMessage for every message on the hidden window. Message 1126
    ''' with wParam 7 completes a step and calls TSDImport. Message 1337 completes a step for wParam
    ''' 1001 and 1007 to 1015, and for 1006 only when lParam is 0. Other codes change nothing.
    ''' </summary>
    Public Function WindowProc(ByVal hw As IntPtr, ByVal uMsg As IntPtr, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

        Select Case uMsg.ToInt64
            Case 1126
                Select Case wParam.ToInt64
                    Case 0, 1, 2, 3, 4, 5, 6
                        'Do Nothing
                    Case 7
                        Call ItemDone()
                        Call tpdxGenObject.TSDImport()
                    Case 11
                        'Do Nothing
                    Case 12
                        'Do Nothing

                End Select
            Case 1337
                Select Case wParam.ToInt64
                    Case 1000, 1002, 1003, 1004
                        'Do Nothing
                    Case 1005
                        'Do Nothing
                    Case 1006
                        ' The host's document is saved once MSG_COMPLETE arrives; -1 is an abort.
                        If lParam.ToInt64 = 0 Then Call ItemDone()
                    Case 1001, 1007, 1008, 1009, 1010, 1011, 1012, 1013, 1014, 1015
                        Call ItemDone()

                End Select
        End Select

        ' Refreshed on every message so that status text and tick images set by ItemDone appear at
        ' once.
        tvwSystems.Refresh()

        ' The message is rebuilt and handed to the saved target, so the form still gets its normal
        ' handling; its result becomes the return value.
        Dim m As Message = Message.Create(hw, CInt(uMsg), wParam, lParam)
        lpPrevWndProc.OnMessage(m)
        WindowProc = m.Result
    End Function

    Public Sub Hook()

        If IsHooked Then
            MessageBox.Show(RM.GetString("STR_AlreadyHooked"))
            Exit Sub
        End If
        ' The current target is saved first; WindowProc forwards every message to it, and a
        ' Nothing here would fail on the first message.
        lpPrevWndProc = _control.WindowTarget
        _control.WindowTarget = New WindowHook With {.Prev = lpPrevWndProc, .Proc = myDelegate}

        'set flag
        IsHooked = True
    End Sub

    ''' <summary>
    ''' Each call completes exactly one step. With one TSD there are twelve nodes, and the twelfth
    ''' call sets nodeIndex to 12 and moves to the last page.
    ''' </summary>
    Private Sub ItemDone()
        Dim myNode As SystemNode
        Dim myPage As frmHost
        myNode = DirectCast(tvwSystems.Root.Children(nodeIndex).Tag, SystemNode)
        myNode.Image = imgsIcons.Images("tick")

        myNode.CurrentAction = RM.GetString("LBL_Completed")
        nodeIndex += 1
        ' The panel must be hosted in a frmHost, or the cast fails.
        myPage = DirectCast(ParentForm, frmHost)


        If nodeIndex >= tvwSystems.Root.Children.Count Then
            'finished
            myPage.SetLastPage()

            Exit Sub
        Else
            ' If marking the next step fails, the run is treated as finished and the host moves to
            ' its last page.
            Try
                DirectCast(tvwSystems.Root.Children(nodeIndex).Tag, SystemNode).CurrentAction =
                    RM.GetString("LBL_InProgress")
            Catch ex As Exception
                myPage.SetLastPage()
            End Try

        End If
    End Sub

End Class
