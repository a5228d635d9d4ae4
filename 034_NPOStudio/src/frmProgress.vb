' Runs one of two long jobs behind a small progress dialog. The job is picked by the numeric code
' passed to the constructor and started from the Load handler. Code 1 hands DoBaselineSystems to
' the baselineSysThread worker. That job copies the selected baseline TPD to the other three
' orientations, rewires each copy to that baseline's own TSD and TBD files, reports each
' orientation back to the form, and ends with a message box. Code 2 runs a chain of steps:
' DoDocument starts one PDF report, and the host's ExportComplete event calls DocumentComplete,
' which counts finished steps in docIndex and starts the next report, then the spreadsheet through
' DoNPOXLS, then closes. The bCancel flag is shared by both jobs and is only read between steps,
' so the step in progress is not interrupted.
Imports EDSL.Controls
Imports System.IO
Imports CYDAFEN.ReportGenerator
Imports NPOData
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Resources
Imports System.Threading

''' <summary>
''' Dialog that owns both jobs. The parameterless constructor leaves procField at 0, so Load starts
''' no job unless the three-argument constructor is used.
''' </summary>
Public Class frmProgress
    ''' <summary>
    ''' Project whose file collections supply each job's inputs and receive the files each job
    ''' creates or relinks.
    ''' </summary>
    Private projField As Project
    ''' <summary>
    ''' Main form. The baseline job reads its tree selection, and the document chain calls its
    ''' PopulateFileList when it ends.
    ''' </summary>
    Private frmField As frmMain
    Private procField As Integer 'Operation identified by numeric code, since the dialog can perform multiple different activities
    ''' <summary>
    ''' Cancel request flag, cleared in Load. It is set by the Cancel button, by DoDocument when a
    ''' system file is missing, and by DoNPOXLS when the spreadsheet cannot be replaced. The worker
    ''' and the document chain only read it between steps.
    ''' </summary>
    Private bCancel As Boolean
    ''' <summary>
    ''' Source of every label and message shown here; GetString looks keys up in the calling
    ''' thread's current UI culture.
    ''' </summary>
    Private rm As ResourceManager = My.Resources.ResourceManager
    Private docIndex As Integer = 0 'Counts the number of documents generated prior to finishing.
    ''' <summary>
    ''' Sets the UI culture to OurLanguage before InitializeComponent, so localized designer
    ''' resources and the two strings below load in that language.
    ''' </summary>
    Public Sub New()
        Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage)
        ' This call is required by the designer.
        InitializeComponent()
        btnCancel.Text = rm.GetString("LBL_Cancel")
        Me.Text = rm.GetString("LBL_PerformingTasDotDotDot")
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Unlike the parameterless constructor, this one leaves the current thread's UI culture as it
    ''' is, so its labels follow whatever culture the calling thread already has. process selects
    ''' the job in Load: 1 for baseline systems, 2 for documents.
    ''' </summary>
    Public Sub New(proj As Project, frm As frmMain, process As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        btnCancel.Text = rm.GetString("LBL_Cancel")
        Me.Text = rm.GetString("LBL_PerformingTasDotDotDot")
        ' Add any initialization after the InitializeComponent() call.
        projField = proj
        frmField = frm
        procField = process
    End Sub


    ''' <summary>
    ''' Picks the job from procField once the form loads, so the dialog is on screen while the work
    ''' proceeds. Codes other than 1 and 2 start nothing.
    ''' </summary>
    Private Sub frmProgress_Load(sender As Object, e As EventArgs) Handles Me.Load
        bCancel = False 'Reset Cancel flag
        Select Case procField
            Case 1
                ' The wait cursor stays until the worker completes and the form closes.
                Me.Cursor = Cursors.WaitCursor
                lbl.Text = rm.GetString("LBL_PreparingToUseFileForBaselineSystemsDotDotDot")
                prgBar.Value = 0
                prgBar.Maximum = 4 '1 for each system type
                ' RunWorkerAsync returns at once, and the outcome comes back through
                ' RunWorkerCompleted. Only three orientations report progress, because the
                ' selected one is the copy source and is skipped, so the bar stops at 3 of 4.
                baselineSysThread.RunWorkerAsync()
            Case 2
                Me.Cursor = Cursors.WaitCursor
                lbl.Text = rm.GetString("LBL_Generating901CostComparisonDocument")
                prgBar.Value = 0
                ' DocumentComplete adds one per finished report and the chain finishes eight and
                ' the spreadsheet, so the value stays within this maximum. A value above it would
                ' throw ArgumentOutOfRangeException.
                prgBar.Maximum = 9 '1 for each report type plus spreadsheet
                ' Reset so that the first completion lands in DocumentComplete's Case 1 rather
                ' than continuing an earlier count.
                docIndex = 0
                ' First link in the chain is the full-cost comparison. Every later report is
                ' started from DocumentComplete.
                DoDocument(CYDAFEN.ReportGenerator.reportEnums.ReportType.CostBreakdown, False)
        End Select
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and returns its outcome only through e.Result, a message string
    ''' that RunWorkerCompleted shows. Every early exit sets e.Result before Exit Sub. An exception
    ''' thrown here arrives there as e.Error instead.
    ''' </summary>
    Public Sub DoBaselineSystems(e As System.ComponentModel.DoWorkEventArgs) 'Copy the selected TPD to the other baselines, check the TSD counts, then relink each copy to its own TSDs and TBD.
        ' UI culture is per thread, so the worker's own setting decides the language of the
        ' messages placed in e.Result.
        Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage)
        Dim tpdPath As String
        Dim tsdDoc As TSD.TSDDocument, tpdDoc As TPD.TPDDoc '.tsd , .tpd
        Dim ext As String
        Dim zlGUID As String, tsdPath As String
        ' With nothing selected in the main form's tree, the job ends with a message and copies
        ' nothing.
        If frmField.tvaProject.SelectedNode Is Nothing Then
            e.Result = rm.GetString("LBL_NoBaselineSystemFileTPDSelectedDotDotDot")
            Exit Sub
        End If
        ' The tree node's Tag holds another Node, whose own Tag carries the FileDetails of the
        ' chosen file.
        Dim node As EDSL.Controls.Tree.Node = CType(frmField.tvaProject.SelectedNode.Tag, EDSL.Controls.Tree.Node)
        ' Requires exactly the FileDetails type. A derived type or any other tag falls through to
        ' the message at the end.
        If node.Tag IsNot Nothing AndAlso node.Tag.GetType() Is GetType(FileDetails) Then
            Dim fd As FileDetails = CType(node.Tag, FileDetails)
            ' Only a .tpd that belongs to neither the proposed nor the budget building is accepted
            ' as the copy source.
            If fd.NPOType <> NPOType.Proposed AndAlso fd.NPOType <> NPOType.Budget AndAlso fd.FilePath.EndsWith(".tpd") Then
                tpdPath = fd.FilePath
                ext = ".tpd"
                ' ext is the suffix swapped to build each sibling path. For C:\B\Office090.tpd,
                ' ext is 090.tpd, so Replace(ext, "000.tpd") yields C:\B\Office000.tpd. A name
                ' without an orientation suffix keeps ext as .tpd, so Office.tpd maps to
                ' Office000.tpd.
                If tpdPath.EndsWith("000.tpd") Then ext = "000.tpd"
                If tpdPath.EndsWith("090.tpd") Then ext = "090.tpd"
                If tpdPath.EndsWith("180.tpd") Then ext = "180.tpd"
                If tpdPath.EndsWith("270.tpd") Then ext = "270.tpd"
                ' The source must open before anything is copied; otherwise the job stops with its
                ' path in the message.
                If Not EDSL.Controls.FileAccess.TryOpenFile(tpdPath) Then e.Result = rm.GetString("STR_CouldNotOpenFile") & ControlChars.NewLine & tpdPath : Exit Sub
                ' Each of the next four blocks skips the source's own orientation and overwrites
                ' the other target. It first checks that an existing target can be opened, so a
                ' file that cannot be opened stops the job before File.Copy. A stop part way
                ' through leaves the earlier copies in place.
                If fd.NPOType <> NPOType.Baseline0 Then
                    If File.Exists(tpdPath.Replace(ext, "000.tpd")) Then
                        If Not EDSL.Controls.FileAccess.TryOpenFile(tpdPath.Replace(ext, "000.tpd")) Then e.Result = rm.GetString("STR_CouldNotOpenFile") & ControlChars.NewLine & tpdPath.Replace(ext, "000.tpd") : Exit Sub
                    End If
                    File.Copy(tpdPath, tpdPath.Replace(ext, "000.tpd"), True)
                End If
                If fd.NPOType <> NPOType.Baseline90 Then
                    If File.Exists(tpdPath.Replace(ext, "090.tpd")) Then
                        If Not EDSL.Controls.FileAccess.TryOpenFile(tpdPath.Replace(ext, "090.tpd")) Then e.Result = rm.GetString("STR_CouldNotOpenFile") & ControlChars.NewLine & tpdPath.Replace(ext, "090.tpd") : Exit Sub
                    End If
                    File.Copy(tpdPath, tpdPath.Replace(ext, "090.tpd"), True)
                End If
                If fd.NPOType <> NPOType.Baseline180 Then
                    If File.Exists(tpdPath.Replace(ext, "180.tpd")) Then
                        If Not EDSL.Controls.FileAccess.TryOpenFile(tpdPath.Replace(ext, "180.tpd")) Then e.Result = rm.GetString("STR_CouldNotOpenFile") & ControlChars.NewLine & tpdPath.Replace(ext, "180.tpd") : Exit Sub
                    End If
                    File.Copy(tpdPath, tpdPath.Replace(ext, "180.tpd"), True)
                End If
                If fd.NPOType <> NPOType.Baseline270 Then
                    If File.Exists(tpdPath.Replace(ext, "270.tpd")) Then
                        If Not EDSL.Controls.FileAccess.TryOpenFile(tpdPath.Replace(ext, "270.tpd")) Then e.Result = rm.GetString("STR_CouldNotOpenFile") & ControlChars.NewLine & tpdPath.Replace(ext, "270.tpd") : Exit Sub
                    End If
                    File.Copy(tpdPath, tpdPath.Replace(ext, "270.tpd"), True)
                End If
                ' Counts the .tsd entries in the source baseline's collection. For a type outside
                ' the four baselines, the count stays 0.
                Dim tsdCount As Integer = 0
                Select Case fd.NPOType 'Make sure that the right number of TSDs exist
                    Case NPOType.Baseline0
                        For Each fDet As FileDetails In projField.Baseline0Files
                            If fDet.FileName.EndsWith(".tsd") Then tsdCount += 1
                        Next
                    Case NPOType.Baseline90
                        For Each fDet As FileDetails In projField.Baseline90Files
                            If fDet.FileName.EndsWith(".tsd") Then tsdCount += 1
                        Next
                    Case NPOType.Baseline180
                        For Each fDet As FileDetails In projField.Baseline180Files
                            If fDet.FileName.EndsWith(".tsd") Then tsdCount += 1
                        Next
                    Case NPOType.Baseline270
                        For Each fDet As FileDetails In projField.Baseline270Files
                            If fDet.FileName.EndsWith(".tsd") Then tsdCount += 1
                        Next
                End Select
                ' Every collection, the source's included, must hold the same TSD count, or the
                ' mapping below cannot cover every entry. Example: 3 TSDs in Baseline0Files and 2
                ' in Baseline180Files stops the job before any TPD is relinked, though the file
                ' copies above already exist.
                For i = 1 To 4
                    Dim currentColl As Collection(Of FileDetails) = Nothing
                    Select Case i
                        Case 1
                            currentColl = projField.Baseline0Files
                        Case 2
                            currentColl = projField.Baseline90Files
                        Case 3
                            currentColl = projField.Baseline180Files
                        Case 4
                            currentColl = projField.Baseline270Files
                    End Select
                    Dim tcount As Integer = 0
                    For Each fDet As FileDetails In currentColl
                        If fDet.FileName.EndsWith(".tsd") Then tcount += 1
                    Next
                    If tsdCount <> tcount Then
                        e.Result = rm.GetString("LBL_CouldNotFindAllTSDsForAllBaselineBuildings")
                        Exit Sub
                    End If
                Next

                'Now, process
                tpdDoc = New TPD.TPDDocClass
                ' Opened read-only only to learn which TSD file each of its entries points at.
                tpdDoc.OpenReadOnly(tpdPath)
                ' Maps the GUID of each entry's first zone load to the TSD path stored in the
                ' source. Dictionary.Add throws on a repeated GUID, which would end the job
                ' through e.Error.
                Dim ZoneGuidTSDDic As New Dictionary(Of String, String)
                Dim tsdList As TPD.TSDData
                ' TSDData entries are numbered from 1 to GetTSDDataCount inclusive.
                For countUI = 1 To tpdDoc.EnergyCentre.GetTSDDataCount
                    tsdList = tpdDoc.EnergyCentre.GetTSDData(countUI)
                    tsdPath = tsdList.TSDPath         '000.tsd (060.tsd) etc
                    zlGUID = tsdList.GetZoneLoad(1).GUID 'Get the GUID of the first (only) zoneload for that TSD
                    ZoneGuidTSDDic.Add(zlGUID, tsdPath)
                Next
                ' Releases the source COM document before the copies are opened for writing.
                EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)  'Housekeeping
                tpdDoc = Nothing
                Dim currentTpd As TPD.TPDDoc
                Dim currentExt As String
                For i = 1 To 4 'One code block for 4 differently named, but otherwise identical processes carried out for the 4 baselines
                    ' Cancel is read once per orientation. Orientations already handled stay
                    ' relinked and registered.
                    If bCancel = True Then e.Result = rm.GetString("LBL_Cancelled") : Exit Sub
                    Dim currentColl As Collection(Of FileDetails) = Nothing
                    currentExt = ""
                    Dim currentNpoType As NPOType
                    Dim msgIndex As String = ""
                    Select Case i
                        Case 1
                            ' The source orientation jumps to the shared labels at the loop end,
                            ' so it is neither relinked nor re-registered.
                            If fd.NPOType <> NPOType.Baseline0 Then
                                currentColl = projField.Baseline0Files
                                currentExt = "000.tpd"
                                currentNpoType = NPOType.Baseline0
                                msgIndex = rm.GetString("LBL_Generating0degSystemFile")
                            Else : GoTo jump_over0
                            End If
                        Case 2
                            If fd.NPOType <> NPOType.Baseline90 Then
                                currentColl = projField.Baseline90Files
                                currentExt = "090.tpd"
                                currentNpoType = NPOType.Baseline90
                                msgIndex = rm.GetString("LBL_Generating90degSystemFile")
                            Else : GoTo jump_over90
                            End If
                        Case 3
                            If fd.NPOType <> NPOType.Baseline180 Then
                                currentColl = projField.Baseline180Files
                                currentExt = "180.tpd"
                                currentNpoType = NPOType.Baseline180
                                msgIndex = rm.GetString("LBL_Generating180degSystemFile")
                            Else : GoTo jump_over180
                            End If
                        Case 4
                            If fd.NPOType <> NPOType.Baseline270 Then
                                currentColl = projField.Baseline270Files
                                currentExt = "270.tpd"
                                currentNpoType = NPOType.Baseline270
                                msgIndex = rm.GetString("LBL_Generating270degSystemFile")
                            Else : GoTo jump_over270
                            End If
                    End Select
                    ' The percent argument 0 is not used. The handler shows msgIndex and steps the
                    ' bar by one.
                    baselineSysThread.ReportProgress(0, msgIndex)

                    'Build the NEW list of TSD references
                    Dim newTsds As New Dictionary(Of String, String)
                    ' The last .tbd in the collection wins. With none present, every entry gets an
                    ' empty TBD path.
                    Dim newTbdPath As String = ""
                    For Each fDet As FileDetails In currentColl
                        If fDet.FileName.EndsWith(".tsd") Then
                            ' Each TSD in the collection must open read-only, or the job stops and
                            ' names the file.
                            If Not EDSL.Controls.FileAccess.TryOpenFileReadOnly(fDet.FilePath, False) Then e.Result = rm.GetString("STR_CouldNotOpenFile") & ControlChars.NewLine & fDet.FilePath : Exit Sub
                            tsdDoc = New TSD.TSDDocument
                            tsdDoc.openReadOnly(fDet.FilePath)
                            Dim bFound As Boolean = False
                            Dim groupIndex As Integer = 1
                            ' Groups and zones are numbered from 1, and a Nothing result marks the
                            ' end of each list. Each TSD stops at its first zone whose GUID is
                            ' known, so it adds at most one entry.
                            Do While tsdDoc.SimulationData.GetZoneDataGroup(groupIndex) IsNot Nothing
                                Dim zdg As TSD.ZoneDataGroup = tsdDoc.SimulationData.GetZoneDataGroup(groupIndex)
                                Dim zoneIndex As Integer = 1
                                Do While zdg.GetZoneData(zoneIndex) IsNot Nothing
                                    Dim zd As TSD.ZoneData = zdg.GetZoneData(zoneIndex)
                                    If ZoneGuidTSDDic.ContainsKey(zd.zoneGUID) Then
                                        ' Two TSDs matching the same source entry would repeat the
                                        ' key, and Add would throw.
                                        newTsds.Add(ZoneGuidTSDDic(zd.zoneGUID), fDet.FilePath)
                                        bFound = True
                                    End If
                                    If bFound = True Then Exit Do
                                    zoneIndex += 1
                                Loop
                                If bFound = True Then Exit Do
                                groupIndex += 1
                            Loop
                            EDSL.Controls.FileAccess.ClearCOMObject(tsdDoc)
                            tsdDoc = Nothing
                        ElseIf fDet.FileName.EndsWith(".tbd") Then
                            newTbdPath = fDet.FilePath
                        End If
                    Next
                    Dim tsdCo As Integer = newTsds.Count
                    Dim zlCo As Integer = ZoneGuidTSDDic.Count

                    ' Opens this orientation's copy for writing. Because it is a copy of the
                    ' source, its entries still hold the source TSD paths, which are exactly the
                    ' keys of newTsds.
                    currentTpd = New TPD.TPDDocClass
                    currentTpd.Open(tpdPath.Replace(ext, currentExt))
                    For countUI = 1 To currentTpd.EnergyCentre.GetTSDDataCount
                        Dim currentTsd As TPD.TSDData = currentTpd.EnergyCentre.GetTSDData(countUI)
                        currentTsd.TBDPath = newTbdPath
                        ' Item throws KeyNotFoundException when no TSD in this baseline matched an
                        ' entry. The copy then stays unsaved, and the error reaches
                        ' RunWorkerCompleted.
                        currentTsd.TSDPath = newTsds.Item(currentTsd.TSDPath)
                        ' FileName is the last path segment after splitting on either separator.
                        ' For example, C:\Jobs\B\Zone090.tsd gives Zone090.tsd.
                        currentTsd.FileName = currentTsd.TSDPath.Split("\"c).Last.Split("/"c).Last
                    Next
                    ' The relinked copy is written before its COM object is released.
                    currentTpd.Save()
                    EDSL.Controls.FileAccess.ClearCOMObject(currentTpd)
                    currentTpd = Nothing
                    'Do requisite File List/Project management
                    For jj = currentColl.Count - 1 To 0 Step -1
                        If currentColl(jj).FileName.EndsWith(".tpd") Then currentColl.RemoveAt(jj) : Exit For
                    Next
                    currentColl.Add(New FileDetails(tpdPath.Replace(ext, currentExt)) With {.NPOType = currentNpoType})
' Shared skip point for the source orientation, so every iteration ends at the same place.
jump_over0:
jump_over90:
jump_over180:
jump_over270:
                Next
            Else
                ' Reached for a FileDetails that is not an accepted baseline .tpd.
                e.Result = rm.GetString("STR_MustUseABaselineSystemsFileTPDToPerformThisOperation")
                Exit Sub
            End If
            ' Reached only after every target orientation was relinked, saved and registered.
            e.Result = rm.GetString("STR_UpdateComplete")
        Else
            e.Result = rm.GetString("STR_IncorrectFiletypeSelectedCouldNotUseForBaselineSystems")
        End If
    End Sub

    ''' <summary>
    ''' Starts one PDF report for the five buildings and does nothing once bCancel is set. bReg goes
    ''' to the host as bRegField and also picks the regulated label in the file name for the two
    ''' cost types. Completion comes back through the host's ExportComplete event, which is wired to
    ''' DocumentComplete so the chain can go on.
    ''' </summary>
    Public Sub DoDocument(type As CYDAFEN.ReportGenerator.reportEnums.ReportType, bReg As Boolean)
        If bCancel = False Then
            ' A new host per report, so each host carries a single ExportComplete handler.
            Dim frm As New CYDAFEN.ReportGenerator.frmHost
            ' Filled with the first .tpd of each collection in the fixed order proposed,
            ' Baseline0, Baseline90, Baseline180, Baseline270, and handed to the host in that
            ' order.
            Dim sList As New List(Of String)
            frm.useDetailsField = True
            frm.projnamefield = projField.Name
            frm.clientnamefield = projField.Client
            ' Company and engineer come from the application settings read by GetSetting, with
            ' empty strings when none are stored.
            frm.companynamefield = GetSetting("NPOStudio", "Details", "Company", "")
            frm.engineernamefield = GetSetting("NPOStudio", "Details", "Engineer", "")
            frm.bRegField = bReg
            AddHandler frm.ExportComplete, AddressOf DocumentComplete

            'Collect the system file of each building
            For Each fdet In projField.ProposedFiles
                If fdet.FilePath.EndsWith(".tpd") Then
                    sList.Add(fdet.FilePath)
                    Exit For
                End If
            Next
            For Each fdet In projField.Baseline0Files
                If fdet.FilePath.EndsWith(".tpd") Then
                    sList.Add(fdet.FilePath)
                    Exit For
                End If
            Next
            For Each fdet In projField.Baseline90Files
                If fdet.FilePath.EndsWith(".tpd") Then
                    sList.Add(fdet.FilePath)
                    Exit For
                End If
            Next
            For Each fdet In projField.Baseline180Files
                If fdet.FilePath.EndsWith(".tpd") Then
                    sList.Add(fdet.FilePath)
                    Exit For
                End If
            Next
            For Each fdet In projField.Baseline270Files
                If fdet.FilePath.EndsWith(".tpd") Then
                    sList.Add(fdet.FilePath)
                    Exit For
                End If
            Next
            ' Fewer than five paths means some building has no system file. The flag is set before
            ' DocumentComplete is called, so it shows the abort message and closes instead of
            ' starting another report.
            If sList.Count < 5 Then
                MsgBox(rm.GetString("STR_CouldNotLocateAllRequiredTasSystemsTPDFiles"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
                bCancel = True
                DocumentComplete()
                Exit Sub
            End If

            ' The name is the project path with ".npo" swapped for "_<label>.pdf", e.g.
            ' "C:\Jobs\Tower.npo" becomes "C:\Jobs\Tower_<label>.pdf". The extension is set to
            ' ".npo" first, so "Tower.NPO" gives the same names.
            Dim docPath As String = Path.ChangeExtension(projField.ProjectFile.FilePath, ".npo")
            ' Each report type gets its own localized suffix. For the two cost types, bReg chooses
            ' the regulated label, so the full and regulated versions land in separate files.
            Select Case type
                Case CYDAFEN.ReportGenerator.reportEnums.ReportType.CarbonComparison
                    docPath = docPath.Replace(".npo", "_" & rm.GetString("LBL_CarbonComparison") & ".pdf")
                Case CYDAFEN.ReportGenerator.reportEnums.ReportType.ConsumptionComparison
                    docPath = docPath.Replace(".npo", "_" & rm.GetString("LBL_ConsumptionComparison") & ".pdf")
                Case CYDAFEN.ReportGenerator.reportEnums.ReportType.CostBreakdown
                    If bReg Then
                        docPath = docPath.Replace(".npo", "_" & rm.GetString("LBL_RegCostComparison") & ".pdf")
                    Else
                        docPath = docPath.Replace(".npo", "_" & rm.GetString("LBL_CostComparison") & ".pdf")
                    End If
                Case CYDAFEN.ReportGenerator.reportEnums.ReportType.CarbonPerArea
                    docPath = docPath.Replace(".npo", "_" & rm.GetString("LBL_CarbonComparisonArea") & ".pdf")
                Case CYDAFEN.ReportGenerator.reportEnums.ReportType.ConsumptionPerArea
                    docPath = docPath.Replace(".npo", "_" & rm.GetString("LBL_ConsumptionComparisonArea") & ".pdf")
                Case CYDAFEN.ReportGenerator.reportEnums.ReportType.CostPerArea
                    If bReg Then
                        docPath = docPath.Replace(".npo", "_" & rm.GetString("LBL_RegCostComparisonArea") & ".pdf")
                    Else
                        docPath = docPath.Replace(".npo", "_" & rm.GetString("LBL_CostComparisonArea") & ".pdf")
                    End If
                Case CYDAFEN.ReportGenerator.reportEnums.ReportType.UnmetHoursReport
                    docPath = docPath.Replace(".npo", "_" & rm.GetString("LBL_UnmetHours") & ".pdf")
            End Select


            ' The file list is set before ForceGenerate is asked for the PDF.
            frm.SetFilesList(sList)
            frm.ForceGenerate(type, docPath, CYDAFEN.ReportGenerator.reportEnums.OutputType.PDF)
            ' Adds the PDF to ReportFiles unless an entry with the same path string is already
            ' there, so regenerating does not list it twice.
            Dim bExists As Boolean = False
            For Each fdet In projField.ReportFiles
                If fdet.FilePath = docPath Then
                    bExists = True
                    Exit For
                End If
            Next
            If bExists = False Then projField.ReportFiles.Add(New FileDetails(docPath))
        End If
    End Sub

    ''' <summary>
    ''' Advances the chain by bumping docIndex and the bar, then starting the next step or
    ''' finishing. It is called by each host's ExportComplete event, by DoNPOXLS after the
    ''' spreadsheet, and directly on each cancel path so the dialog still closes.
    ''' </summary>
    Public Sub DocumentComplete()
        ' docIndex counts completions, so after the first report it is 1 and Case 1 starts the
        ' second.
        docIndex += 1
        prgBar.Value += 1
        ' Any cancel, whether from the button or a step that could not run, ends the chain here
        ' with a message, a file-list refresh and closing the form.
        If bCancel = True Then
            MsgBox(rm.GetString("STR_TasksAborted"))
            frmField.PopulateFileList()
            Me.Close()
        Else
            ' Reports run in this order: cost, regulated cost, regulated cost per area,
            ' consumption, consumption per area, carbon, carbon per area, unmet hours, then the
            ' spreadsheet. The ninth completion lands in Case Else.
            Select Case docIndex
                Case 1
                    lbl.Text = rm.GetString("LBL_Generating901CostComparisonRegulatedOnlyDocument")
                    DoDocument(CYDAFEN.ReportGenerator.reportEnums.ReportType.CostBreakdown, True)
                Case 2
                    lbl.Text = rm.GetString("LBL_Generating901CostPerUnitAreaComparisonRegulatedOnlyDocument")
                    DoDocument(CYDAFEN.ReportGenerator.reportEnums.ReportType.CostPerArea, True)
                Case 3
                    lbl.Text = rm.GetString("LBL_Generating901ConsumptionComparisonDocument")
                    DoDocument(CYDAFEN.ReportGenerator.reportEnums.ReportType.ConsumptionComparison, False)
                Case 4
                    lbl.Text = rm.GetString("LBL_Generating901ConsumptionPerUnitAreaComparisonDocument")
                    DoDocument(CYDAFEN.ReportGenerator.reportEnums.ReportType.ConsumptionPerArea, False)
                Case 5
                    lbl.Text = rm.GetString("LBL_Generating901CarbonComparisonDocument")
                    DoDocument(CYDAFEN.ReportGenerator.reportEnums.ReportType.CarbonComparison, False)
                Case 6
                    lbl.Text = rm.GetString("LBL_Generating901CarbonPerUnitAreaComparisonDocument")
                    DoDocument(CYDAFEN.ReportGenerator.reportEnums.ReportType.CarbonPerArea, False)
                Case 7
                    lbl.Text = rm.GetString("LBL_GeneratingUnmetHoursReport")
                    DoDocument(CYDAFEN.ReportGenerator.reportEnums.ReportType.UnmetHoursReport, False)
                Case 8
                    lbl.Text = rm.GetString("LBL_Generating901XLSOutputDocument")
                    DoNPOXLS()
                Case Else
                    ' Reached on the ninth call, after eight reports and the spreadsheet.
                    Me.Cursor = Cursors.Default
                    lbl.Text = rm.GetString("LBL_GenerationComplete")
                    MsgBox(rm.GetString("STR_DocumentsSuccessfullyGenerated"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
                    ' Refreshes the main form so the newly registered report files appear.
                    frmField.PopulateFileList()
                    Me.Close()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Formats a U-value with its units through TasConv.TasUnit, using a fixed unit code. Any
    ''' exception from the conversion propagates to the caller.
    ''' </summary>
    Private Function UValuePlusUnits(ByVal sUValue As Single) As String

        Dim myUnit As TasConv.TasUnit
        myUnit = New TasConv.TasUnit
        myUnit.Init(sUValue, 131)
        Dim sResult As String
        sResult = myUnit.GetDisplayString
        UValuePlusUnits = sResult

    End Function

    ''' <summary>
    ''' Works like UValuePlusUnits but with another fixed unit code. Any failure yields an empty
    ''' string instead of an exception, so that cell is left blank.
    ''' </summary>
    Private Function AreaPlusUnits(ByVal sArea As Single) As String

        Dim sResult As String = ""
        Dim myUnit As TasConv.TasUnit
        myUnit = New TasConv.TasUnit
        Try
            myUnit.Init(sArea, 202)
            sResult = myUnit.GetDisplayString
        Catch ex As Exception

        End Try

        AreaPlusUnits = sResult

    End Function

    ''' <summary>
    ''' Builds, exports, opens and registers the summary spreadsheet. It then calls DocumentComplete
    ''' itself as the last step of the chain.
    ''' </summary>
    Private Sub DoNPOXLS()
        Dim frmMain As New CYDAFEN.ReportGenerator.pnlMain
        ' Named like the PDFs: the project path with .npo swapped for _<label>.xls.
        Dim XLSPath As String = Path.ChangeExtension(projField.ProjectFile.FilePath, ".npo").Replace(".npo", "_" & rm.GetString("LBL_Spreadsheet") & ".xls")
        If File.Exists(XLSPath) Then
            ' If the file exists, answering No or a file that cannot be opened cancels the chain
            ' through DocumentComplete. Otherwise the old file is deleted before the export.
            If MsgBox(rm.GetString("STR_ASHRAEExcelDocumentAlreadyExistsEtc"), MsgBoxStyle.YesNo, rm.GetString("LBL_Tas901Studio")) = MsgBoxResult.No OrElse EDSL.Controls.FileAccess.TryOpenFile(XLSPath) = False Then bCancel = True : DocumentComplete() : Exit Sub Else File.Delete(XLSPath)
        End If
        ' The host is reset and given both data sources before any row is added. Rows built as
        ' objNPOConxls go in with index 1 and objNPOxls rows with index 2, matching the order the
        ' sources were registered.
        frmMain.SetActive()
        frmMain.ClearDataSources()
        frmMain.ClearParameters()
        frmMain.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.WholeNPO)
        frmMain.AddDataSource("CYDAFEN_ReportGenerator_objNPOConxls")
        frmMain.AddDataSource("CYDAFEN_ReportGenerator_objNPOxls")
        ' Construction rows use slots 0 to 6 of the baseline and proposed U-value collections. The
        ' getters return empty text for a slot beyond a collection's Count.
        frmMain.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objNPOConxls(rm.GetString("LBL_Roofs"), GetBaseMaxSurfName(0), "", GetBaseWeightedUValue(0), GetPropMaxSurfName(0), "", GetPropWeightedUValue(0)))
        ' Rows given only a label leave their value columns blank.
        frmMain.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objNPOConxls(rm.GetString("LBL_RoofSRI")))
        frmMain.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objNPOConxls(rm.GetString("LBL_RoofReflectivity")))
        frmMain.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objNPOConxls(rm.GetString("LBL_WallsAboveGrade"), GetBaseMaxSurfName(1), "", GetBaseWeightedUValue(1), GetPropMaxSurfName(1), "", GetPropWeightedUValue(1)))
        frmMain.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objNPOConxls(rm.GetString("LBL_WallsBelowGrade"), GetBaseMaxSurfName(2), "", GetBaseWeightedUValue(2), GetPropMaxSurfName(2), "", GetPropWeightedUValue(2)))
        frmMain.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objNPOConxls(rm.GetString("LBL_SemiheatedExteriorEnvelope"), GetBaseMaxSurfName(3), "", GetBaseWeightedUValue(3), GetPropMaxSurfName(3), "", GetPropWeightedUValue(3)))
        frmMain.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objNPOConxls(rm.GetString("LBL_Floors"), GetBaseMaxSurfName(4), "", GetBaseWeightedUValue(4), GetPropMaxSurfName(4), "", GetPropWeightedUValue(4)))
        frmMain.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objNPOConxls(rm.GetString("LBL_SlabOnGradeFloors"), GetBaseMaxSurfName(5), "", GetBaseWeightedUValue(5), GetPropMaxSurfName(5), "", GetPropWeightedUValue(5)))
        frmMain.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objNPOConxls(rm.GetString("LBL_OpaqueDoors"), GetBaseMaxSurfName(6), "", GetBaseWeightedUValue(6), GetPropMaxSurfName(6), "", GetPropWeightedUValue(6)))
        ' Areas are rounded to two places before formatting, so 152.4567 becomes 152.46.
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_VerticalFenestrationAreaPCOfWallArea"), AreaPlusUnits(Math.Round(projField.WzdGeometry.baselineWindowArea, 2)), AreaPlusUnits(Math.Round(projField.WzdGeometry.proposedWindowArea, 2))))
        ' Slot 7 supplies the vertical glazing rows and slot 8 the skylight rows below.
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_VerticalGlazingDescription"), GetBaseMaxSurfName(7), GetPropMaxSurfName(7)))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_VerticalGlazingUFactor"), GetBaseWeightedUValue(7), GetPropWeightedUValue(7)))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_VerticalGlazingSHGCNorth")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_VerticalGlazingSHGCNonNorth")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_ShadingDevices")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_FenestrationVisualLightTransmission")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_SkylightFenestrationAreaPCOfRoofArea"), AreaPlusUnits(Math.Round(projField.WzdGeometry.baselineRooflightArea, 2)), AreaPlusUnits(Math.Round(projField.WzdGeometry.proposedRooflightArea, 2))))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_SkylightDescription"), GetBaseMaxSurfName(8), GetPropMaxSurfName(8)))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_SkylightUFactor"), GetBaseWeightedUValue(8), GetPropWeightedUValue(8)))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_SkylightSHGC")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_BuildingSelfShadingDescription")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("141b", rm.GetString("LBL_BuildingOrientationAndShape1")))
        ' The first argument of each objNPOxls row is a section key passed as given; the rows are
        ' handed over in the sequence written here.
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_PrimaryHVACType1")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_OtherHVACType2")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_SemiConditionedSpaceHVACType")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_SemiConditionedAreaGrossSF")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_SemiConditionedHeatingCapacityBTUH")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_TotalCoolingCapacity")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_UnitaryCoolingCapacityRanges3")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_UnitaryCoolingEfficiency4")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_TotalHeatingCapacity")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_UnitaryHeatingCapacityRanges5")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_UnitaryHeatingEfficiency6")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_FanSystemOperation")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_OutdoorAirDesignMinVentilation7")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_HVACAirSideEconomizerCycle")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_EconomizerHighLimitShutoff")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_DesignAirflowRatesConditionedSpace")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_TotalSystemFanPowerConditioned8")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_TotalSupplyFanPower")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_TotalReturnReliefFanPower")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_TotalExhaustFanPowerTiedToAHUs")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_65311BPressureDropAdjustments9")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_ZoneTerminalBoxesFanPower")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_UnconditionedTotalFanPower10")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_UnconditionedTotalFanFlow10")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_SemiConditionedTotalFanPower10")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_SemiConditionedTotalFanFlow10")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_ExhaustAirEnergyRecovery11")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_DemandControlVentilation12")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_SupplyAirTemperatureResetParameters")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("142", rm.GetString("LBL_ThermalEnergyStorage")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_TheProjectHasDistrictHeatingYN")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_TheProjectHasDistrictCoolingYN")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_NumberOfChillers")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_ChillerPartLoadControls1")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_ChillerCapacityPerChiller")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_ChillerEfficiency2")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_ChilledWaterLoopSupplyTemperature")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_ChilledWaterCHWLoopDeltaT")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_CHWLoopTempResetParameters")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_CHWLoopConfiguration3")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_NumberOfPrimaryCHWPumps")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_PrimaryCHWPumpPower")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_PrimaryCHWPumpFlow")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_PrimaryCHWPumpSpeedControl")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_SecondaryCHWPumpPower")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_SecondaryCHWPumpFlow")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_SecondaryCHWPumpSpeedControl")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_NumberOfCoolingTowersFluidCoolers")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_CoolingTowerFanPower")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_CoolingTowerFanControl")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_CondenserWaterLeavingTemperature")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_CondenserWaterCWLoopDeltaT")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_CWLoopTempResetParameters")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_CWLoopConfiguration3")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_NumberOfCWPumps")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_CWPumpPower")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_CWPumpFlow")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_CWPumpSpeedControl")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_NumberOfBoilers")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_BoilerPartLoadControls")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_BoilerCapacityPerBoiler")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_BoilerEfficiency")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_BoilerWaterLoopSupplyTemperature")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_HotWaterOrSteamHHWLoopDeltaT")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_HHWLoopTempResetParameters")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_HHWLoopConfiguration3")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_NumberOfPrimaryHHWPumps")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_PrimaryHHWPumpPower")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_PrimaryHHWPumpFlow")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_PrimaryHHWPumpSpeedControl")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_SecondaryHHWPumpPower")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_SecondaryHHWPumpFlow")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_SecondaryHHWPumpSpeedControl")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_ThermalEnergyStorageCapacity")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_ThermalEnergyStorageControlSequence")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_ThermalEnergyStorageChargeTemp")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_ThermalEnergyStorageChillerEfficiency4")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_WaterSideEconomizer")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("143", rm.GetString("LBL_WaterSideEnergyRecovery")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("144", rm.GetString("LBL_SHWEquipmentType")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("144", rm.GetString("LBL_SHWStorageTankCapacity")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("144", rm.GetString("LBL_SHWHeatingInputCapacity1")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("144", rm.GetString("LBL_EquipmentEfficiency1")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("144", rm.GetString("LBL_TemperatureControls")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("144", rm.GetString("LBL_SHWEnergyRecovery")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_AutomaticLightingShutoffMethod")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_GrossLightedFloorArea")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_InteriorLightingPowerCalcMethod1")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_InteriorLightingPowerDensityAverage")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_InteriorLPDPerSpaceSpaceBySpace2")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_AdditionalLightingPowerAllowance3")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_AutomaticInteriorSpaceShutoffControlEtc")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_InteriorLightingPowerAdjustmentsTableG325")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_DaylightDimmingControls6")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_AutomaticExteriorLightingControl")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_TotalExteriorLightingPower")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_TradableSurfaceExteriorLightingPower")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("145", rm.GetString("LBL_NonTradableSurfaceExteriorLightingPower7")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("146", rm.GetString("LBL_ReceptacleEquipment")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("146", rm.GetString("LBL_EscalatorsAndElevators")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("146", rm.GetString("LBL_RefrigerationEquipment")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("146", rm.GetString("LBL_Cooking")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("146", rm.GetString("LBL_DataCenterAndServerRoomLoads")))
        frmMain.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objNPOxls("146", rm.GetString("LBL_ProcessLoads")))
        ' Export runs only after every row has been added.
        frmMain.ExportReportAsXLS(XLSPath)
        ' Opens the file with its associated application. Where no program opens it, the file is still
        ' registered and the chain completes.
        Try
            Process.Start(XLSPath)
        Catch ex As System.ComponentModel.Win32Exception
        End Try
        ' Registered once by path, the same way the PDFs are.
        Dim bExists As Boolean = False
        For Each fdet In projField.ReportFiles
            If fdet.FilePath = XLSPath Then
                bExists = True
                Exit For
            End If
        Next
        If bExists = False Then projField.ReportFiles.Add(New FileDetails(XLSPath))
        ' docIndex reaches 9 here, so DocumentComplete takes Case Else and finishes.
        DocumentComplete()
    End Sub

    ''' <summary>
    ''' Returns the MaxSurfName of the given baseline slot, or empty text when the collection has no
    ''' such slot. For example, with 7 entries, indexes 7 and 8 return empty.
    ''' </summary>
    Public Function GetBaseMaxSurfName(ByVal index As Integer) As String
        Dim sName As String = ""
        If projField.WzdGeometry.baselineUValCol.Count > index Then
            sName = projField.WzdGeometry.baselineUValCol(index).MaxSurfName
        End If

        GetBaseMaxSurfName = sName
    End Function

    ''' <summary>
    ''' Returns the WeightedUValue of the given baseline slot formatted with units, or empty text
    ''' when the slot does not exist.
    ''' </summary>
    Public Function GetBaseWeightedUValue(ByVal index As Integer) As String
        Dim u As String = ""
        If projField.WzdGeometry.baselineUValCol.Count > index Then
            u = UValuePlusUnits(projField.WzdGeometry.baselineUValCol(index).WeightedUValue)
        End If
        GetBaseWeightedUValue = u
    End Function

    ''' <summary>
    ''' Same as GetBaseMaxSurfName, but reads the proposed collection.
    ''' </summary>
    Public Function GetPropMaxSurfName(ByVal index As Integer) As String
        Dim sName As String = ""
        If projField.WzdGeometry.proposedUValCol.Count > index Then
            sName = projField.WzdGeometry.proposedUValCol(index).MaxSurfName
        End If
        GetPropMaxSurfName = sName
    End Function

    ''' <summary>
    ''' Same as GetBaseWeightedUValue, but reads the proposed collection.
    ''' </summary>
    Public Function GetPropWeightedUValue(ByVal index As Integer) As String

        Dim u As String = ""
        If projField.WzdGeometry.proposedUValCol.Count > index Then
            u = UValuePlusUnits(projField.WzdGeometry.proposedUValCol(index).WeightedUValue)
        End If
        GetPropWeightedUValue = u
    End Function

    ''' <summary>
    ''' Only requests a stop. The worker checks the flag before each orientation and the document
    ''' chain before each report, so the current step runs to its end.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        lbl.Text = rm.GetString("LBL_AttemptingAbortDotDotDot")
        bCancel = True
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so the UI culture is set here for its resource lookups.
    ''' </summary>
    Private Sub baselineSysThread_DoWork(sender As Object, e As DoWorkEventArgs) Handles baselineSysThread.DoWork
        Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage)
        DoBaselineSystems(e)
    End Sub

    ''' <summary>
    ''' ReportProgress raises this on the thread that started the worker, so the label and bar can
    ''' be set here. At most three calls arrive against a maximum of 4.
    ''' </summary>
    Private Sub baselineSysThread_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles baselineSysThread.ProgressChanged
        lbl.Text = CStr(e.UserState)
        prgBar.Value += 1
    End Sub

    ''' <summary>
    ''' Reading e.Result while e.Error is set raises an exception, so the error is tested first.
    ''' </summary>
    Private Sub baselineSysThread_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles baselineSysThread.RunWorkerCompleted
        ' If DoWork threw, its error is shown instead of the result. In every case the form
        ' closes after the message.
        If e.Error IsNot Nothing Then
            MsgBox(e.Error.Message, MsgBoxStyle.Critical, rm.GetString("LBL_Tas901Studio"))
        Else
            MsgBox(e.Result, MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
        End If
        Me.Close()
    End Sub
End Class
