' Handles the main form's menu and toolbar commands. These remove file groups or single files from
' both the project tree and the project's collections, and launch external executables from a
' folder stored in a per-user registry value. Other handlers open the help file or run the modal
' dialogs that build, adjust, simulate and document baseline files. Most dialog handlers call
' PopulateFileList or UpdateMessages once the dialog closes, so the tree and messages show what
' changed. Each tree item's Tag holds a Node whose own Tag is the project collection or
' FileDetails it stands for, and deletion relies on that link.
Imports System.Collections.ObjectModel

Imports System.IO

Imports EDSL.Controls
Imports EDSL.Controls.Tree

Imports NPOData
Imports NPOStudio.ProjectCheck

Imports Microsoft.Win32
Imports System.Resources
Imports NPOStudio.frmDetails

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Deletes whatever the selected tree item stands for. Select Case True runs only the first
    ''' Case that is true, and matching uses Is (reference identity) against the project's own
    ''' collections. A group node therefore clears its whole collection and its child nodes
    ''' together, which keeps the tree and the data in step.
    ''' </summary>
    Private Sub RemoveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveToolStripMenuItem.Click, tsDelete.Click


        If tvaProject.SelectedNode IsNot Nothing Then

            Dim lsToDelete As Collection(Of FileDetails) = Nothing
            Dim type As NPOType
            ' The tree item's Tag is a Node, and that Node's Tag identifies the collection or file
            ' being deleted.
            Dim nd As Node = tvaProject.SelectedNode.Tag

            Select Case True
                Case (nd.Tag Is myProject.ProposedFiles)
                    myProject.ProposedFiles.Clear()
                    tvaProject.SelectedNode.Tag.Nodes.Clear()
                Case (nd.Tag Is myProject.Baseline0Files)
                    myProject.Baseline0Files.Clear()
                    tvaProject.SelectedNode.Tag.Nodes.Clear()
                Case (nd.Tag Is myProject.Baseline90Files)
                    myProject.Baseline90Files.Clear()
                    tvaProject.SelectedNode.Tag.Nodes.Clear()
                Case (nd.Tag Is myProject.Baseline180Files)
                    myProject.Baseline180Files.Clear()
                    tvaProject.SelectedNode.Tag.Nodes.Clear()
                Case (nd.Tag Is myProject.Baseline270Files)
                    myProject.Baseline270Files.Clear()
                    tvaProject.SelectedNode.Tag.Nodes.Clear()
                Case (nd.Tag Is myProject.ReportFiles)
                    myProject.ReportFiles.Clear()
                    tvaProject.SelectedNode.Tag.Nodes.Clear()
                ' A node whose four children are exactly the four baseline collections, in the
                ' order 0, 90, 180, 270, is the baselines group, so all four collections and all
                ' four child lists are cleared. A different child count or order falls through to
                ' the single-file case.
                Case ((nd.Nodes.Count = 4) AndAlso (nd.Nodes(0).Tag Is myProject.Baseline0Files) AndAlso (nd.Nodes(1).Tag Is myProject.Baseline90Files) AndAlso (nd.Nodes(2).Tag Is myProject.Baseline180Files) AndAlso (nd.Nodes(3).Tag Is myProject.Baseline270Files))
                    myProject.Baseline0Files.Clear()
                    myProject.Baseline90Files.Clear()
                    myProject.Baseline180Files.Clear()
                    myProject.Baseline270Files.Clear()
                    tvaProject.SelectedNode.Tag.nodes(0).Nodes.Clear()
                    tvaProject.SelectedNode.Tag.nodes(1).Nodes.Clear()
                    tvaProject.SelectedNode.Tag.nodes(2).Nodes.Clear()
                    tvaProject.SelectedNode.Tag.nodes(3).Nodes.Clear()
                ' Single file: its NPOType picks the collection to remove it from. A type with no
                ' branch below leaves lsToDelete as Nothing, so neither the collection nor the
                ' tree changes.
                Case ((nd.Tag IsNot Nothing) AndAlso (nd.Tag.GetType Is GetType(FileDetails)))

                    'A specific file has been selected to delete.
                    Dim fd As FileDetails = nd.Tag

                    type = fd.NPOType

                    Select Case (type)

                        Case NPOType.Proposed
                            lsToDelete = myProject.ProposedFiles

                        Case NPOType.Baseline0
                            lsToDelete = myProject.Baseline0Files

                        Case NPOType.Baseline90
                            lsToDelete = myProject.Baseline90Files

                        Case NPOType.Baseline180
                            lsToDelete = myProject.Baseline180Files

                        Case NPOType.Baseline270
                            lsToDelete = myProject.Baseline270Files

                    End Select

                    'Now remove from collection
                    If lsToDelete IsNot Nothing Then
                        ' Removes the same FileDetails instance held in the tag, then detaches the
                        ' node from its parent so the tree matches the collection.
                        lsToDelete.Remove(fd)

                        'Now refresh the file listing


                        nd.Parent.Nodes.Remove(nd)
                    End If

            End Select

            ' Repaints after whichever branch ran; a node that matched no case changes nothing but
            ' is still refreshed.
            tvaProject.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Reads the folder from the Path value of a per-user registry key, with an empty string as the
    ''' default when the value is absent. It appends the executable name and starts it if the file
    ''' exists. For example, "C:\Apps" becomes "C:\Apps\" before the name is added.
    ''' </summary>
    Private Sub tsTas3d_click(sender As Object, e As EventArgs) Handles tsTas3d.Click

        Dim sTas3D As String = CStr(Registry.CurrentUser.OpenSubKey("Software").OpenSubKey("EDSL").OpenSubKey("TasManager").OpenSubKey("TasFiles").GetValue("Path", ""))

        ' Either slash counts as a trailing separator, so a folder already ending in one is not
        ' given a second.
        If Not (sTas3D.EndsWith("\") OrElse sTas3D.EndsWith("/")) Then
            sTas3D &= "\"
        End If

        sTas3D &= "TAS3D.exe"

        ' Shell starts the program without waiting for it. If the file is missing, the message
        ' includes the full path tried, so the user can see which folder was searched.
        If IO.File.Exists(sTas3D) Then
            Shell(sTas3D, AppWinStyle.NormalFocus)
        Else
            MsgBox(rm.GetString("STR_CouldNotFindTas3DModeller") & vbCrLf & vbCrLf & sTas3D, MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
        End If

    End Sub


    ''' <summary>
    ''' Same registry lookup and launch as tsTas3d_click; only the executable name and the
    ''' missing-file message differ.
    ''' </summary>
    Private Sub tsTbd_Click(sender As Object, e As EventArgs) Handles tsTbd.Click

        Dim sTbd As String = CType(Registry.CurrentUser.OpenSubKey("Software").OpenSubKey("EDSL").OpenSubKey("TasManager").OpenSubKey("TasFiles").GetValue("Path", ""), String)

        If Not (sTbd.EndsWith("\") OrElse sTbd.EndsWith("/")) Then
            sTbd &= "\"
        End If

        sTbd &= "TBD.exe"

        If IO.File.Exists(sTbd) Then
            Shell(sTbd, AppWinStyle.NormalFocus)
        Else
            MsgBox(rm.GetString("STR_CouldNotFindTasBuildingDesigner") & vbCrLf & vbCrLf & sTbd, MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
        End If

    End Sub


    ''' <summary>
    ''' Same lookup-and-launch pattern, with a different executable name and message resource.
    ''' </summary>
    Private Sub tsTsd_Click(sender As Object, e As EventArgs) Handles tsTsd.Click

        Dim sTsd As String = CType(Registry.CurrentUser.OpenSubKey("Software").OpenSubKey("EDSL").OpenSubKey("TasManager").OpenSubKey("TasFiles").GetValue("Path", ""), String)

        If Not (sTsd.EndsWith("\") OrElse sTsd.EndsWith("/")) Then
            sTsd &= "\"
        End If

        sTsd &= "TSD.exe"

        If IO.File.Exists(sTsd) Then
            Shell(sTsd, AppWinStyle.NormalFocus)
        Else
            MsgBox(rm.GetString("STR_CouldNotFindTasResultsViewer") & vbCrLf & vbCrLf & sTsd, MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
        End If

    End Sub

    ''' <summary>
    ''' Same lookup-and-launch pattern, with a different executable name and message resource.
    ''' </summary>
    Private Sub tsTcr_Click(sender As Object, e As EventArgs) Handles tsTcr.Click

        Dim sTcr As String = CType(Registry.CurrentUser.OpenSubKey("Software").OpenSubKey("EDSL").OpenSubKey("TasManager").OpenSubKey("TasFiles").GetValue("Path", ""), String)

        If Not (sTcr.EndsWith("\") OrElse sTcr.EndsWith("/")) Then
            sTcr &= "\"
        End If

        sTcr &= "TCR.exe"

        If IO.File.Exists(sTcr) Then
            Shell(sTcr, AppWinStyle.NormalFocus)
        Else
            MsgBox(rm.GetString("STR_CouldNotFindTasCalendarDatabase") & vbCrLf & vbCrLf & sTcr, MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
        End If

    End Sub

    ''' <summary>
    ''' Same lookup-and-launch pattern, with a different executable name and message resource.
    ''' </summary>
    Private Sub tsTcd_Click(sender As Object, e As EventArgs) Handles tsTcd.Click

        Dim sTcd As String = CType(Registry.CurrentUser.OpenSubKey("Software").OpenSubKey("EDSL").OpenSubKey("TasManager").OpenSubKey("TasFiles").GetValue("Path", ""), String)

        If Not (sTcd.EndsWith("\") OrElse sTcd.EndsWith("/")) Then
            sTcd &= "\"
        End If

        sTcd &= "TCD.exe"

        If IO.File.Exists(sTcd) Then
            Shell(sTcd, AppWinStyle.NormalFocus)
        Else
            MsgBox(rm.GetString("STR_CouldNotFindTasConstructionDatabase") & vbCrLf & vbCrLf & sTcd, MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
        End If

    End Sub

    ''' <summary>
    ''' Same lookup-and-launch pattern, with a different executable name and message resource.
    ''' </summary>
    Private Sub tsTic_Click(sender As Object, e As EventArgs) Handles tsTic.Click

        Dim sTic As String = CType(Registry.CurrentUser.OpenSubKey("Software").OpenSubKey("EDSL").OpenSubKey("TasManager").OpenSubKey("TasFiles").GetValue("Path", ""), String)

        If Not (sTic.EndsWith("\") OrElse sTic.EndsWith("/")) Then
            sTic &= "\"
        End If

        sTic &= "TIC.exe"

        If IO.File.Exists(sTic) Then
            Shell(sTic, AppWinStyle.NormalFocus)
        Else
            MsgBox(rm.GetString("STR_CouldNotFindTasInternalConditionsDatabase") & vbCrLf & vbCrLf & sTic, MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
        End If

    End Sub

    ''' <summary>
    ''' Same lookup-and-launch pattern, with a different executable name and message resource.
    ''' </summary>
    Private Sub tsGaldavia_Click(sender As Object, e As EventArgs) Handles tsGaldavia.Click

        Dim sGaldavia As String = CType(Registry.CurrentUser.OpenSubKey("Software").OpenSubKey("EDSL").OpenSubKey("TasManager").OpenSubKey("TasFiles").GetValue("Path", ""), String)

        If Not (sGaldavia.EndsWith("\") OrElse sGaldavia.EndsWith("/")) Then
            sGaldavia &= "\"
        End If

        sGaldavia &= "GALDAVIA.exe"

        If IO.File.Exists(sGaldavia) Then
            Shell(sGaldavia, AppWinStyle.NormalFocus)
        Else
            MsgBox(rm.GetString("STR_CouldNotFindTasWeatherDatabase") & vbCrLf & vbCrLf & sGaldavia, MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
        End If

    End Sub


    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click

        Dim af As New frmAbout()
        af.ShowDialog()

    End Sub

    Private Sub DocumentationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DocumentationToolStripMenuItem.Click

        ' Opens the key with a single combined path, and unlike the launch handlers passes no
        ' default to GetValue.
        Dim sTas As String = CType(Registry.CurrentUser.OpenSubKey("Software\EDSL\TasManager\TasFiles").GetValue("Path"), String)

        If Not (sTas.EndsWith("\") OrElse sTas.EndsWith("/")) Then
            sTas &= "\"
        End If

        ' The help file is looked for in a User Guides subfolder beneath the registry folder.
        Dim sChmFile As String = sTas & "\User Guides\ASHRAE_90.chm"

        If IO.File.Exists(sChmFile) Then
            ' hh.exe is the program and the help file path is its argument.
            Process.Start("hh.exe", sChmFile)
        Else
            MsgBox(rm.GetString("STR_HelpDocCouldNotBeFound"), MsgBoxStyle.OkOnly, rm.GetString("LBL_FileNotFound"))
        End If

    End Sub

    Private Sub Expand_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click

        tvaProject.ExpandAll()

    End Sub

    Private Sub Collapse_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click

        tvaProject.CollapseAll()

    End Sub


    ''' <summary>
    ''' The details dialog is modal; UpdateMessages runs after it closes so that edits made in it
    ''' are reflected.
    ''' </summary>
    Private Sub SetProjectDetailsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetProjectDetailsToolStripMenuItem.Click, tsDetes.Click

        Dim fd As New frmDetails(myProject)
        fd.ShowDialog()

        UpdateMessages()

    End Sub

    Private Sub CreateBaselineBuildingWizardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateBaselineBuildingWizardToolStripMenuItem.Click, tsBLBuild.Click

        'Ok lets make sure that we have a proposed file
        Dim fdT3d As FileDetails = Nothing
        Dim fdTbd As FileDetails = Nothing

        ' Matches by extension; if several proposed files share one, the last one found wins.
        ' EndsWith is case-sensitive here, so ".TBD" would not match.
        For Each fd As FileDetails In myProject.ProposedFiles

            If (fd.FileName.EndsWith(".t3d")) Then
                fdT3d = fd
            End If

            If (fd.FileName.EndsWith(".tbd")) Then
                fdTbd = fd
            End If

        Next

        ' Only a .tbd file is required; whether a .t3d file exists is passed to the wizard as a
        ' Boolean.
        If (fdTbd IsNot Nothing) Then
            'Ok so we have a TBD file, so whether or not its an engineering model
            'its looking good for tbd generation I should imagine.

            frmGeometryWzd.Enabled = True
            frmGeometryWzd.InitialiseWzd(fdTbd, fdT3d IsNot Nothing)
            frmGeometryWzd.ShowDialog()

            ' After the wizard closes, the flag records that baseline .tbd generation was the last
            ' step and the tree is rebuilt.
            bBaselineTBDGeneration = True
            PopulateFileList()
        Else
            MsgBox(rm.GetString("STR_NoProposedBuildingSimulatorFileTBDFoundInProject"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
        End If

    End Sub

    Private Sub AdjustBaselineLightingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AdjustBaselineLightingToolStripMenuItem.Click, tsLight.Click

        'Baseline lighting adjustment.
        'Some checks:
        '1) are all of the baseline files present
        '2) is proposed TBD.

        Dim nFiles As Integer = 0

        'Now check for the existance of at least one tbd file for proposed and all baselines
        For nTypes As Integer = 1 To 5

            Dim lsFiles As Collection(Of FileDetails) = Nothing

            Select Case nTypes

                Case 1
                    lsFiles = myProject.Baseline0Files
                Case 2
                    lsFiles = myProject.Baseline90Files
                Case 3
                    lsFiles = myProject.Baseline180Files
                Case 4
                    lsFiles = myProject.Baseline270Files
                Case 5
                    lsFiles = myProject.ProposedFiles
            End Select


            ' Exit For counts each collection at most once, so nFiles reaches 5 only when all five
            ' collections hold a .tbd. For example, with complete baselines but no proposed .tbd,
            ' the count is 4 and the error is shown.
            For Each fd As FileDetails In lsFiles

                If fd.FileName.EndsWith(".tbd") Then
                    nFiles += 1
                    Exit For
                End If
            Next
        Next

        If nFiles <> 5 Then
            'If the file can't be found, then we have to tell them.
            MsgBox(rm.GetString("STR_CannotLocateAllRequiredBuildingSimulatorFilesEtc"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
        Else
            'Ok so have all the files, lets just make sure we've got
            'a proposed TBD.
            For Each fd As FileDetails In myProject.ProposedFiles

                If (fd.FileName.EndsWith(".tbd")) Then

                    frmLightingWzd.Enabled = True
                    frmLightingWzd.inFile = fd

                    ' If the proposed file changed after the wizard's recorded import time, the
                    ' wizard restarts at its first page; otherwise it keeps the page it was on.
                    If (myProject.WzdLighting.importTime < fd.LastModified) Then
                        frmLightingWzd.TheWizard.PageIndex = 0
                    End If

                    frmLightingWzd.ShowDialog()

                    ' Clears the flag set by the geometry wizard and refreshes the messages once
                    ' lighting has been handled.
                    bBaselineTBDGeneration = False
                    UpdateMessages()

                    ' Only the first proposed .tbd is used.
                    Exit For
                End If
            Next
        End If

    End Sub

    Private Sub BatchSimulateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BatchSimulateToolStripMenuItem.Click, tsTBDSim.Click

        ' The constructor flag is True here and False in the systems batch handler; that flag is
        ' the only difference between the two dialogs.
        Dim bs As New frmBatchSimulate(True)
        bs.ShowDialog()

        ' Simulation may add result files, so the tree is rebuilt after the dialog closes.
        PopulateFileList()

    End Sub

    Private Sub tsSys_Click(sender As Object, e As EventArgs) Handles LaunchTasSystemsToolStripMenuItem.Click, tsSys.Click

        Dim sTpd As String = CType(Registry.CurrentUser.OpenSubKey("Software").OpenSubKey("EDSL").OpenSubKey("TasManager").OpenSubKey("TasFiles").GetValue("Path", ""), String)

        If Not (sTpd.EndsWith("\") OrElse sTpd.EndsWith("/")) Then
            sTpd &= "\"
        End If

        sTpd &= "TPD.exe"

        If IO.File.Exists(sTpd) Then
            Shell(sTpd, AppWinStyle.NormalFocus)
        Else
            MsgBox(rm.GetString("STR_CouldNotFindTasSystems") & vbCrLf & vbCrLf & sTpd, MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
        End If

    End Sub

    Private Sub UseForBaselineSystemsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UseForBaselineSystemsToolStripMenuItem.Click, tsBLSys.Click

        ' The integer argument selects what frmProgress does: this handler passes 1 and
        ' documentation generation passes 2.
        Dim pf As New frmProgress(myProject, Me, 1)
        pf.ShowDialog()

        ' Records baseline systems generation as the latest step; batch systems simulation clears
        ' the flag again.
        bBaselineTPDGeneration = True
        PopulateFileList()

    End Sub

    Private Sub BatchSimulateSystemsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BatchSimulateSystemsToolStripMenuItem.Click, tsTPDSim.Click

        Dim bs As New frmBatchSimulate(False)
        bs.ShowDialog()

        bBaselineTPDGeneration = False
        PopulateFileList()

    End Sub


    Private Sub GenerateDocumentationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GenerateDocumentationToolStripMenuItem.Click, tsDoc.Click

        ' Nothing happens unless TasFilesAreReady returns True.
        If (TasFilesAreReady()) Then

            ' Continues directly when the project name, client and the saved Company and Engineer
            ' settings are all non-empty. Because OrElse short-circuits, the prompt appears only
            ' when one is blank, and any answer other than No continues. For example, a blank
            ' Engineer setting triggers the prompt.
            If (myProject.Name <> "" AndAlso myProject.Client <> "" AndAlso (GetSetting("NPOStudio", "Details", "Company", "") <> "") AndAlso GetSetting("NPOStudio", "Details", "Engineer", "") <> "") OrElse (MsgBox(rm.GetString("STR_ProjectDetailsHaveNotBeenSetProceed"), MsgBoxStyle.YesNo, rm.GetString("LBL_Tas901Studio")) <> MsgBoxResult.No) Then

                Dim parallel As New frmProgress(myProject, Me, 2)
                parallel.ShowDialog()

                ' The tree is rebuilt after the dialog so any generated documents appear.
                PopulateFileList()
            End If

        End If
    End Sub

End Class
