' Builds the localized main window and handles its tool commands. The constructor fixes the UI
' culture before the designer code runs, then fills the menu, toolbar and label captions through
' rm. The handlers read the shared myProject. One rewrites the Lua in the proposed and baseline
' TPD files through the AlveVex modeller. One hands a single proposed TPD to frmFAR, one saves the
' project and passes it to an external spreadsheet tool before closing, and one opens the file
' behind the selected tree node.
Imports System.IO
Imports System.Resources
Imports EDSL.Controls.Tree
Imports EDSL.lib
Imports NPOData
Imports TPD

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private fileModelField As New TreeModel()

    Private bBaselineTBDGeneration As Boolean = False
    Private bBaselineTPDGeneration As Boolean = False

    ''' <summary>
    ''' GetString looks up strings for the thread's CurrentUICulture at the moment it is called, so
    ''' these captions follow the culture set at the start of New.
    ''' </summary>
    Private rm As ResourceManager = My.Resources.ResourceManager


    ''' <summary>
    ''' The culture must be set before InitializeComponent and before any GetString call; otherwise
    ''' designer resources and the captions below would load in the default culture.
    ''' </summary>
    Public Sub New()

        'This is for multi-language support
        System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(npostudioGlobals.OurLanguage())

        ' This call is required by the designer.
        InitializeComponent()

        ' sets the form text
        FileToolStripMenuItem.Text = rm.GetString("LBL_File")
        NewToolStripMenuItem.Text = rm.GetString("LBL_New")
        OpenToolStripMenuItem.Text = rm.GetString("LBL_Open")
        SaveToolStripMenuItem.Text = rm.GetString("LBL_AltSave")
        ExitToolStripMenuItem.Text = rm.GetString("LBL_Exit")

        HelpToolStripMenuItem.Text = rm.GetString("LBL_Help")
        DocumentationToolStripMenuItem.Text = rm.GetString("LBL_Documentation")
        AboutToolStripMenuItem.Text = rm.GetString("LBL_About")

        AddToolStripMenuItem.Text = rm.GetString("LBL_AddDotDotDot")
        SetProjectDetailsToolStripMenuItem.Text = rm.GetString("LBL_SetProjectDetailsDotDotDot")
        CreateBaselineBuildingWizardToolStripMenuItem.Text = rm.GetString("LBL_CreateBaselineBuildingsDotDotDot")
        AdjustBaselineLightingToolStripMenuItem.Text = rm.GetString("LBL_AdjustBaselineLightingDotDotDot")
        BatchSimulateToolStripMenuItem.Text = rm.GetString("LBL_BatchSimulateBuildingsDotDotDot")
        LaunchTasSystemsToolStripMenuItem.Text = rm.GetString("LBL_LaunchTasSystems")
        UseForBaselineSystemsToolStripMenuItem.Text = rm.GetString("LBL_UseForBaselineSystemsDotDotDot")
        BatchSimulateSystemsToolStripMenuItem.Text = rm.GetString("LBL_BatchSimulateSystemsDotDotDot")
        GenerateDocumentationToolStripMenuItem.Text = rm.GetString("LBL_GenerateDocumentationDotDotDot")

        RemoveToolStripMenuItem.Text = rm.GetString("LBL_Remove")

        tcProject.Header = rm.GetString("LBL_901Project")
        grpMessages.Text = rm.GetString("LBL_Messages")

        tsNew.Text = rm.GetString("LBL_NewDotDotDot")
        tsOpen.Text = rm.GetString("LBL_OpenDotDotDot")
        tsSave.Text = rm.GetString("LBL_Save")
        tsAdd.Text = rm.GetString("LBL_AddFilesDotDotDot")
        tsDelete.Text = rm.GetString("LBL_RemoveFilesDotDotDot")

        tsTas3d.Text = rm.GetString("LBL_LaunchTas3DModeller")
        tsTbd.Text = rm.GetString("LBL_LaunchTasBuildingSimulator")
        tsTsd.Text = rm.GetString("LBL_LaunchTasResultsViewer")
        tsTcr.Text = rm.GetString("LBL_LaunchTasCalendarDatabase")
        tsTcd.Text = rm.GetString("LBL_LaunchTasConstructionDatabase")
        tsTic.Text = rm.GetString("LBL_LaunchTasInternalConditionDatabase")
        tsGaldavia.Text = rm.GetString("LBL_LaunchTasWeatherDatabase")
        ToolStripButton1.Text = rm.GetString("LBL_ExpandAll")
        ToolStripButton2.Text = rm.GetString("LBL_CollapseAll")

        tsDetes.Text = rm.GetString("LBL_SetProjectDetailsDotDotDot")
        tsBLBuild.Text = rm.GetString("LBL_CreateBaselineBuildingsDotDotDot")
        tsLight.Text = rm.GetString("LBL_AdjustBaselineLightingDotDotDot")
        tsTBDSim.Text = rm.GetString("LBL_BatchSimulateBuildingsDotDotDot")
        tsSys.Text = rm.GetString("LBL_LaunchTasSystems")
        tsBLSys.Text = rm.GetString("LBL_UseForBaselineSystems")
        tsTPDSim.Text = rm.GetString("LBL_BatchSimulateSystemsDotDotDot")
        tsDoc.Text = rm.GetString("LBL_GenerateDocumentationDotDotDot")

        Button1.Text = rm.GetString("LBL_NewProjectDotDotDot")
        Button2.Text = rm.GetString("LBL_OpenProjectDotDotDot")
        Label1.Text = rm.GetString("LBL_Tas901Studio")
        Text = rm.GetString("LBL_Tas901Studio")

        ToolsToolStripMenuItem.Text = rm.GetString("LBL_Tools")
        CopyFreshAirRatesToolStripMenuItem.Text = rm.GetString("LBL_CopyFreshAirRates")
        UpdateAllLuaToolStripMenuItem.Text = rm.GetString("LBL_UpdateTPDBaselineEfficiencies")

    End Sub

    Private Sub UpdateAllLuaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateAllLuaToolStripMenuItem.Click

        'Build a list of all TPD files to update
        Dim alTpdFiles As New List(Of FileDetails)
        ' EndsWith here is case-sensitive, so only names ending in lowercase .tpd are gathered.
        ' The proposed set and the four baseline sets (0, 90, 180, 270) all feed one list, and a
        ' file listed in two sets is gathered twice.
        For Each fd In myProject.ProposedFiles
            If fd.FileName.EndsWith(".tpd") Then alTpdFiles.Add(fd)
        Next

        For Each fd In myProject.Baseline0Files
            If fd.FileName.EndsWith(".tpd") Then alTpdFiles.Add(fd)
        Next

        For Each fd In myProject.Baseline90Files
            If fd.FileName.EndsWith(".tpd") Then alTpdFiles.Add(fd)
        Next

        For Each fd In myProject.Baseline180Files
            If fd.FileName.EndsWith(".tpd") Then alTpdFiles.Add(fd)
        Next

        For Each fd In myProject.Baseline270Files
            If fd.FileName.EndsWith(".tpd") Then alTpdFiles.Add(fd)
        Next

        ' With no TPDs found, nothing is opened and the tool stops after the message.
        If alTpdFiles.Count = 0 Then
            MsgBox(rm.GetString("LBL_NoTPDFilesFound"))
            Exit Sub
        End If

        'If any of the files are open in TAS this operation will fail because the files are not accessible to this application
        For Each fd In alTpdFiles
            ' Every file is checked before any is changed, so one open file stops the whole run
            ' with no file modified.
            If myProject.IsFileOpen(fd.FilePath) Then
                MsgBox(npostudioGlobals.FmtStr("FMT_TPDFileIsOpen", fd.FilePath))
                Exit Sub
            End If
        Next

        'The files will be modified automatically
        Dim myTPDDoc As TPDDoc = New TPDDocClass

        'The composite modeller
        Dim fanModeller As AlveVex.AlveVexApp

        'Loop over the TPDs to update them
        For Each fd In alTpdFiles

            'Open the current TPD file
            myTPDDoc.Open(fd.FilePath)
            ' One TPDDoc object is reused for every file, while a fresh modeller is created per
            ' file and pointed at that document after Open.
            fanModeller = New AlveVex.AlveVexApp()

            'Give the modeller a pointer to the file to process
            fanModeller.SetPointer(myTPDDoc)

            'Do the work: Look for fans, and what not already meeting the baseline efficiency. Adjust the Lua code as necessary
            fanModeller.UpdateAllLua()

            'Save the OUTPUT file
            myTPDDoc.Save()
            ' Closing after Save frees the document so the same object can open the next path in
            ' the loop.
            myTPDDoc.Close()

        Next

        'Release the TPD automation object
        EDSL.Controls.FileAccess.ClearCOMObject(myTPDDoc) ' the stand-in is no COM object

        ' Reached only when every file was opened, updated and saved without an exception; an
        ' exception leaves the loop early and skips the release call above.
        MsgBox(rm.GetString("STR_UpdateComplete"))

    End Sub

    Private Sub CopyFreshAirRatesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyFreshAirRatesToolStripMenuItem.Click

        ' Counts lowercase .tpd entries among the proposed files only. The open-file check runs
        ' inside the count, so the first open TPD ends the tool before the count is known.
        Dim iNumberTpds As Int16 = 0

        For Each fd In myProject.ProposedFiles
            If fd.FileName.EndsWith(".tpd") Then
                iNumberTpds = iNumberTpds + 1

                'Verify that this TPD is not open in TAS
                If NPOData.Functions.IsFileOpen(fd.FilePath) Then
                    MsgBox(npostudioGlobals.FmtStr("FMT_TPDFileIsOpen", fd.FilePath))
                    Exit Sub
                End If

            End If
        Next

        ' Exactly one proposed TPD is required. With zero, or with two .tpd files giving a count
        ' of 2, the message names the Proposed set and frmFAR is never created.
        If iNumberTpds <> 1 Then
            MsgBox(npostudioGlobals.FmtStr("FMT_ToolFARNeedsOneTPD", rm.GetString("LBL_Proposed")))
            Exit Sub
        End If

        ' The form is built around myProject and ChooseFARCopyOption is called on it; this handler
        ' does nothing further.
        Dim frm As New frmFAR(myProject)
        frm.ChooseFARCopyOption()
    End Sub

    Private Sub tsLEEDSpreadsheet_Click(sender As Object, e As EventArgs) Handles tsLEEDSpreadsheet.Click

        ' The tool is looked for beside the running executable; Dir returns an empty string when
        ' the path does not exist.
        Dim strPathToSpreadsheetTool As String = Path.Combine(My.Application.Info.DirectoryPath, "LEEDSpreadsheetTool.exe")
        If Dir(strPathToSpreadsheetTool) = "" Then
            MsgBox("LEED Spreadsheet Tool not found." & vbCrLf & strPathToSpreadsheetTool & " does not exist.", vbCritical)
            Exit Sub
        End If

        ' The project is saved before the handoff so the external tool reads its current contents
        ' from disk.
        myProject.SaveProject(True)

        ' Quotes wrap the project path so a path with spaces arrives as one argument.
        Dim strProjArg As String = """" & myProject.ProjectFile.FilePath & """"
        Process.Start(strPathToSpreadsheetTool, strProjArg)
        ' The main window closes once the external tool has been started.
        Me.Close()

    End Sub

    Private Sub OpenFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenFileToolStripMenuItem.Click

        ' The tree's selected node carries a Node in its Tag, and that Node's own Tag carries the
        ' data. Only an exact FileDetails type passes the GetType check, not a subclass.
        Dim myNode As Node = tvaProject.SelectedNode.Tag
        If (Not myNode.Tag Is Nothing AndAlso myNode.Tag.GetType Is GetType(NPOData.FileDetails)) Then
            Dim fd As FileDetails = myNode.Tag
            Try
                ' Process.Start on a file path opens it with the program associated with its type.
                ' Any failure, such as a missing association, is caught and shown as one message.
                Process.Start(fd.FilePath)
            Catch
                MsgBox(rm.GetString("STR_CouldNotOpenSpecifiedFile"), , rm.GetString("LBL_Tas901Studio"))
            End Try
        End If

    End Sub


End Class
