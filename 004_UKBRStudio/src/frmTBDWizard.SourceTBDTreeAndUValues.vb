' Runs the wizard's source TBD page: importing each source set's TBD file on a background import
' object, checking the T3D path stored in that TBD, acting on the source set tree's menu and
' Delete key, and filling the U-value list views. An update chain begins in UpdateSourceTBDs,
' which stores the project in tmpProj and sets SubsetIndex to 0. Each ImportComplete event then
' advances SubsetIndex and imports the next set until every set is done. Controls are locked only
' while SubsetIndex is 0 and are given back by ReleaseImportControls, either when the chain ends
' or when it stops early. Weighted U-values are computed by a BackgroundWorker and drawn when it
' completes.
Imports System.IO
Imports UKBRData
Imports TBD
Imports TPD
Imports EDSL.Controls
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Wizard
Imports System.ComponentModel
Imports UKBRData.HelperClasses

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

#Region "Variable declarations/references"

#End Region

#Region "Source TBD Tree control methods"
    ''' <summary>
    ''' Checks the source path, asking for a replacement if the file is missing, then checks the T3D
    ''' path. On the first set it locks the UI and, unless bUpdate is True, drops old run results.
    ''' It then starts ImportTBDThread, whose ImportComplete event decides what happens next.
    ''' </summary>
    Public Sub ImportSourceTBD(mySource As String, myProj As Project, checkedT3Dpath As Boolean, bUpdate As Boolean, ByVal bRepeat As Boolean) 'bRepeat = true if called in update loop as it happens for each set

        Me.tvwRpt.Visible = True
        Me.lblRpt.Visible = True

        ' A replacement file is written back to the set at the current SubsetIndex, so later
        ' imports and the tree use the new path.
        If Not File.Exists(mySource) Then
            Dim userChoice As MsgBoxResult = MsgBox("Source TBD file path invalid for following file: " & vbNewLine & mySource & vbNewLine & "Specify new path for Source TBD file?", MsgBoxStyle.YesNo)
            If userChoice = MsgBoxResult.Yes Then
                Dim newSourceTBDFileDialog As New OpenFileDialog()
                newSourceTBDFileDialog.Filter = "tbd files (*.tbd)|*.tbd"
                newSourceTBDFileDialog.FilterIndex = 1
                newSourceTBDFileDialog.RestoreDirectory = True
                newSourceTBDFileDialog.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
                ' The dialog opens with the set's stored file name already selected.
                newSourceTBDFileDialog.FileName = myProj.Building.SourceSets(SubsetIndex).SourceTBD.FileName
                ' Cancelling the file dialog, or answering No, ends the import before any result is
                ' cleared. In an update chain, controls locked by the first set are released.
                If newSourceTBDFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
                    EndStoppedImportChain()
                    Exit Sub
                End If
                mySource = newSourceTBDFileDialog.FileName
                myProj.Building.SourceSets(SubsetIndex).SourceTBD.FilePath = mySource
            Else
                ' Answering No stops the import in the same way as cancelling the dialog.
                EndStoppedImportChain()
                Exit Sub
            End If
        End If

        ' With checkedT3Dpath False the prompt describes the T3D path as blank or invalid. Both
        ' calls in this page pass False.
        If Not CheckSourceT3DPathOK(mySource, checkedT3Dpath) Then 'again checking just to see if path is correct???
            MsgBox("T3D file invalid. Please re-export source T3D into source TBD.")
            EndStoppedImportChain()
            Exit Sub
        End If

        ' Locking happens only for index 0, so a chain of several sets locks once. The matching
        ' unlock is in ReleaseImportControls.
        If SubsetIndex = 0 Then
            'need to lock everything as we are about to run the 'export' in a background thread
            frmMain.LockControls()
            Me.TheWizard.LockControls()
            Me.btnSourceTBD.Enabled = False
        End If

        'Only clear results in a full update
        If bUpdate = False Then

            ' Clears the actual, notional and reference results of every run, so no results from
            ' the previous source stay attached. An update import keeps them.
            For Each myRun As Run In myProj.Runs
                myRun.ActualFileSet.ResultSet = Nothing
                myRun.NotionalFileSet.ResultSet = Nothing
                myRun.ReferenceFileSet.ResultSet = Nothing
            Next

        End If

        ' The progress label and bar restart at 0 of 8 before the import object starts reporting
        ' to them.
        Me.lblProg.Text = ""
        Me.ProgressBar1.Value = 0
        Me.ProgressBar1.Maximum = 8
        ' The import object is held in the field that importTBDObject_ImportComplete handles.
        ' Assigning a new instance moves the event handler onto it, so it must be assigned before
        ' Run.
        Me.importTBDObject = New ImportTBDThread(mySource, myProj, Me.lblProg, Me.ProgressBar1, Me.tvwRpt, bUpdate, bRepeat)
        importTBDObject.Run() 'runs the subs in a background thread


    End Sub

    ' Ends an update chain that stops before a later set is imported, releasing the controls
    ' locked by the first set.
    Private Sub EndStoppedImportChain()
        ' At index 0 nothing has been locked yet, because the checks that call this run before the
        ' lock, so there is nothing to release. At a later index the first set's lock is still
        ' held and must be undone here.
        If SubsetIndex = 0 Then Return
        tmpProj = Nothing
        ReleaseImportControls()
    End Sub

    ' Resets the import progress and gives the source TBD page, the wizard and the main window
    ' back, at the end of an import or of an update chain.
    Private Sub ReleaseImportControls()
        ' SubsetIndex goes back to 0 so that the next import starts a fresh chain and locks the
        ' controls again.
        SubsetIndex = 0
        ProgressBar1.Value = 0
        lblProg.Text = ""
        ' The tree is rebuilt so that paths changed during the import are shown.
        InitSourceTBDTree()
        btnSourceTBD.Enabled = True
        TheWizard.UnlockControls()
        frmMain.UnlockControls()
        frmMain.PopulateFileList()
        frmMain.CheckUpdated()
    End Sub
    ''' <summary>
    ''' Starts an update chain with bUpdate and bRepeat both True, so run results are kept and
    ''' ImportComplete walks through the sets. It reads SourceSets(0), so the project needs at least
    ''' one set; the Delete handler checks the count before calling.
    ''' </summary>
    Public Sub UpdateSourceTBDs(ByVal myProj As Project)
        Me.tvwRpt.Nodes.Clear()

        tmpProj = myProj
        SubsetIndex = 0
        ImportSourceTBD(myProj.Building.SourceSets(SubsetIndex).SourceTBD.FilePath, myProj, False, True, True)
    End Sub

    ''' <summary>
    ''' Opens the TBD over COM and reads the building's path3DFile. If that file exists, it returns
    ''' True. Otherwise it offers Yes, No or Cancel. Yes with a chosen file saves the new path into
    ''' the TBD and returns True. No returns True, and the import goes on without the external zones
    ''' check. Cancel, or closing the file dialog, returns False, as does any exception.
    ''' </summary>
    Public Function CheckSourceT3DPathOK(ByVal strPath As String, ByVal checkedT3Dpath As Boolean) As Boolean
        Dim bPathOK As Boolean
        Dim t3dMB As MsgBoxResult
        Dim strMessage As String
        Dim dlgT3D As OpenFileDialog
        Dim strT3DDir As String
        Dim oSourceTBD As ITBD = Nothing
        Try
            Dim iSourceBuilding As TBD.Building
            bPathOK = False

            oSourceTBD = Nothing
            ' The COM document is created through Retry.RetryAction, with 5 and 100 as its
            ' arguments. It is opened with open rather than openReadOnly because the Yes branch
            ' saves it.
            Retry.RetryAction(Sub() oSourceTBD = CType(New TBD.TBDDocument, ITBD), 5, 100)
            oSourceTBD.open(strPath)

            iSourceBuilding = oSourceTBD.Building
            If Not File.Exists(iSourceBuilding.path3DFile) Then
                If checkedT3Dpath = False Then
                    strMessage = "The T3D file path is either blank or invalid. " &
                    "Click Yes to select the t3d file, No to continue without the " &
                    "external zones check and Cancel to return."
                Else
                    strMessage = "Select t3d file. " &
                    "Click Yes to select the t3d file, No to continue without the " &
                    "external zones check and Cancel to return."
                End If
                ' Scripted runs take the No answer without showing a dialog, so the script does
                ' not wait on the user.
                If frmMain.AutomatedTest Then
                    ' If running scripts, then skip the dialog box and continue without the external zones check
                    t3dMB = MsgBoxResult.No
                    Console.WriteLine("The T3D file path is either blank or invalid. Continuing without external zones check.")
                Else
                    t3dMB = MsgBox(strMessage, MsgBoxStyle.YesNoCancel)
                End If

                Select Case t3dMB
                    Case MsgBoxResult.Yes
                        ' The separator is appended so that the dialog starts inside the stored
                        ' project folder.
                        strT3DDir = GetSetting("TasManager", "CurrentProject", "Path", "") & IO.Path.DirectorySeparatorChar
                        dlgT3D = New OpenFileDialog
                        dlgT3D.Filter = "Tas 3D Modeller (*.t3d)|*.t3d"
                        dlgT3D.FilterIndex = 1
                        dlgT3D.RestoreDirectory = True
                        dlgT3D.InitialDirectory = strT3DDir
                        dlgT3D.FileName = ""
                        If (dlgT3D.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                            iSourceBuilding.path3DFile = dlgT3D.FileName
                            ' Saving writes the chosen T3D path into the source TBD, so the next
                            ' check of this file finds it.
                            oSourceTBD.save()
                            bPathOK = True
                            iSourceBuilding = Nothing
                            EDSL.Controls.FileAccess.ClearCOMObject(oSourceTBD)
                            oSourceTBD = Nothing
                        Else
                            iSourceBuilding = Nothing
                            EDSL.Controls.FileAccess.ClearCOMObject(oSourceTBD)
                            oSourceTBD = Nothing
                            ' The function returns here with bPathOK still False.
                            Exit Function
                        End If

                    Case MsgBoxResult.No
                        bPathOK = True
                        iSourceBuilding = Nothing
                        EDSL.Controls.FileAccess.ClearCOMObject(oSourceTBD)
                        oSourceTBD = Nothing

                    ' Cancel frees the COM document, runs GC.Collect and returns False.
                    Case Else
                        iSourceBuilding = Nothing
                        EDSL.Controls.FileAccess.ClearCOMObject(oSourceTBD)
                        oSourceTBD = Nothing
                        GC.Collect()
                        Exit Function
                End Select
            End If
            ' Reached when the T3D file exists, or after the Yes or No branch. In every case the
            ' result is True.
            iSourceBuilding = Nothing
            EDSL.Controls.FileAccess.ClearCOMObject(oSourceTBD)
            oSourceTBD = Nothing
            bPathOK = True

        Catch ex As Exception
            MsgBox(ex.Message)
            ' The document is freed only if it was created before the exception.
            If oSourceTBD IsNot Nothing Then
                EDSL.Controls.FileAccess.ClearCOMObject(oSourceTBD)
                oSourceTBD = Nothing
            End If
        End Try
        Return bPathOK
    End Function

    ''' <summary>
    ''' Adds one SourceSetNode per source set of frmMain.myProject and puts the set in both its
    ''' SourceSet property and its Tag. The menu handlers read the set back from that Tag. Assigning
    ''' Model rebinds tvaSourceTBD to the rebuilt node list.
    ''' </summary>
    Private Sub InitSourceTBDTree() 'builds the treeview structure for the source tbd sets (done at This stage, so that Ireland styling can be applied in case)
        sourceTBDModelField.Nodes.Clear()
        Dim setNode As SourceSetNode

        For Each mySourceSet As SourceSet In frmMain.myProject.Building.SourceSets
            setNode = New SourceSetNode
            setNode.SourceSet = mySourceSet
            setNode.Tag = mySourceSet
            setNode.Image = imgList.Images("tbddoc")
            sourceTBDModelField.Nodes.Add(setNode)
        Next
        tvaSourceTBD.Model = sourceTBDModelField

    End Sub

    ''' <summary>
    ''' In a chain, SubsetIndex moves on and the next set is imported with tmpProj, returning early
    ''' so the controls stay locked. For example, with 3 sets the imports run at indexes 0, 1 and 2.
    ''' After the third one completes, the index becomes 3, which is not below 3, so tmpProj is
    ''' cleared and the controls are released. A single import skips this block and releases at
    ''' once.
    ''' </summary>
    Private Sub importTBDObject_ImportComplete() Handles importTBDObject.ImportComplete

        If importTBDObject.bRepeatField Then
            SubsetIndex += 1

            If SubsetIndex < tmpProj.Building.SourceSets.Count Then
                ImportSourceTBD(tmpProj.Building.SourceSets(SubsetIndex).SourceTBD.FilePath, tmpProj, False, True, True)
                Return
            Else
                tmpProj = Nothing
            End If

        End If

        ReleaseImportControls()

    End Sub

    ''' <summary>
    ''' After confirmation, deletes the selected sets, removes every run directory, clears the runs,
    ''' then cleans and saves the project before re-importing the remaining sets. The tree is
    ''' rebuilt on every Delete key press, whether confirmed or not.
    ''' </summary>
    Private Sub tvaSourceTBD_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvaSourceTBD.KeyUp
        Dim SourceSetNode As Object
        If e.KeyData = Keys.Delete Then
            If tvaSourceTBD.SelectedNodes.Count > 0 AndAlso MsgBox("Delete Source Set(s)? This will also delete all run data purge old data by updating from remaining source sets.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                For Each selectedNode In tvaSourceTBD.SelectedNodes
                    ' Late-bound access: the tree item's Tag is the SourceSetNode, and that node's
                    ' own Tag is the SourceSet.
                    SourceSetNode = selectedNode.Tag
                    ' Items whose Tag is not a SourceSetNode are skipped.
                    If SourceSetNode.GetType = GetType(frmTBDWizard.SourceSetNode) Then
                        Dim selectedSourceSet As New SourceSet
                        selectedSourceSet = SourceSetNode.Tag
                        selectedSourceSet.Delete()
                    End If
                Next

                For Each myRun As Run In frmMain.myProject.Runs
                    If Directory.Exists(myRun.RunDirectory) Then
                        ' A directory that cannot be deleted only shows a message, and the loop
                        ' goes on to the next run.
                        Try
                            Directory.Delete(myRun.RunDirectory, True)
                        Catch ex As IOException
                            MsgBox(ex.Message.ToString)
                        Catch ex As Exception
                            MsgBox(ex.Message.ToString)
                        End Try
                    End If
                Next
                frmMain.myProject.Runs.Clear()
                'purge data and return project

                frmMain.myProject = frmMain.myProject.Clean()
                frmMain.PopulateFileList()
                frmMain.myProject.SaveProject(True) 'saves in root and not setup folder
                ' The re-import runs only if sets remain, because UpdateSourceTBDs starts from
                ' SourceSets(0).
                If frmMain.myProject.Building.SourceSets.Count > 0 Then
                    UpdateSourceTBDs(frmMain.myProject)
                End If
            End If
            InitSourceTBDTree()
        End If
    End Sub

    Private Sub tvaSourceTBD_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvaSourceTBD.MouseUp
        Dim SourceSetNode As Object
        ' The source set menu is shown at the cursor once if any selected item is a source set
        ' node.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            For Each selectedNode In tvaSourceTBD.SelectedNodes
                SourceSetNode = selectedNode.Tag
                If SourceSetNode.GetType = GetType(frmTBDWizard.SourceSetNode) Then
                    ContextMenuSourceSet.Show(New Point(Cursor.Position.X, Cursor.Position.Y))
                    Return
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Marks each selected set for re-export, then redraws the tree so the flag shows.
    ''' </summary>
    Private Sub ReExportAndMergeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReExportAndMergeToolStripMenuItem.Click
        Dim SourceSetNode As Object
        For Each selectedNode In tvaSourceTBD.SelectedNodes
            SourceSetNode = selectedNode.Tag
            If SourceSetNode.GetType = GetType(frmTBDWizard.SourceSetNode) Then
                CType(SourceSetNode.Tag, SourceSet).ReExport = True
            End If
        Next
        Me.tvaSourceTBD.Refresh()
    End Sub

    ''' <summary>
    ''' Points each selected set's notional TBD at its own source TBD and turns re-export off.
    ''' </summary>
    Private Sub UseActualSourceTBDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseActualSourceTBDToolStripMenuItem.Click
        Dim SourceSetNode As Object
        For Each selectedNode In tvaSourceTBD.SelectedNodes
            SourceSetNode = selectedNode.Tag
            If SourceSetNode.GetType = GetType(frmTBDWizard.SourceSetNode) Then
                Dim mySourceSet As SourceSet
                mySourceSet = SourceSetNode.Tag

                mySourceSet.NotionalTBD.FilePath = mySourceSet.SourceTBD.FilePath 'set notional path to same as source
                mySourceSet.ReExport = False 'set re-export to false as not required

            End If
        Next
        Me.tvaSourceTBD.Refresh()
    End Sub

    ''' <summary>
    ''' For each selected set, the user picks a TBD, which is opened read-only. It is accepted as
    ''' the notional TBD only if its building GUID equals the set's GUID.
    ''' </summary>
    Private Sub SelectExistingTBDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectExistingTBDToolStripMenuItem.Click
        Dim SourceSetNode As Object
        Dim mySet As SourceSet
        Dim tbdPath As String
        Dim bGUIDsMatch As Boolean

        For Each selectedNode In tvaSourceTBD.SelectedNodes
            SourceSetNode = selectedNode.Tag
            If SourceSetNode.GetType = GetType(frmTBDWizard.SourceSetNode) Then
                mySet = New SourceSet
                mySet = SourceSetNode.Tag

                tbdPath = ""
                frmMain.OpenFileDialog1.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
                frmMain.OpenFileDialog1.Filter = "tbd files (*.tbd)|*.tbd"
                frmMain.OpenFileDialog1.FilterIndex = 1
                frmMain.OpenFileDialog1.RestoreDirectory = True
                frmMain.OpenFileDialog1.FileName = tbdPath

                If frmMain.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim oNotionalTBD As ITBD
                    Dim iNotionalTBDBuilding As TBD.IBuilding
                    tbdPath = frmMain.OpenFileDialog1.FileName
                    oNotionalTBD = Nothing
                    Retry.RetryAction(Sub() oNotionalTBD = CType(New TBD.TBDDocument, ITBD), 5, 100)
                    Try
                        ' If the file cannot be opened read-only, the COM document is freed and
                        ' the whole handler exits. Selected sets after this one are not processed,
                        ' and the tree is not refreshed.
                        If EDSL.Controls.FileAccess.TryOpenFileReadOnly(tbdPath, False) = False Then
                            EDSL.Controls.FileAccess.ClearCOMObject(oNotionalTBD)
                            oNotionalTBD = Nothing
                            Exit Sub
                        End If
                        oNotionalTBD.openReadOnly(tbdPath)

                        iNotionalTBDBuilding = oNotionalTBD.Building

                        ' On a GUID mismatch, the set's notional path and ReExport flag stay as
                        ' they were.
                        bGUIDsMatch = (iNotionalTBDBuilding.GUID = mySet.GUID)

                        If bGUIDsMatch = True Then
                            mySet.NotionalTBD.FilePath = tbdPath
                            mySet.ReExport = False 'set re-export to false as not required
                        Else
                            MsgBox("Selected TBD file has a different building GUID")
                        End If
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                    ' The COM document is freed after either success or a caught exception.
                    EDSL.Controls.FileAccess.ClearCOMObject(oNotionalTBD)
                    oNotionalTBD = Nothing

                End If

            End If
        Next
        Me.tvaSourceTBD.Refresh()


    End Sub

    ''' <summary>
    ''' For each selected set, the user picks a PCM source TBD. checkPCMSourceTBD decides whether it
    ''' fits the set. An accepted file is stored and its last-modified time recorded, while a
    ''' rejected one clears the PCM path. The main file list is refreshed afterwards.
    ''' </summary>
    Private Sub AddPCMToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPCMToolStripMenuItem.Click
        Dim SourceSetNode As Object
        Dim mySet As SourceSet
        Dim tbdPath As String

        For Each selectedNode In tvaSourceTBD.SelectedNodes
            SourceSetNode = selectedNode.Tag
            If SourceSetNode.GetType = GetType(frmTBDWizard.SourceSetNode) Then
                mySet = New SourceSet
                mySet = SourceSetNode.Tag

                tbdPath = ""

                frmMain.OpenFileDialog1.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
                frmMain.OpenFileDialog1.Filter = "tbd files (*.tbd)|*.tbd"
                frmMain.OpenFileDialog1.FilterIndex = 1
                frmMain.OpenFileDialog1.RestoreDirectory = True
                frmMain.OpenFileDialog1.Title = "Open PCM Source TBD File for """ & mySet.SourceTBD.FileName & """"
                frmMain.OpenFileDialog1.FileName = tbdPath

                If frmMain.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    tbdPath = frmMain.OpenFileDialog1.FileName
                    'check the time stamps and the GUID
                    Try
                        ' A file that cannot be opened ends the whole handler, so later
                        ' selections, the refresh and the file list update are skipped.
                        If EDSL.Controls.FileAccess.TryOpenFile(tbdPath) = False Then Exit Sub

                        If frmMain.myProject.Building.checkPCMSourceTBD(tbdPath, mySet) Then
                            mySet.PCMSourceTBD.FilePath = tbdPath
                            mySet.PCMSourceTBD.UpdateLastModified()
                        Else
                            mySet.PCMSourceTBD.FilePath = ""
                        End If


                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try

                End If
            End If
        Next


        Me.tvaSourceTBD.Refresh()

        frmMain.PopulateFileList()


    End Sub
    ''' <summary>
    ''' Clears the PCM source path of every selected set and refreshes the tree and the main file
    ''' list.
    ''' </summary>
    Private Sub RemovePCMToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemovePCMToolStripMenuItem.Click
        Dim SourceSetNode As Object
        For Each selectedNode In tvaSourceTBD.SelectedNodes
            SourceSetNode = selectedNode.Tag
            If SourceSetNode.GetType = GetType(frmTBDWizard.SourceSetNode) Then
                Dim mySet As New SourceSet
                mySet = SourceSetNode.Tag
                mySet.PCMSourceTBD.FilePath = ""
            End If
        Next

        Me.tvaSourceTBD.Refresh()
        frmMain.PopulateFileList()

    End Sub

    ''' <summary>
    ''' Runs the same update chain over all source sets of the current project.
    ''' </summary>
    Private Sub UpdateSourceTBDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateSourceTBDToolStripMenuItem.Click
        UpdateSourceTBDs(frmMain.myProject)
    End Sub

#End Region
    ''' <summary>
    ''' Adds a row with name, limit text, weighted U, maximum U and the surface with the maximum U.
    ''' Both values are compared after rounding to at most two decimals. For example, weighted 0.356
    ''' becomes "0.36" and a limit of 0.35 stays "0.35", so the cell turns red. Weighted 0.352 also
    ''' becomes "0.35", so it is not red.
    ''' </summary>
    Public Sub AddUValueItem(ByVal myWeightedUValue As WeightedUValueObj, ByVal itemName As String, ByVal weightedLimitText As String, ByVal maxLimitText As String, ByVal weightedLimit As Single, ByVal maxLimit As Single)
        'updates the listview in descriptions tab with weighted u values and max limit
        Dim strWeightedLimit, strMaxlimit As String 'both strings for speed of testing formulas, else computationally slow
        Dim lviUValue As New ListViewItem

        ' Add new row in listview
        lviUValue = Me.lvwUValues.Items.Add(itemName)
        lviUValue.SubItems.Add(weightedLimitText)
        strWeightedLimit = Format(myWeightedUValue.WeightedUValue, "0.##")

        lviUValue.SubItems.Add(Format(myWeightedUValue.WeightedUValue, "0.##"))
        lviUValue.SubItems.Add(Format(myWeightedUValue.MaxUValue, "0.##"))
        lviUValue.SubItems.Add(myWeightedUValue.MaxSurfName)
        ' Without this setting, the subitem ForeColor below would be overridden by the item style.
        lviUValue.UseItemStyleForSubItems = False
        strMaxlimit = Format(weightedLimit, "0.##")

        If CDbl(strWeightedLimit) > CDbl(strMaxlimit) Then
            ' Index 2 is the weighted U column; index 0 is the name and index 1 is the limit text.
            lviUValue.SubItems(2).ForeColor = Color.Red
        End If
    End Sub
    ''' <summary>
    ''' Adds a three-column row of name, limit text and weighted U. A weightedLimit of 0 means no
    ''' limit, so the value is never shown in red.
    ''' </summary>
    Public Sub AddUValueItemIreland(ByVal myWeightedUValue As WeightedUValueObj, ByVal itemName As String, ByVal weightedLimitText As String, ByVal weightedLimit As Single)
        'Odd one out for Ireland, creates new listview on results/u values tab that has only one value because max limit in individual layers doesn't exist for the Irish Part L system
        Dim strWeightedLimit, strMaxlimit As String 'both strings for speed of testing formulas, else computationally slow
        Dim lviUValue As New ListViewItem

        ' Add new row in listview
        lviUValue = Me.lvwUValuesIreland.Items.Add(itemName)
        lviUValue.SubItems.Add(weightedLimitText)

        strWeightedLimit = Format(myWeightedUValue.WeightedUValue, "0.##")

        lviUValue.SubItems.Add(Format(myWeightedUValue.WeightedUValue, "0.##"))
        lviUValue.UseItemStyleForSubItems = False
        strMaxlimit = Format(weightedLimit, "0.##")

        If CDbl(strWeightedLimit) > CDbl(strMaxlimit) And weightedLimit <> 0 Then
            lviUValue.SubItems(2).ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. e.Argument must be a UKBRData.Building, and its weighted U-value
    ''' result is handed back through e.Result.
    ''' </summary>
    Private Sub UValueThread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles UValueThread.DoWork
        Dim b As UKBRData.Building
        b = e.Argument
        e.Result = b.CalcWeightedUValue(Nothing)
    End Sub
    ''' <summary>
    ''' Called when the worker finishes. It hides the progress bar and passes the worker's result to
    ''' PopulateUvalueTable.
    ''' </summary>
    Private Sub UValueThread_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles UValueThread.RunWorkerCompleted
        ProgressBar2.Visible = False
        PopulateUvalueTable(e.Result) 'refresh the table in the material tab, which re-draws the results table, as with other parts of the code, view is separated from UI
    End Sub


End Class
