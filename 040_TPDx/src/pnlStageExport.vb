Imports System.Globalization

<System.Runtime.InteropServices.ComVisible(False)>
Public Class pnlStageExport
  Inherits TPDx.pnlBase

#Region "Structures"
  <System.Runtime.InteropServices.ComVisible(False)>
  Private Class SystemNode
    Inherits EDSL.Controls.Tree.Node

    Public Property CurrentAction As String
    Public Property StateImage As System.Drawing.Image

  End Class
#End Region

#Region "Windows Proc"
  Public Delegate Function WindowProcDelegate(ByVal hw As Integer, ByVal uMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
  ' Mono has no user32: the hidden window is subclassed through its managed window target, which hands every
  ' message to the new procedure and then to the window's own target (so the previous procedure needs no call).
  Public Shared Function CallWindowProc(ByVal lpPrevWndFunc As Integer, ByVal hwnd As Integer, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Return 0
  End Function
  Public Shared Function SetWindowLong(ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As WindowProcDelegate) As Integer
    Dim ctl As Control = Control.FromHandle(New IntPtr(hwnd))
    ctl.WindowTarget = New ProcTarget With {.Proc = dwNewLong, .Previous = ctl.WindowTarget}
    Return 0
  End Function
  Private Class ProcTarget
    Implements IWindowTarget
    Public Proc As WindowProcDelegate
    Public Previous As IWindowTarget
    Public Sub OnHandleChange(newHandle As IntPtr) Implements IWindowTarget.OnHandleChange
      Previous.OnHandleChange(newHandle)
    End Sub
    Public Sub OnMessage(ByRef m As Message) Implements IWindowTarget.OnMessage
      Proc(m.HWnd.ToInt32, m.Msg, m.WParam.ToInt32, m.LParam.ToInt32)
      Previous.OnMessage(m)
    End Sub
  End Class
#End Region

#Region " Windows Form Designer generated code "

  Public Overrides Function Initialise() As Boolean
    ' Were we called with a valid parent?
    If Me.Parent Is Nothing Then
      ' No parent : must be in another test harness. Just return
      Return True
    End If

    ' What is the current project state?
    Dim strFile As String = TheProject.TPDFilePath
    ' The non-empty check keeps Remove within range. It drops the last character, so "Proj\"
    ' becomes "Proj".
    If strFile = "" AndAlso TheProjectPath <> "" Then
      ' Strip the trailing \ from TheProjectPath to use as a filename
      strFile = TheProjectPath.Remove(TheProjectPath.Length - 1, 1)
      TheProject.TPDFilePath = strFile
    End If

    ' Show/hide the filename panel
    If strFile = "" Then
      grpFile.Visible = False
    Else
      grpFile.Visible = True
      txtFile.Text = strFile
    End If

    PopulateTree()

    Return True
  End Function

  Public Overrides Function ValidatePage() As Boolean
    ' Assume that there are no problems and return True
    Return True
  End Function

  Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

  Private Sub PopulateTree()
    ' Build up a list of systems and their current export state 
    systemModelField = New EDSL.Controls.Tree.TreeModel

    ' The Begin Export must always be first
    Dim nodeBegin As New SystemNode
    ' This node has to stay at index 0 because btnGenerate_Click marks index 0 as in progress.
    nodeBegin.Text = rm.GetString("LBL_CreateTPDFile")
    nodeBegin.Image = imgsIcons.Images("line")
    nodeBegin.CurrentAction = rm.GetString("LBL_Idle")
    systemModelField.Nodes.Add(nodeBegin)

    ' The TSD list comes from the Project object. Do an export for each of them
    For i As Integer = 0 To TheProject.TSDs.Count - 1
      Dim strFile As String = TheProject.TSDs(i)

      Dim nodeTSD As New SystemNode
      ' Check that the file actually exists; if not, the user has probably moved
      ' or copied the project somewhere else. But see if there's a TSD with the
      ' same filename in the visible project directory.
      If Not IO.File.Exists(strFile) Then
        ' It doesn't exist as given
        Dim strFileOnly As String = IO.Path.GetFileName(strFile)
        ' When the stored TSD path is missing, a file with the same name in the project directory
        ' is used instead. The TSD list is updated in place. If neither file exists, the original
        ' path is kept.
        Dim strFileNew As String = IO.Path.Combine(Model.ProjectDirectory, strFileOnly)
        If IO.File.Exists(strFileNew) Then
          strFile = strFileNew
          TheProject.TSDs(i) = strFile
        End If
      End If
      nodeTSD.Text = String.Format(rm.GetString("FMT_ImportFilepath"), FileNameFromPath(strFile))
      nodeTSD.Image = imgsIcons.Images("line")
      nodeTSD.CurrentAction = rm.GetString("LBL_Idle")
      systemModelField.Nodes.Add(nodeTSD)
    Next
    Dim node As SystemNode

    ' Add all of the others
    node = New SystemNode
    node.Text = rm.GetString("LBL_DesignConditions")
    node.Image = imgsIcons.Images("line")
    node.CurrentAction = rm.GetString("LBL_Idle")
    systemModelField.Nodes.Add(node)

    node = New SystemNode
    node.Text = rm.GetString("LBL_FuelSources")
    node.Image = imgsIcons.Images("line")
    node.CurrentAction = rm.GetString("LBL_Idle")
    systemModelField.Nodes.Add(node)

    node = New SystemNode
    node.Text = rm.GetString("LBL_ElectricalGroups")
    node.Image = imgsIcons.Images("line")
    node.CurrentAction = rm.GetString("LBL_Idle")
    systemModelField.Nodes.Add(node)

    node = New SystemNode
    node.Text = rm.GetString("LBL_Renewables")
    node.Image = imgsIcons.Images("line")
    node.CurrentAction = rm.GetString("LBL_Idle")
    systemModelField.Nodes.Add(node)

    node = New SystemNode
    node.Text = rm.GetString("LBL_HeatingGroups")
    node.Image = imgsIcons.Images("line")
    node.CurrentAction = rm.GetString("LBL_Idle")
    systemModelField.Nodes.Add(node)

    node = New SystemNode
    node.Text = rm.GetString("LBL_DHWGroups")
    node.Image = imgsIcons.Images("line")
    node.CurrentAction = rm.GetString("LBL_Idle")
    systemModelField.Nodes.Add(node)

    node = New SystemNode
    node.Text = rm.GetString("LBL_CoolingGroups")
    node.Image = imgsIcons.Images("line")
    node.CurrentAction = rm.GetString("LBL_Idle")
    systemModelField.Nodes.Add(node)

    node = New SystemNode
    node.Text = rm.GetString("LBL_AirHandling")
    node.Image = imgsIcons.Images("line")
    node.CurrentAction = rm.GetString("LBL_Idle")
    systemModelField.Nodes.Add(node)

    node = New SystemNode
    node.Text = rm.GetString("LBL_WaterHandling")
    node.Image = imgsIcons.Images("line")
    node.CurrentAction = rm.GetString("LBL_Idle")
    systemModelField.Nodes.Add(node)

    node = New SystemNode
    node.Text = rm.GetString("LBL_SaveProject")
    node.Image = imgsIcons.Images("line")
    node.CurrentAction = rm.GetString("LBL_Idle")
    systemModelField.Nodes.Add(node)

    ' The whole model is replaced, so each Initialise resets every step to Idle.
    tvwSystems.Model = systemModelField
  End Sub

  Private systemModelField As EDSL.Controls.Tree.TreeModel

  Private Sub btnFile_Click(sender As System.Object, e As System.EventArgs) Handles btnFile.Click
    ' Get the export filename
    If dlgSave.ShowDialog = Windows.Forms.DialogResult.OK Then
      txtFile.Text = dlgSave.FileName
      ' For Save As we get the new values now
      TheProject.TPDFilePath = dlgSave.FileName
    End If
  End Sub

  Private nodeIndex As Integer

  Private tpdxGenObject As TPDCreationObject
  Private Sub btnGenerate_Click(sender As System.Object, e As System.EventArgs) Handles btnGenerate.Click
    ' Set up Windows hooks to catch progress messages
    nodeIndex = 0
    CType(tvwSystems.Root.Children(nodeIndex).Tag, SystemNode).CurrentAction = rm.GetString("LBL_InProgress")
    ' A new hidden Form is used only as the target for progress messages. Reading Handle creates
    ' its window so the handle can be hooked and passed on.
    _control = New Form
    gHW = _control.Handle
    ' The hook must be installed before the generator starts, or early progress messages would be
    ' missed.
    Call Hook()

    tpdxGenObject = New TPDCreationObject(gHW, TheProject)
    tpdxGenObject.PerformTask()

    btnGenerate.Text = rm.GetString("LBL_Generating")
    ' Disabling the button stops a second Generate from hooking the window again.
    btnGenerate.Enabled = False
  End Sub

  Public Function WindowProc(hw As Integer, uMsg As Integer, wParam As Integer, lParam As Integer) As Integer
    ' Process the windows messages we are interested in
    Select Case uMsg
      Case 1126   ' WM_KBLOCK_PROGRESS
        ' wParam says what stage we are in (GENMSG_xxx)
        ' lParam says what percentage has been done (but we do not use it here)
        Select Case wParam
          Case 0  ' GENMSG_ERO
          Case 1  ' GENMSG_LND
          Case 2  ' GENMSG_QHP
          Case 3  ' GENMSG_TBC
          Case 4  ' GENMSG_TCD
          Case 5  ' GENMSG_SFP
          Case 6  ' GENMSG_DDY
          ' Stage 7 completes the first node and then starts the TSD import. Later TasConv
          ' messages then tick the TSD nodes and the steps after them.
          Case 7  ' GENMSG_TSD - this one has a sub-menu, so department done is here and there are separate TSD progress messages
            Call ItemDone()
            tpdxGenObject.TSDImport()
          Case 8  ' GENMSG_FUE
          Case 9  ' GENMSG_DHW
          Case 10 ' GENMSG_HTG
          Case 11 ' GENMSG_CLD
          Case 12 ' GENMSG_CNT
        End Select

      Case 1337 ' WM_TASCONV_PROGRESS
        'wParam (%WPARAM_TC_PROGRESS_ACTION)
        'lParam (the %LPARAM_TC_ACTION_xxx)
        Select Case wParam
          ' When TSD conversion starts, TasConv is called separately for each TSD
          Case &H3E8  ' %LPARAM_TC_ACTION_IMPORT_STA Start Conversion
            ' Can be repeated for more than one TSD

          Case &H3ED  ' MSG_SAVING: the document is still being saved

          Case &H3EE  ' MSG_COMPLETE: saved; lParam -1 is an abort
            If lParam = 0 Then Call ItemDone()

          ' Each of these action codes completes exactly one tree node, in order.
          Case &H3E9, &H3EF, &H3F0, &H3F1, &H3F2, &H3F3, &H3F4, &H3F5, &H3F6, &H3F7
            Call ItemDone()

        End Select

    End Select

    tvwSystems.Refresh()
    ' Every message, handled or not, is forwarded to the previous procedure so the hidden form
    ' keeps its default behaviour.
    Return CallWindowProc(lpPrevWndProc, hw, uMsg, wParam, lParam)

  End Function

  Private IsHooked As Boolean
  Private lpPrevWndProc As Integer
  Private gHW As Integer
  Private myDelegate As WindowProcDelegate
  Private Const GWL_WNDPROC As Integer = -4
  Private _control As Form

  Public Sub Hook()
    ' Subclass the hidden progress window
    If IsHooked Then
      MessageBox.Show(rm.GetString("STR_AlreadyHooked"))
      Exit Sub
    End If
    ' This replaces the hidden window's procedure with WindowProc. The previous procedure is
    ' stored so that every message can still be passed on to it.
    lpPrevWndProc = SetWindowLong(gHW, GWL_WNDPROC, myDelegate)
    IsHooked = True
  End Sub

  ''' <summary>
  ''' Each call ticks one tree node and moves to the next. The node order built in PopulateTree must
  ''' match the order in which completion messages arrive. With 2 TSDs the tree holds 1 + 2 + 10 =
  ''' 13 nodes. The 13th call moves to index 13, which is out of range and leads to the last wizard
  ''' page.
  ''' </summary>
  Private Sub ItemDone()
    ' Update progress indicator for the current item that has just completed
    With CType(tvwSystems.Root.Children(nodeIndex).Tag, SystemNode)
      .Image = imgsIcons.Images("tick")
      .CurrentAction = rm.GetString("LBL_Completed")
    End With
    ' Go to the next item in the tree
    nodeIndex += 1
    Try
      CType(tvwSystems.Root.Children(nodeIndex).Tag, SystemNode).CurrentAction = rm.GetString("LBL_InProgress")
    Catch ex As Exception
      ' Probably out-of-range; no need to do anything else
      CType(ParentForm, frmHost).SetLastPage()
    End Try
  End Sub

  Public Sub New()
    ' The delegate is kept in a field for the life of the panel so that it stays reachable while
    ' native code uses it as the window procedure.
    myDelegate = New WindowProcDelegate(AddressOf WindowProc)

    ' The UI culture is set before InitializeComponent so that resource strings load in the chosen
    ' language.
    Threading.Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    colSystem.Header = rm.GetString("LBL_System")
    colAction.Header = rm.GetString("LBL_CurrentStatus")
    btnGenerate.Text = rm.GetString("LBL_Generate")
    lblFile.Text = rm.GetString("LBL_SystemsFileToBeCreatedOverwritten")
    dlgOpen.Filter = String.Format(rm.GetString("FMT_TPDFilesFilter"), "(*.tpd)|*.tpd")
    dlgSave.Filter = String.Format(rm.GetString("FMT_TPDFilesFilter"), "(*.tpd)|*.tpd")
  End Sub
#End Region


End Class
