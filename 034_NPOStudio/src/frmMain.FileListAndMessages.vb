' Builds the project's file tree and a list of status messages for the main form. PopulateFileList
' clears the shared tree model fileModelField and adds a node for the project file, a proposed
' folder, a baseline folder holding four orientation folders (0, 90, 180, 270) and a reports
' folder. It then gives the model to tvaProject and calls UpdateMessages. UpdateMessages scans the
' same project lists for .t3d, .tbd, .tsd and .tpd files and checks which are present, whether
' their files still exist and whether their timestamps are in order, then checks project and user
' details. The results go into txtMessages, and Button3 reruns only UpdateMessages.
Imports EDSL.Controls.Tree
Imports NPOData

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Populates the file tree list
    ''' </summary>
    Sub PopulateFileList()
        'Clear the old file list
        fileModelField.Nodes.Clear()

        'Add the project file
        Dim pfNode As New Node
        Dim sFilePath As String = ""
        ' An unsaved project has an empty FileName and shows a localized label in place of a path.
        ' Otherwise the path is shown relative to FileDetails.ProjectDirectory.
        If myProject.ProjectFile.FileName = "" Then
            sFilePath = rm.GetString("LBL_UnsavedFile")
        Else
            sFilePath = FileDetails.GetRelativePath(myProject.ProjectFile.FilePath, FileDetails.ProjectDirectory)
        End If
        pfNode.Text = sFilePath
        ' Images are looked up by key in imgList. A key the list does not hold yields Nothing,
        ' leaving the node without an icon.
        pfNode.Image = imgList.Images("npo")
        ' The project file node gets no Tag, unlike the folder and file nodes added below, so its
        ' Tag stays Nothing.
        fileModelField.Nodes.Add(pfNode)

        'Add the proposed files node
        Dim proposedNode As New Node
        proposedNode.Text = rm.GetString("LBL_Proposed")
        proposedNode.Image = imgList.Images("folder")
        ' Folder nodes carry the list returned by myProject.ProposedFiles as their Tag, so a node
        ' can be traced back to the list it shows.
        proposedNode.Tag = myProject.ProposedFiles
        fileModelField.Nodes.Add(proposedNode)

        ' Each proposed file becomes a child node named by its file name. The extension tests
        ' ignore case under the invariant culture, so Model.T3D and model.t3d get the same icon. A
        ' name matching none of the four extensions gets no image.
        For Each FRecord As FileDetails In myProject.ProposedFiles

            Dim fileNode As New Node
            fileNode.Text = FRecord.FileName

            ' Select Case True runs only the first Case whose expression is True, so at most one
            ' icon is set per file.
            Select Case True
                Case FRecord.FileName.EndsWith(".t3d", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("t3d")
                Case FRecord.FileName.EndsWith(".tbd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tbd")
                Case FRecord.FileName.EndsWith(".tsd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tsd")
                Case FRecord.FileName.EndsWith(".tpd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tpd")
            End Select
            ' File nodes carry their FileDetails record as Tag, whereas report nodes below carry
            ' only a path string.
            fileNode.Tag = FRecord

            proposedNode.Nodes.Add(fileNode)

        Next

        'Add baseline files node
        Dim baselineNode As New Node
        baselineNode.Text = rm.GetString("LBL_Baseline")
        baselineNode.Image = imgList.Images("folder")
        ' The baseline parent has no Tag. Only its four orientation children hold file lists.
        fileModelField.Nodes.Add(baselineNode)


        'Add the baseline 0 files node
        Dim baseline0Node As New Node
        baseline0Node.Text = rm.GetString("LBL_Baseline0")
        baseline0Node.Image = imgList.Images("folder")
        ' This follows the proposed folder's pattern: the orientation folder's Tag is its file
        ' list, and each file node's Tag is its record.
        baseline0Node.Tag = myProject.Baseline0Files
        baselineNode.Nodes.Add(baseline0Node)

        For Each FRecord As FileDetails In myProject.Baseline0Files

            Dim fileNode As New Node
            fileNode.Text = FRecord.FileName

            Select Case True
                Case FRecord.FileName.EndsWith(".t3d", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("t3d")
                Case FRecord.FileName.EndsWith(".tbd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tbd")
                Case FRecord.FileName.EndsWith(".tsd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tsd")
                Case FRecord.FileName.EndsWith(".tpd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tpd")
            End Select
            fileNode.Tag = FRecord

            baseline0Node.Nodes.Add(fileNode)

        Next

        'Add the baseline 90 files node
        Dim baseline90Node As New Node
        ' The 90, 180 and 270 folders repeat the 0 folder's build, differing only in label and
        ' source list. A change to the icon rules has to be made in all five Select Case loops.
        baseline90Node.Text = rm.GetString("LBL_Baseline90")
        baseline90Node.Image = imgList.Images("folder")
        baseline90Node.Tag = myProject.Baseline90Files
        baselineNode.Nodes.Add(baseline90Node)

        For Each FRecord As FileDetails In myProject.Baseline90Files

            Dim fileNode As New Node
            fileNode.Text = FRecord.FileName

            Select Case True
                Case FRecord.FileName.EndsWith(".t3d", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("t3d")
                Case FRecord.FileName.EndsWith(".tbd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tbd")
                Case FRecord.FileName.EndsWith(".tsd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tsd")
                Case FRecord.FileName.EndsWith(".tpd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tpd")
            End Select
            fileNode.Tag = FRecord

            baseline90Node.Nodes.Add(fileNode)

        Next

        'Add the baseline 180 Files node
        Dim baseline180Node As New Node
        baseline180Node.Text = rm.GetString("LBL_Baseline180")
        baseline180Node.Image = imgList.Images("folder")
        baseline180Node.Tag = myProject.Baseline180Files
        baselineNode.Nodes.Add(baseline180Node)

        For Each FRecord As FileDetails In myProject.Baseline180Files

            Dim fileNode As New Node
            fileNode.Text = FRecord.FileName

            Select Case True
                Case FRecord.FileName.EndsWith(".t3d", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("t3d")
                Case FRecord.FileName.EndsWith(".tbd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tbd")
                Case FRecord.FileName.EndsWith(".tsd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tsd")
                Case FRecord.FileName.EndsWith(".tpd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tpd")
            End Select
            fileNode.Tag = FRecord

            baseline180Node.Nodes.Add(fileNode)

        Next

        'Add the baseline 270 Files node
        Dim baseline270Node As New Node
        baseline270Node.Text = rm.GetString("LBL_Baseline270")
        baseline270Node.Image = imgList.Images("folder")
        baseline270Node.Tag = myProject.Baseline270Files
        baselineNode.Nodes.Add(baseline270Node)

        For Each FRecord As FileDetails In myProject.Baseline270Files

            Dim fileNode As New Node
            fileNode.Text = FRecord.FileName

            Select Case True
                Case FRecord.FileName.EndsWith(".t3d", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("t3d")
                Case FRecord.FileName.EndsWith(".tbd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tbd")
                Case FRecord.FileName.EndsWith(".tsd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tsd")
                Case FRecord.FileName.EndsWith(".tpd", True, Globalization.CultureInfo.InvariantCulture)
                    fileNode.Image = imgList.Images("tpd")
            End Select
            fileNode.Tag = FRecord

            baseline270Node.Nodes.Add(fileNode)

        Next


        'Add the reports files node
        Dim reportsNode As New Node
        reportsNode.Text = rm.GetString("LBL_Reports")
        reportsNode.Image = imgList.Images("folder")
        ' The reports folder sits at the top level, beside the proposed and baseline folders.
        reportsNode.Tag = myProject.ReportFiles
        fileModelField.Nodes.Add(reportsNode)

        For Each FRecord As FileDetails In myProject.ReportFiles

            Dim fileNode As New Node
            fileNode.Text = FRecord.FileName
            ' Report nodes store FilePath as a String Tag rather than the record, so code that
            ' reads a node's Tag meets both types.
            fileNode.Tag = FRecord.FilePath
            ' This test is case-sensitive and uses the current culture, unlike the extension tests
            ' above. A name ending in .PDF therefore gets the generic report icon.
            If FRecord.FileName.EndsWith(".pdf") Then
                fileNode.Image = imgList.Images("pdf")
            Else
                fileNode.Image = imgList.Images("report")
            End If

            reportsNode.Nodes.Add(fileNode)

        Next

        ' The tree view is given the model only after every node has been added.
        tvaProject.Model = fileModelField

        ' Messages are refreshed from the same project lists, so the tree and the messages reflect
        ' the same project state.
        UpdateMessages()
    End Sub

    ''' <summary>
    ''' Rebuilds the message text from scratch on each call. It reads myProject, the flags
    ''' bBaselineTBDGeneration and bBaselineTPDGeneration and three user settings, and changes only
    ''' txtMessages.
    ''' </summary>
    Public Sub UpdateMessages()

        txtMessages.Text = ""

        ' Messages are collected in check order and joined at the end, so the order of the checks
        ' below is the order shown.
        Dim collMessages As New Collections.ObjectModel.Collection(Of String)

        ' GetSetting reads per-user values for application NPOStudio, section Details. It returns
        ' the empty-string default when a key is absent, and the checks at the end treat that as
        ' not set.
        Dim sCompany As String = GetSetting("NPOStudio", "Details", "Company", "")
        Dim sEngineer As String = GetSetting("NPOStudio", "Details", "Engineer", "")
        Dim sCompanyLogo As String = GetSetting("NPOStudio", "Details", "CompanyLogo", "")

        'Find the proposed/baseline model/simulator/results/system files
        Dim fProposedT3DRecord As FileDetails = Nothing
        Dim fProposedTBDRecord As FileDetails = Nothing
        Dim fProposedTSDRecord As FileDetails = Nothing
        Dim fProposedTPDRecord As FileDetails = Nothing

        ' Baseline orientations have no .t3d slot; only the proposed set is checked for a model
        ' file.
        Dim fBaseline0TBDRecord As FileDetails = Nothing
        Dim fBaseline0TSDRecord As FileDetails = Nothing
        Dim fBaseline0TPDRecord As FileDetails = Nothing

        Dim fBaseline90TBDRecord As FileDetails = Nothing
        Dim fBaseline90TSDRecord As FileDetails = Nothing
        Dim fBaseline90TPDRecord As FileDetails = Nothing

        Dim fBaseline180TBDRecord As FileDetails = Nothing
        Dim fBaseline180TSDRecord As FileDetails = Nothing
        Dim fBaseline180TPDRecord As FileDetails = Nothing

        Dim fBaseline270TBDRecord As FileDetails = Nothing
        Dim fBaseline270TSDRecord As FileDetails = Nothing
        Dim fBaseline270TPDRecord As FileDetails = Nothing

        ' The extension match here ignores case and culture, as the tree does. If a list holds
        ' several files with the same extension, the last one wins.
        For Each fFile As FileDetails In myProject.ProposedFiles
            If fFile.FileName.EndsWith(".t3d", True, Globalization.CultureInfo.InvariantCulture) Then fProposedT3DRecord = fFile
            If fFile.FileName.EndsWith(".tbd", True, Globalization.CultureInfo.InvariantCulture) Then fProposedTBDRecord = fFile
            If fFile.FileName.EndsWith(".tsd", True, Globalization.CultureInfo.InvariantCulture) Then fProposedTSDRecord = fFile
            If fFile.FileName.EndsWith(".tpd", True, Globalization.CultureInfo.InvariantCulture) Then fProposedTPDRecord = fFile
        Next

        ' Baseline lists are scanned the same way but only for .tbd, .tsd and .tpd. A .t3d file in
        ' a baseline list is ignored.
        For Each fFile As FileDetails In myProject.Baseline0Files
            If fFile.FileName.EndsWith(".tbd", True, Globalization.CultureInfo.InvariantCulture) Then fBaseline0TBDRecord = fFile
            If fFile.FileName.EndsWith(".tsd", True, Globalization.CultureInfo.InvariantCulture) Then fBaseline0TSDRecord = fFile
            If fFile.FileName.EndsWith(".tpd", True, Globalization.CultureInfo.InvariantCulture) Then fBaseline0TPDRecord = fFile
        Next

        For Each fFile As FileDetails In myProject.Baseline90Files
            If fFile.FileName.EndsWith(".tbd", True, Globalization.CultureInfo.InvariantCulture) Then fBaseline90TBDRecord = fFile
            If fFile.FileName.EndsWith(".tsd", True, Globalization.CultureInfo.InvariantCulture) Then fBaseline90TSDRecord = fFile
            If fFile.FileName.EndsWith(".tpd", True, Globalization.CultureInfo.InvariantCulture) Then fBaseline90TPDRecord = fFile
        Next

        For Each fFile As FileDetails In myProject.Baseline180Files
            If fFile.FileName.EndsWith(".tbd", True, Globalization.CultureInfo.InvariantCulture) Then fBaseline180TBDRecord = fFile
            If fFile.FileName.EndsWith(".tsd", True, Globalization.CultureInfo.InvariantCulture) Then fBaseline180TSDRecord = fFile
            If fFile.FileName.EndsWith(".tpd", True, Globalization.CultureInfo.InvariantCulture) Then fBaseline180TPDRecord = fFile
        Next

        For Each fFile As FileDetails In myProject.Baseline270Files
            If fFile.FileName.EndsWith(".tbd", True, Globalization.CultureInfo.InvariantCulture) Then fBaseline270TBDRecord = fFile
            If fFile.FileName.EndsWith(".tsd", True, Globalization.CultureInfo.InvariantCulture) Then fBaseline270TSDRecord = fFile
            If fFile.FileName.EndsWith(".tpd", True, Globalization.CultureInfo.InvariantCulture) Then fBaseline270TPDRecord = fFile
        Next

        'Get a count of baseline simulation and system files, as they are used in subsequent validations
        Dim intBaselineSimulatorFiles As Integer = 0
        ' Counts how many of the four orientations have a .tsd file, from 0 to 4. The baseline
        ' .tpd messages below fire only when this count reaches 4.
        If fBaseline0TSDRecord IsNot Nothing Then intBaselineSimulatorFiles += 1
        If fBaseline90TSDRecord IsNot Nothing Then intBaselineSimulatorFiles += 1
        If fBaseline180TSDRecord IsNot Nothing Then intBaselineSimulatorFiles += 1
        If fBaseline270TSDRecord IsNot Nothing Then intBaselineSimulatorFiles += 1

        ' Counts orientations with a .tpd, also from 0 to 4. A count of 4 means every baseline
        ' .tpd record is set, and the report check further down relies on that.
        Dim intBaselineSystemFiles As Integer = 0
        If fBaseline0TPDRecord IsNot Nothing Then intBaselineSystemFiles += 1
        If fBaseline90TPDRecord IsNot Nothing Then intBaselineSystemFiles += 1
        If fBaseline180TPDRecord IsNot Nothing Then intBaselineSystemFiles += 1
        If fBaseline270TPDRecord IsNot Nothing Then intBaselineSystemFiles += 1

        ' The proposed messages form a chain. Without a .t3d only that message appears, and the
        ' missing .tbd message is shown only once a .t3d exists.
        If fProposedT3DRecord Is Nothing Then
            collMessages.Add(rm.GetString("STR_AProposed3DModelT3DHasNotBeenAddedEtc"))
        Else
            If fProposedTBDRecord Is Nothing Then
                collMessages.Add(rm.GetString("STR_AProposedBuildingSimulatorFileTBDHasNotBeenAddedEtc"))
            End If
        End If

        ' A single message covers any number of missing baseline .tbd files, and it is shown only
        ' when a proposed .tbd exists.
        If fProposedTBDRecord IsNot Nothing Then
            If fBaseline0TBDRecord Is Nothing OrElse fBaseline90TBDRecord Is Nothing _
                OrElse fBaseline180TBDRecord Is Nothing OrElse fBaseline270TBDRecord Is Nothing Then

                collMessages.Add(rm.GetString("STR_ThereAreMissingBaselineSimulatorFilesEtc"))
            End If
        End If

        ' While bBaselineTBDGeneration is set, this message is added and the missing baseline
        ' results check below is skipped.
        If bBaselineTBDGeneration = True Then
            collMessages.Add(rm.GetString("STR_BaselineBuildingsWereRecentlyGeneratedEtc"))
        End If

        ' Runs only when both the proposed .t3d and .tbd exist. A missing .tsd is reported first,
        ' and the .tpd is reported only when a .tsd exists.
        If (fProposedT3DRecord IsNot Nothing) AndAlso (fProposedTBDRecord IsNot Nothing) Then
            If fProposedTSDRecord Is Nothing Then
                collMessages.Add(rm.GetString("STR_AProposedResultsFileTSDHasNotBeenAddedEtc"))
            Else
                If fProposedTPDRecord Is Nothing Then
                    collMessages.Add(rm.GetString("STR_AProposedSystemsFileTPDHasNotBeenAddedToTheProject"))
                End If
            End If
        End If

        If bBaselineTBDGeneration = False Then

            ' An orientation counts as lacking results only when it has a .tbd but no .tsd. An
            ' orientation with neither file is already covered by the missing simulator message.
            If ((fBaseline0TBDRecord IsNot Nothing) AndAlso (fBaseline0TSDRecord Is Nothing)) _
                OrElse ((fBaseline90TBDRecord IsNot Nothing) AndAlso (fBaseline90TSDRecord Is Nothing)) _
                OrElse ((fBaseline180TBDRecord IsNot Nothing) AndAlso (fBaseline180TSDRecord Is Nothing)) _
                OrElse ((fBaseline270TBDRecord IsNot Nothing) AndAlso (fBaseline270TSDRecord Is Nothing)) Then

                collMessages.Add(rm.GetString("STR_ThereAreMissingBaselineResultsFilesEtc"))
            End If

        End If

        ' These branches apply only when all four orientations have .tsd files. For example, 4
        ' .tsd and 2 .tpd fails the first two tests, since 2 is neither 0 nor 1, and reaches the
        ' third. With 4 .tpd no branch matches and nothing is added.
        If intBaselineSimulatorFiles = 4 AndAlso intBaselineSystemFiles = 0 Then
            collMessages.Add(rm.GetString("STR_ABaselineSystemsFileTPDHasNotBeenAddedEtc"))
        ElseIf intBaselineSimulatorFiles = 4 AndAlso intBaselineSystemFiles = 1 Then
            collMessages.Add(rm.GetString("STR_ASingleBaselineSystemsFileTPDHasBeenDefinedEtc"))
        ElseIf intBaselineSimulatorFiles = 4 AndAlso intBaselineSystemFiles < 4 Then
            collMessages.Add(rm.GetString("STR_ThereAreMissingBaselineTPDFilesEtc"))
        End If

        'Check if any of the files were deleted or moved
        If fProposedT3DRecord IsNot Nothing AndAlso Dir(fProposedT3DRecord.FilePath) = "" Then
            ' Dir returns an empty string when no file exists at the given path. Each record that
            ' is present but whose file is gone adds one message naming that file. Records that
            ' are Nothing are skipped by the short-circuiting AndAlso before Dir is called.
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fProposedT3DRecord.FileName))
        End If

        If fProposedTBDRecord IsNot Nothing AndAlso Dir(fProposedTBDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fProposedTBDRecord.FileName))
        End If

        If fProposedTSDRecord IsNot Nothing AndAlso Dir(fProposedTSDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fProposedTSDRecord.FileName))
        End If

        If fProposedTPDRecord IsNot Nothing AndAlso Dir(fProposedTPDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fProposedTPDRecord.FileName))
        End If

        ' Baseline records are checked in orientation order 0, 90, 180, 270, and for each
        ' orientation in the order .tbd, .tsd, .tpd.
        If fBaseline0TBDRecord IsNot Nothing AndAlso Dir(fBaseline0TBDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fBaseline0TBDRecord.FileName))
        End If

        If fBaseline0TSDRecord IsNot Nothing AndAlso Dir(fBaseline0TSDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fBaseline0TSDRecord.FileName))
        End If

        If fBaseline0TPDRecord IsNot Nothing AndAlso Dir(fBaseline0TPDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fBaseline0TPDRecord.FileName))
        End If

        If fBaseline90TBDRecord IsNot Nothing AndAlso Dir(fBaseline90TBDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fBaseline90TBDRecord.FileName))
        End If

        If fBaseline90TSDRecord IsNot Nothing AndAlso Dir(fBaseline90TSDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fBaseline90TSDRecord.FileName))
        End If

        If fBaseline90TPDRecord IsNot Nothing AndAlso Dir(fBaseline90TPDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fBaseline90TPDRecord.FileName))
        End If

        If fBaseline180TBDRecord IsNot Nothing AndAlso Dir(fBaseline180TBDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fBaseline180TBDRecord.FileName))
        End If

        If fBaseline180TSDRecord IsNot Nothing AndAlso Dir(fBaseline180TSDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fBaseline180TSDRecord.FileName))
        End If

        If fBaseline180TPDRecord IsNot Nothing AndAlso Dir(fBaseline180TPDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fBaseline180TPDRecord.FileName))
        End If

        If fBaseline270TBDRecord IsNot Nothing AndAlso Dir(fBaseline270TBDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fBaseline270TBDRecord.FileName))
        End If

        If fBaseline270TSDRecord IsNot Nothing AndAlso Dir(fBaseline270TSDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fBaseline270TSDRecord.FileName))
        End If

        If fBaseline270TPDRecord IsNot Nothing AndAlso Dir(fBaseline270TPDRecord.FilePath) = "" Then
            collMessages.Add(npostudioGlobals.FmtStr("FMT_FileMovedOrDeleted", fBaseline270TPDRecord.FileName))
        End If


        'Check for the file times equivalence
        For intCount As Integer = 1 To 5

            ' Pass 1 is the proposed set and passes 2 to 5 are the baseline orientations. When
            ' bBaselineTPDGeneration is set, the proposed set is still compared. On pass 2 one
            ' message is added and the loop ends, so no baseline timestamps are compared.
            If intCount > 1 AndAlso bBaselineTPDGeneration Then
                collMessages.Add(rm.GetString("STR_BaselineSystemsFilesWereRecentlyGeneratedEtc"))
                Exit For
            End If

            ' The records are declared inside the loop, so each pass starts with all four as
            ' Nothing. This is what keeps fModelRecord Nothing on the baseline passes.
            Dim fModelRecord As FileDetails = Nothing
            Dim fSimulatorRecord As FileDetails = Nothing
            Dim fResultsRecord As FileDetails = Nothing
            Dim fSystemsRecord As FileDetails = Nothing
            Dim sBuildingType As String = ""

            Select Case intCount
                Case 1
                    fModelRecord = fProposedT3DRecord
                    fSimulatorRecord = fProposedTBDRecord
                    fResultsRecord = fProposedTSDRecord
                    fSystemsRecord = fProposedTPDRecord
                    sBuildingType = rm.GetString("LBL_Proposed")
                Case 2
                    ' Baseline passes never set fModelRecord, so the model-versus-simulator test
                    ' below applies only to the proposed set.
                    fSimulatorRecord = fBaseline0TBDRecord
                    fResultsRecord = fBaseline0TSDRecord
                    fSystemsRecord = fBaseline0TPDRecord
                    sBuildingType = rm.GetString("LBL_Baseline0")
                Case 3
                    fSimulatorRecord = fBaseline90TBDRecord
                    fResultsRecord = fBaseline90TSDRecord
                    fSystemsRecord = fBaseline90TPDRecord
                    sBuildingType = rm.GetString("LBL_Baseline90")
                Case 4
                    fSimulatorRecord = fBaseline180TBDRecord
                    fResultsRecord = fBaseline180TSDRecord
                    fSystemsRecord = fBaseline180TPDRecord
                    sBuildingType = rm.GetString("LBL_Baseline180")
                Case 5
                    fSimulatorRecord = fBaseline270TBDRecord
                    fResultsRecord = fBaseline270TSDRecord
                    fSystemsRecord = fBaseline270TPDRecord
                    sBuildingType = rm.GetString("LBL_Baseline270")
            End Select

            ' Each test compares neighbours in the chain .t3d, .tbd, .tsd, .tpd and flags an
            ' earlier file that is newer than the file after it. A pair with either side missing
            ' is skipped. For example, a .tbd at 10:00 and a .tsd at 09:00 give the
            ' simulator-newer-than-results message for that set.
            If fModelRecord IsNot Nothing AndAlso fSimulatorRecord IsNot Nothing AndAlso fModelRecord.LastModified > fSimulatorRecord.LastModified Then
                collMessages.Add(npostudioGlobals.FmtStr("FMT_The3DModelIsNewerThanTheBuildingSimulatorFile", sBuildingType))
            End If

            If fSimulatorRecord IsNot Nothing AndAlso fResultsRecord IsNot Nothing AndAlso fSimulatorRecord.LastModified > fResultsRecord.LastModified Then
                collMessages.Add(npostudioGlobals.FmtStr("FMT_TheBuildingSimulatorFileIsNewerThanTheResultsFile", sBuildingType))
            End If

            If fResultsRecord IsNot Nothing AndAlso fSystemsRecord IsNot Nothing AndAlso fResultsRecord.LastModified > fSystemsRecord.LastModified Then
                collMessages.Add(npostudioGlobals.FmtStr("FMT_TheResultsFileIsNewerThanTheSystemsFile", sBuildingType))
            End If

        Next

        'Check if the report files are up to date (reports could have been generated since)
        If fProposedTPDRecord IsNot Nothing AndAlso intBaselineSystemFiles = 4 AndAlso myProject.ReportFiles.Count > 0 Then
            ' Reached only with a proposed .tpd, all four baseline .tpd records and at least one
            ' report file. This takes the newest LastModified among those five systems files.
            Dim dtSystemsFilesLatestModified As DateTime = fProposedTPDRecord.LastModified
            If fBaseline0TPDRecord.LastModified > dtSystemsFilesLatestModified Then dtSystemsFilesLatestModified = fBaseline0TPDRecord.LastModified
            If fBaseline90TPDRecord.LastModified > dtSystemsFilesLatestModified Then dtSystemsFilesLatestModified = fBaseline90TPDRecord.LastModified
            If fBaseline180TPDRecord.LastModified > dtSystemsFilesLatestModified Then dtSystemsFilesLatestModified = fBaseline180TPDRecord.LastModified
            If fBaseline270TPDRecord.LastModified > dtSystemsFilesLatestModified Then dtSystemsFilesLatestModified = fBaseline270TPDRecord.LastModified

            ' The variable starts at the newest systems time and only moves earlier. It ends as
            ' the earliest of that time and every .pdf report's write time.
            Dim dtReportFilesLatestModified As DateTime = dtSystemsFilesLatestModified 'set to latest system file time
            For Each fFile As FileDetails In myProject.ReportFiles
                ' Only report paths ending in lowercase .pdf are compared, and other report files
                ' are ignored. Write times are read from disk here rather than taken from
                ' LastModified.
                If fFile.FilePath.EndsWith(".pdf") Then
                    If IO.File.GetLastWriteTime(fFile.FilePath) < dtReportFilesLatestModified Then
                        dtReportFilesLatestModified = IO.File.GetLastWriteTime(fFile.FilePath)
                    End If
                End If
            Next

            ' The message appears when any .pdf report was last written before the newest systems
            ' file. For example, a newest systems time of 10:00 and reports at 09:00 and 11:00
            ' give 09:00, which is earlier, so the message is added. With no .pdf reports the two
            ' times stay equal and nothing is added.
            If dtSystemsFilesLatestModified > dtReportFilesLatestModified Then
                collMessages.Add(rm.GetString("STR_ThereAreSystemsFilesInProjectModifiedSinceReports"))
            End If
        End If

        ' Same preconditions as the report check above, but here no report files exist at all.
        If myProject.ReportFiles.Count = 0 AndAlso intBaselineSystemFiles = 4 AndAlso fProposedTPDRecord IsNot Nothing Then
            collMessages.Add(rm.GetString("STR_NoReportsHaveBeenGeneratedEtc"))
        End If

        'Check all project details are set
        If myProject.Name = "" Then
            ' The project name and client come from the project itself, while company, engineer
            ' and logo come from the user settings read at the start.
            collMessages.Add(rm.GetString("STR_ProjectNameHasNotBeenSetInTheProjectDetailsDialog"))
        End If
        If myProject.Client = "" Then
            collMessages.Add(rm.GetString("STR_ClientNameHadNotBeenSetInTheProjectDetailsDialog"))
        End If

        If sCompany = "" Then
            collMessages.Add(rm.GetString("STR_CompanyNameHasNotBeenSetInTheProjectDetailsDialog"))
        End If
        If sEngineer = "" Then
            collMessages.Add(rm.GetString("STR_EngineerNameHasNotBeenSetInTheProjectDetailsDialog"))
        End If

        ' An empty logo setting and a logo path that does not point at an existing file give
        ' different messages.
        If sCompanyLogo = "" Then
            collMessages.Add(rm.GetString("STR_ACompanyLogoHasNotBeenDefinedInTheProjectDetailsDialog"))
        ElseIf Not IO.File.Exists(sCompanyLogo) Then
            collMessages.Add(rm.GetString("STR_TheDefinedCompanyLogoCouldNotBeLocated"))
        End If

        ' The completion message is added only when no other check produced a message.
        If collMessages.Count = 0 Then
            collMessages.Add(rm.GetString("STR_TheProjectAppearsToBeCompleted"))
        End If

        ' Messages are joined with a blank line between them. The test against First compares
        ' object references, not text, to leave out the separator before the first entry.
        For Each strMessage As String In collMessages
            If strMessage IsNot collMessages.First Then txtMessages.Text &= vbCrLf & vbCrLf
            txtMessages.Text &= strMessage
        Next

    End Sub


    ''' <summary>
    ''' Reruns only the message checks, without rebuilding the file tree.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        UpdateMessages()
    End Sub

End Class
