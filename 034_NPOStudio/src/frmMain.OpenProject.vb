' Checks that a project holds every simulation file it needs, and lets the user create, open and
' browse projects in the main form's tree. TasFilesAreReady sorts the files of the proposed list
' and the four baseline lists (0, 90, 180, 270) by extension. It then runs its checks in a fixed
' order, showing one message and returning False at the first failure. ShowNewDialog and
' ShowOpenDialog save the loaded project, ask for a .npo path and rebuild the shared myProject
' field, then refresh the tree through PopulateFileList and switch the splitter to its second
' panel. Double-clicking a tree node opens the file held in its tag, and right-clicking shows the
' context menu.
Option Explicit On

Imports EDSL.Controls.PropertyGrid
Imports EDSL.Controls.Tree
Imports NPOData
Imports System.IO

Partial Public Class frmMain
  Inherits System.Windows.Forms.Form


  ''' <summary>
  ''' Returns True only when every check passes; otherwise the first failing check shows its message
  ''' and the later checks are skipped. The proposed list needs .t3d, .tbd, .tsd and .tpd files, and
  ''' each baseline angle has slots for .tbd, .tsd and .tpd.
  ''' </summary>
  Public Function TasFilesAreReady() As Boolean
    Dim bStatus As Boolean
    ' Nothing marks an extension that was not found in its list, and every check below tests for
    ' it.
    Dim prpFile As FileDetails = Nothing
    Dim bldFile As FileDetails = Nothing
    Dim resFile As FileDetails = Nothing
    Dim sysFile As FileDetails = Nothing

    Dim bldBl0File As FileDetails = Nothing
    Dim resBl0File As FileDetails = Nothing
    Dim sysBl0File As FileDetails = Nothing

    Dim bldBl90File As FileDetails = Nothing
    Dim resBl90File As FileDetails = Nothing
    Dim sysBl90File As FileDetails = Nothing

    Dim bldBl180File As FileDetails = Nothing
    Dim resBl180File As FileDetails = Nothing
    Dim sysBl180File As FileDetails = Nothing

    Dim bldBl270File As FileDetails = Nothing
    Dim resBl270File As FileDetails = Nothing
    Dim sysBl270File As FileDetails = Nothing

    ' Each loop keeps the last file whose name ends with an extension, so a second .tbd in one
    ' list replaces the first. EndsWith here ignores case, so ".TBD" is recognised.
    For Each fl As FileDetails In myProject.ProposedFiles
      If fl.FileName.EndsWith(".t3d", StringComparison.OrdinalIgnoreCase) Then
        prpFile = fl
      End If
      If fl.FileName.EndsWith(".tbd", StringComparison.OrdinalIgnoreCase) Then
        bldFile = fl
      End If
      If fl.FileName.EndsWith(".tsd", StringComparison.OrdinalIgnoreCase) Then
        resFile = fl
      End If
      If fl.FileName.EndsWith(".tpd", StringComparison.OrdinalIgnoreCase) Then
        sysFile = fl
      End If
    Next

    ' Baseline lists are searched only for .tbd, .tsd and .tpd, so a .t3d file in them is ignored.
    For Each fl As FileDetails In myProject.Baseline0Files
      If fl.FileName.EndsWith(".tbd", StringComparison.OrdinalIgnoreCase) Then
        bldBl0File = fl
      End If
      If fl.FileName.EndsWith(".tsd", StringComparison.OrdinalIgnoreCase) Then
        resBl0File = fl
      End If
      If fl.FileName.EndsWith(".tpd", StringComparison.OrdinalIgnoreCase) Then
        sysBl0File = fl
      End If
    Next

    For Each fl As FileDetails In myProject.Baseline90Files
      If fl.FileName.EndsWith(".tbd", StringComparison.OrdinalIgnoreCase) Then
        bldBl90File = fl
      End If
      If fl.FileName.EndsWith(".tsd", StringComparison.OrdinalIgnoreCase) Then
        resBl90File = fl
      End If
      If fl.FileName.EndsWith(".tpd", StringComparison.OrdinalIgnoreCase) Then
        sysBl90File = fl
      End If
    Next

    For Each fl As FileDetails In myProject.Baseline180Files
      If fl.FileName.EndsWith(".tbd", StringComparison.OrdinalIgnoreCase) Then
        bldBl180File = fl
      End If
      If fl.FileName.EndsWith(".tsd", StringComparison.OrdinalIgnoreCase) Then
        resBl180File = fl
      End If
      If fl.FileName.EndsWith(".tpd", StringComparison.OrdinalIgnoreCase) Then
        sysBl180File = fl
      End If
    Next

    For Each fl As FileDetails In myProject.Baseline270Files
      If fl.FileName.EndsWith(".tbd", StringComparison.OrdinalIgnoreCase) Then
        bldBl270File = fl
      End If
      If fl.FileName.EndsWith(".tsd", StringComparison.OrdinalIgnoreCase) Then
        resBl270File = fl
      End If
      If fl.FileName.EndsWith(".tpd", StringComparison.OrdinalIgnoreCase) Then
        sysBl270File = fl
      End If
    Next

    ' Counts the baseline angles that have a results file, from 0 to 4; together with
    ' cBaselSysFiles it picks the systems-file message below.
    Dim cBaselResFiles As Integer = 0

    If Not resBl0File Is Nothing Then
      cBaselResFiles += 1
    End If
    If Not resBl90File Is Nothing Then
      cBaselResFiles += 1
    End If
    If Not resBl180File Is Nothing Then
      cBaselResFiles += 1
    End If
    If Not resBl270File Is Nothing Then
      cBaselResFiles += 1
    End If

    Dim cBaselSysFiles As Integer = 0

    If Not sysBl0File Is Nothing Then
      cBaselSysFiles += 1
    End If
    If Not sysBl90File Is Nothing Then
      cBaselSysFiles += 1
    End If
    If Not sysBl180File Is Nothing Then
      cBaselSysFiles += 1
    End If
    If Not sysBl270File Is Nothing Then
      cBaselSysFiles += 1
    End If


    ' Proposed files are checked first, in the order .t3d, .tbd, .tsd, .tpd, so a project missing
    ' both its .tbd and its .tsd reports only the .tbd.
    If prpFile Is Nothing Then
      MsgBox(rm.GetString("STR_AProposed3DModelT3DHasNotBeenAddedEtc"), , rm.GetString("LBL_Tas901Studio"))
      bStatus = False
    ElseIf bldFile Is Nothing Then
      MsgBox(rm.GetString("STR_AProposedBuildingSimulatorFileTBDHasNotBeenAddedEtc"), , rm.GetString("LBL_Tas901Studio"))
      bStatus = False
    ElseIf resFile Is Nothing Then
      MsgBox(rm.GetString("STR_AProposedResultsFileTSDHasNotBeenAddedEtc"), , rm.GetString("LBL_Tas901Studio"))
      bStatus = False
    ElseIf sysFile Is Nothing Then
      MsgBox(rm.GetString("STR_AProposedSystemsFileTPDHasNotBeenAddedToTheProject"), , rm.GetString("LBL_Tas901Studio"))
      bStatus = False
    Else
      If Not bldFile Is Nothing Then
        ' Or evaluates all four tests. Any missing baseline .tbd shows the message and jumps to
        ' ReturnTrue with bStatus False, skipping every later check.
        If bldBl0File Is Nothing Or bldBl90File Is Nothing Or bldBl180File Is Nothing Or bldBl270File Is Nothing Then
          MsgBox(rm.GetString("STR_ThereAreMissingBaselineSimulatorFilesEtc"), , rm.GetString("LBL_Tas901Studio"))
          bStatus = False
          GoTo ReturnTrue
        End If
      End If
      ' While this flag is set, the method returns False before the baseline results are examined.
      If bBaselineTBDGeneration Then
        MsgBox(rm.GetString("STR_BaselineBuildingsWereRecentlyGeneratedEtc"), , rm.GetString("LBL_Tas901Studio"))
        bStatus = False
      Else
        ' A baseline angle with a .tbd but no .tsd fails here. Past the jump above every baseline
        ' .tbd is present, so any missing results file fails, and the later branches always see
        ' cBaselResFiles = 4.
        If (Not bldBl0File Is Nothing AndAlso resBl0File Is Nothing) OrElse
           (Not bldBl90File Is Nothing AndAlso resBl90File Is Nothing) OrElse
           (Not bldBl180File Is Nothing AndAlso resBl180File Is Nothing) OrElse
           (Not bldBl270File Is Nothing AndAlso resBl270File Is Nothing) Then
          MsgBox(rm.GetString("STR_ThereAreMissingBaselineResultsFilesEtc"), , rm.GetString("LBL_Tas901Studio"))
          bStatus = False
        ElseIf cBaselResFiles = 4 AndAlso cBaselSysFiles = 0 Then
          MsgBox(rm.GetString("STR_ABaselineSystemsFileTPDHasNotBeenAddedEtc"), , rm.GetString("LBL_Tas901Studio"))
          bStatus = False
        ElseIf cBaselResFiles = 4 AndAlso cBaselSysFiles = 1 Then
          MsgBox(rm.GetString("STR_ASingleBaselineSystemsFileTPDHasBeenDefinedEtc"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
          bStatus = False
        Else
          ' Example: baseline .tpd files for 0 and 90 only give cBaselSysFiles = 2, which fails
          ' here.
          If (cBaselResFiles = 4 AndAlso cBaselSysFiles < 4) Then
            MsgBox(rm.GetString("STR_ThereAreMissingBaselineTPDFilesEtc"), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not prpFile Is Nothing AndAlso Dir(prpFile.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", prpFile.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not bldFile Is Nothing AndAlso Dir(bldFile.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", bldFile.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not resFile Is Nothing AndAlso Dir(resFile.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", resFile.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not sysFile Is Nothing AndAlso Dir(sysFile.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", sysFile.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False

          ElseIf Not bldBl0File Is Nothing AndAlso Dir(bldBl0File.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", bldBl0File.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not resBl0File Is Nothing AndAlso Dir(resBl0File.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", resBl0File.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not sysBl0File Is Nothing AndAlso Dir(sysBl0File.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", sysBl0File.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not bldBl90File Is Nothing AndAlso Dir(bldBl90File.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", bldBl90File.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not resBl90File Is Nothing AndAlso Dir(resBl90File.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", resBl90File.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not sysBl90File Is Nothing AndAlso Dir(sysBl90File.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", sysBl90File.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not bldBl180File Is Nothing AndAlso Dir(bldBl180File.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", bldBl180File.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not resBl180File Is Nothing AndAlso Dir(resBl180File.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", resBl180File.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not sysBl180File Is Nothing AndAlso Dir(sysBl180File.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", sysBl180File.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not bldBl270File Is Nothing AndAlso Dir(bldBl270File.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", bldBl270File.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not resBl270File Is Nothing AndAlso Dir(resBl270File.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", resBl270File.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          ElseIf Not sysBl270File Is Nothing AndAlso Dir(sysBl270File.FilePath) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", sysBl270File.FileName), , rm.GetString("LBL_Tas901Studio"))
            bStatus = False
          Else
            bStatus = True
          End If
        End If
      End If
    End If

' Reached both by falling through and by the GoTo above; in each case bStatus already holds the
' result.
ReturnTrue:

    Return bStatus

  End Function

  ''' <summary>
  ''' A tree node carries an EDSL Node in its Tag, and that Node's own Tag holds either a
  ''' FileDetails or a path string; only those two cases do anything. GetType Is compares exact
  ''' types, so a subclass of either type is ignored.
  ''' </summary>
  Private Sub tvaProject_DoubleClick(sender As Object, e As EventArgs) Handles tvaProject.DoubleClick
    Dim foTag As Object = Nothing
    Dim tn As TreeNodeAdv = Nothing

    tn = DirectCast(tvaProject.SelectedNode, TreeNodeAdv)
    If tn IsNot Nothing Then
      foTag = tn.Tag
      If foTag.GetType Is GetType(EDSL.Controls.Tree.Node) Then
        foTag = foTag.Tag

        If Not foTag Is Nothing Then
          If foTag.GetType Is GetType(FileDetails) Then
            Dim fo As FileDetails = DirectCast(foTag, FileDetails)


            ' A file that IsFileOpen reports as open is left alone with no message. Otherwise
            ' Process.Start is given the path, and any exception it throws becomes a message.
            If Not IsFileOpen(fo.FilePath) Then
              Try
                Process.Start(fo.FilePath)
              Catch
                MsgBox(rm.GetString("STR_CouldNotOpenSpecifiedFile"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
              End Try
            End If
          ElseIf foTag.GetType Is GetType(String) Then
            ' The string branch checks that the file exists first rather than catching an
            ' exception; Process.Start is not wrapped in a Try here.
            If File.Exists(CStr(foTag)) Then
              Process.Start(foTag)
            Else
              MsgBox(rm.GetString("STR_CouldNotLocateSpecifiedFile"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
            End If
          End If
        End If
      End If
    End If

  End Sub

  ''' <summary>
  ''' The menu is shown once, at the cursor's screen position, if any selected node carries an EDSL
  ''' Node; Exit For stops at the first match.
  ''' </summary>
  Private Sub tvaProject_MouseUp(sender As Object, e As MouseEventArgs) Handles tvaProject.MouseUp
    If e.Button = MouseButtons.Right Then
      For Each n As TreeNodeAdv In tvaProject.SelectedNodes
        If n.Tag.GetType Is GetType(EDSL.Controls.Tree.Node) Then
          Me.ContextMenuStrip1.Show(New System.Drawing.Point(Cursor.Position.X, Cursor.Position.Y))
          Exit For
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' Saves the current project only when its object space is valid, then asks for the path of a new
  ''' .npo file.
  ''' </summary>
  Public Sub ShowNewDialog()
    If Not myProject Is Nothing Then
      If myProject.isObjectSpaceValid Then
        myProject.SaveProject(True)
      End If
    End If
    ' The starting folder comes from the setting read by GetSetting. RestoreDirectory puts the
    ' current directory back after the dialog closes.
    SaveFileDialog1.InitialDirectory = CStr(GetSetting("TasManager", "CurrentProject", "Path"))
    SaveFileDialog1.Filter = FmtStr("FMT_NPOFilesFilter", "(*.npo)|*.npo")
    SaveFileDialog1.FileName = ""
    SaveFileDialog1.FilterIndex = 1
    SaveFileDialog1.RestoreDirectory = True
    If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
      ' An empty name is treated like cancel and disables Save, while the loaded project stays in
      ' myProject.
      If Not SaveFileDialog1.FileName = "" Then
        'if you don't close the project then there are events that dirty the dataset later on
        If Not myProject Is Nothing Then
          myProject.CloseProject()
        End If
        ' Clearing the field and calling GC.Collect drop the old project before the new one is
        ' built, and the new project's own myProject member is pointed at itself before any other
        ' call.
        myProject = Nothing
        GC.Collect()
        myProject = New Project()
        myProject.myProject = myProject
        ' The path is set before NewProject runs, and PopulateFileList runs afterwards so the tree
        ' shows the new project.
        myProject.SetFullProjectPath(SaveFileDialog1.FileName)

        myProject.NewProject(SaveFileDialog1.FileName)
        PopulateFileList()
        SaveToolStripMenuItem.Enabled = True
        ' Showing panel 2 and collapsing panel 1 switches the splitter to the project view.
        spltMain.Panel2Collapsed = False
        spltMain.Panel1Collapsed = True

      Else
        SaveToolStripMenuItem.Enabled = False

      End If
    Else
      SaveToolStripMenuItem.Enabled = False
    End If
  End Sub
  ''' <summary>
  ''' Unlike ShowNewDialog, this saves the loaded project without checking isObjectSpaceValid. Save
  ''' is disabled up front and is enabled again only by OpenProject, so cancelling the dialog leaves
  ''' it off.
  ''' </summary>
  Public Sub ShowOpenDialog()
    If Not myProject Is Nothing Then
      myProject.SaveProject(True)
    End If
    Dim strPath As String = ""
    SaveToolStripMenuItem.Enabled = False
    OpenFileDialog1.InitialDirectory = CStr(GetSetting("TasManager", "CurrentProject", "Path"))

    ' Builds two filter entries, .npo first and all files second; FilterIndex 1 selects the .npo
    ' entry.
    OpenFileDialog1.Filter = FmtStr("FMT_NPOFileFilterAllFilesFilter", "(*.npo)|*.npo|", "(*.*)|*.*")
    OpenFileDialog1.FilterIndex = 1
    OpenFileDialog1.RestoreDirectory = True

    OpenFileDialog1.FileName = strPath

    OpenFileDialog1.Multiselect = False
    If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
      If Not OpenFileDialog1.FileName = "" Then
        strPath = OpenFileDialog1.FileName
        OpenProject(strPath)
      End If
    End If
  End Sub
  ''' <summary>
  ''' Follows the same rebuild sequence as ShowNewDialog. The difference is that myProject ends up
  ''' holding whatever instance Project.OpenProject returns, which need not be the instance
  ''' SetFullProjectPath was called on.
  ''' </summary>
  Private Sub OpenProject(strFileName As String)
    If Not myProject Is Nothing Then
      myProject.CloseProject()
    End If
    myProject = Nothing
    GC.Collect()
    myProject = New Project()
    myProject.myProject = myProject
    myProject.SetFullProjectPath(strFileName)
    myProject = myProject.OpenProject(strFileName)

    ' The tree refresh, Save enabling and splitter switch match the end of ShowNewDialog.
    PopulateFileList()
    SaveToolStripMenuItem.Enabled = True
    spltMain.Panel2Collapsed = False
    spltMain.Panel1Collapsed = True

  End Sub

End Class
