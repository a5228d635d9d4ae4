' Main window of the studio. It opens, creates, saves and closes a single shared project, shows a
' step list beside a wizard panel, and mirrors the project's source files, runs and result reports
' in a file tree. Opening or creating a project closes the old one and builds a new Project. It
' then calls EnableForm, which inserts the wizard and fills the step list and the tree. The wizard
' host is only created when UKBRWizard is first read, so that property must be read before
' UKBRWizField is used. Tree clicks either open files with the shell or pass a report code, a
' building code and a tag to a report panel that SetMainView puts in place of the wizard. The
' tree's context-menu commands delete, clear or copy runs, then rebuild the tree, save the project
' and refresh the generation page's run list.
Imports EDSL.Controls.Wizard
Imports Microsoft.Win32

Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports EDSL.Controls.Retry
Imports UKBRData2021
Imports System.IO
Imports System.Collections.ObjectModel

Public Class frmMain
    ''' <summary>
    ''' Shared by every frmMain and reachable from other forms. OpenProject, Clean and the New
    ''' dialog each replace it with a different instance, so code must read this field again rather
    ''' than keep an earlier reference.
    ''' </summary>
    Public Shared myProject As Project
    ''' <summary>
    ''' Created only by the UKBRWizard getter. It stays Nothing until that property is read, so
    ''' calls such as UKBRWizField.InitialisePage must come after EnableForm or some other read of
    ''' UKBRWizard.
    ''' </summary>
    Private UKBRWizField As frmTBDWizard
    ''' <summary>
    ''' Created along with the form. InitModel must be given the building's TPDx model whenever a
    ''' project is opened, created or given a new model, so that the host pages work on the current
    ''' project.
    ''' </summary>
    Private tpdxWizField As New TPDx2021.frmHost
    ''' <summary>
    ''' One tree model is reused for the life of the form. PopulateFileList clears it, refills it
    ''' and then assigns it to tvwFiles.
    ''' </summary>
    Private fileModelField As New TreeModel

    ''' <summary>
    ''' Holds the report panel currently in use. SetMainView replaces it with a new instance each
    ''' time the report view is shown, and ClearReport drops it so that the ReportView getter builds
    ''' a new one.
    ''' </summary>
    Private reportViewField As pnlReports
    ''' <summary>
    ''' When True, CheckUpdated accepts a changed source TBD without asking. OpenProject also
    ''' re-imports the source TBDs, unless the evolution branch applies.
    ''' </summary>
    Public Shared AutomatedTest As Boolean

    Public Sub New()
        InitializeComponent()
        If reportViewField Is Nothing Then
            reportViewField = New pnlReports
        End If
        ' Reading Control.Handle forces the panel's native window to be created now, on the thread
        ' that is constructing the form, before the panel is ever shown.
        Dim reportHandle As IntPtr = reportViewField.Handle
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Creates the wizard host on first read, calls Init on it once, and returns its TheWizard
    ''' control. Every later read returns the control from that same host, so this getter is the
    ''' only place where UKBRWizField comes into being.
    ''' </summary>
    Public ReadOnly Property UKBRWizard() As EDSL.Controls.Wizard.WizardForm
        Get
            If UKBRWizField Is Nothing Then
                UKBRWizField = New frmTBDWizard
                UKBRWizField.Init()
            End If
            UKBRWizard = UKBRWizField.TheWizard
        End Get
    End Property

    ''' <summary>
    ''' Returns the current report panel, building a new one when the field is Nothing, for example
    ''' after ClearReport.
    ''' </summary>
    Public ReadOnly Property ReportView() As pnlReports
        Get
            If reportViewField Is Nothing Then
                reportViewField = New pnlReports
            End If
            ReportView = reportViewField
        End Get
    End Property

    ''' <summary>
    ''' Only drops the reference. The panel is neither disposed nor removed from spltMain here, and
    ''' the next read of ReportView makes a new panel.
    ''' </summary>
    Public Sub ClearReport()
        If Not reportViewField Is Nothing Then
            reportViewField = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the host form's page collection for this client type. Each read calls GetWizardPages
    ''' again, and the step-change handler reads it several times for every page it checks. The
    ''' Nothing branch builds a host from the current project's TPDx model, so it needs myProject to
    ''' be set.
    ''' </summary>
    Public ReadOnly Property TPDXWizard() As EDSL.Controls.Wizard.WizardForm.WizardPagesCollection
        Get
            If tpdxWizField Is Nothing Then
                tpdxWizField = New TPDx2021.frmHost
                tpdxWizField.InitModel(myProject.Building.TPDxSource)
            End If

            Return tpdxWizField.GetWizardPages(TPDx2021.tpdxEnums.LaunchClientType.UKBRStudio)
        End Get
    End Property


#End Region

#Region " File Menu "

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        ShowNewDialog()
    End Sub

    ''' <summary>
    ''' Saves the open project only when it already has a file path, then asks for the new project's
    ''' file. Cancelling the dialog leaves the old project open and unchanged apart from that save.
    ''' </summary>
    Public Sub ShowNewDialog()
        If Not myProject Is Nothing Then
            If Not myProject.ProjectFile.FilePath = "" Then
                SaveProject()
            End If
        End If

        ' The start folder comes from the VB registry settings store, read by application, section
        ' and key. RestoreDirectory puts the process's current directory back after the dialog
        ' closes.
        SaveFileDialog1.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path")
        SaveFileDialog1.Filter = "tplp2021 files (*.tplp2021)|*.tplp2021"
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.RestoreDirectory = True


        If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If SaveFileDialog1.FileName <> "" Then
                ' The old project is closed before the shared field is replaced. The full path is
                ' set before EnableForm and NewProject, so both of them see the new location.
                If Not myProject Is Nothing Then
                    myProject.CloseProject()
                End If
                myProject = Nothing
                myProject = New Project
                myProject.myProject = myProject

                myProject.SetFullProjectPath(SaveFileDialog1.FileName)

                ' Order matters here. EnableForm reads UKBRWizard, which creates UKBRWizField
                ' before the last call in this block uses it. NewProject runs after the form has
                ' been enabled, so PopulateFileList is called again after it.
                EnableForm()
                myProject.NewProject(SaveFileDialog1.FileName)
                tpdxWizField.InitModel(myProject.Building.TPDxSource)
                PopulateFileList()
                ' Selecting index 0 runs lstPages_SelectedValueChanged. If the wizard is already
                ' on page 0, that handler exits at once because the index equals oldIndex, so the
                ' page is initialised explicitly on the next line.
                lstPages.SelectedIndex = 0
                UKBRWizField.InitialisePage(UKBRWizard.Pages(UKBRWizard.PageIndex))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the model on the open building and passes the same model to the TPDx host, so both
    ''' hold it. A project must be open.
    ''' </summary>
    Public Sub SetTPDxModel(ByVal mdl As TPDx2021.Model)
        myProject.Building.TPDxSource = mdl
        tpdxWizField.InitModel(mdl)
    End Sub

    ''' <summary>
    ''' Sets the building's lighting setup source and makes it the current setup in one step. A
    ''' project must be open.
    ''' </summary>
    Public Sub SetLightingSetup(ByVal ls As LightingSetup)
        myProject.Building.LightingSetupSource = ls
        myProject.Building.SetCurrentLightingSetup(ls)
    End Sub

    ''' <summary>
    ''' Shows the navigation panel, enables the project menus and puts the wizard in place of the
    ''' main panel's default content; enable False puts the form back as frmMain_Load leaves it.
    ''' </summary>
    Private Sub EnableForm(Optional ByVal enable As Boolean = True)
        Me.spltMain.Panel1Collapsed = Not enable
        Me.SaveToolStripMenuItem.Enabled = enable
        Me.GenerateInputSummaryToolStripMenuItem.Enabled = enable
        Me.GenerateSystemAndPlantSummaryToolStripMenuItem.Enabled = enable
        Me.RecolourSourceT3dToolStripMenuItem.Enabled = enable
        Me.Criterion3CheckToolStripMenuItem.Enabled = enable
        Me.ZoneAndSystemAssignmentsToolStripMenuItem.Enabled = enable

        ' Panel2 is emptied first so that exactly one control sits there. SetMainView and the
        ' step-change handler both rely on reading it as Controls(0).
        spltMain.Panel2.Controls.Clear()
        If Not enable Then
            spltMain.Panel2.Controls.Add(PnlDefault1)
            Exit Sub
        End If
        spltMain.Panel2.Controls.Add(UKBRWizard)

        ' The step list is filled before the tree. oldIndex is then set to the wizard's current
        ' page, so the next list selection is measured from that page.
        PopulatePageList()
        PopulateFileList()

        oldIndex = UKBRWizard.PageIndex
    End Sub


    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        ShowOpenDialog()
    End Sub

    ''' <summary>
    ''' Unlike the New dialog, this saves any open project, even one that has no file path yet.
    ''' Closing that project is left to OpenProject.
    ''' </summary>
    Public Sub ShowOpenDialog()
        Dim sFileName As String = ""

        If Not myProject Is Nothing Then
            SaveProject()
        End If
        OpenFileDialog1.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path")
        ' Filter index 1 makes the 2021 format the default. Older formats, or any other file, can
        ' still be picked; they go to OpenProject, where Evolution decides whether conversion is
        ' needed.
        OpenFileDialog1.Filter = "tplp2021 files (*.tplp2021)|*.tplp2021|tplp2013 files (*.tplp2013)|*.tplp2013|tplp files (*.tplp)|*.tplp|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.FileName = sFileName
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If OpenFileDialog1.FileName <> "" Then
                sFileName = OpenFileDialog1.FileName
                OpenProject(sFileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a project file, converting it first if needed, then rebuilds the form and chooses how
    ''' the source TBDs are refreshed. It is called from the Open dialog and once for each
    ''' command-line argument.
    ''' </summary>
    Public Sub OpenProject(ByVal strFileName As String)



        ' The client type is forced before any project or model is loaded.
        TPDx2021.Model.ForceClientType(TPDx2021.tpdxEnums.LaunchClientType.UKBRStudio)

        Cursor.Current = Cursors.WaitCursor

        ' The previous project is closed and dropped before any conversion. If conversion fails,
        ' the form is put back as with no project open.
        If Not myProject Is Nothing Then
            myProject.CloseProject()
        End If
        myProject = Nothing
        Dim skipUpdateCheck As Boolean = False

        Dim doEvolution As Boolean = False
        Try
            ' EvolveIfNecessary returns the path of the file to open, which replaces the name the
            ' user chose. doEvolution records that conversion took place, for the checks that
            ' follow the open.
            If Evolution.NeedsEvolving(strFileName) Then
                strFileName = Evolution.EvolveIfNecessary(strFileName, Application.ExecutablePath)
                doEvolution = True
            End If
        Catch ex As Exception
            ' Any failure in the conversion check or the conversion shows the message and returns
            ' the form to its no-project layout. myProject is already Nothing at this point.
            MsgBox(ex.Message)
            EnableForm(False)
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try

        ' The new instance is given a reference to itself through its own myProject member, and
        ' its full path is set, before OpenProject is called on it.
        myProject = New Project
        myProject.myProject = myProject
        myProject.SetFullProjectPath(strFileName)


        ' OpenProject returns the instance to use, which replaces the one just created. It can be
        ' Nothing, which is checked before the evolution step reads it.
        myProject = myProject.OpenProject(strFileName)
        If myProject Is Nothing Then
            EnableForm(False)
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        ' evo stays Nothing when no conversion took place. It is only read under doEvolution or
        ' skipUpdateCheck, and skipUpdateCheck is always False in that case. Only the first source
        ' set's source TBD is examined.
        Dim evo As TBDEvolveInfo = Nothing
        If doEvolution Then
            evo = Evolution.EvolveRequired(myProject.Building.SourceSets(0).SourceTBD.FilePath).Result
            ' skipUpdateCheck is True when either flag is False. For example, HasNewICs True and
            ' HasNewWeather False gives False OrElse True, which is True, so the source TBD is
            ' evolved with the weather name below instead of being re-imported. Only when both
            ' flags are True does it stay False.
            skipUpdateCheck = (evo.HasNewICs = False OrElse evo.HasNewWeather = False)
        End If

        ' Called with the opened project before the form is rebuilt around it.
        Project.SetModularGlobals(myProject)

        EnableForm()
        ' As in ShowNewDialog, EnableForm must run before UKBRWizField is used. The list selection
        ' that follows may not initialise page 0 by itself, so the page is initialised explicitly.
        tpdxWizField.InitModel(myProject.Building.TPDxSource)
        PopulateFileList()
        lstPages.SelectedIndex = 0
        UKBRWizField.InitialisePage(UKBRWizard.Pages(UKBRWizard.PageIndex))

        ' Three exclusive refresh paths follow. The first evolves the source TBD with the stored
        ' weather name. The second re-imports every source TBD when the project asks for it or in
        ' automated tests. The third compares file times and asks the user through CheckUpdated.
        ' Both automatic paths reset DoReImport, so the next open does not repeat them.
        If skipUpdateCheck Then
            UKBRWizField.EvolveSourceTBD(myProject, evo.WeatherName)
            myProject.DoReImport = False
        ElseIf myProject.DoReImport OrElse AutomatedTest Then
            UKBRWizField.UpdateSourceTBDs(myProject)
            myProject.DoReImport = False
        Else
            CheckUpdated()
        End If

        ' Runs made before the conversion are removed from the project's list. Their folders are
        ' not touched here.
        If doEvolution Then
            myProject.Runs.Clear()
        End If

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the wait cursor around the save. A project must be open.
    ''' </summary>
    Private Sub SaveProject()
        Cursor.Current = Cursors.WaitCursor
        myProject.SaveProject(True)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Walks the source sets in order and stops at the first one for which an update is chosen;
    ''' UpdateSourceTBDs is then called once with the whole project. A set whose source TBD is
    ''' missing only gets a warning, and the walk moves on to the next set.
    ''' </summary>
    Public Sub CheckUpdated()
        For Each ss As SourceSet In myProject.Building.SourceSets
            Dim update As Boolean = False
            If IO.File.Exists(ss.SourceTBD.FilePath) Then
                ' Any difference between the file's write time and the time stored in the project
                ' counts as a change, even one second either way. In automated test mode the
                ' answer is taken as Yes without a prompt.
                If IO.File.GetLastWriteTime(ss.SourceTBD.FilePath) <> ss.SourceTBD.LastModified Then
                    If AutomatedTest Then
                        update = True
                    Else
                        Dim msgResult As MsgBoxResult =
                            MsgBox("Source TBD """ & ss.SourceTBD.FileName & """ has changed. Update source TBD file?",
                                   MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
                        If msgResult = MsgBoxResult.Yes Then
                            update = True
                        End If
                    End If
                End If

                ' The PCM file is only examined when the source TBD has not already triggered an
                ' update and a PCM path is stored; an empty path means the set has no PCM source.
                ' This prompt is shown even in automated test mode.
                If update = False AndAlso ss.PCMSourceTBD.FilePath <> "" Then
                    If IO.File.Exists(ss.PCMSourceTBD.FilePath) Then
                        If IO.File.GetLastWriteTime(ss.PCMSourceTBD.FilePath) <> ss.PCMSourceTBD.LastModified Then
                            Dim msgResult As MsgBoxResult =
                            MsgBox("PCM Source TBD """ & ss.PCMSourceTBD.FileName & """ has changed. Update source TBD files?",
                                   MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
                            If msgResult = MsgBoxResult.Yes Then
                                update = True
                            End If
                        End If
                    Else
                        MsgBox("The PCM source TBD file path is invalid: """ & ss.PCMSourceTBD.FilePath &
                               """" & vbNewLine & vbNewLine &
                               "The TBD file has been moved or deleted." & vbNewLine & vbNewLine &
                               "Please replace the PCM source TBD file.",
                               MsgBoxStyle.Exclamation)
                    End If
                End If

                ' A missing T3D is offered as a reason to update. If the user declines, only a
                ' warning follows and update stays False for this set.
                If update = False AndAlso IO.File.Exists(ss.SourceT3D.FilePath) = False Then
                    Dim msgResult As MsgBoxResult =
                    MsgBox("The Source T3D file path is invalid. Update source TBD file?",
                           MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
                    If msgResult = MsgBoxResult.Yes Then
                        update = True
                    Else
                        MsgBox("T3D file invalid. Please re-export source T3D into source TBD.", MsgBoxStyle.Exclamation)
                    End If
                End If

                ' Exit For ends the walk, so once an update has started, later sets are neither
                ' checked nor warned about.
                If update Then
                    UKBRWizField.UpdateSourceTBDs(myProject)
                    Exit For
                End If
            Else
                MsgBox("The source TBD file path is invalid: """ & ss.SourceTBD.FilePath & """" & vbNewLine & vbNewLine &
                       "The TBD file has been moved or deleted." & vbNewLine & vbNewLine &
                       "Please replace the source TBD file.",
                       MsgBoxStyle.Exclamation)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Rebuilds the tree after saving, so the root node shows the saved file's relative path
    ''' instead of Unsaved File.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        Dim s As String = myProject.ProjectFile.FilePath
        SaveProject()

        PopulateFileList()
    End Sub


    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Asks once whether to save. No closes without saving, while Cancel keeps both the window and
    ''' the project open. Yes and No both go on to close the project.
    ''' </summary>
    Private Sub ClosefrmMain_Event(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        e.Cancel = False ' Mono comes in cancelled by the wizard's empty hidden boxes; only this handler's Cancel keeps the window
        If Not myProject Is Nothing Then
            ' OkCancel (1) Or YesNoCancel (3) gives 3, so the box shows Yes, No and Cancel. The
            ' MsgBoxResult is cast to DialogResult, and Yes and Cancel have the same values in
            ' both enumerations, so the cases match.
            Select Case CType(MsgBox("Save changes to project before closing?", MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question), DialogResult)
                Case Windows.Forms.DialogResult.Yes
                    SaveProject()
                Case Windows.Forms.DialogResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
            myProject.CloseProject()
        End If
    End Sub

#End Region

#Region " Form events "

    ''' <summary>
    ''' Registers the file association, stops the application when either of two flags in the
    ''' machine registry is set, then handles the command-line arguments.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Points .tplp2021 files at a file type whose open command runs this executable with
            ' the file as a quoted argument, and whose icon is the executable's icon at index 1.
            ' Writing to HKEY_CLASSES_ROOT can fail without the needed rights; any failure is
            ' ignored and start-up goes on.
            My.Computer.Registry.ClassesRoot.CreateSubKey(".tplp2021").SetValue("", "tplp2021.project", RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey("tplp2021.project\shell\open\command").SetValue("",
                                                                                                      Application.ExecutablePath _
                                                                                                      + " ""%l"" ",
                                                                                                      RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey("tplp2021.project\DefaultIcon").SetValue("",
                                                                                               Application.ExecutablePath &
                                                                                               ",1")
        Catch ex As Exception
        End Try

        Dim bArch As Boolean = False
        Dim bDayLight As Boolean = False
        ' Arch takes precedence: Daylight is only read when Arch is zero or missing. A missing key
        ' leaves both flags False.
        Dim tasKey As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\EDSL\TasManager")
        If tasKey IsNot Nothing Then
            If tasKey.GetValue("Arch", 0) <> 0 Then
                bArch = True
            Else
                If tasKey.GetValue("Daylight", 0) <> 0 Then
                    bDayLight = True
                End If
            End If
            tasKey.Close()
        End If

        If bArch Then
            MsgBox("This application is not available in Ecobim", , "")
            Application.Exit()
        ElseIf bDayLight Then
            MsgBox("This application is not available in Tas Daylight", , "")
            Application.Exit()
        End If

        ' Starts in the no-project layout. Arguments are handled in order, so several paths open
        ' one after another and the last one stays open. The /dev argument shows the developer
        ' menu and loads the stored SkipFlowSizing state.
        Me.spltMain.Panel1Collapsed = True
        SaveToolStripMenuItem.Enabled = False
        If My.Application.CommandLineArgs.Count <> 0 Then
            For Each sArg As String In My.Application.CommandLineArgs
                If sArg = "/dev" Then
                    Me.DevSettingsToolStripMenuItem.Visible = True
                    SkipFlowSizingToolStripMenuItem.Checked = CBool(Application.UserAppDataRegistry.GetValue("SkipFlowSizing", False))
                Else
                    OpenProject(sArg)
                End If
            Next
        End If


    End Sub

#End Region

    ''' <summary>
    ''' Lists the wizard pages by title in page order, so a list index equals a wizard page index.
    ''' The step-change handler relies on this.
    ''' </summary>
    Public Sub PopulatePageList()
        lstPages.Items.Clear()
        For Each page As EDSL.Controls.Wizard.WizardPageBase In UKBRWizard.Pages
            lstPages.Items.Add(page.Title)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the whole file tree from the project. It adds a root for the project file, Source
    ''' Files with one folder per source set, and Runs with one folder per run holding TBD, TSD and
    ''' TPD files and report groups. Each node's Tag carries the FileDetails, Run or run list that
    ''' the click and menu handlers act on.
    ''' </summary>
    Public Sub PopulateFileList()
        Dim root As Node
        Dim tmpNode As Node


        Dim tmpFileNode As FileNode
        Dim tmpString As String

        'add project file to root of tree
        fileModelField.Nodes.Clear()
        root = New Node
        tmpString = ""
        ' A project without a file name shows Unsaved File. Otherwise the path is shown relative
        ' to the project directory.
        If myProject.ProjectFile.FileName = "" Then
            tmpString = "Unsaved File"
        Else
            tmpString = FileDetails.GetRelativePath(myProject.ProjectFile.FilePath, FileDetails.ProjectDirectory)
        End If
        root.Text = tmpString
        root.Image = imgList.Images("tplp")
        fileModelField.Nodes.Add(root)

        'source files node
        Dim sourceNode As Node = New Node
        sourceNode.Text = "Source Files"
        sourceNode.Image = imgList.Images("folder")
        fileModelField.Nodes.Add(sourceNode)

        'runs folder
        Dim runsFolder As New Node
        runsFolder.Text = "Runs"
        ' Tagging the Runs folder with the project's run list is what lets the context menu and
        ' the Delete and Clear handlers treat a click on it as covering all runs.
        runsFolder.Tag = myProject.Runs
        runsFolder.Image = imgList.Images("folder")

        fileModelField.Nodes.Add(runsFolder)

        Dim namedSSNode As Boolean = (myProject.Building.SourceSets.Count > 1)

        ' Source sets are numbered from 1 in the tree, so the first set, at index 0 in the list,
        ' appears as Source Set (1).
        For ndx As Integer = 1 To myProject.Building.SourceSets.Count
            Dim ss As SourceSet = myProject.Building.SourceSets(ndx - 1)

            'Add setNode
            Dim setNode As Node = New Node
            setNode.Text = "Source Set (" & ndx.ToString & ")"
            setNode.Image = imgList.Images("folder")
            sourceNode.Nodes.Add(setNode)


            'Actual Source sub-folder
            Dim actualSources As New Node
            actualSources.Text = "Actual Source Files"
            actualSources.Image = imgList.Images("folder")
            setNode.Nodes.Add(actualSources)

            Dim tmpNameNodeT3D As FileNode
            If Not ss.SourceT3D Is Nothing Then
                tmpNameNodeT3D = New FileNode
                tmpNameNodeT3D.Text = ss.SourceT3D.FileName
                tmpNameNodeT3D.Image = imgList.Images("t3d")
                tmpNameNodeT3D.Modified = ss.SourceT3D.LastModified
                tmpNameNodeT3D.Tag = ss.SourceT3D
                actualSources.Nodes.Add(tmpNameNodeT3D)
            End If

            Dim tmpNameNodeTBD As FileNode

            If Not ss.SourceTBD Is Nothing Then
                tmpNameNodeTBD = New FileNode
                tmpNameNodeTBD.Text = ss.SourceTBD.FileName
                tmpNameNodeTBD.Image = imgList.Images("tbd")
                tmpNameNodeTBD.Modified = ss.SourceTBD.LastModified
                tmpNameNodeTBD.Tag = ss.SourceTBD
                actualSources.Nodes.Add(tmpNameNodeTBD)
            End If

            'notional source sub-folder
            Dim notionalSources As New Node
            notionalSources.Text = "Notional Source Files"
            notionalSources.Image = imgList.Images("folder")
            setNode.Nodes.Add(notionalSources)

            Dim tmpNameNodeNotionalT3D As FileNode
            If Not ss.NotionalT3D Is Nothing Then
                tmpNameNodeNotionalT3D = New FileNode
                tmpNameNodeNotionalT3D.Text = ss.NotionalT3D.FileName
                tmpNameNodeNotionalT3D.Image = imgList.Images("t3d")
                tmpNameNodeNotionalT3D.Modified = ss.NotionalT3D.LastModified
                tmpNameNodeNotionalT3D.Tag = ss.NotionalT3D
                notionalSources.Nodes.Add(tmpNameNodeNotionalT3D)
            End If

            Dim tmpNameNodeNotionalTBD As FileNode

            If Not ss.NotionalTBD Is Nothing Then
                tmpNameNodeNotionalTBD = New FileNode
                tmpNameNodeNotionalTBD.Text = ss.NotionalTBD.FileName
                tmpNameNodeNotionalTBD.Image = imgList.Images("tbd")
                tmpNameNodeNotionalTBD.Modified = ss.NotionalTBD.LastModified
                tmpNameNodeNotionalTBD.Tag = ss.NotionalTBD
                notionalSources.Nodes.Add(tmpNameNodeNotionalTBD)
            End If

            ' Missing PCM details are replaced, on the project itself, by an empty FileDetails, so
            ' that later code such as CheckUpdated can read FilePath. The PCM folder is only added
            ' when a path is stored.
            If ss.PCMSourceTBD Is Nothing Then
                ss.PCMSourceTBD = New FileDetails
            End If


            If ss.PCMSourceTBD.FilePath <> "" Then
                Dim pcmSources As New Node
                pcmSources.Text = "PCM Source Files"
                pcmSources.Image = imgList.Images("folder")
                setNode.Nodes.Add(pcmSources)

                Dim pcmSourceFN As New FileNode
                pcmSourceFN.Text = ss.PCMSourceTBD.FileName
                pcmSourceFN.Image = imgList.Images("tbd")
                pcmSourceFN.Modified = ss.PCMSourceTBD.LastModified
                pcmSourceFN.Tag = ss.PCMSourceTBD
                pcmSources.Nodes.Add(pcmSourceFN)
            End If

        Next

        ' Each run node is a plain Node tagged with its Run. The Delete, Clear and Copy handlers
        ' test for exactly that type, so the FileNode entries under a run do not qualify.
        For Each runItem As Run In myProject.Runs
            'add a node to the runs folder for each run
            tmpNode = New Node
            tmpNode.Image = imgList.Images("folder")
            tmpNode.Text = runItem.RunDirectory
            tmpNode.Tag = runItem
            runsFolder.Nodes.Add(tmpNode)

            'now add folders for each of the file types
            Dim ndkind As New Node
            ndkind.Image = imgList.Images("folder")
            ndkind.Text = "TBDs"
            tmpNode.Nodes.Add(ndkind)
            Dim tsdkind As New Node
            tsdkind.Image = imgList.Images("folder")
            tsdkind.Text = "TSDs"
            tmpNode.Nodes.Add(tsdkind)
            Dim tpdkind As New Node
            tpdkind.Image = imgList.Images("folder")
            tpdkind.Text = "TPDs"
            tmpNode.Nodes.Add(tpdkind)

            Dim tmpReportNode As FileNode = New FileNode
            tmpReportNode.Image = imgList.Images("folder")
            tmpReportNode.Text = "Reports"
            tmpReportNode.Tag = runItem
            tmpNode.Nodes.Add(tmpReportNode)

            ' The TBD and TSD files of the actual, notional and reference sets all go into the
            ' same TBDs and TSDs folders, in that order. A TPD is listed only when its file name
            ' is set.
            For Each bldg As BuildingSet In runItem.ActualFileSet.BuildingSet
                Dim NdChildN As FileNode = New FileNode
                NdChildN.Text = bldg.TBDFile.FileName
                NdChildN.Image = imgList.Images("tbd")
                NdChildN.Modified = bldg.TBDFile.LastModified
                NdChildN.Tag = bldg.TBDFile
                ndkind.Nodes.Add(NdChildN)

                For Each tsdFile As FileDetails In bldg.TSDFiles
                    Dim sdNode As FileNode = New FileNode
                    sdNode.Text = tsdFile.FileName
                    sdNode.Image = imgList.Images("tsd")
                    sdNode.Modified = tsdFile.LastModified
                    sdNode.Tag = tsdFile
                    tsdkind.Nodes.Add(sdNode)
                Next
            Next
            If runItem.ActualFileSet.TPDFile.FileName <> "" Then
                Dim td As FileNode = New FileNode
                td.Text = runItem.ActualFileSet.TPDFile.FileName
                td.Image = imgList.Images("tpd")
                td.Modified = runItem.ActualFileSet.TPDFile.LastModified
                td.Tag = runItem.ActualFileSet.TPDFile
                tpdkind.Nodes.Add(td)
            End If


            For Each bldg As BuildingSet In runItem.NotionalFileSet.BuildingSet
                Dim NdChildN As FileNode = New FileNode
                NdChildN.Text = bldg.TBDFile.FileName
                NdChildN.Image = imgList.Images("tbd")
                NdChildN.Modified = bldg.TBDFile.LastModified
                NdChildN.Tag = bldg.TBDFile
                ndkind.Nodes.Add(NdChildN)

                For Each tsdFile As FileDetails In bldg.TSDFiles
                    Dim sdNode As FileNode = New FileNode
                    sdNode.Text = tsdFile.FileName
                    sdNode.Image = imgList.Images("tsd")
                    sdNode.Modified = tsdFile.LastModified
                    sdNode.Tag = tsdFile
                    tsdkind.Nodes.Add(sdNode)

                Next
            Next
            If runItem.NotionalFileSet.TPDFile.FileName <> "" Then
                Dim td As FileNode = New FileNode
                td.Text = runItem.NotionalFileSet.TPDFile.FileName
                td.Image = imgList.Images("tpd")
                td.Modified = runItem.NotionalFileSet.TPDFile.LastModified
                td.Tag = runItem.NotionalFileSet.TPDFile
                tpdkind.Nodes.Add(td)
            End If

            For Each bldg As BuildingSet In runItem.ReferenceFileSet.BuildingSet
                Dim NdChildN As FileNode = New FileNode
                NdChildN.Text = bldg.TBDFile.FileName
                NdChildN.Image = imgList.Images("tbd")
                NdChildN.Modified = bldg.TBDFile.LastModified
                NdChildN.Tag = bldg.TBDFile
                ndkind.Nodes.Add(NdChildN)
                For Each tsdFile As FileDetails In bldg.TSDFiles
                    Dim sdNode As FileNode = New FileNode
                    sdNode.Text = tsdFile.FileName
                    sdNode.Image = imgList.Images("tsd")
                    sdNode.Modified = tsdFile.LastModified
                    sdNode.Tag = tsdFile
                    tsdkind.Nodes.Add(sdNode)
                Next
            Next
            If runItem.ReferenceFileSet.TPDFile.FileName <> "" Then
                Dim td As FileNode = New FileNode
                td.Text = runItem.ReferenceFileSet.TPDFile.FileName
                td.Image = imgList.Images("tpd")
                td.Modified = runItem.ReferenceFileSet.TPDFile.LastModified
                td.Tag = runItem.ReferenceFileSet.TPDFile
                tpdkind.Nodes.Add(td)
            End If

            Dim hasActual As Boolean = False
            Dim hasNotional As Boolean = False
            Dim hasReference As Boolean = False

            ' A report group is added only for a file set that has a ResultSet. The number passed
            ' to AddSeperateBuildingReports (1, 2 or 3) becomes every entry's building code, and a
            ' click hands it to ReportView.Initialise.
            If Not runItem.ActualFileSet.ResultSet Is Nothing Then
                hasActual = True

                Dim ActualNode As FileNode = New FileNode
                ActualNode.Text = "Actual Building Reports"
                ActualNode.Image = imgList.Images("reports")
                ActualNode.Tag = runItem
                tmpReportNode.Nodes.Add(ActualNode)

                AddSeperateBuildingReports(runItem, ActualNode, 1)

                ' This entry exists only in the actual group. Its codes take FileNodeLeftClick's
                ' Case Else path to the report panel.
                ActualNode.Nodes.Add(New FileNode("Renewables Breakdown", imgList.Images("report"), 40, 1, runItem))

            End If

            If Not runItem.NotionalFileSet.ResultSet Is Nothing Then
                hasNotional = True

                Dim NotionalNode As FileNode = New FileNode
                NotionalNode.Text = "Notional Building Reports"
                NotionalNode.Image = imgList.Images("reports")
                NotionalNode.Tag = runItem
                tmpReportNode.Nodes.Add(NotionalNode)

                AddSeperateBuildingReports(runItem, NotionalNode, 2)


            End If


            If Not runItem.ReferenceFileSet.ResultSet Is Nothing Then
                hasReference = True

                Dim ReferenceNode As FileNode = New FileNode
                ReferenceNode.Text = "Reference Building Reports"
                ReferenceNode.Image = imgList.Images("reports")
                ReferenceNode.Tag = runItem
                tmpReportNode.Nodes.Add(ReferenceNode)

                AddSeperateBuildingReports(runItem, ReferenceNode, 3)
            End If


            ' Combined reports need both actual and notional results; the reference set only
            ' changes the group's title. For example, actual and notional present with reference
            ' missing gives Part L Reports.
            If hasActual And hasNotional Then
                Dim CS_Node As FileNode = New FileNode

                If hasReference Then
                    CS_Node.Text = "Part L & EPC Reports"
                Else
                    CS_Node.Text = "Part L Reports"
                End If

                CS_Node.Image = imgList.Images("reports")
                CS_Node.Tag = runItem

                tmpReportNode.Nodes.Add(CS_Node)

                ' Combined entries carry building code 4. The Comparison Report entry carries 99,
                ' so FileNodeLeftClick opens it as a workbook from the run's Reports folder
                ' instead of sending it to the report panel.
                CS_Node.Nodes.Add(New FileNode("Category Usage", imgList.Images("report"), 1, 4, runItem))
                CS_Node.Nodes.Add(New FileNode("Comparison Report", imgList.Images("xlsx"), 99, 4, runItem))
                CS_Node.Nodes.Add(New FileNode("Fuel Usage", imgList.Images("report"), 2, 4, runItem))
                CS_Node.Nodes.Add(New FileNode("CO2 Emissions", imgList.Images("report"), 3, 4, runItem))
                CS_Node.Nodes.Add(New FileNode("Primary Energy", imgList.Images("report"), 8, 4, runItem))
                CS_Node.Nodes.Add(New FileNode("Tabular Results", imgList.Images("report"), 6, 4, runItem))

                ' The document folder uses report code 0, which FileNodeLeftClick ignores. Each
                ' document node below is added only if its file exists when the tree is built, so
                ' a rebuild is needed to pick up files written later. Codes 10 to 21 each map to
                ' one ResultSet path in FileNodeLeftClick.
                Dim BRUKLNode As FileNode = New FileNode
                BRUKLNode.Text = "BRUKL Documents"
                BRUKLNode.Image = imgList.Images("reports")
                BRUKLNode.ReportType = 0
                BRUKLNode.BuildingType = 4
                BRUKLNode.Tag = runItem
                tmpReportNode.Nodes.Add(BRUKLNode)

                If File.Exists(runItem.ActualFileSet.ResultSet.BRUKLPDF.FilePath) Then
                    Dim BRUKLPDF_Node As FileNode = New FileNode
                    BRUKLPDF_Node.Text = "BRUKL"
                    BRUKLPDF_Node.Image = imgList.Images("pdf")
                    BRUKLPDF_Node.ReportType = 10
                    BRUKLPDF_Node.Tag = runItem
                    BRUKLNode.Nodes.Add(BRUKLPDF_Node)
                End If

                If (File.Exists(runItem.ActualFileSet.ResultSet.BRUKL2.FilePath)) Then
                    Dim BRUKL2_Node As FileNode = New FileNode
                    BRUKL2_Node.Text = "BRUKL Additional"
                    BRUKL2_Node.Image = imgList.Images("pdf")
                    BRUKL2_Node.ReportType = 13
                    BRUKL2_Node.Tag = runItem
                    BRUKLNode.Nodes.Add(BRUKL2_Node)

                End If

                If File.Exists(runItem.ActualFileSet.ResultSet.BRUKLERR.FilePath) Then
                    Dim BRUKLERR_Node As FileNode = New FileNode
                    BRUKLERR_Node.Text = "BRUKL ERR"
                    BRUKLERR_Node.Image = imgList.Images("txt")
                    BRUKLERR_Node.ReportType = 11
                    BRUKLERR_Node.Tag = runItem
                    BRUKLNode.Nodes.Add(BRUKLERR_Node)
                End If

                If File.Exists(runItem.ActualFileSet.ResultSet.BRUKLLOG.FilePath) Then
                    Dim BRUKLLOG_Node As FileNode = New FileNode
                    BRUKLLOG_Node.Text = "BRUKL LOG"
                    BRUKLLOG_Node.Image = imgList.Images("txt")
                    BRUKLLOG_Node.ReportType = 12
                    BRUKLLOG_Node.Tag = runItem
                    BRUKLNode.Nodes.Add(BRUKLLOG_Node)
                End If

                If File.Exists(runItem.ActualFileSet.ResultSet.EquivalentSFPFile.FilePath) Then
                    Dim EquivalentSFPFile As FileNode = New FileNode
                    EquivalentSFPFile.Text = "Equivalent SFP"
                    EquivalentSFPFile.Image = imgList.Images("csv")
                    EquivalentSFPFile.ReportType = 21
                    EquivalentSFPFile.Tag = runItem
                    BRUKLNode.Nodes.Add(EquivalentSFPFile)
                End If

            End If

            ' Same condition as the BRUKL block. The EPC folder is added whenever actual and
            ' notional results exist, even if none of its files are present.
            If hasActual And hasNotional Then
                Dim EPCNode As FileNode = New FileNode
                EPCNode.Text = "EPC Documents"
                EPCNode.Image = imgList.Images("reports")
                EPCNode.Tag = runItem
                tmpReportNode.Nodes.Add(EPCNode)

                If File.Exists(runItem.ActualFileSet.ResultSet.EPCPDF.FilePath) Then
                    Dim EPCPDF_Node As FileNode = New FileNode
                    EPCPDF_Node.Text = "EPC"
                    EPCPDF_Node.Image = imgList.Images("pdf")
                    EPCPDF_Node.ReportType = 15
                    EPCPDF_Node.Tag = runItem
                    EPCNode.Nodes.Add(EPCPDF_Node)
                End If

                If File.Exists(runItem.ActualFileSet.ResultSet.EPCEPCWPDF.FilePath) Then
                    Dim EPCPDF_Node As FileNode = New FileNode
                    EPCPDF_Node.Text = "EPC (Welsh)"
                    EPCPDF_Node.Image = imgList.Images("pdf")
                    EPCPDF_Node.ReportType = 20
                    EPCPDF_Node.Tag = runItem
                    EPCNode.Nodes.Add(EPCPDF_Node)
                End If

                If File.Exists(runItem.ActualFileSet.ResultSet.EPCERR.FilePath) Then
                    Dim EPCERR_Node As FileNode = New FileNode
                    EPCERR_Node.Text = "EPC ERR"
                    EPCERR_Node.Image = imgList.Images("txt")
                    EPCERR_Node.ReportType = 16
                    EPCERR_Node.Tag = runItem
                    EPCNode.Nodes.Add(EPCERR_Node)
                End If

                If File.Exists(runItem.ActualFileSet.ResultSet.EPCLOG.FilePath) Then
                    Dim EPCLOG_Node As FileNode = New FileNode
                    EPCLOG_Node.Text = "EPC LOG"
                    EPCLOG_Node.Image = imgList.Images("txt")
                    EPCLOG_Node.ReportType = 17
                    EPCLOG_Node.Tag = runItem
                    EPCNode.Nodes.Add(EPCLOG_Node)
                End If

                If File.Exists(runItem.ActualFileSet.ResultSet.EPCRECPDF.FilePath) Then
                    Dim EPCRECPDF_Node As FileNode = New FileNode
                    EPCRECPDF_Node.Text = "Recommendations"
                    EPCRECPDF_Node.Image = imgList.Images("pdf")
                    EPCRECPDF_Node.ReportType = 18
                    EPCRECPDF_Node.Tag = runItem
                    EPCNode.Nodes.Add(EPCRECPDF_Node)
                End If
            End If
        Next
        ' The model is assigned only after every node has been built.
        tvwFiles.Model = fileModelField

    End Sub

    ''' <summary>
    ''' Adds the twelve per-building report entries to the given group in a fixed order. All are
    ''' tagged with the run and share the building code passed in.
    ''' </summary>
    Private Sub AddSeperateBuildingReports(ByVal _run As Run, ByVal parentNode As FileNode, ByVal buildingInt As Integer)

        parentNode.Nodes.Add(New FileNode("Category Usage", imgList.Images("report"), 1, buildingInt, _run))
        parentNode.Nodes.Add(New FileNode("Fuel Usage", imgList.Images("report"), 2, buildingInt, _run))
        parentNode.Nodes.Add(New FileNode("Annual Demand", imgList.Images("report"), 3, buildingInt, _run))
        parentNode.Nodes.Add(New FileNode("Annual Consumption", imgList.Images("report"), 4, buildingInt, _run))
        parentNode.Nodes.Add(New FileNode("Annual CO2 Emissions", imgList.Images("report"), 9, buildingInt, _run))
        parentNode.Nodes.Add(New FileNode("Annual Primary Energy", imgList.Images("report"), 50, buildingInt, _run))
        parentNode.Nodes.Add(New FileNode("Monthly Demand", imgList.Images("report"), 5, buildingInt, _run))
        parentNode.Nodes.Add(New FileNode("Monthly Consumption", imgList.Images("report"), 6, buildingInt, _run))
        parentNode.Nodes.Add(New FileNode("Monthly CO2 Emissions", imgList.Images("report"), 51, buildingInt, _run))
        parentNode.Nodes.Add(New FileNode("Monthly Primary Energy", imgList.Images("report"), 52, buildingInt, _run))
        parentNode.Nodes.Add(New FileNode("Hourly Demand", imgList.Images("report"), 7, buildingInt, _run))
        parentNode.Nodes.Add(New FileNode("Hourly Consumption", imgList.Images("report"), 8, buildingInt, _run))

    End Sub

    ''' <summary>
    ''' Index of the wizard page the step list last accepted; it is -1 until EnableForm copies the
    ''' wizard's page into it. The step handler compares each new selection with this value.
    ''' </summary>
    Private oldIndex As Integer = -1

    ''' <summary>
    ''' Moving back jumps straight to the chosen page. Moving forward validates every page from the
    ''' current one up to the one before the target, and refuses the move if any of them fails.
    ''' </summary>
    Private Sub lstPages_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPages.SelectedValueChanged
        Try


            ' If the report panel is showing, the wizard is put back first, so a click in the step
            ' list always returns to the wizard.
            If Not spltMain.Panel2.Controls(0) Is UKBRWizard Then
                SetMainView(ViewType.Wizard)
            End If

            If lstPages.SelectedItems.Count = 0 Then Exit Sub
            Dim n As Integer = lstPages.SelectedIndex()
            ' Equal indexes exit at once. This also ends the re-entry that happens when a refused
            ' move sets SelectedIndex back to oldIndex.
            If n = oldIndex Then Exit Sub
            If n < oldIndex Then
                UKBRWizard.PageIndex = n


                UKBRWizField.InitialisePage(UKBRWizard.Pages(UKBRWizard.PageIndex))
                oldIndex = n

            Else
                ' For example, oldIndex 2 with target 5 validates pages 2, 3 and 4. If page 3
                ' fails, i stays at 3 and the loop ends; the list is set back to 2 and the wizard
                ' stays on page 2.
                Dim i As Integer
                i = oldIndex
                Dim validated As Boolean = True

                While i < n And validated
                    ' Pages that match WizardPageBase10, or TPDx host pages 4 to 10, are
                    ' initialised before they are validated. Or does not short-circuit, so every
                    ' comparison is evaluated, and each TPDXWizard read calls GetWizardPages
                    ' again.
                    If UKBRWizard.Pages(i) Is UKBRWizField.WizardPageBase10 _
                        Or UKBRWizard.Pages(i) Is TPDXWizard.Item(4) _
                        Or UKBRWizard.Pages(i) Is TPDXWizard.Item(5) _
                        Or UKBRWizard.Pages(i) Is TPDXWizard.Item(6) _
                        Or UKBRWizard.Pages(i) Is TPDXWizard.Item(7) _
                        Or UKBRWizard.Pages(i) Is TPDXWizard.Item(8) _
                        Or UKBRWizard.Pages(i) Is TPDXWizard.Item(9) _
                        Or UKBRWizard.Pages(i) Is TPDXWizard.Item(10) Then
                        UKBRWizField.InitialisePage(UKBRWizard.Pages(i))
                    End If

                    validated = UKBRWizField.ValidatePage(UKBRWizard.Pages(i))
                    If validated Then
                        i += 1
                    End If
                End While
                If validated Then
                    UKBRWizard.PageIndex = n
                    UKBRWizField.InitialisePage(UKBRWizard.Pages(UKBRWizard.PageIndex))
                    oldIndex = n

                Else
                    ' Setting SelectedIndex raises this handler again with n equal to oldIndex,
                    ' and that call exits at once.
                    lstPages.SelectedIndex = oldIndex
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
            ' On any exception the message is shown, and both oldIndex and the list are set to the
            ' page the wizard is actually on.
            oldIndex = UKBRWizard.PageIndex
            lstPages.SelectedIndex = oldIndex
        End Try
    End Sub

    ''' <summary>
    ''' Disables the step list, the file toolbar, the tree and the main menu. UnlockControls
    ''' re-enables exactly the same four controls, so the two must be called in pairs.
    ''' </summary>
    Public Sub LockControls()
        lstPages.Enabled = False
        tsFiles.Enabled = False
        tvwFiles.Enabled = False
        MenuStrip1.Enabled = False
    End Sub

    Public Sub UnlockControls()
        lstPages.Enabled = True
        tsFiles.Enabled = True
        tvwFiles.Enabled = True
        MenuStrip1.Enabled = True
    End Sub


    Private Sub tsExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExpand.Click
        tvwFiles.ExpandAll()


    End Sub

    Private Sub tsCollapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCollapse.Click
        tvwFiles.CollapseAll()
    End Sub

    Private Sub tsRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsRefresh.Click
        ' Only repaints the tree; it does not rebuild the model. New or removed files appear only
        ' after PopulateFileList.
        tvwFiles.Refresh()
    End Sub

    Private Sub tsVerifyPaths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsVerifyPaths.Click


    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Dim frmOptionsField As frmOptions
        frmOptionsField = New frmOptions
        frmOptionsField.ShowDialog()
    End Sub

    ''' <summary>
    ''' Double-clicking a file entry opens it with the program registered for its type. If
    ''' IsFileOpen reports the file in use, nothing happens. Only a node whose type is exactly
    ''' FileNode, with a tag that is exactly FileDetails, qualifies.
    ''' </summary>
    Private Sub tvwFiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwFiles.DoubleClick
        Dim selTag As Object = Nothing
        Dim selNode As TreeNodeAdv = Nothing

        selNode = tvwFiles.SelectedNode

        If Not selNode Is Nothing Then
            selTag = selNode.Tag

            If selTag.GetType Is GetType(FileNode) Then
                selTag = selTag.Tag


                If Not selTag Is Nothing AndAlso selTag.GetType Is GetType(FileDetails) Then
                    Dim fdn As FileDetails = CType(selTag, FileDetails)

                    If Not EDSL.Controls.FileAccess.IsFileOpen(fdn.FilePath) Then
                        Process.Start(fdn.FilePath)


                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the tree's context menu for a right-clicked node and decides which items appear.
    ''' Visibility is reset at the start because the report-folder branch hides the run commands.
    ''' </summary>
    Private Sub ShowContextMenu(ByVal tnode As TreeNodeAdv)

        ExportAllToPdfToolStripMenuItem.Visible = False
        ExportAllToExcelToolStripMenuItem.Visible = False
        CopyRunToolStripMenuItem.Visible = True
        ToolStripMenuItem3.Visible = True
        ClearRunsToolStripMenuItem.Visible = True
        DeleteToolStripMenuItem.Visible = True

        ' The tree node's Tag holds the model Node built in PopulateFileList. That Node's own Tag
        ' is the Run, the run list or the file data.
        Dim tagNode As Node = CType(tnode.Tag, Node)

        If Not tagNode.Tag Is Nothing Then
            If tagNode.Tag.GetType Is GetType(Run) Then
                ' Right-clicking anything tagged with a run also makes that run the project's
                ' current run, even when no menu is shown.
                myProject.CurrentRun = CType(tagNode.Tag, Run)

                If tagNode.GetType Is GetType(FileNode) Then
                    ' Leaf entries and the two document folders show no menu. Other report
                    ' folders, such as Reports and the building groups, show only the two export
                    ' commands.
                    If tagNode.Nodes.Count = 0 Or tagNode.Text.Contains("Documents") Then
                        Exit Sub
                    End If
                    CopyRunToolStripMenuItem.Visible = False
                    ToolStripMenuItem3.Visible = False
                    ClearRunsToolStripMenuItem.Visible = False
                    DeleteToolStripMenuItem.Visible = False
                    ExportAllToPdfToolStripMenuItem.Visible = True
                    ExportAllToExcelToolStripMenuItem.Visible = True
                    Me.ContextMenuStrip1.Show(New Point(Cursor.Position.X, Cursor.Position.Y))

                Else
                    ' Copy is re-enabled for each run folder because the Runs folder branch
                    ' disables it and nothing else turns it back on.
                    CopyRunToolStripMenuItem.Enabled = True
                    Me.ContextMenuStrip1.Show(New Point(Cursor.Position.X, Cursor.Position.Y))
                End If
            End If

            ' The Runs folder shows the run commands with Copy disabled, since copying works on a
            ' single run only.
            If tagNode.Tag.GetType Is GetType(Collection(Of Run)) Then
                CopyRunToolStripMenuItem.Enabled = False
                Me.ContextMenuStrip1.Show(New Point(Cursor.Position.X, Cursor.Position.Y))
            End If
        End If
    End Sub

    Private Sub tvwFiles_NodeMouseClick(ByVal sender As Object, ByVal e As EDSL.Controls.Tree.TreeNodeAdvMouseEventArgs) Handles tvwFiles.NodeMouseClick
        If e.Button = MouseButtons.Left Then
            FileNodeLeftClick(sender, e)
        End If

        If e.Button = MouseButtons.Right Then
            ShowContextMenu(e.Node)
        End If
    End Sub

    ''' <summary>
    ''' Acts on a left-clicked FileNode according to its report code. Code 0 does nothing, 99 opens
    ''' the comparison workbook, and 10 to 21 each open one result document of the actual set with
    ''' the shell; any other code shows the report panel. Any exception is shown as a message.
    ''' </summary>
    Private Sub FileNodeLeftClick(ByVal sender As Object, ByVal e As EDSL.Controls.Tree.TreeNodeAdvMouseEventArgs)
        Try
            If e.Node.Tag.GetType().Name <> "FileNode" Then Exit Sub

            Dim fl As FileNode = CType(e.Node.Tag, FileNode)

            Select Case fl.ReportType
                Case 0

                Case 99
                    ' For example, a run folder C:\Proj\Run1 gives
                    ' C:\Proj\Run1\Reports\ComparisonReport.xlsx. The file must already exist;
                    ' otherwise the user is told to simulate again.
                    Dim s As String = CType(fl.Tag, Run).RunDirectory & "\Reports\" & "ComparisonReport.xlsx"

                    If IO.File.Exists(s) Then
                        Process.Start(s)
                    Else
                        MessageBox.Show("Report missing. Simulate again to re-generate")
                    End If

                Case 10

                    ' PopulateFileList always tags these nodes with their Run. The path opened
                    ' here is the same one whose existence decided that the node was added.
                    Process.Start(CType(fl.Tag, Run).ActualFileSet.ResultSet.BRUKLPDF.FilePath)
                    Exit Select
                Case 11
                    Process.Start(CType(fl.Tag, Run).ActualFileSet.ResultSet.BRUKLERR.FilePath)

                    Exit Select
                Case 12
                    Process.Start(CType(fl.Tag, Run).ActualFileSet.ResultSet.BRUKLLOG.FilePath)

                    Exit Select
                Case 13
                    Process.Start(CType(fl.Tag, Run).ActualFileSet.ResultSet.BRUKL2.FilePath)

                    Exit Select
                Case 15
                    Process.Start(CType(fl.Tag, Run).ActualFileSet.ResultSet.EPCPDF.FilePath)

                    Exit Select
                Case 16
                    Process.Start(CType(fl.Tag, Run).ActualFileSet.ResultSet.EPCERR.FilePath)

                    Exit Select
                Case 17
                    Process.Start(CType(fl.Tag, Run).ActualFileSet.ResultSet.EPCLOG.FilePath)

                    Exit Select
                Case 18
                    Process.Start(CType(fl.Tag, Run).ActualFileSet.ResultSet.EPCRECPDF.FilePath)

                    Exit Select
                Case 20
                    Process.Start(CType(fl.Tag, Run).ActualFileSet.ResultSet.EPCEPCWPDF.FilePath)

                    Exit Select
                Case 21
                    Process.Start(CType(fl.Tag, Run).ActualFileSet.ResultSet.EquivalentSFPFile.FilePath)
                    Exit Select

                Case Else
                    ' Other report codes arrive here together with the node's building code and
                    ' tag. For a run-tagged node, that run becomes current first. A tag that is
                    ' not a Run makes the cast fail; the failure is ignored, so CurrentRun keeps
                    ' its old value.
                    SetMainView(ViewType.Report)

                    Try
                        myProject.CurrentRun = CType(fl.Tag, Run)
                    Catch ex As Exception
                    End Try


                    ReportView.Initialise(fl.BuildingType, fl.ReportType, fl.Tag)

                    Exit Select
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the right-hand panel's content with the wizard or with a new report panel, filling
    ''' the space. Each report request gets a new pnlReports, so after this call ReportView refers
    ''' to the panel on screen.
    ''' </summary>
    Public Sub SetMainView(ByVal type As ViewType)
        'clear the main editing panel
        spltMain.Panel2.Controls.Clear()
        'add the appropriate control
        Select Case type
            Case ViewType.Wizard
                spltMain.Panel2.Controls.Add(UKBRWizard)
            Case ViewType.Report
                reportViewField = New pnlReports
                spltMain.Panel2.Controls.Add(ReportView)
        End Select
        spltMain.Panel2.Controls(0).Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Deletes the folder of the selected run, or of every run when the Runs folder is selected,
    ''' and removes those runs from the project. It then rebuilds the tree and saves. A folder that
    ''' cannot be deleted only shows a message; the run is removed from the project anyway.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Dim selTag As Object = Nothing
        Dim selNode As TreeNodeAdv = Nothing
        If MsgBox("Delete the selected run(s) data and all the generated Tas model files, continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            selNode = tvwFiles.SelectedNode

            If Not selNode Is Nothing Then
                selTag = selNode.Tag

                ' Only plain Node entries qualify. In the tree built here, that means a run folder
                ' or the Runs folder.
                If Not (selTag Is Nothing) AndAlso selTag.GetType Is GetType(Node) Then
                    selTag = selTag.Tag

                    If Not selTag Is Nothing Then

                        If selTag.GetType Is GetType(Run) Then
                            Cursor.Current = Cursors.WaitCursor
                            Dim r As Run = CType(selTag, Run)
                            If IO.Directory.Exists(r.RunDirectory) Then
                                Try
                                    IO.Directory.Delete(r.RunDirectory, True)
                                Catch ex As IO.IOException
                                    MsgBox(ex.Message.ToString)
                                Catch ex As Exception
                                    MsgBox(ex.Message.ToString)
                                End Try


                            End If

                            myProject.Runs.Remove(r)
                            ' If the deleted run was current, the first remaining run becomes
                            ' current, or none when the list is empty.
                            If myProject.CurrentRun Is r Then
                                If myProject.Runs.Count > 0 Then
                                    myProject.CurrentRun = myProject.Runs(0)
                                Else
                                    myProject.CurrentRun = Nothing
                                End If
                            End If

                            ' Clean returns the project to keep, and it replaces the shared field.
                            ' The tree rebuild and the save that follow use the returned instance.
                            myProject = myProject.Clean()

                            PopulateFileList()
                            myProject.SaveProject(True)
                            Cursor.Current = Cursors.Default
                        End If

                        If selTag.GetType Is GetType(Collection(Of Run)) Then
                            Cursor.Current = Cursors.WaitCursor
                            Dim clctnRuns As Collection(Of Run) = CType(selTag, Collection(Of Run))

                            For Each runField As Run In clctnRuns
                                If IO.Directory.Exists(runField.RunDirectory) Then
                                    Try
                                        IO.Directory.Delete(runField.RunDirectory, True)
                                    Catch Ex As IO.IOException
                                        MsgBox(Ex.Message.ToString)
                                    Catch exG As Exception
                                        MsgBox(exG.Message.ToString)
                                    End Try

                                End If

                            Next

                            myProject.Runs.Clear()
                            myProject = myProject.Clean()
                            PopulateFileList()

                            myProject.SaveProject(True)
                            Cursor.Current = Cursors.Default
                        End If

                    End If
                End If
            End If
            ' Whatever was selected, the current wizard page is refreshed if its first control is
            ' the generation panel, so that its run list matches the project.
            Dim wp As Object = UKBRWizard.Pages(UKBRWizard.PageIndex)

            If TypeOf wp.Controls(0) Is pnlGeneration Then
                CType(wp.Controls(0), pnlGeneration).PopulateRuns()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Removes runs from the project without touching their folders. If the removed run was
    ''' current, the current run becomes Nothing; Delete instead moves it to the first remaining
    ''' run.
    ''' </summary>
    Private Sub ClearRunsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearRunsToolStripMenuItem.Click
        Dim selTag As Object = Nothing
        Dim selNode As TreeNodeAdv = Nothing

        If MsgBox("Delete the selected run(s) data only, continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            selNode = tvwFiles.SelectedNode


            If Not selNode Is Nothing Then
                selTag = selNode.Tag
                If Not (selTag Is Nothing) AndAlso selTag.GetType Is GetType(Node) Then
                    selTag = selTag.Tag
                    If Not selTag Is Nothing Then

                        If selTag.GetType Is GetType(Run) Then
                            Cursor.Current = Cursors.WaitCursor
                            Dim r As Run = CType(selTag, Run)
                            myProject.Runs.Remove(r)
                            If myProject.CurrentRun Is r Then
                                myProject.CurrentRun = Nothing
                            End If
                            myProject = myProject.Clean()
                            PopulateFileList()
                            myProject.SaveProject(True)
                            Cursor.Current = Cursors.Default

                        End If

                        If selTag.GetType Is GetType(Collection(Of Run)) Then

                            Cursor.Current = Cursors.WaitCursor
                            Dim clctnRuns As Collection(Of Run) = CType(selTag, Collection(Of Run))

                            ' The whole run list is cleared and no run stays current.
                            myProject.Runs.Clear()
                            myProject.CurrentRun = Nothing
                            myProject = myProject.Clean()
                            PopulateFileList()
                            myProject.SaveProject(True)
                            Cursor.Current = Cursors.Default
                        End If
                    End If
                End If
            End If
            Dim wp As Object = UKBRWizard.Pages(UKBRWizard.PageIndex)

            If TypeOf wp.Controls(0) Is pnlGeneration Then
                CType(wp.Controls(0), pnlGeneration).PopulateRuns()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies a single run. It asks for a new folder name, adds a new Run for that folder, copies
    ''' the files at the top level of the old folder, then rewrites paths inside the copied TPD and
    ''' TSD documents so they point at files in the new folder. Once the source folder exists and
    ''' the copy has been attempted, even one that failed part way, the tree is rebuilt and the
    ''' project saved.
    ''' </summary>
    Private Sub CopyRunToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyRunToolStripMenuItem.Click

        Dim selTag As Object = Nothing
        Dim selNode As TreeNodeAdv = Nothing
        If MsgBox("Copy the selected run(s) data and all the generated Tas model files, continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            selNode = tvwFiles.SelectedNode

            If Not selNode Is Nothing Then
                selTag = selNode.Tag
                If Not (selTag Is Nothing) AndAlso selTag.GetType Is GetType(Node) Then

                    selTag = selTag.Tag
                    If Not selTag Is Nothing Then
                        If selTag.GetType Is GetType(Run) Then

                            Dim runField As Run = CType(selTag, Run)

                            If IO.Directory.Exists(runField.RunDirectory) Then
                                Dim tpdDoc As TPD.TPDDoc = Nothing
                                Try
                                    Dim newDir As String = ""
                                    Dim newName As String = "copy of " & runField.GetRunDirectoryName()

                                    newName = InputBox("Enter a run directory name for the copy.", "Copy Run Directory",
                                    newName, Windows.Forms.Cursor.Position.X, Windows.Forms.Cursor.Position.Y)

                                    ' InputBox returns an empty string on Cancel, and an empty
                                    ' entry is treated the same way. The handler then leaves
                                    ' without refreshing anything.
                                    If newName = "" Then 'exit on cancel
                                        Exit Sub
                                    End If

                                    newDir = runField.RunDirectory
                                    ' The last occurrence of the folder name is swapped inside the full path, so
                                    ' C:\Proj\Run1 becomes C:\Proj\copy of Run1.
                                    Dim namePos As Integer = newDir.LastIndexOf(runField.GetRunDirectoryName(), StringComparison.Ordinal)
                                    ' If the name is not found in the path, newDir stays equal to
                                    ' the old folder. That folder exists, so the check below
                                    ' refuses the copy.
                                    If namePos >= 0 Then
                                        newDir = newDir.Remove(namePos, runField.GetRunDirectoryName().Length).Insert(namePos, newName)
                                    End If

                                    If System.IO.Directory.Exists(newDir) Then
                                        MsgBox("Directory already exists. Unable to create copy.", MsgBoxStyle.Critical)
                                        Exit Sub
                                    End If

                                    Cursor.Current = Cursors.WaitCursor

                                    ' The new Run is built from the old one and the new folder. It
                                    ' is added to the project before any file is copied, so it
                                    ' stays in the project, and is saved below, even if copying
                                    ' fails later.
                                    Dim newRun As Run = New Run(runField, newDir)
                                    myProject.Runs.Add(newRun)
                                    System.IO.Directory.CreateDirectory(newDir)

                                    ' Only files directly inside the run folder are copied, not
                                    ' subfolders. File.Copy without overwrite throws if a target
                                    ' already exists, which ends the copy through the catch block.
                                    Dim files() As String = IO.Directory.GetFiles(runField.RunDirectory)
                                    For ndx As Integer = 0 To UBound(files)
                                        IO.File.Copy(files(ndx), newDir & "\" & IO.Path.GetFileName(files(ndx)))
                                    Next

                                    Dim temp As Type = GetType(TPD.TPDDoc)

                                    ' In each copied TPD, every TSD entry (numbered from 1) is
                                    ' matched by file name against the new run's building sets. A
                                    ' matching TBD path is replaced with the new one, and the TSD
                                    ' path with that set's first TSD file of the same name.
                                    ' Entries that match nothing keep their old paths.
                                    If IO.File.Exists(newRun.ActualFileSet.TPDFile.FilePath) Then
                                        tpdDoc = Nothing
                                        ' The document is created through RetryAction, then
                                        ' opened, saved, closed and released with ClearCOMObject.
                                        ' The variable is then cleared, so the catch block only
                                        ' closes a document that is still open.
                                        RetryAction(Sub()
                                                        tpdDoc = New TPD.TPDDoc
                                                    End Sub, 5, 100)

                                        tpdDoc.Open(newRun.ActualFileSet.TPDFile.FilePath)

                                        Dim cnt As Integer = tpdDoc.EnergyCentre.GetTSDDataCount()
                                        For ndx As Integer = 1 To cnt
                                            Dim tsdData As TPD.TSDData = tpdDoc.EnergyCentre.GetTSDData(ndx)
                                            Dim tbdn As String = IO.Path.GetFileName(tsdData.TBDPath)
                                            Dim tsdn As String = IO.Path.GetFileName(tsdData.TSDPath)

                                            For Each bs As BuildingSet In newRun.ActualFileSet.BuildingSet
                                                If bs.TBDFile.FileName = tbdn Then
                                                    tsdData.TBDPath = bs.TBDFile.FilePath
                                                    For Each ts As FileDetails In bs.TSDFiles
                                                        If ts.FileName = tsdn Then
                                                            tsdData.TSDPath = ts.FilePath
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        Next

                                        tpdDoc.Save()
                                        tpdDoc.Close()
                                        EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                                        tpdDoc = Nothing
                                    End If

                                    ' The same path rewrite is applied to the notional set's TPD.
                                    If IO.File.Exists(newRun.NotionalFileSet.TPDFile.FilePath) Then
                                        tpdDoc = Nothing
                                        RetryAction(Sub()
                                                        tpdDoc = New TPD.TPDDoc
                                                    End Sub, 5, 100)
                                        tpdDoc.Open(newRun.NotionalFileSet.TPDFile.FilePath)

                                        Dim cnt As Integer = tpdDoc.EnergyCentre.GetTSDDataCount()
                                        For ndx As Integer = 1 To cnt
                                            Dim tsdData As TPD.TSDData = tpdDoc.EnergyCentre.GetTSDData(ndx)
                                            Dim tbdn As String = IO.Path.GetFileName(tsdData.TBDPath)
                                            Dim tsdn As String = IO.Path.GetFileName(tsdData.TSDPath)

                                            For Each bs As BuildingSet In newRun.NotionalFileSet.BuildingSet
                                                If bs.TBDFile.FileName = tbdn Then
                                                    tsdData.TBDPath = bs.TBDFile.FilePath
                                                    For Each ts As FileDetails In bs.TSDFiles
                                                        If ts.FileName = tsdn Then
                                                            tsdData.TSDPath = ts.FilePath
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        Next

                                        tpdDoc.Save()
                                        tpdDoc.Close()
                                        EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                                        tpdDoc = Nothing
                                    End If

                                    ' The same path rewrite is applied to the reference set's TPD.
                                    If IO.File.Exists(newRun.ReferenceFileSet.TPDFile.FilePath) Then
                                        tpdDoc = Nothing
                                        RetryAction(Sub()
                                                        tpdDoc = New TPD.TPDDoc
                                                    End Sub, 5, 100)
                                        tpdDoc.Open(newRun.ReferenceFileSet.TPDFile.FilePath)

                                        Dim cnt As Integer = tpdDoc.EnergyCentre.GetTSDDataCount()
                                        For ndx As Integer = 1 To cnt
                                            Dim tsdData As TPD.TSDData = tpdDoc.EnergyCentre.GetTSDData(ndx)
                                            Dim tbdn As String = IO.Path.GetFileName(tsdData.TBDPath)
                                            Dim tsdn As String = IO.Path.GetFileName(tsdData.TSDPath)

                                            For Each bs As BuildingSet In newRun.ReferenceFileSet.BuildingSet
                                                If bs.TBDFile.FileName = tbdn Then
                                                    tsdData.TBDPath = bs.TBDFile.FilePath
                                                    For Each ts As FileDetails In bs.TSDFiles
                                                        If ts.FileName = tsdn Then
                                                            tsdData.TSDPath = ts.FilePath
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        Next

                                        tpdDoc.Save()
                                        tpdDoc.Close()
                                        EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                                        tpdDoc = Nothing
                                    End If

                                    'clear the simulation data section in each TSD
                                    For Each bs As BuildingSet In newRun.ActualFileSet.BuildingSet
                                        For Each tsdFile As FileDetails In bs.TSDFiles
                                            If IO.File.Exists(tsdFile.FilePath) And IO.File.Exists(bs.TBDFile.FilePath) Then
                                                Dim ts2013 As TSD.TSDDocument
                                                ts2013 = Nothing
                                                RetryAction(Sub()
                                                                ts2013 = New TSD.TSDDocument
                                                            End Sub, 5, 100)
                                                ts2013.open(tsdFile.FilePath)
                                                ts2013.SimulationData.buildingPath = bs.TBDFile.FilePath
                                                ts2013.save()
                                                ts2013.close()
                                                EDSL.Controls.FileAccess.ClearCOMObject(ts2013)
                                                ts2013 = Nothing
                                            End If
                                        Next
                                    Next

                                    ' The same TSD update is applied to the notional set.
                                    For Each bs As BuildingSet In newRun.NotionalFileSet.BuildingSet
                                        For Each tsdFile As FileDetails In bs.TSDFiles
                                            If IO.File.Exists(tsdFile.FilePath) And IO.File.Exists(bs.TBDFile.FilePath) Then
                                                Dim ts2013 As TSD.TSDDocument
                                                ts2013 = Nothing
                                                RetryAction(Sub()
                                                                ts2013 = New TSD.TSDDocument
                                                            End Sub, 5, 100)
                                                ts2013.open(tsdFile.FilePath)
                                                ts2013.SimulationData.buildingPath = bs.TBDFile.FilePath
                                                ts2013.save()
                                                ts2013.close()
                                                EDSL.Controls.FileAccess.ClearCOMObject(ts2013)
                                                ts2013 = Nothing
                                            End If
                                        Next
                                    Next


                                    ' The same TSD update is applied to the reference set.
                                    For Each bs As BuildingSet In newRun.ReferenceFileSet.BuildingSet
                                        For Each tsdFile As FileDetails In bs.TSDFiles
                                            If IO.File.Exists(tsdFile.FilePath) And IO.File.Exists(bs.TBDFile.FilePath) Then
                                                Dim ts2013 As TSD.TSDDocument
                                                ts2013 = Nothing
                                                RetryAction(Sub()
                                                                ts2013 = New TSD.TSDDocument
                                                            End Sub, 5, 100)
                                                ts2013.open(tsdFile.FilePath)
                                                ts2013.SimulationData.buildingPath = bs.TBDFile.FilePath
                                                ts2013.save()
                                                ts2013.close()
                                                EDSL.Controls.FileAccess.ClearCOMObject(ts2013)
                                                ts2013 = Nothing
                                            End If
                                        Next
                                    Next


                                Catch ex As Exception
                                    ' Only the TPD document is closed here, since it is the one
                                    ' shared variable that may still hold an open document when
                                    ' the exception occurs.
                                    If tpdDoc IsNot Nothing Then
                                        Try
                                            tpdDoc.Close()
                                        Catch
                                        End Try
                                        EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                                        tpdDoc = Nothing
                                    End If
                                    MsgBox(ex.Message.ToString)
                                    Cursor.Current = Cursors.Default
                                End Try
                            End If

                            ' Runs whether the copy succeeded, failed part way, or the source
                            ' folder was missing.
                            PopulateFileList()
                            myProject.SaveProject(True)


                        End If

                    End If
                End If
            End If


            Dim wp As Object = UKBRWizard.Pages(UKBRWizard.PageIndex)

            If TypeOf wp.Controls(0) Is pnlGeneration Then
                CType(wp.Controls(0), pnlGeneration).PopulateRuns()

            End If

            Cursor.Current = Cursors.Default

        End If
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim aboutform As frmAbout = New frmAbout

        aboutform.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the help file at the page for the current wizard step. The file is looked for beside
    ''' the executing assembly first, then in one of two fixed install folders; the first is used
    ''' when it exists.
    ''' </summary>
    Private Sub DocumentationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentationToolStripMenuItem.Click
        Dim helpFilePath As String
        ' CodeBase is a file URI, and going through Uri.LocalPath turns it into an ordinary folder
        ' path.
        helpFilePath = New Uri(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase)).LocalPath
        Dim helpFile As String = "\User Guides\UK_Building_Regulations_2021_Studio.chm"

        Dim chmFile As String = helpFilePath & helpFile

        If Not IO.File.Exists(chmFile) Then
            Dim expectedLocation As String = "C:\Program Files (x86)\Example Vendor\Tas"
            If IO.Directory.Exists(expectedLocation) Then
                chmFile = expectedLocation & helpFile
            Else
                chmFile = "C:\Program Files\Example Vendor\Tas" & helpFile
            End If
        End If

        If IO.File.Exists(chmFile) Then
            Dim navPage As String = ""
            ' A topic is only chosen while a project is open and the step panel is visible. For
            ' example, page index 2 gives ::Step_three.htm, pages 7 and 8 share ::Step_eight.htm,
            ' and page 12 gives ::Step_12.htm. hh.exe receives the file path with that suffix
            ' appended.
            If Not Me.spltMain.Panel1Collapsed Then
                navPage = "::Step_"
                Select Case UKBRWizard.PageIndex
                    Case 0
                        navPage = navPage & "one"
                    Case 1
                        navPage = navPage & "two"
                    Case 2
                        navPage = navPage & "three"
                    Case 3
                        navPage = navPage & "four"
                    Case 4
                        navPage = navPage & "five"
                    Case 5
                        navPage = navPage & "six"
                    Case 6
                        navPage = navPage & "seven"
                    Case 7, 8
                        navPage = navPage & "eight"
                    Case 9
                        navPage = navPage & "nine"
                    Case Else
                        navPage = navPage & UKBRWizard.PageIndex.ToString
                End Select
                navPage = navPage & ".htm"
            End If
            Process.Start("hh.exe", chmFile & navPage)
        Else
            MsgBox("Help document could not be found.", , "File not found")
        End If
    End Sub

    Private Sub GenerateInputSummaryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateInputSummaryToolStripMenuItem.Click
        SetMainView(ViewType.Report)
        ' The report panel gets -1 for both codes and the project instead of a run. The other
        ' summary items use -2, -3 and the pair 1 and 30 in the same way.
        ReportView.Initialise(-1, -1, myProject)
    End Sub

    Private Sub GenerateSystemAndPlantSummaryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateSystemAndPlantSummaryToolStripMenuItem.Click
        SetMainView(ViewType.Report)

        ReportView.Initialise(-2, -2, myProject)
    End Sub


    Private Sub AllowMultipleInstancesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllowMultipleInstancesToolStripMenuItem.Click
        ' Flips a per-user setting that counts as False when missing, so the first click stores
        ' True and checks the item.
        Dim v As Boolean = CBool(Application.UserAppDataRegistry.GetValue("AllowMultipleInstances", False))
        AllowMultipleInstancesToolStripMenuItem.Checked = Not v
        Application.UserAppDataRegistry.SetValue("AllowMultipleInstances", Not v)
    End Sub

    Private Sub SkipFlowSizingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SkipFlowSizingToolStripMenuItem.Click
        ' The same toggle for SkipFlowSizing. frmMain_Load reads this value to set the check mark
        ' when /dev is given.
        Dim v As Boolean = CBool(Application.UserAppDataRegistry.GetValue("SkipFlowSizing", False))
        SkipFlowSizingToolStripMenuItem.Checked = Not v
        Application.UserAppDataRegistry.SetValue("SkipFlowSizing", Not v)
    End Sub

    Private Sub ExportAllToPdfToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportAllToPdfToolStripMenuItem.Click
        ' The export form gets the project, the tree's current node, the format string and the
        ' current report panel; ReportView creates a panel if there is none.
        Dim exform As frmPdfExport = New frmPdfExport(myProject, tvwFiles.CurrentNode, "pdf", ReportView)

        exform.ShowDialog()
    End Sub

    Private Sub ExportAllToExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportAllToExcelToolStripMenuItem.Click
        Dim exform As frmPdfExport = New frmPdfExport(myProject, tvwFiles.CurrentNode, "xls", ReportView)

        exform.ShowDialog()
    End Sub

    Private Sub RecolourSourceT3dToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecolourSourceT3dToolStripMenuItem.Click
        Dim clrform As frmColour = New frmColour

        clrform.ShowDialog()
    End Sub

    Private Sub Criterion3CheckToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Criterion3CheckToolStripMenuItem.Click
        SetMainView(ViewType.Report)
        ReportView.Initialise(1, 30, myProject)
    End Sub

    Private Sub ZoneAndSystemAssignmentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoneAndSystemAssignmentsToolStripMenuItem.Click
        SetMainView(ViewType.Report)
        ReportView.Initialise(-3, -3, myProject)
    End Sub

    ''' <summary>
    ''' Initialises and validates every wizard page that belongs to the TPDx host, showing a message
    ''' for each failure but carrying on. It then asks the generation panel's shared instance to
    ''' simulate into TestDirectory under the process's current directory. For example, a current
    ''' directory of C:\Work gives C:\Work\TestDirectory.
    ''' </summary>
    Public Sub Simulate()
        For Each page As EDSL.Controls.Wizard.WizardPageBase In Me.UKBRWizard.Pages
            If isTPDXItem(page) Then
                UKBRWizField.InitialisePage(page)
                If Not page.Validate() Then
                    MessageBox.Show("Failed to validate wizard page")
                End If
            End If
        Next

        pnlGeneration.Instance.SimulateStudioProject(IO.Path.Combine(IO.Directory.GetCurrentDirectory(), "TestDirectory"))
    End Sub

    Private Sub SimulateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SimulateToolStripMenuItem.Click
        Simulate()
    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns an Object that holds the Boolean. It is True
    ''' when the page is in the host's page collection, which is fetched again on every call.
    ''' </summary>
    Private Function isTPDXItem(page As WizardPageBase)
        If TPDXWizard.Contains(page) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
