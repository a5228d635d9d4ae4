' Main studio window: it owns the shared Project, shows either the step wizard or a report panel
' in the main split panel, and mirrors the project's source sets and runs as a file tree.
' ShowNewDialog and OpenProject build a fresh Project, call EnableForm to host the wizard and fill
' the page list and tree, point the TPDx host at the building's TPDx model, then select the first
' page. lstPages selections drive wizard navigation, validating pages before any forward move and
' tracking the shown page in oldIndex. Tree clicks open files or reports, and the context menu
' copies, clears or deletes runs, then rebuilds the tree and saves. UKBRWizField is set only once
' UKBRWizard has been read, so code touching the field must run after EnableForm.
Imports UKBRData, EDSL.Controls, EDSL.Controls.Tree, EDSL.Controls.Tree.NodeControls
Imports System.IO
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Collections.ObjectModel
Imports EDSL.Controls.Wizard
Imports TBD
Imports TPDx

''' <summary>
''' Main window of the studio.
''' </summary>
Partial Public Class frmMain

	''' <summary>
	''' static Instance of a UK Building Regulation project
	''' </summary>
    Public Shared myProject As Project

	''' <summary>
	''' Instance of the current wizard 
	''' </summary>
    Private UKBRWizField As frmTBDWizard
    ''' <summary>
    ''' Host for the TPDx wizard pages, created with the form. It is re-pointed at the building's
    ''' TPDx model whenever a project is created or opened, and whenever SetTPDxModel replaces that
    ''' model.
    ''' </summary>
    Private tpdxWizField As New frmHost

	''' <summary>
	''' One tree model kept for the life of the form; PopulateFileList clears and refills it rather
	''' than replacing it, then hands it back to tvwFiles.
	''' </summary>
	Private fileModelField As New TreeModel
	''' <summary>
	''' Current report panel. SetMainView replaces it with a new instance each time the report view
	''' is shown, so no report state carries over from one report to the next.
	''' </summary>
	Private reportViewField As pnlReports

    ''' <summary>
    ''' When True, CheckUpdated treats a changed source TBD as accepted without asking. Only that
    ''' first prompt is skipped: the PCM and T3D prompts and the missing-file messages still appear.
    ''' </summary>
    Public Shared AutomatedTest As Boolean

	''' <summary>
	''' Initializes a new instance of the <see cref="frmMain"/> class.
	''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

		' The designer code may already have created the panel; only a missing one is made here.
		' Reading Handle on the next line makes the native window exist now, on the thread that
		' builds the form.
		If reportViewField Is Nothing Then
			reportViewField = New pnlReports
		End If
		' Forces the report viewer to initialise in the initialising thread
		Dim F As IntPtr = reportViewField.Handle


	End Sub

    ''' <summary>
    ''' Wizard shown in the right half of the split panel. The backing frmTBDWizard is built and
    ''' initialised on first read only, so every direct use of UKBRWizField elsewhere relies on this
    ''' property having been read first.
    ''' </summary>
    Public ReadOnly Property UKBRWizard() As WizardForm
        Get
            If UKBRWizField Is Nothing Then
                UKBRWizField = New frmTBDWizard
                ' Init runs exactly once per wizard form, because later reads find UKBRWizField
                ' already set.
                UKBRWizField.Init()
            End If

            ' Callers get the hosted WizardForm, not the frmTBDWizard around it; page methods such
            ' as InitialisePage and ValidatePage are called on UKBRWizField itself.
            Return UKBRWizField.TheWizard
        End Get
    End Property

	''' <summary>
	''' Gets the report view.
	''' </summary>
	Public ReadOnly Property ReportView() As pnlReports
		Get
			' Creates a panel on demand so callers always receive a usable instance, including
			' after ClearReport has dropped the previous one.
			If reportViewField Is Nothing Then
				reportViewField = New pnlReports
			End If

			Return reportViewField
		End Get

	End Property
	''' <summary>
	''' Clears the report.
	''' </summary>
    Public Sub ClearReport()
        ' Only the reference is dropped; a panel already placed in spltMain stays there until
        ' SetMainView clears the panel. The next ReportView read builds a new one.
        If Not (reportViewField Is Nothing) Then
            reportViewField = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the TPDx wizard pages for the studio client type. It is read again on every call,
    ''' and isTPDXItem compares pages against this collection.
    ''' </summary>
    Public ReadOnly Property TPDXWizard As WizardForm.WizardPagesCollection
        Get
            If tpdxWizField Is Nothing Then
                tpdxWizField = New TPDx.frmHost
                ' Rebuilding the host needs an open project, since it reads
                ' myProject.Building.TPDxSource.
                tpdxWizField.InitModel(myProject.Building.TPDxSource)
            End If

            Return tpdxWizField.GetWizardPages(tpdxEnums.LaunchClientType.UKBRStudio)
        End Get
    End Property

    ''' <summary>
    ''' Handles the Click event of the NewToolStripMenuItem control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub NewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        ' The same routine is public so other code can start a new project without going through
        ' the menu.
        ShowNewDialog()
    End Sub
    ''' <summary>
    ''' Saves any valid open project, asks for a new .tplp path, then replaces myProject with a
    ''' newly created project and brings the whole form into its working state. Cancelling the
    ''' dialog leaves the old project open, although it has already been saved.
    ''' </summary>
    Public Sub ShowNewDialog()
        If Not (myProject Is Nothing) Then
            ' A project whose object space is not valid is left unsaved here; it is still closed
            ' further down once a new file name has been chosen.
            If (myProject.isObjectSpaceValid) Then
                ' Close Open Project
                myProject.SaveProject(True)
            End If
        End If

        ' Open Project dialog
        SaveFileDialog1.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
        ' A single filter, so FilterIndex 1 below selects it and the dialog proposes the .tplp
        ' extension.
        SaveFileDialog1.Filter = "tplp files (*.tplp)|*.tplp"
        ' The name is cleared so the dialog never proposes the previous project's file.
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.FilterIndex = 1
        ' RestoreDirectory puts the process's current directory back after the dialog, so browsing
        ' does not change relative-path behaviour elsewhere.
        SaveFileDialog1.RestoreDirectory = True


        Dim result As DialogResult = SaveFileDialog1.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            ' An empty name is ignored even when the dialog returns OK, so no project is built
            ' without a path.
            If SaveFileDialog1.FileName <> "" Then


                ' The old project is closed only after the user has committed to a new file, so
                ' cancelling keeps the current project usable.
                If Not (myProject Is Nothing) Then
                    myProject.CloseProject()
                End If

                myProject = Nothing

                myProject = New Project
                ' The new Project's own myProject member is pointed at itself, matching what
                ' OpenProject does before opening a file.
                myProject.myProject = myProject
                ' The path is recorded before EnableForm runs, because EnableForm calls
                ' PopulateFileList, which reads ProjectFile to name the root node.
                myProject.SetFullProjectPath(SaveFileDialog1.FileName)

                ' EnableForm hosts the wizard and reads UKBRWizard, which creates UKBRWizField;
                ' the InitialisePage call below depends on that having happened.
                EnableForm()
                myProject.NewProject(SaveFileDialog1.FileName)
                ' Keeps the TPDx host in step with the TPDx model of the newly created building.
                tpdxWizField.InitModel(myProject.Building.TPDxSource)

                ' Update File Explorer GUI
                PopulateFileList()
                ' Clearing and then setting the first item raises ItemSelectionChanged even when
                ' item 0 was already selected, so the selection handler runs and shows page 0.
                lstPages.Items(0).Selected = False
                lstPages.Items(0).Selected = True
                ' The current wizard page is initialised explicitly, because the selection handler
                ' only initialises a page when the index actually changes.
                UKBRWizField.InitialisePage(UKBRWizard.Pages(UKBRWizard.PageIndex))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Swaps the building's TPDx model and rebuilds the TPDx host from it, so the stored model and
    ''' the pages shown never disagree. Needs an open project.
    ''' </summary>
    Public Sub SetTPDxModel(ByVal mdl As TPDx.Model)
        myProject.Building.TPDxSource = mdl
        tpdxWizField.InitModel(mdl)
    End Sub
	''' <summary>
	''' Enables the GUI once a project has been opened; enable False puts it back as frmMain_Load leaves it
	''' </summary>
	Private Sub EnableForm(Optional ByVal enable As Boolean = True)
		' Collapsing Panel1 hides the page list and file tree; frmMain_Load starts with it
		' collapsed, and DocumentationToolStripMenuItem_Click uses this state to tell whether the
		' wizard is showing.
		spltMain.Panel1Collapsed = Not enable
        SaveToolStripMenuItem.Enabled = enable
        GenerateInputSummaryToolStripMenuItem.Enabled = enable
        GenerateSystemAndPlantSummaryToolStripMenuItem.Enabled = enable
        RecolourSourceT3dToolStripMenuItem.Enabled = enable
        Criterion3CheckToolStripMenuItem.Enabled = enable
        ZoneAndSystemAssignmentsToolStripMenuItem.Enabled = enable

        ' Panel2 holds exactly one view at a time; SetMainView and lstPages_SelectedIndexChanged
        ' both rely on that view being at Controls(0).
        spltMain.Panel2.Controls.Clear()
        ' The disabled state shows only the default panel and stops before the wizard, so a failed
        ' open never creates the wizard.
        If Not enable Then
            spltMain.Panel2.Controls.Add(PnlDefault1)
            Exit Sub
        End If
        ' Reading UKBRWizard here creates and initialises the wizard form on first use.
        spltMain.Panel2.Controls.Add(UKBRWizard)
        PopulatePageList()
        PopulateFileList()
        ' oldIndex is seeded with the wizard's current page so the first navigation in lstPages
        ' validates from the correct starting page.
        oldIndex = UKBRWizard.PageIndex
    End Sub

	''' <summary>
	''' Handles the Click event of the OpenToolStripMenuItem control.
	''' </summary>
	''' <param name="sender">The source of the event.</param>
	''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        ShowOpenDialog()
    End Sub
    ''' <summary>
    ''' Unlike ShowNewDialog, any open project is saved here without checking isObjectSpaceValid;
    ''' OpenProject closes it once a file is chosen.
    ''' </summary>
    Public Sub ShowOpenDialog()
        If Not (myProject Is Nothing) Then
            ' Close Open Project
            myProject.SaveProject(True)
        End If

        ' Open Project dialog
        Dim sFile As String = ""
        ' The start folder comes from the VB per-user application settings under the TasManager
        ' section, with an empty default that leaves the choice to the dialog.
        OpenFileDialog1.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
        OpenFileDialog1.Filter = "tplp files (*.tplp)|*.tplp|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        ' sFile is still empty at this point, so the dialog opens without a proposed name.
        OpenFileDialog1.FileName = sFile

        Dim result As DialogResult = OpenFileDialog1.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            ' Only a non-empty selection reaches OpenProject; cancelling keeps the saved project
            ' open.
            If OpenFileDialog1.FileName <> "" Then
                sFile = OpenFileDialog1.FileName
                OpenProject(sFile)
            End If
        End If
    End Sub

	''' <summary>
	''' Closes the current project, builds a new Project and asks it to open the file. The object
	''' returned replaces myProject, and Nothing means the open failed. On success the form is
	''' enabled and the source files are checked, either by a forced re-import or by timestamp
	''' checks.
	''' </summary>
	Public Sub OpenProject(ByVal strFileName As String)
		If Not (myProject Is Nothing) Then
			myProject.CloseProject()
		End If


		myProject = Nothing

		' A fresh Project is built first because OpenProject is called on an instance and returns
		' the loaded project, which then replaces this instance.
		myProject = New Project
		myProject.myProject = myProject
		myProject.SetFullProjectPath(strFileName)

		'Attempt to open project
		myProject = myProject.OpenProject(strFileName)


		' When opening fails, myProject is left Nothing and the form is put back as with no project open.
		If Not (myProject Is Nothing) Then
            ' Brings the page list, file tree and wizard into place for the loaded project before
            ' any page is initialised.
            EnableForm()
            ' Points the TPDx host at the TPDx model stored with the loaded building.
            tpdxWizField.InitModel(myProject.Building.TPDxSource)

            ' Update File Explorer GUI
            PopulateFileList()
            ' The deselect and reselect pair forces ItemSelectionChanged, so page 0 is shown even
            ' if it was already selected.
            lstPages.Items(0).Selected = False
            lstPages.Items(0).Selected = True
            UKBRWizField.InitialisePage(UKBRWizard.Pages(UKBRWizard.PageIndex))
            ' A project flagged for re-import updates its source TBDs immediately and clears the
            ' flag, so the next open runs the ordinary timestamp checks in CheckUpdated instead.
            If myProject.DoReImport Then
                UKBRWizField.UpdateSourceTBDs(myProject)
                myProject.DoReImport = False
            Else
                ' CheckUpdated runs after PopulateFileList, which replaces a missing PCMSourceTBD
                ' with an empty FileDetails; CheckUpdated reads PCMSourceTBD.FilePath without a
                ' null check.
                CheckUpdated()
            End If

        Else
            ' With no project, the form goes back to its startup layout: panel collapsed, menus
            ' disabled and the default panel showing.
            EnableForm(False)
        End If
    End Sub
    ''' <summary>
    ''' Walks the source sets in order and decides whether the project's source TBDs must be
    ''' re-imported. For each set it compares the source TBD, then the PCM TBD, and finally the
    ''' existence of the T3D. The first set that needs an update triggers UpdateSourceTBDs for the
    ''' whole project and ends the loop. For example, with two sets where only the second TBD has
    ''' changed, the first set passes silently, the second prompts, and Yes updates and stops.
    ''' </summary>
    Public Sub CheckUpdated()
        For Each ss As SourceSet In myProject.Building.SourceSets
            Dim bUpdate As Boolean = False
            ' Check Source TBD is Current
            If IO.File.Exists(ss.SourceTBD.FilePath) Then
                ' Staleness is an exact mismatch between the file's last write time and the
                ' LastModified value stored in the project, so any change of timestamp counts,
                ' including a file restored with an older date.
                If IO.File.GetLastWriteTime(ss.SourceTBD.FilePath) <> ss.SourceTBD.LastModified Then
                    ' Automated runs accept the update without a dialog; the later checks are then
                    ' skipped because bUpdate is already True.
                    If AutomatedTest Then
                        bUpdate = True
                    Else
                        If MsgBox("Source TBD """ & ss.SourceTBD.FileName & """ has changed. Update source TBD file?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                            bUpdate = True
                        End If
                    End If
                End If

                ' The PCM check only runs when the main TBD did not already call for an update, so
                ' at most one update prompt is answered per source set.
                If Not bUpdate Then

                    ' Check PCM Source TBD is valid and is Current
                    If ss.PCMSourceTBD.FilePath <> "" Then
                        ' An empty PCM path means the set has no PCM source and is skipped. A set
                        ' path pointing at a missing file only shows a warning and does not by
                        ' itself trigger an update.
                        If IO.File.Exists(ss.PCMSourceTBD.FilePath) Then
                            If IO.File.GetLastWriteTime(ss.PCMSourceTBD.FilePath) <> ss.PCMSourceTBD.LastModified Then
                                If MsgBox("PCM Source TBD """ & ss.PCMSourceTBD.FileName & """ has changed. Update source TBD files?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                                    bUpdate = True
                                End If
                            End If
                        Else
                            ' A warning only; bUpdate stays False and the T3D check still runs for
                            ' this set.
                            MsgBox("The PCM source TBD file path is invalid: """ & ss.PCMSourceTBD.FilePath & """" & vbNewLine & vbNewLine & "The TBD file has been moved or deleted." & vbNewLine & vbNewLine & "Please replace the PCM source TBD file.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                        End If
                    End If
                End If

                ' The T3D check is reached only when neither TBD check asked for an update.
                If Not bUpdate Then

                    ' Check Source T3d has been exported and is valid
                    If Not IO.File.Exists(ss.SourceT3D.FilePath) Then
                        ' A missing T3D offers a re-import; declining only tells the user to
                        ' re-export, and the loop moves on to the next set.
                        If MsgBox("The Source T3D file path is invalid. Update source TBD file?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                            bUpdate = True
                        Else
                            MsgBox("T3D file invalid. Please re-export source T3D into source TBD.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                        End If
                    End If
                End If

                ' One update covers the whole project, so the remaining source sets are not
                ' checked once it has run.
                If (bUpdate) Then
                    UKBRWizField.UpdateSourceTBDs(myProject)
                    Exit For
                End If
            Else
                ' When the source TBD itself is missing, none of the other checks run for this set
                ' and the loop continues with the next one.
                MsgBox("The source TBD file path is invalid: """ & ss.SourceTBD.FilePath & """" & vbNewLine & vbNewLine & "The TBD file has been moved or deleted." & vbNewLine & vbNewLine & "Please replace the source TBD file.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            End If
        Next

    End Sub
	''' <summary>
	''' Saves the open project when its object space is valid and then rebuilds the file tree, so
	''' the root node picks up the saved file name. It assumes a project is open, which EnableForm
	''' ensures by enabling this menu item only then.
	''' </summary>
	Private Sub SaveToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
		Dim name As String = myProject.ProjectFile.FilePath
        If (myProject.isObjectSpaceValid) Then
            myProject.SaveProject(True)
        End If

        ' The tree is rebuilt even when nothing was saved.
        PopulateFileList()
    End Sub
	Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
		' Closing raises FormClosing, where the save prompt and the project close are handled.
		Me.Close()
	End Sub
	''' <summary>
	''' On close, a project with unsaved changes prompts for a save, and the project is always
	''' closed unless the user cancels. With no project open the form closes without asking.
	''' </summary>
	Private Sub ClosefrmMain_Event(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

		If Not (myProject Is Nothing) Then
			' State Charges
			If (myProject.ObjectSpaceHasChanges()) Then
                ' OkCancel (1) plus AbortRetryIgnore (2) add up to 3, the Yes/No/Cancel button
                ' set. The MsgBoxResult values returned match the DialogResult values compared
                ' below.
                Select Case MsgBox("Save changes to project before closing?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore)
                    ' No falls through to CloseProject, discarding the changes.
                    Case DialogResult.No
                    Case DialogResult.Yes
                        myProject.SaveProject(True)
                    ' Cancelling stops the form closing and leaves the project open, because the
                    ' Exit Sub skips CloseProject.
                    Case DialogResult.Cancel
                        e.Cancel = True
                        Exit Sub
                End Select
			End If
			' Runs both after a save and when there were no changes to save.
			myProject.CloseProject()
		End If
    End Sub

    ''' <summary>
    ''' Registers the .tplp file association, puts the form in its no-project layout, and handles
    ''' command-line arguments: /dev reveals the developer menu, and any other argument opens a
    ''' project.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            ' These keys make Explorer open .tplp files with this executable and show its icon.
            ' Writing to ClassesRoot can fail without rights, and any exception is swallowed, so
            ' startup continues without the association.
            My.Computer.Registry.ClassesRoot.CreateSubKey(".tplp").SetValue("", "tplp.project", Microsoft.Win32.RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey("tplp.project\shell\open\command").SetValue("", Application.ExecutablePath & " ""%l"" ", Microsoft.Win32.RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey("tplp.project\DefaultIcon").SetValue("", Application.ExecutablePath & ",1")
        Catch ex As Exception

        End Try

        ' Same layout as EnableForm(False) before any project exists: navigation hidden and saving
        ' disabled.
        spltMain.Panel1Collapsed = True
        SaveToolStripMenuItem.Enabled = False

        ' Count is used as a Boolean, so any non-zero number of arguments enters the loop.
        If My.Application.CommandLineArgs.Count Then
            For Each item In My.Application.CommandLineArgs
                ' Arguments are matched exactly and case-sensitively, so only the literal "/dev"
                ' reveals the developer menu.
                Select Case item
                    Case "/dev"
                        DevSettingsToolStripMenuItem.Visible = True
                        ' The checkbox shows the stored SkipFlowSizing value, defaulting to False,
                        ' so the toggle handler and the display agree.
                        SkipFlowSizingToolStripMenuItem.Checked = Application.UserAppDataRegistry.GetValue("SkipFlowSizing", False)
                    Case Else
                        ' Any argument other than /dev opens the first command-line argument, so a
                        ' single path passed by the file association opens that project.
                        OpenProject(My.Application.CommandLineArgs.Item(0))
                End Select
            Next
        End If
    End Sub
    ''' <summary>
    ''' Lists wizard pages in wizard order, so a list item's Index equals the page's wizard index;
    ''' lstPages_SelectedIndexChanged and ShowNewDialog rely on that equality.
    ''' </summary>
    Public Sub PopulatePageList()
        Dim li As ListViewItem
        lstPages.Items.Clear()
        For Each page As WizardPageBase In UKBRWizard.Pages
            li = New ListViewItem(page.Title)
            ' The page index is also kept in Tag, although navigation uses the item's position
            ' instead.
            li.Tag = page.Index
            lstPages.Items.Add(li)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the whole file tree from myProject: a project node, a Source Files branch holding
    ''' each source set, and a Runs branch holding each run with its model files and reports. Every
    ''' node carries in Tag the object later handlers act on: FileDetails for files, the Run for run
    ''' folders and report nodes, and the Runs collection for the Runs root. An open project is
    ''' required.
    ''' </summary>
    Public Sub PopulateFileList()

        ' Clearing and rebuilding means the tree always reflects the project as it is now, but
        ' expansion state is lost on every call.
        fileModelField.Nodes.Clear()

        Dim nProject As New Node

        Dim projectName As String = ""

        ' A project whose file has no name is shown as Unsaved File; otherwise the path is shown
        ' relative to the project directory.
        If myProject.ProjectFile.FileName = "" Then
            projectName = "Unsaved File"
        Else
            projectName = FileDetails.GetRelativePath(myProject.ProjectFile.FilePath, FileDetails.ProjectDirectory)
        End If

        nProject.Text = projectName
        nProject.Image = imgList.Images("tplp")
        fileModelField.Nodes.Add(nProject)

        Dim nSource As New Node
        nSource.Text = "Source Files"
        nSource.Image = imgList.Images("folder")
        fileModelField.Nodes.Add(nSource)

        Dim nRuns As New Node
        nRuns.Text = "Runs"
        ' Tagging the Runs root with the whole Runs collection lets the context menu and the
        ' delete and clear handlers act on every run at once.
        nRuns.Tag = myProject.Runs
        nRuns.Image = imgList.Images("folder")
        fileModelField.Nodes.Add(nRuns)

        Dim sourceSetCount As Integer = myProject.Building.SourceSets.Count
        ' Set numbers start at 1 for display; the collection itself is indexed from 0, hence i - 1
        ' below.
        For i As Integer = 1 To sourceSetCount

            Dim projSet As SourceSet = myProject.Building.SourceSets(i - 1)


            Dim nSourceSet As New Node
            ' With three source sets the folders read Source Set (1), Source Set (2) and Source
            ' Set (3).
            nSourceSet.Text = "Source Set (" & i.ToString & ")"
            nSourceSet.Image = imgList.Images("folder")
            nSource.Nodes.Add(nSourceSet)

            Dim nSourceSetActual As New Node
            nSourceSetActual.Text = "Actual Source Files"
            nSourceSetActual.Image = imgList.Images("folder")
            nSourceSet.Nodes.Add(nSourceSetActual)

            ' Each actual and notional file is added only when its FileDetails exists, so a set
            ' without a notional model shows an empty Notional Source Files folder.
            If Not (projSet.SourceT3D Is Nothing) Then
                Dim nT3d As New FileNode
                nT3d.Text = projSet.SourceT3D.FileName
                nT3d.Image = imgList.Images("t3d")
                nT3d.Modified = projSet.SourceT3D.LastModified
                nT3d.Tag = projSet.SourceT3D
                nSourceSetActual.Nodes.Add(nT3d)
            End If

            If Not (projSet.SourceTBD Is Nothing) Then
                Dim nTbd As New FileNode
                nTbd.Text = projSet.SourceTBD.FileName
                nTbd.Image = imgList.Images("tbd")
                nTbd.Modified = projSet.SourceTBD.LastModified
                nTbd.Tag = projSet.SourceTBD
                nSourceSetActual.Nodes.Add(nTbd)
            End If

            Dim nSourceSetNotional As New Node
            nSourceSetNotional.Text = "Notional Source Files"
            nSourceSetNotional.Image = imgList.Images("folder")
            nSourceSet.Nodes.Add(nSourceSetNotional)

            If Not (projSet.NotionalT3D Is Nothing) Then
                Dim nT3d As New FileNode
                nT3d.Text = projSet.NotionalT3D.FileName
                nT3d.Image = imgList.Images("t3d")
                nT3d.Modified = projSet.NotionalT3D.LastModified
                nT3d.Tag = projSet.NotionalT3D
                nSourceSetNotional.Nodes.Add(nT3d)
            End If

            If Not (projSet.NotionalTBD Is Nothing) Then
                Dim nTbd As New FileNode
                nTbd.Text = projSet.NotionalTBD.FileName
                nTbd.Image = imgList.Images("tbd")
                nTbd.Modified = projSet.NotionalTBD.LastModified
                nTbd.Tag = projSet.NotionalTBD
                nSourceSetNotional.Nodes.Add(nTbd)
            End If

            ' A missing PCM entry is replaced with an empty FileDetails and kept on the set, so
            ' later code such as CheckUpdated can read its FilePath without a null check.
            If projSet.PCMSourceTBD Is Nothing Then
                projSet.PCMSourceTBD = New FileDetails
            End If

            ' The PCM folder appears only when a PCM path has been set.
            If Not (projSet.PCMSourceTBD.FilePath = "") Then
                Dim nSourceSetPcm As New Node
                nSourceSetPcm.Text = "PCM Source Files"
                nSourceSetPcm.Image = imgList.Images("folder")
                nSourceSet.Nodes.Add(nSourceSetPcm)

                Dim nTbd As New FileNode
                nTbd.Text = projSet.PCMSourceTBD.FileName
                nTbd.Image = imgList.Images("tbd")
                nTbd.Modified = projSet.PCMSourceTBD.LastModified
                nTbd.Tag = projSet.PCMSourceTBD
                nSourceSetPcm.Nodes.Add(nTbd)
            End If
        Next

        ' Each run becomes a folder with fixed TBDs, TSDs, TPDs and Reports children. Files from
        ' the actual, notional and reference file sets are merged into those same folders rather
        ' than separated by model.
        For Each mRun As Run In myProject.Runs
            Dim nRun As New Node()
            nRun.Image = imgList.Images("folder")
            ' The full run directory path is shown as the folder name.
            nRun.Text = mRun.RunDirectory
            nRun.Tag = mRun
            nRuns.Nodes.Add(nRun)

            Dim nRunTbd As New Node
            nRunTbd.Image = imgList.Images("folder")
            nRunTbd.Text = "TBDs"
            nRun.Nodes.Add(nRunTbd)

            Dim nRunTsd As New Node
            nRunTsd.Image = imgList.Images("folder")
            nRunTsd.Text = "TSDs"
            nRun.Nodes.Add(nRunTsd)

            Dim nModelTpd As New Node
            nModelTpd.Image = imgList.Images("folder")
            nModelTpd.Text = "TPDs"
            nRun.Nodes.Add(nModelTpd)

            ' The Reports folder is a FileNode tagged with the run, so ShowContextMenu offers the
            ' export items on it once it has report subfolders.
            Dim nReportFolder As New FileNode
            nReportFolder.Image = imgList.Images("folder")
            nReportFolder.Text = "Reports"
            ' Report nodes carry the Run, not a file, so double-clicking them does nothing; single
            ' clicks are handled by FileNodeLeftClick.
            nReportFolder.Tag = mRun
            nRun.Nodes.Add(nReportFolder)


            ' Add Actual Model Files
            For Each bSet As BuildingSet In mRun.ActualFileSet.BuildingSet

                Dim nRunTbdFile As New FileNode
                nRunTbdFile.Text = bSet.TBDFile.FileName
                nRunTbdFile.Image = imgList.Images("tbd")
                nRunTbdFile.Modified = bSet.TBDFile.LastModified
                nRunTbdFile.Tag = bSet.TBDFile
                nRunTbd.Nodes.Add(nRunTbdFile)

                For Each mTsd As FileDetails In bSet.TSDFiles
                    Dim nRunSimFile As New FileNode
                    nRunSimFile.Text = mTsd.FileName
                    nRunSimFile.Image = imgList.Images("tsd")
                    nRunSimFile.Modified = mTsd.LastModified
                    nRunSimFile.Tag = mTsd
                    nRunTsd.Nodes.Add(nRunSimFile)
                Next
            Next

            ' An empty TPD file name means the model has no plant file yet, and no node is added
            ' for it.
            If (mRun.ActualFileSet.TPDFile.FileName <> "") Then
                Dim nRunTpdFile As New FileNode
                nRunTpdFile.Text = mRun.ActualFileSet.TPDFile.FileName
                nRunTpdFile.Image = imgList.Images("tpd")
                nRunTpdFile.Modified = mRun.ActualFileSet.TPDFile.LastModified
                nRunTpdFile.Tag = mRun.ActualFileSet.TPDFile
                nModelTpd.Nodes.Add(nRunTpdFile)
            End If


            ' Add Notional Model Files
            For Each bSet As BuildingSet In mRun.NotionalFileSet.BuildingSet
                Dim nRunTbdFile As New FileNode
                nRunTbdFile.Text = bSet.TBDFile.FileName
                nRunTbdFile.Image = imgList.Images("tbd")
                nRunTbdFile.Modified = bSet.TBDFile.LastModified
                nRunTbdFile.Tag = bSet.TBDFile
                nRunTbd.Nodes.Add(nRunTbdFile)

                For Each mTsd As FileDetails In bSet.TSDFiles
                    Dim nRunSimFile As New FileNode
                    nRunSimFile.Text = mTsd.FileName
                    nRunSimFile.Image = imgList.Images("tsd")
                    nRunSimFile.Modified = mTsd.LastModified
                    nRunSimFile.Tag = mTsd
                    nRunTsd.Nodes.Add(nRunSimFile)
                Next
            Next

            If (mRun.NotionalFileSet.TPDFile.FileName <> "") Then
                Dim nRunTpdFile As New FileNode
                nRunTpdFile.Text = mRun.NotionalFileSet.TPDFile.FileName
                nRunTpdFile.Image = imgList.Images("tpd")
                nRunTpdFile.Modified = mRun.NotionalFileSet.TPDFile.LastModified
                nRunTpdFile.Tag = mRun.NotionalFileSet.TPDFile
                nModelTpd.Nodes.Add(nRunTpdFile)
            End If


            'Add Reference Models
            For Each bSet As BuildingSet In mRun.ReferenceFileSet.BuildingSet
                Dim nRunTbdFile As New FileNode
                nRunTbdFile.Text = bSet.TBDFile.FileName
                nRunTbdFile.Image = imgList.Images("tbd")
                nRunTbdFile.Modified = bSet.TBDFile.LastModified
                nRunTbdFile.Tag = bSet.TBDFile
                nRunTbd.Nodes.Add(nRunTbdFile)

                For Each mTsd As FileDetails In bSet.TSDFiles
                    Dim nRunSimFile As New FileNode
                    nRunSimFile.Text = mTsd.FileName
                    nRunSimFile.Image = imgList.Images("tsd")
                    nRunSimFile.Modified = mTsd.LastModified
                    nRunSimFile.Tag = mTsd
                    nRunTsd.Nodes.Add(nRunSimFile)
                Next
            Next

            If (mRun.ReferenceFileSet.TPDFile.FileName <> "") Then
                Dim nRunTpdFile As New FileNode
                nRunTpdFile.Text = mRun.ReferenceFileSet.TPDFile.FileName
                nRunTpdFile.Image = imgList.Images("tpd")
                nRunTpdFile.Modified = mRun.ReferenceFileSet.TPDFile.LastModified
                nRunTpdFile.Tag = mRun.ReferenceFileSet.TPDFile
                nModelTpd.Nodes.Add(nRunTpdFile)
            End If

            ' Add Reports Tree Branches
            ' Three types of Building Model Reports exist
            ' Actual Building
            ' Notional Building
            ' & Part L - A combination of the above 2 that is only available if both Actual and Notional have been run succesfully

            Dim bActual As Boolean = False
            ' These flags record which of the three models have results, and they decide whether
            ' the Part L and EPC branches are built below.
            Dim bNotional As Boolean = False
            Dim bReference As Boolean = False

            ' Actual Building
            If Not (mRun.ActualFileSet.ResultSet Is Nothing) Then
                ' Results are present when the file set's ResultSet is not Nothing; nothing here
                ' checks the result files themselves.
                bActual = True

                ' Report folders are FileNodes tagged with the run. With children and no
                ' "Documents" in their text, they get the export-only context menu.
                Dim nActualReportFolder As New FileNode
                nActualReportFolder.Text = "Actual Building Reports"
                nActualReportFolder.Image = imgList.Images("reports")
                ' Each report node stores the run together with a BuildingType and ReportType;
                ' FileNodeLeftClick passes all three to the report panel.
                nActualReportFolder.Tag = mRun
                nReportFolder.Nodes.Add(nActualReportFolder)

                Dim nFuelUsage As New FileNode
                nFuelUsage.Text = "Fuel Usage"
                nFuelUsage.Image = imgList.Images("report")
                nFuelUsage.ReportType = frmPdfExport.ReportType.Fuel_usage
                nFuelUsage.BuildingType = frmPdfExport.BuildingType.Actual_Building
                nFuelUsage.Tag = mRun

                Dim nCategoryUsage As New FileNode
                nCategoryUsage.Text = "Category Usage"
                nCategoryUsage.Image = imgList.Images("report")
                nCategoryUsage.ReportType = frmPdfExport.ReportType.Cat_U
                nCategoryUsage.BuildingType = frmPdfExport.BuildingType.Actual_Building
                nCategoryUsage.Tag = mRun

                Dim nAnnualDemand As New FileNode
                nAnnualDemand.Text = "Annual Demand"
                nAnnualDemand.Image = imgList.Images("report")
                nAnnualDemand.ReportType = frmPdfExport.ReportType.Annual_demand
                nAnnualDemand.BuildingType = frmPdfExport.BuildingType.Actual_Building
                nAnnualDemand.Tag = mRun
                nActualReportFolder.Nodes.Add(nAnnualDemand)

                Dim nAnnualConsumption As New FileNode
                nAnnualConsumption.Text = "Annual Consumption"
                nAnnualConsumption.Image = imgList.Images("report")
                nAnnualConsumption.ReportType = frmPdfExport.ReportType.Annual_consumption
                nAnnualConsumption.BuildingType = frmPdfExport.BuildingType.Actual_Building
                nAnnualConsumption.Tag = mRun
                nActualReportFolder.Nodes.Add(nAnnualConsumption)

                Dim nAnnualEmissions As New FileNode
                nAnnualEmissions.Text = "Annual CO2 Emissions"
                nAnnualEmissions.Image = imgList.Images("report")
                nAnnualEmissions.ReportType = frmPdfExport.ReportType.AnnualCO2eEmissions
                nAnnualEmissions.BuildingType = frmPdfExport.BuildingType.Actual_Building
                nAnnualEmissions.Tag = mRun
                nActualReportFolder.Nodes.Add(nAnnualEmissions)

                Dim nRenewables As New FileNode
                nRenewables.Text = "Renewables Breakdown"
                nRenewables.Image = imgList.Images("report")
                nRenewables.ReportType = frmPdfExport.ReportType.RenewableSummary
                nRenewables.BuildingType = frmPdfExport.BuildingType.Actual_Building
                nRenewables.Tag = mRun
                nActualReportFolder.Nodes.Add(nRenewables)

                Dim nMonthlyDemand As New FileNode
                nMonthlyDemand.Text = "Monthly Demand"
                nMonthlyDemand.Image = imgList.Images("report")
                nMonthlyDemand.ReportType = frmPdfExport.ReportType.Monthly_demand
                nMonthlyDemand.BuildingType = frmPdfExport.BuildingType.Actual_Building
                nMonthlyDemand.Tag = mRun
                nActualReportFolder.Nodes.Add(nMonthlyDemand)

                Dim nMonthlyConsumption As New FileNode
                nMonthlyConsumption.Text = "Monthly Consumption"
                nMonthlyConsumption.Image = imgList.Images("report")
                nMonthlyConsumption.ReportType = frmPdfExport.ReportType.Monthly_consumption
                nMonthlyConsumption.BuildingType = frmPdfExport.BuildingType.Actual_Building
                nMonthlyConsumption.Tag = mRun
                nActualReportFolder.Nodes.Add(nMonthlyConsumption)

                Dim nHourlyDemand As New FileNode
                nHourlyDemand.Text = "Hourly Demand"
                nHourlyDemand.Image = imgList.Images("report")
                nHourlyDemand.ReportType = frmPdfExport.ReportType.Hourly_demand
                nHourlyDemand.BuildingType = frmPdfExport.BuildingType.Actual_Building
                nHourlyDemand.Tag = mRun
                nActualReportFolder.Nodes.Add(nHourlyDemand)

                Dim nHourlyConsumption As New FileNode
                nHourlyConsumption.Text = "Hourly Consumption"
                nHourlyConsumption.Image = imgList.Images("report")
                nHourlyConsumption.ReportType = frmPdfExport.ReportType.Hourly_consumption
                nHourlyConsumption.BuildingType = frmPdfExport.BuildingType.Actual_Building
                nHourlyConsumption.Tag = mRun
                nActualReportFolder.Nodes.Add(nHourlyConsumption)

            End If

            ' Notional Building
            If Not (mRun.NotionalFileSet.ResultSet Is Nothing) Then
                bNotional = True

                Dim nNotionalReportFolder As New FileNode
                nNotionalReportFolder.Text = "Notional Building Reports"
                nNotionalReportFolder.Image = imgList.Images("reports")
                nNotionalReportFolder.Tag = mRun
                nReportFolder.Nodes.Add(nNotionalReportFolder)
                Dim nFuelUsage As New FileNode
                nFuelUsage.Text = "Fuel Usage"
                nFuelUsage.Image = imgList.Images("report")
                nFuelUsage.ReportType = frmPdfExport.ReportType.Fuel_usage
                nFuelUsage.BuildingType = frmPdfExport.BuildingType.Notional_Building
                nFuelUsage.Tag = mRun

                Dim nCategoryUsage As New FileNode
                nCategoryUsage.Text = "Category Usage"
                nCategoryUsage.Image = imgList.Images("report")
                nCategoryUsage.ReportType = frmPdfExport.ReportType.Cat_U
                nCategoryUsage.BuildingType = frmPdfExport.BuildingType.Notional_Building
                nCategoryUsage.Tag = mRun

                Dim nAnnualDemand As New FileNode
                nAnnualDemand.Text = "Annual Demand"
                nAnnualDemand.Image = imgList.Images("report")
                nAnnualDemand.ReportType = frmPdfExport.ReportType.Annual_demand
                nAnnualDemand.BuildingType = frmPdfExport.BuildingType.Notional_Building
                nAnnualDemand.Tag = mRun
                nNotionalReportFolder.Nodes.Add(nAnnualDemand)

                Dim nAnnualConsumption As New FileNode
                nAnnualConsumption.Text = "Annual Consumption"
                nAnnualConsumption.Image = imgList.Images("report")
                nAnnualConsumption.ReportType = frmPdfExport.ReportType.Annual_consumption
                nAnnualConsumption.BuildingType = frmPdfExport.BuildingType.Notional_Building
                nAnnualConsumption.Tag = mRun
                nNotionalReportFolder.Nodes.Add(nAnnualConsumption)

                Dim nAnnualEmissions As New FileNode
                nAnnualEmissions.Text = "Annual CO2 Emissions"
                nAnnualEmissions.Image = imgList.Images("report")
                nAnnualEmissions.ReportType = frmPdfExport.ReportType.AnnualCO2eEmissions
                nAnnualEmissions.BuildingType = frmPdfExport.BuildingType.Notional_Building
                nAnnualEmissions.Tag = mRun
                nNotionalReportFolder.Nodes.Add(nAnnualEmissions)

                Dim nMonthlyDemand As New FileNode
                nMonthlyDemand.Text = "Monthly Demand"
                nMonthlyDemand.Image = imgList.Images("report")
                nMonthlyDemand.ReportType = frmPdfExport.ReportType.Monthly_demand
                nMonthlyDemand.BuildingType = frmPdfExport.BuildingType.Notional_Building
                nMonthlyDemand.Tag = mRun
                nNotionalReportFolder.Nodes.Add(nMonthlyDemand)

                Dim nMonthlyConsumption As New FileNode
                nMonthlyConsumption.Text = "Monthly Consumption"
                nMonthlyConsumption.Image = imgList.Images("report")
                nMonthlyConsumption.ReportType = frmPdfExport.ReportType.Monthly_consumption
                nMonthlyConsumption.BuildingType = frmPdfExport.BuildingType.Notional_Building
                nMonthlyConsumption.Tag = mRun
                nNotionalReportFolder.Nodes.Add(nMonthlyConsumption)

                Dim nHourlyDemand As New FileNode
                nHourlyDemand.Text = "Hourly Demand"
                nHourlyDemand.Image = imgList.Images("report")
                nHourlyDemand.ReportType = frmPdfExport.ReportType.Hourly_demand
                nHourlyDemand.BuildingType = frmPdfExport.BuildingType.Notional_Building
                nHourlyDemand.Tag = mRun
                nNotionalReportFolder.Nodes.Add(nHourlyDemand)

                Dim nHourlyConsumption As New FileNode
                nHourlyConsumption.Text = "Hourly Consumption"
                nHourlyConsumption.Image = imgList.Images("report")
                nHourlyConsumption.ReportType = frmPdfExport.ReportType.Hourly_consumption
                nHourlyConsumption.BuildingType = frmPdfExport.BuildingType.Notional_Building
                nHourlyConsumption.Tag = mRun
                nNotionalReportFolder.Nodes.Add(nHourlyConsumption)

            End If

            ' Reference Building
            If Not (mRun.ReferenceFileSet.ResultSet Is Nothing) Then
                bReference = True

                Dim nReferenceReportFolder As New FileNode
                nReferenceReportFolder.Text = "Reference Building Reports"
                nReferenceReportFolder.Image = imgList.Images("reports")
                nReferenceReportFolder.Tag = mRun
                nReportFolder.Nodes.Add(nReferenceReportFolder)

                Dim nFuelUsage As New FileNode
                nFuelUsage.Text = "Fuel Usage"
                nFuelUsage.Image = imgList.Images("report")
                nFuelUsage.ReportType = frmPdfExport.ReportType.Fuel_usage
                nFuelUsage.BuildingType = frmPdfExport.BuildingType.Reference_Building
                nFuelUsage.Tag = mRun

                Dim nCategoryUsage As New FileNode
                nCategoryUsage.Text = "Category Usage"
                nCategoryUsage.Image = imgList.Images("report")
                nCategoryUsage.ReportType = frmPdfExport.ReportType.Cat_U
                nCategoryUsage.BuildingType = frmPdfExport.BuildingType.Reference_Building
                nCategoryUsage.Tag = mRun

                Dim nAnnualDemand As New FileNode
                nAnnualDemand.Text = "Annual Demand"
                nAnnualDemand.Image = imgList.Images("report")
                nAnnualDemand.ReportType = frmPdfExport.ReportType.Annual_demand
                nAnnualDemand.BuildingType = frmPdfExport.BuildingType.Reference_Building
                nAnnualDemand.Tag = mRun
                nReferenceReportFolder.Nodes.Add(nAnnualDemand)

                Dim nAnnualConsumption As New FileNode
                nAnnualConsumption.Text = "Annual Consumption"
                nAnnualConsumption.Image = imgList.Images("report")
                nAnnualConsumption.ReportType = frmPdfExport.ReportType.Annual_consumption
                nAnnualConsumption.BuildingType = frmPdfExport.BuildingType.Reference_Building
                nAnnualConsumption.Tag = mRun
                nReferenceReportFolder.Nodes.Add(nAnnualConsumption)

                Dim nAnnualEmissions As New FileNode
                nAnnualEmissions.Text = "Annual CO2 Emissions"
                nAnnualEmissions.Image = imgList.Images("report")
                nAnnualEmissions.ReportType = frmPdfExport.ReportType.AnnualCO2eEmissions
                nAnnualEmissions.BuildingType = frmPdfExport.BuildingType.Reference_Building
                nAnnualEmissions.Tag = mRun
                nReferenceReportFolder.Nodes.Add(nAnnualEmissions)

                Dim nMonthlyDemand As New FileNode
                nMonthlyDemand.Text = "Monthly Demand"
                nMonthlyDemand.Image = imgList.Images("report")
                nMonthlyDemand.ReportType = frmPdfExport.ReportType.Monthly_demand
                nMonthlyDemand.BuildingType = frmPdfExport.BuildingType.Reference_Building
                nMonthlyDemand.Tag = mRun
                nReferenceReportFolder.Nodes.Add(nMonthlyDemand)

                Dim nMonthlyConsumption As New FileNode
                nMonthlyConsumption.Text = "Monthly Consumption"
                nMonthlyConsumption.Image = imgList.Images("report")
                nMonthlyConsumption.ReportType = frmPdfExport.ReportType.Monthly_consumption
                nMonthlyConsumption.BuildingType = frmPdfExport.BuildingType.Reference_Building
                nMonthlyConsumption.Tag = mRun
                nReferenceReportFolder.Nodes.Add(nMonthlyConsumption)

                Dim nHourlyDemand As New FileNode
                nHourlyDemand.Text = "Hourly Demand"
                nHourlyDemand.Image = imgList.Images("report")
                nHourlyDemand.ReportType = frmPdfExport.ReportType.Hourly_demand
                nHourlyDemand.BuildingType = frmPdfExport.BuildingType.Reference_Building
                nHourlyDemand.Tag = mRun
                nReferenceReportFolder.Nodes.Add(nHourlyDemand)

                Dim nHourlyConsumption As New FileNode
                nHourlyConsumption.Text = "Hourly Consumption"
                nHourlyConsumption.Image = imgList.Images("report")
                nHourlyConsumption.ReportType = frmPdfExport.ReportType.Hourly_consumption
                nHourlyConsumption.BuildingType = frmPdfExport.BuildingType.Reference_Building
                nHourlyConsumption.Tag = mRun
                nReferenceReportFolder.Nodes.Add(nHourlyConsumption)

            End If

            ' Part L Building
            If (bActual And bNotional) Then

                ' Part L reports need both actual and notional results. The folder is titled "Part
                ' L & EPC Reports" when reference results exist as well.
                Dim nPartLReportFolder As New FileNode
                If bReference Then
                    nPartLReportFolder.Text = "Part L & EPC Reports"
                Else
                    nPartLReportFolder.Text = "Part L Reports"
                End If
                nPartLReportFolder.Image = imgList.Images("reports")
                nPartLReportFolder.Tag = mRun
                nReportFolder.Nodes.Add(nPartLReportFolder)

                Dim nCategoryUsage As New FileNode
                nCategoryUsage.Text = "Category Usage"
                nCategoryUsage.Image = imgList.Images("report")
                nCategoryUsage.ReportType = frmPdfExport.ReportType.Cat_U
                nCategoryUsage.BuildingType = frmPdfExport.BuildingType.Part_L
                nCategoryUsage.Tag = mRun
                nPartLReportFolder.Nodes.Add(nCategoryUsage)

                Dim nFuelUsage As New FileNode
                nFuelUsage.Text = "Fuel Usage"
                nFuelUsage.Image = imgList.Images("report")
                nFuelUsage.ReportType = frmPdfExport.ReportType.Fuel_usage
                nFuelUsage.BuildingType = frmPdfExport.BuildingType.Part_L
                nFuelUsage.Tag = mRun
                nPartLReportFolder.Nodes.Add(nFuelUsage)

                Dim nCO2EMissions As New FileNode
                nCO2EMissions.Text = "CO2 Emissions"
                nCO2EMissions.Image = imgList.Images("report")
                nCO2EMissions.ReportType = frmPdfExport.ReportType.CO2_Emissions
                nCO2EMissions.BuildingType = frmPdfExport.BuildingType.Part_L
                nCO2EMissions.Tag = mRun
                nPartLReportFolder.Nodes.Add(nCO2EMissions)

                Dim nTabular As New FileNode
                nTabular.Text = "Tabular Results"
                nTabular.Image = imgList.Images("report")
                nTabular.ReportType = frmPdfExport.ReportType.Tabular_Results
                nTabular.BuildingType = frmPdfExport.BuildingType.Part_L
                nTabular.Tag = mRun
                nPartLReportFolder.Nodes.Add(nTabular)


                ' The BRUKL folder uses ReportType BrukL, which FileNodeLeftClick ignores, and its
                ' text contains "Documents", which suppresses the context menu for it.
                Dim nPartLDocs As New FileNode
                nPartLDocs.Text = "BRUKL Documents"
                nPartLDocs.Image = imgList.Images("reports")
                nPartLDocs.ReportType = frmPdfExport.ReportType.BrukL
                nPartLDocs.BuildingType = frmPdfExport.BuildingType.Part_L
                nPartLDocs.Tag = mRun
                nReportFolder.Nodes.Add(nPartLDocs)

                ' Each BRUKL output is listed only if its file exists on disk when the tree is
                ' built; files created later appear after the next rebuild.
                If IO.File.Exists(mRun.ActualFileSet.ResultSet.BRUKLPDF.FilePath) Then
                    Dim nBruklPdf As New FileNode
                    nBruklPdf.Text = "BRUKL"
                    nBruklPdf.Image = imgList.Images("pdf")
                    nBruklPdf.ReportType = frmPdfExport.ReportType.BruklPdf
                    nBruklPdf.Tag = mRun
                    nPartLDocs.Nodes.Add(nBruklPdf)
                End If

                If IO.File.Exists(mRun.ActualFileSet.ResultSet.BRUKL2.FilePath) Then
                    Dim nBruklPdf As New FileNode
                    nBruklPdf.Text = "BRUKL Additional"
                    nBruklPdf.Image = imgList.Images("pdf")
                    nBruklPdf.ReportType = frmPdfExport.ReportType.Bruk_l2
                    nBruklPdf.Tag = mRun
                    nPartLDocs.Nodes.Add(nBruklPdf)
                End If

                If IO.File.Exists(mRun.ActualFileSet.ResultSet.BRUKLERR.FilePath) Then
                    Dim nBruklErr As New FileNode
                    nBruklErr.Text = "BRUKL ERR"
                    nBruklErr.Image = imgList.Images("txt")
                    nBruklErr.ReportType = frmPdfExport.ReportType.BruklErr
                    nBruklErr.Tag = mRun
                    nPartLDocs.Nodes.Add(nBruklErr)
                End If

                If IO.File.Exists(mRun.ActualFileSet.ResultSet.BRUKLLOG.FilePath) Then
                    Dim nBruklLog As New FileNode
                    nBruklLog.Text = "BRUKL LOG"
                    nBruklLog.Image = imgList.Images("txt")
                    nBruklLog.ReportType = frmPdfExport.ReportType.BruklLog
                    nBruklLog.Tag = mRun
                    nPartLDocs.Nodes.Add(nBruklLog)
                End If

                If IO.File.Exists(mRun.ActualFileSet.ResultSet.EquivalentSFPFile.FilePath) Then
                    Dim nEquivalentSfp As New FileNode
                    nEquivalentSfp.Text = "Equivalent SFP"
                    nEquivalentSfp.Image = imgList.Images("csv")
                    nEquivalentSfp.ReportType = frmPdfExport.ReportType.EquivalentSFP
                    nEquivalentSfp.Tag = mRun
                    nPartLDocs.Nodes.Add(nEquivalentSfp)
                End If

            End If

            ' EPC Documentation Reports
            If (bActual And bNotional And bReference) Then

                ' EPC documents need actual, notional and reference results all present. Like
                ' BRUKL, each document is listed only when its file exists.
                Dim nEpcReportFolder As New FileNode
                nEpcReportFolder.Text = "EPC Documents"
                nEpcReportFolder.Image = imgList.Images("reports")
                nEpcReportFolder.Tag = mRun
                nReportFolder.Nodes.Add(nEpcReportFolder)

                ' All EPC paths are read from the actual model's result set, as are the BRUKL
                ' paths.
                If IO.File.Exists(mRun.ActualFileSet.ResultSet.EPCPDF.FilePath) Then
                    Dim nEpcPdf As New FileNode
                    nEpcPdf.Text = "EPC"
                    nEpcPdf.Image = imgList.Images("pdf")
                    nEpcPdf.ReportType = frmPdfExport.ReportType.EpcDoc
                    nEpcPdf.Tag = mRun
                    nEpcReportFolder.Nodes.Add(nEpcPdf)
                End If


                If IO.File.Exists(mRun.ActualFileSet.ResultSet.EPCEPCWPDF.FilePath) Then
                    Dim nEpcPdf As New FileNode
                    nEpcPdf.Text = "EPC (Welsh)"
                    nEpcPdf.Image = imgList.Images("pdf")
                    nEpcPdf.ReportType = frmPdfExport.ReportType.EpcEPCWPDF
                    nEpcPdf.Tag = mRun
                    nEpcReportFolder.Nodes.Add(nEpcPdf)
                End If

                If IO.File.Exists(mRun.ActualFileSet.ResultSet.EPCERR.FilePath) Then
                    Dim nEpcErr As New FileNode
                    nEpcErr.Text = "EPC ERR"
                    nEpcErr.Image = imgList.Images("txt")
                    nEpcErr.ReportType = frmPdfExport.ReportType.EpcErr
                    nEpcErr.Tag = mRun
                    nEpcReportFolder.Nodes.Add(nEpcErr)
                End If

                If IO.File.Exists(mRun.ActualFileSet.ResultSet.EPCLOG.FilePath) Then
                    Dim nEpcLog As New FileNode
                    nEpcLog.Text = "EPC LOG"
                    nEpcLog.Image = imgList.Images("txt")
                    nEpcLog.ReportType = frmPdfExport.ReportType.EpcLog
                    nEpcLog.Tag = mRun
                    nEpcReportFolder.Nodes.Add(nEpcLog)
                End If

                If IO.File.Exists(mRun.ActualFileSet.ResultSet.EPCRECPDF.FilePath) Then
                    Dim nEpcRec As New FileNode
                    nEpcRec.Text = "Recommendations"
                    nEpcRec.Image = imgList.Images("pdf")
                    nEpcRec.ReportType = frmPdfExport.ReportType.EpcRec
                    nEpcRec.Tag = mRun
                    nEpcReportFolder.Nodes.Add(nEpcRec)
                End If

            End If
        Next

        ' Reassigning the model makes the tree view display the rebuilt nodes.
        tvwFiles.Model = fileModelField
    End Sub

    ''' <summary>
    ''' Moves the wizard to the page selected in lstPages. Moving back is always allowed. Moving
    ''' forward validates every page from the current one up to, but not including, the target, and
    ''' stops at the first failure. Any exception is reported and the selection is put back on the
    ''' wizard's actual page.
    ''' </summary>
    Private Sub lstPages_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lstPages.ItemSelectionChanged
        Try
            ' A click while a report is showing switches back to the wizard before navigating.
            ' Controls(0) needs Panel2 to hold a control; if it does not, the exception goes to
            ' the Catch below.
            If Not (spltMain.Panel2.Controls(0) Is UKBRWizard) Then
                SetMainView(ViewType.Wizard)
            End If

            ' Selection changes also fire for the item being deselected. With nothing selected
            ' there is no target, so the handler stops.
            If lstPages.SelectedItems.Count = 0 Then
                ' Do Nothing
                Exit Sub
            End If

            ' Show correct page
            Dim newIndex As Integer = lstPages.SelectedItems(0).Index

            Console.WriteLine("from " & oldIndex.ToString & " to " & newIndex.ToString)

            ' Re-selecting the current page, as happens when a failed move is put back, causes no
            ' navigation.
            If newIndex <> oldIndex Then

                ' Check for valid pages before allowing move
                If newIndex < oldIndex Then

                    ' Going back skips validation, so the user can always return to an earlier
                    ' page.
                    UKBRWizard.PageIndex = newIndex
                    UKBRWizField.InitialisePage(UKBRWizard.Pages(UKBRWizard.PageIndex))

                    oldIndex = newIndex

                Else

                    ' Validation starts at the page being left, not at the first page. For
                    ' example, moving from 2 to 5 validates pages 2, 3 and 4, and a failure at
                    ' page 3 leaves i at 3 and ends the loop.
                    Dim i As Integer = oldIndex
                    Dim bValid As Boolean = True

                    While (i < newIndex And bValid)

                        ' WizardPageBase10 is initialised before it is validated, even when it is
                        ' only being passed through.
                        If UKBRWizard.Pages(i) Is UKBRWizField.WizardPageBase10 Then
                            UKBRWizField.InitialisePage(UKBRWizard.Pages(i))
                        End If

                        ' The first page that fails validation stops the loop, because i is no
                        ' longer increased and bValid stays False.
                        bValid = UKBRWizField.ValidatePage(UKBRWizard.Pages(i))

                        If bValid Then
                            i = i + 1
                        End If

                    End While

                    ' Only when every intermediate page passed does the wizard move and the target
                    ' page get initialised.
                    If bValid Then
                        UKBRWizard.PageIndex = newIndex
                        UKBRWizField.InitialisePage(UKBRWizard.Pages(UKBRWizard.PageIndex))
                        oldIndex = newIndex
                    Else
                        bValidating = True
                        ' Putting the selection back raises this handler twice. The clear stops at
                        ' the empty-selection check, and re-selecting oldIndex stops at the
                        ' equal-index check, so no navigation happens.
                        lstPages.SelectedItems.Clear()
                        lstPages.Items(oldIndex).Selected = True
                        Console.WriteLine("change to " & oldIndex.ToString)
                        bValidating = False
                    End If

                End If

            End If


        Catch ex As Exception
            ' The error is shown and the selection put back on the wizard's page.
            MsgBox(ex.Message)
            ' Resynchronises with the wizard's actual page, so the list and the wizard agree after
            ' an error.
            oldIndex = UKBRWizard.PageIndex
            lstPages.SelectedItems.Clear()
            lstPages.Items(oldIndex).Selected = True
        End Try

    End Sub

    Private bValidating As Boolean = False

    ''' <summary>
    ''' Index of the wizard page currently shown, as far as navigation is concerned. It is -1 until
    ''' EnableForm sets it, and it is updated only after a successful move.
    ''' </summary>
    Private oldIndex As Integer = -1


    ''' <summary>
    ''' Disables navigation, the file tree and the menu so the user cannot change pages or projects
    ''' while other work runs. UnlockControls undoes exactly these four settings.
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

    ''' <summary>
    ''' Only redraws the tree; it does not rebuild it from the project, which needs
    ''' PopulateFileList.
    ''' </summary>
    Private Sub tsRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsRefresh.Click
        tvwFiles.Refresh()
    End Sub

    Private Sub tsVerifyPaths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsVerifyPaths.Click

    End Sub

    ''' <summary>
    ''' Shown modally, so the main form waits until the options dialog closes.
    ''' </summary>
    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Dim dlOptions As New frmOptions
        dlOptions.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens a file from the tree in its associated application. Only FileNodes whose Tag is a
    ''' FileDetails are opened, so folders and report nodes, which carry a Run, are ignored.
    ''' </summary>
    Private Sub tvwFiles_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvwFiles.DoubleClick
        Dim obj As Object = Nothing
        Dim FileTreeNode As TreeNodeAdv = Nothing

        ' Acts on the selected node, not on the node under the pointer.
        FileTreeNode = tvwFiles.SelectedNode

        If FileTreeNode Is Nothing Then
            Exit Sub
        End If

        ' A TreeNodeAdv's Tag holds the model node built in PopulateFileList; that node's own Tag
        ' holds the project object.
        obj = FileTreeNode.Tag

        ' The exact type is compared, so subclasses of FileNode would not match. A plain Node is
        ' not a FileNode, so folder nodes are skipped.
        If obj.GetType Is GetType(FileNode) Then
            obj = obj.Tag

            If obj Is Nothing Then
                Exit Sub
            End If

            ' Report FileNodes carry a Run and fail this check, so only real files are launched.
            If obj.GetType Is GetType(FileDetails) Then
                Dim details As FileDetails = obj

                ' Check File is not open by EnergyPlus or Tas before opening
                If EDSL.Controls.FileAccess.IsFileOpen(details.FilePath) Then
                    Exit Sub
                End If

                ' Starting a document path opens it with the program registered for its extension.
                System.Diagnostics.Process.Start(details.FilePath)

            End If

        End If


    End Sub


    ''' <summary>
    ''' Chooses which context menu items to show for a right-clicked tree node and displays the menu
    ''' at the pointer. Run folders get copy, clear and delete; report folders get only the export
    ''' items; the Runs root gets the run items with copy disabled. Leaf reports and Documents
    ''' folders get no menu.
    ''' </summary>
    Private Sub ShowContextMenu(ByVal tnode As TreeNodeAdv)
        ' Visibility is reset each time, because the report-folder branch below hides the run
        ' items and shows the export items.
        ExportAllToPdfToolStripMenuItem.Visible = False
        ExportAllToExcelToolStripMenuItem.Visible = False
        CopyRunToolStripMenuItem.Visible = True
        ToolStripMenuItem3.Visible = True
        ClearRunsToolStripMenuItem.Visible = True
        DeleteToolStripMenuItem.Visible = True

        ' A right-clicked tree node always wraps a model node; nodes without a tagged object show
        ' no menu.
        Dim tagNode As Node = tnode.Tag
        If Not (tagNode.Tag Is Nothing) Then

            If tagNode.Tag.GetType Is GetType(Run) Then
                ' The clicked run becomes the project's current run, so the menu actions and
                ' exports act on it.
                myProject.CurrentRun = tagNode.Tag

                If tagNode.GetType Is GetType(FileNode) Then
                    ' A report node without children is a single report, and a folder whose text
                    ' contains "Documents" is a BRUKL or EPC list; neither gets a menu.
                    If tagNode.Nodes.Count = 0 Or tagNode.Text.Contains("Documents") Then
                        Exit Sub
                    Else
                        ' Report folders hide the run-management items and show only the export
                        ' items.
                        CopyRunToolStripMenuItem.Visible = False
                        ToolStripMenuItem3.Visible = False
                        ClearRunsToolStripMenuItem.Visible = False
                        DeleteToolStripMenuItem.Visible = False
                        ExportAllToPdfToolStripMenuItem.Visible = True
                        ExportAllToExcelToolStripMenuItem.Visible = True
                        ContextMenuStrip1.Show(New System.Drawing.Point(Cursor.Position.X, Cursor.Position.Y))
                    End If

                Else
                    ' A plain Node tagged with a Run is a run folder, so a single run can be
                    ' copied.
                    CopyRunToolStripMenuItem.Enabled = True
                    ContextMenuStrip1.Show(New System.Drawing.Point(Cursor.Position.X, Cursor.Position.Y))
                End If

            End If
            ' The Runs root is tagged with the whole collection. Copy needs a single run, so it is
            ' disabled here while clear and delete stay available.
            If tagNode.Tag.GetType Is GetType(Collection(Of Run)) Then
                CopyRunToolStripMenuItem.Enabled = False
                ContextMenuStrip1.Show(New System.Drawing.Point(Cursor.Position.X, Cursor.Position.Y))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Left clicks open files or reports and right clicks show the context menu; other buttons do
    ''' nothing.
    ''' </summary>
    Private Sub tvwFiles_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeAdvMouseEventArgs) Handles tvwFiles.NodeMouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            FileNodeLeftClick(sender, e)
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Show Context Menu
            ShowContextMenu(e.Node)


        End If
    End Sub

    ''' <summary>
    ''' Handles a left click on a tree node by its ReportType. BRUKL and EPC document nodes open
    ''' their file directly, the BRUKL folder does nothing, and every other FileNode is sent to the
    ''' report panel with its building type, report type and tag. Clicking a plain Node fails the
    ''' cast and is ignored silently.
    ''' </summary>
    Private Sub FileNodeLeftClick(ByVal sender As Object, ByVal e As Global.EDSL.Controls.Tree.TreeNodeAdvMouseEventArgs)
        Try
            ' Folder nodes are plain Nodes, so this assignment throws InvalidCastException, which
            ' the first Catch swallows on purpose.
            Dim clickedNode As FileNode = e.Node.Tag
            Select Case clickedNode.ReportType
                ' The BRUKL Documents folder has no report of its own, so clicking it changes
                ' nothing.
                Case frmPdfExport.ReportType.BrukL
                    Exit Sub
                ' Every document path is read from the actual model's result set, matching how
                ' PopulateFileList built these nodes.
                Case frmPdfExport.ReportType.BruklPdf
                    System.Diagnostics.Process.Start((DirectCast(clickedNode.Tag, Run)).ActualFileSet.ResultSet.BRUKLPDF.FilePath)
                Case frmPdfExport.ReportType.BruklErr
                    System.Diagnostics.Process.Start((DirectCast(clickedNode.Tag, Run)).ActualFileSet.ResultSet.BRUKLERR.FilePath)
                Case frmPdfExport.ReportType.BruklLog
                    System.Diagnostics.Process.Start((DirectCast(clickedNode.Tag, Run)).ActualFileSet.ResultSet.BRUKLLOG.FilePath)
                Case frmPdfExport.ReportType.Bruk_l2
                    System.Diagnostics.Process.Start((DirectCast(clickedNode.Tag, Run)).ActualFileSet.ResultSet.BRUKL2.FilePath)
                Case frmPdfExport.ReportType.EpcDoc
                    System.Diagnostics.Process.Start((DirectCast(clickedNode.Tag, Run)).ActualFileSet.ResultSet.EPCPDF.FilePath)
                Case frmPdfExport.ReportType.EpcErr
                    System.Diagnostics.Process.Start((DirectCast(clickedNode.Tag, Run)).ActualFileSet.ResultSet.EPCERR.FilePath)
                Case frmPdfExport.ReportType.EpcLog
                    System.Diagnostics.Process.Start((DirectCast(clickedNode.Tag, Run)).ActualFileSet.ResultSet.EPCLOG.FilePath)
                Case frmPdfExport.ReportType.EpcRec
                    System.Diagnostics.Process.Start((DirectCast(clickedNode.Tag, Run)).ActualFileSet.ResultSet.EPCRECPDF.FilePath)
                Case frmPdfExport.ReportType.EpcEPCWPDF
                    System.Diagnostics.Process.Start((DirectCast(clickedNode.Tag, Run)).ActualFileSet.ResultSet.EPCEPCWPDF.FilePath)
                Case frmPdfExport.ReportType.EquivalentSFP
                    System.Diagnostics.Process.Start((DirectCast(clickedNode.Tag, Run)).ActualFileSet.ResultSet.EquivalentSFPFile.FilePath)
                ' All remaining report types open inside the studio, with a fresh report panel
                ' created by SetMainView.
                Case Else
                    SetMainView(ViewType.Report)

                    Try
                        ' Some report nodes carry something other than a Run, for example a
                        ' FileDetails. The failed assignment is swallowed, so CurrentRun keeps its
                        ' previous value.
                        myProject.CurrentRun = clickedNode.Tag
                    Catch ex As Exception

                    End Try

                    ' The panel is given the node's building type, report type and tag, so one
                    ' panel type serves every report.
                    ReportView.Initialise(clickedNode.BuildingType, clickedNode.ReportType, clickedNode.Tag)

            End Select

        Catch ex As InvalidCastException
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Puts one view in Panel2 and docks it to fill the panel. Choosing the report view always
    ''' builds a new pnlReports, which ReportView then returns.
    ''' </summary>
    Public Sub SetMainView(ByVal type As ViewType)
        spltMain.Panel2.Controls.Clear()

        Select Case type
            Case ViewType.Wizard
                spltMain.Panel2.Controls.Add(UKBRWizard)
            Case ViewType.Report
                ' Replacing the field first means the ReportView read on the next line returns
                ' this new panel rather than a stale one.
                reportViewField = New pnlReports
                spltMain.Panel2.Controls.Add(ReportView)
        End Select

        ' Docking is applied to whichever view was added, so both views fill the panel.
        spltMain.Panel2.Controls(0).Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Mirrors the project object space's undo and redo availability onto the Edit menu. Call it
    ''' after anything that changes the undo history.
    ''' </summary>
    Public Sub EnableUndoRedo()
        EditUndoToolStripMenuItem.Enabled = myProject.os.CanUndo
        EditRedoToolStripMenuItem.Enabled = myProject.os.CanRedo
    End Sub


    ''' <summary>
    ''' After confirmation, deletes the selected run, or all runs when the Runs root is selected.
    ''' Run directories are removed from disk along with the run data, then the project is cleaned,
    ''' the tree rebuilt and the project saved. Finally the run list on the generation page is
    ''' refreshed if that page is showing.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Dim obj As Object = Nothing
        Dim FileTreeNode As TreeNodeAdv = Nothing

        ' The question is asked before the selection is examined, so it appears even when the
        ' selected node is not a run.
        If (MsgBox("Delete the selected run(s) data and all the generated Tas model files, continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then

            FileTreeNode = tvwFiles.SelectedNode

            If Not (FileTreeNode Is Nothing) Then

                obj = FileTreeNode.Tag

                If Not (obj Is Nothing) Then

                    ' Only plain Node wrappers are considered, which excludes report FileNodes
                    ' that also carry a Run.
                    If obj.GetType Is GetType(Node) Then
                        obj = obj.Tag

                        If Not (obj Is Nothing) Then

                            ' A single run: its directory is deleted first, then the run itself is
                            ' removed from the project.
                            If obj.GetType Is GetType(Run) Then
                                ' Validate Current
                                Dim selRun As Run = obj

                                ' Delete Run Directory if it exists
                                If Directory.Exists(selRun.RunDirectory) Then
                                    Try
                                        ' The directory is deleted recursively. A failure, for
                                        ' example a file held open, is shown, but the run is still
                                        ' removed from the project.
                                        Directory.Delete(selRun.RunDirectory, True)
                                    Catch ex2 As System.IO.IOException
                                        MsgBox(ex2.Message.ToString)
                                    Catch ex As Exception
                                        MsgBox(ex.Message.ToString)
                                    End Try
                                End If

                                ' Delete Run
                                myProject.Runs.Remove(selRun)
                                ' Clean returns the project to use from now on, so the tree
                                ' rebuild and the save below must use the returned instance.
                                myProject = myProject.Clean()
                                PopulateFileList()
                                ' Saving after the tree rebuild writes the removal to the project
                                ' file straight away.
                                myProject.SaveProject(True)
                            End If

                            ' The Runs root is tagged with the collection: every run directory is
                            ' deleted, and then the collection is emptied in one step.
                            If obj.GetType Is GetType(Collection(Of Run)) Then
                                Dim runs As Collection(Of Run) = obj

                                For Each runItem As Run In runs
                                    If Directory.Exists(runItem.RunDirectory) Then
                                        Try
                                            Directory.Delete(runItem.RunDirectory, True)
                                        Catch ex2 As System.IO.IOException
                                            MsgBox(ex2.Message.ToString)
                                        Catch ex As Exception
                                            MsgBox(ex.Message.ToString)
                                        End Try

                                    End If
                                Next

                                ' The collection is cleared after the loop, because removing items
                                ' while For Each walks them would fail.
                                myProject.Runs.Clear()

                                myProject = myProject.Clean()
                                PopulateFileList()
                                myProject.SaveProject(True)

                            End If


                        End If

                    End If
                End If
            End If

            ' The generation page keeps its own list of runs. It is refreshed only when it is the
            ' page showing, detected by its first child control.
            Dim page As Object = UKBRWizard.Pages(UKBRWizard.PageIndex)
            If TypeOf page.Controls(0) Is pnlGeneration Then
                CType(page.Controls(0), pnlGeneration).PopulateRuns()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Like the delete handler, but it removes run records from the project without touching their
    ''' directories, so the generated files stay on disk.
    ''' </summary>
    Private Sub ClearRunsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearRunsToolStripMenuItem.Click
        Dim obj As Object = Nothing
        Dim FileTreeNode As TreeNodeAdv = Nothing

        If (MsgBox("Delete the selected run(s) data only, continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then

            FileTreeNode = tvwFiles.SelectedNode

            If Not (FileTreeNode Is Nothing) Then

                obj = FileTreeNode.Tag

                If Not (obj Is Nothing) Then

                    If obj.GetType Is GetType(Node) Then
                        obj = obj.Tag

                        If Not (obj Is Nothing) Then

                            ' The single-run case only removes the run from the project, then
                            ' cleans, rebuilds the tree and saves.
                            If obj.GetType Is GetType(Run) Then
                                ' Validate Current
                                Dim selRun As Run = obj

                                'Remove Run Directory
                                myProject.Runs.Remove(selRun)
                                myProject = myProject.Clean()
                                PopulateFileList()
                                myProject.SaveProject(True)
                            End If

                            ' For the Runs root every run record is dropped at once; the local
                            ' variable is not needed for that.
                            If obj.GetType Is GetType(Collection(Of Run)) Then
                                Dim runs As Collection(Of Run) = obj

                                myProject.Runs.Clear()

                                myProject = myProject.Clean()
                                PopulateFileList()
                                myProject.SaveProject(True)
                            End If


                        End If
                    End If
                End If
            End If

            ' The generation page's run list is refreshed just as after a delete.
            Dim page As Object = UKBRWizard.Pages(UKBRWizard.PageIndex)
            If TypeOf page.Controls(0) Is pnlGeneration Then
                CType(page.Controls(0), pnlGeneration).PopulateRuns()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies the selected run into a new sibling directory under a name the user chooses. A new
    ''' Run is built and added to the project, the top-level files are copied, and every copied TPD
    ''' and TSD is then rewritten so its links point at the copied TBD and TSD files instead of the
    ''' original run's files. The tree is rebuilt and the project saved afterwards.
    ''' </summary>
    Private Sub CopyRunToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyRunToolStripMenuItem.Click
        Dim obj As Object = Nothing
        Dim FileTreeNode As TreeNodeAdv = Nothing

        If (MsgBox("Copy the selected run(s) data and all the generated Tas model files, continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then

            FileTreeNode = tvwFiles.SelectedNode

            If Not (FileTreeNode Is Nothing) Then

                obj = FileTreeNode.Tag

                If Not (obj Is Nothing) Then

                    If obj.GetType Is GetType(Node) Then
                        obj = obj.Tag

                        If Not (obj Is Nothing) Then

                            If obj.GetType Is GetType(Run) Then
                                ' Validate Current
                                Dim selRun As Run = obj

                                If Directory.Exists(selRun.RunDirectory) Then
                                    Dim nTpd As TPD.TPDDoc = Nothing
                                    Try
                                        Dim newDir As String = ""
                                        ' The name proposed is "copy of " followed by the run's
                                        ' directory name.
                                        Dim defaultDirName As String = "copy of " & selRun.GetRunDirectoryName()

                                        ' InputBox returns an empty string when cancelled, so
                                        ' clearing the name and cancelling both abort.
                                        defaultDirName = InputBox("Enter a run directory name for the copy.", "Copy Run Directory", defaultDirName, Cursor.Position.X, Cursor.Position.Y)

                                        ' Exiting here skips the tree rebuild and the save;
                                        ' nothing has been changed yet.
                                        If defaultDirName = "" Then
                                            Exit Sub
                                        End If

                                        newDir = selRun.RunDirectory
                                        ' The new path is the old one with its last occurrence of the
                                        ' run directory name replaced.
                                        Dim namePos As Integer = newDir.LastIndexOf(selRun.GetRunDirectoryName, StringComparison.Ordinal)
                                        If namePos >= 0 Then
                                            ' Only the last occurrence of the name is replaced, so
                                            ' parent folders sharing the name are untouched. For
                                            ' example, C:\P\Run1 with the name Run1 and the input
                                            ' "copy of Run1" gives C:\P\copy of Run1.
                                            newDir = newDir.Remove(namePos, selRun.GetRunDirectoryName.Length).Insert(namePos, defaultDirName)
                                        End If

                                        ' If the name was not found, newDir still equals the
                                        ' existing source directory and is refused here, as is any
                                        ' existing target.
                                        If Directory.Exists(newDir) Then
                                            MsgBox("Directory already exists. Unable to create copy.", MsgBoxStyle.Critical)
                                            Exit Sub
                                        End If

                                        Cursor.Current = Cursors.WaitCursor

                                        ' The run is built from the old one and the new directory,
                                        ' and added before any files are copied. The links updated
                                        ' below come from this new run's file sets.
                                        Dim nRun As New Run(selRun, newDir)
                                        myProject.Runs.Add(nRun)

                                        'Copy Run Directory
                                        Directory.CreateDirectory(newDir)

                                        ' Only files directly inside the run directory are copied;
                                        ' subdirectories are not.
                                        Dim sourceFiles As String() = Directory.GetFiles(selRun.RunDirectory)
                                        For i As Integer = 0 To UBound(sourceFiles)
                                            ' File.Copy without overwrite throws if a file is
                                            ' already there, which the Catch reports.
                                            File.Copy(sourceFiles(i), Path.Combine(newDir, Path.GetFileName(sourceFiles(i))))
                                        Next

                                        Dim tpdTypeInfo As Type = GetType(TPD.TPDDoc)
                                        ' Each copied TPD still refers to the original run's TBD
                                        ' and TSD files. Entries are matched by file name against
                                        ' the new run's building sets and rewritten to the new
                                        ' paths.
                                        If File.Exists(nRun.ActualFileSet.TPDFile.FilePath) Then
                                            nTpd = New TPD.TPDDocClass()

                                            nTpd.Open(nRun.ActualFileSet.TPDFile.FilePath)

                                            ' The energy centre's TSD data entries are numbered
                                            ' from 1 to the count, inclusive.
                                            For c As Integer = 1 To nTpd.EnergyCentre.GetTSDDataCount()
                                                Dim ss As TPD.TSDData = nTpd.EnergyCentre.GetTSDData(c)
                                                ' Only file names are compared, so a copied file
                                                ' must keep the same name as its original for the
                                                ' link to be rewritten.
                                                Dim nssTBD As String = Path.GetFileName(ss.TBDPath)
                                                Dim nssTSD As String = Path.GetFileName(ss.TSDPath)

                                                For Each bs As UKBRData.BuildingSet In nRun.ActualFileSet.BuildingSet
                                                    ' A matching TBD name updates the TBD path, and then
                                                    ' the first TSD with a matching name within that
                                                    ' building set updates the TSD path.
                                                    If bs.TBDFile.FileName = nssTBD Then
                                                        ss.TBDPath = bs.TBDFile.FilePath

                                                        For Each ts As FileDetails In bs.TSDFiles
                                                            If ts.FileName = nssTSD Then
                                                                ss.TSDPath = ts.FilePath
                                                                Exit For

                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            Next

                                            ' The document is saved and closed, then its COM
                                            ' object released, before the next TPD is opened.
                                            nTpd.Save()
                                            nTpd.Close()

                                            ' nTpd is set back to Nothing after release, so the
                                            ' Catch only closes a document that is still open.
                                            EDSL.Controls.FileAccess.ClearCOMObject(nTpd)
                                            nTpd = Nothing

                                        End If

                                        ' The notional TPD is relinked against the notional file
                                        ' set in the same way.
                                        If File.Exists(nRun.NotionalFileSet.TPDFile.FilePath) Then
                                            nTpd = New TPD.TPDDocClass()

                                            nTpd.Open(nRun.NotionalFileSet.TPDFile.FilePath)

                                            For c As Integer = 1 To nTpd.EnergyCentre.GetTSDDataCount()
                                                Dim ss As TPD.TSDData = nTpd.EnergyCentre.GetTSDData(c)
                                                Dim nssTBD As String = Path.GetFileName(ss.TBDPath)
                                                Dim nssTSD As String = Path.GetFileName(ss.TSDPath)

                                                For Each bs As UKBRData.BuildingSet In nRun.NotionalFileSet.BuildingSet
                                                    If bs.TBDFile.FileName = nssTBD Then
                                                        ss.TBDPath = bs.TBDFile.FilePath

                                                        For Each ts As FileDetails In bs.TSDFiles
                                                            If ts.FileName = nssTSD Then
                                                                ss.TSDPath = ts.FilePath
                                                                Exit For

                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            Next

                                            nTpd.Save()
                                            nTpd.Close()

                                            EDSL.Controls.FileAccess.ClearCOMObject(nTpd)
                                            nTpd = Nothing

                                        End If

                                        ' The reference TPD is relinked against the reference file
                                        ' set in the same way.
                                        If File.Exists(nRun.ReferenceFileSet.TPDFile.FilePath) Then
                                            nTpd = New TPD.TPDDocClass()

                                            nTpd.Open(nRun.ReferenceFileSet.TPDFile.FilePath)

                                            For c As Integer = 1 To nTpd.EnergyCentre.GetTSDDataCount()
                                                Dim ss As TPD.TSDData = nTpd.EnergyCentre.GetTSDData(c)
                                                Dim nssTBD As String = Path.GetFileName(ss.TBDPath)
                                                Dim nssTSD As String = Path.GetFileName(ss.TSDPath)

                                                For Each bs As UKBRData.BuildingSet In nRun.ReferenceFileSet.BuildingSet
                                                    If bs.TBDFile.FileName = nssTBD Then
                                                        ss.TBDPath = bs.TBDFile.FilePath

                                                        For Each ts As FileDetails In bs.TSDFiles
                                                            If ts.FileName = nssTSD Then
                                                                ss.TSDPath = ts.FilePath
                                                                Exit For

                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            Next

                                            nTpd.Save()
                                            nTpd.Close()

                                            EDSL.Controls.FileAccess.ClearCOMObject(nTpd)
                                            nTpd = Nothing

                                        End If

                                        ' Each copied TSD stores the path of its building TBD. It
                                        ' is pointed at the TBD of the same building set in the
                                        ' new run.
                                        For Each bSet As BuildingSet In nRun.ActualFileSet.BuildingSet
                                            For Each tsdFile As FileDetails In bSet.TSDFiles

                                                ' Pairs where either file is missing are skipped, so
                                                ' partly generated runs copy without error.
                                                If Not (File.Exists(tsdFile.FilePath) And File.Exists(bSet.TBDFile.FilePath)) Then
                                                    Continue For
                                                End If

                                                Dim pd As TSD.TSDDocument = Nothing
                                                ' The TSD COM object is created through
                                                ' Retry.RetryAction, which is given the creation
                                                ' call together with the values 5 and 100.
                                                Retry.RetryAction(Sub()
                                                                      pd = New TSD.TSDDocumentClass()
                                                                  End Sub, 5, 100)

                                                pd.open(tsdFile.FilePath)
                                                ' The simulation data's buildingPath is rewritten so
                                                ' the TSD points at the copied TBD.
                                                pd.SimulationData.buildingPath = bSet.TBDFile.FilePath
                                                pd.save()
                                                pd.close()
                                                EDSL.Controls.FileAccess.ClearCOMObject(pd)
                                                pd = Nothing

                                            Next
                                        Next

                                        ' The notional model's TSDs are relinked the same way.
                                        For Each bSet As BuildingSet In nRun.NotionalFileSet.BuildingSet
                                            For Each tsdFile As FileDetails In bSet.TSDFiles

                                                If Not (File.Exists(tsdFile.FilePath) And File.Exists(bSet.TBDFile.FilePath)) Then
                                                    Continue For
                                                End If

                                                Dim pd As TSD.TSDDocument = Nothing
                                                Retry.RetryAction(Sub()
                                                                      pd = New TSD.TSDDocumentClass()
                                                                  End Sub, 5, 100)

                                                pd.open(tsdFile.FilePath)
                                                pd.SimulationData.buildingPath = bSet.TBDFile.FilePath
                                                pd.save()
                                                pd.close()
                                                EDSL.Controls.FileAccess.ClearCOMObject(pd)
                                                pd = Nothing

                                            Next
                                        Next

                                        ' The reference model's TSDs are relinked the same way.
                                        For Each bSet As BuildingSet In nRun.ReferenceFileSet.BuildingSet
                                            For Each tsdFile As FileDetails In bSet.TSDFiles

                                                If Not (File.Exists(tsdFile.FilePath) And File.Exists(bSet.TBDFile.FilePath)) Then
                                                    Continue For
                                                End If

                                                Dim pd As TSD.TSDDocument = Nothing
                                                Retry.RetryAction(Sub()
                                                                      pd = New TSD.TSDDocumentClass()
                                                                  End Sub, 5, 100)

                                                pd.open(tsdFile.FilePath)
                                                pd.SimulationData.buildingPath = bSet.TBDFile.FilePath
                                                pd.save()
                                                pd.close()
                                                EDSL.Controls.FileAccess.ClearCOMObject(pd)
                                                pd = Nothing

                                            Next
                                        Next

                                    Catch ex As Exception
                                        ' On failure any TPD still open is closed, ignoring
                                        ' further errors, and released. The run already added to
                                        ' the project stays there and is saved below.
                                        If nTpd IsNot Nothing Then
                                            Try
                                                nTpd.Close()
                                            Catch
                                            End Try
                                            EDSL.Controls.FileAccess.ClearCOMObject(nTpd)
                                            nTpd = Nothing
                                        End If
                                        MsgBox(ex.Message.ToString)
                                        Cursor.Current = Cursors.Default
                                    End Try
                                End If

                                ' The tree is rebuilt and the project saved even after a failed or
                                ' skipped copy.
                                PopulateFileList()
                                myProject.SaveProject(True)

                            End If


                        End If
                    End If
                End If
            End If

            Dim page As Object = UKBRWizard.Pages(UKBRWizard.PageIndex)
            If TypeOf page.Controls(0) Is pnlGeneration Then
                CType(page.Controls(0), pnlGeneration).PopulateRuns()
            End If

            ' The wait cursor set before copying is reset here once the whole operation has
            ' finished.
            Cursor.Current = Cursors.Default
        End If

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim About As New frmAbout
        About.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the studio help file in the Windows HTML Help viewer. When the wizard is showing, the
    ''' help opens at the topic for the current wizard page.
    ''' </summary>
    Private Sub DocumentationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentationToolStripMenuItem.Click

        ' The Tas installation folder is read from the current user's registry; the help file is
        ' expected under its User Guides folder.
        Dim helpFile As String = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\EDSL\TasManager\TasFiles").GetValue("Path")

        If Not (helpFile.EndsWith("\") Or helpFile.EndsWith("/")) Then
            helpFile = helpFile & "\"
        End If

        helpFile = helpFile & "\User Guides\UK Building Regulations Studio Help.chm"

        If System.IO.File.Exists(helpFile) Then
            Dim href As String = ""

            ' A collapsed Panel1 means no project is open, so the help opens at its default page.
            If Not (spltMain.Panel1Collapsed) Then
                href = "::Step_"

                ' Page indices map to topic words: 0 gives Step_one, and 2 gives "Step_three.htm",
                ' appended to the file path.
                Select Case UKBRWizard.PageIndex
                    Case 0
                        href = href & "one"
                    Case 1
                        href = href & "two"
                    Case 2
                        href = href & "three"
                    Case 3
                        href = href & "four"
                    Case 4
                        href = href & "five"
                    Case 5
                        href = href & "six"
                    Case 6
                        href = href & "seven"
                    ' Pages 7 and 8 share the Step_eight topic.
                    Case 7, 8
                        href = href & "eight"
                    Case 9
                        href = href & "nine"
                    ' Pages beyond 9 use the digits of their index, for example Step_10.htm.
                    Case Else
                        href = href & UKBRWizard.PageIndex.ToString
                End Select

                href = href & ".htm"
            End If

            ' hh.exe takes the file path with "::topic" appended, which opens the help at that
            ' topic.
            System.Diagnostics.Process.Start("hh.exe", helpFile & href)

        Else
            MsgBox("Help document could not be found.", MsgBoxStyle.OkOnly, "File not found")
        End If
    End Sub

    ''' <summary>
    ''' Opens the input summary as a report. The same constant is passed as both building and report
    ''' type, and the whole project is passed as the data.
    ''' </summary>
    Private Sub GenerateInputSummaryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateInputSummaryToolStripMenuItem.Click
        SetMainView(ViewType.Report)
        ReportView.Initialise(frmPdfExport.Constants.SI_Input_Summary, frmPdfExport.Constants.SI_Input_Summary, myProject)
    End Sub

    Private Sub GenerateSystemAndPlantSummaryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateSystemAndPlantSummaryToolStripMenuItem.Click
        SetMainView(ViewType.Report)
        ReportView.Initialise(frmPdfExport.Constants.SI_System_Summary, frmPdfExport.Constants.SI_System_Summary, myProject)
    End Sub

    ''' <summary>
    ''' Flips the AllowMultipleInstances user setting, default False, and shows the new value as the
    ''' menu check.
    ''' </summary>
    Private Sub AllowMultipleInstancesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllowMultipleInstancesToolStripMenuItem.Click
        Dim allow As Boolean = Application.UserAppDataRegistry.GetValue("AllowMultipleInstances", False)
        AllowMultipleInstancesToolStripMenuItem.Checked = Not allow
        Application.UserAppDataRegistry.SetValue("AllowMultipleInstances", Not allow)
    End Sub

    ''' <summary>
    ''' Flips the SkipFlowSizing user setting, default False, which frmMain_Load reads to set this
    ''' checkbox under /dev.
    ''' </summary>
    Private Sub SkipFlowSizingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SkipFlowSizingToolStripMenuItem.Click
        Dim skip As Boolean = Application.UserAppDataRegistry.GetValue("SkipFlowSizing", False)
        SkipFlowSizingToolStripMenuItem.Checked = Not skip
        Application.UserAppDataRegistry.SetValue("SkipFlowSizing", Not skip)
    End Sub

    ''' <summary>
    ''' Undoes the latest object-space change after a confirmation that depends on the kind of
    ''' change and the wizard page, then refreshes the tree view the change belongs to. Cancelling
    ''' exits before EnableUndoRedo runs.
    ''' </summary>
    Private Sub EditUndoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditUndoToolStripMenuItem.Click
        If myProject.os.CanUndo Then
            Dim isBuildingElement As Boolean = False
            Dim undoList As String() = myProject.os.GetUndoList()
            Dim lightingMsg As String = "Continue to undo lighting control changes."
            Dim elementMsg As String = "Continue to undo building element changes."

            ' Only the first entry of the undo list is checked: "Building Element changes" marks
            ' an element change, and anything else counts as a lighting change.
            If undoList(undoList.GetLowerBound(0)) = "Building Element changes" Then
                isBuildingElement = True
            Else
                isBuildingElement = False
            End If

            Select Case UKBRWizard.PageIndex
                ' On page 3 only lighting undos ask first; element undos run without a prompt.
                Case 3
                    If Not isBuildingElement AndAlso MsgBox(lightingMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                ' On page 6 only building element undos ask first; lighting undos run without a
                ' prompt.
                Case 6
                    If isBuildingElement AndAlso MsgBox(elementMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                ' On any other page every undo asks first, with the message matching its kind.
                Case Else
                    If Not isBuildingElement Then
                        If MsgBox(lightingMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    ElseIf MsgBox(elementMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then
                        Exit Sub
                    End If
            End Select

            myProject.os.Undo()
            ' Refreshes the wizard tree the undone change belongs to, so it shows the restored
            ' data.
            If isBuildingElement Then
                UKBRWizField.tvaBE.Refresh()
            Else
                UKBRWizField.tvaLighting.Refresh()
            End If
        End If

        ' Brings the Undo and Redo menu items up to date after the history has changed.
        EnableUndoRedo()

    End Sub

    ''' <summary>
    ''' Mirror of the undo handler: the first redo entry decides the kind, the same page rules
    ''' decide whether to confirm, and the matching tree is refreshed.
    ''' </summary>
    Private Sub EditRedoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditRedoToolStripMenuItem.Click
        If myProject.os.CanRedo Then
            Dim isBuildingElement As Boolean = False
            Dim redoList As String() = myProject.os.GetRedoList()
            Dim lightingMsg As String = "Continue to redo lighting control changes."
            Dim elementMsg As String = "Continue to redo building element changes."

            ' "Building Element changes" at the head of the redo list marks an element change;
            ' anything else is treated as lighting.
            If redoList(redoList.GetLowerBound(0)) = "Building Element changes" Then
                isBuildingElement = True
            Else
                isBuildingElement = False
            End If

            Select Case UKBRWizard.PageIndex
                Case 3
                    If Not isBuildingElement AndAlso MsgBox(lightingMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                Case 6
                    If isBuildingElement AndAlso MsgBox(elementMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                Case Else
                    If Not isBuildingElement Then
                        If MsgBox(lightingMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    ElseIf MsgBox(elementMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then
                        Exit Sub
                    End If
            End Select

            myProject.os.Redo()
            If isBuildingElement Then
                UKBRWizField.tvaBE.Refresh()
            Else
                UKBRWizField.tvaLighting.Refresh()
            End If
        End If

        EnableUndoRedo()
    End Sub

    ''' <summary>
    ''' Opens the export dialog for the current tree node, a report folder, with format "pdf" and
    ''' the current report panel.
    ''' </summary>
    Private Sub ExportAllToPdfToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportAllToPdfToolStripMenuItem.Click
        Dim dl As New frmPdfExport(myProject, tvwFiles.CurrentNode, "pdf", ReportView)
        dl.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same export dialog with format "xls".
    ''' </summary>
    Private Sub ExportAllToExcelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportAllToExcelToolStripMenuItem.Click
        Dim dl As New frmPdfExport(myProject, tvwFiles.CurrentNode, "xls", ReportView)
        dl.ShowDialog()
    End Sub

    Private Sub RecolourSourceT3dToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RecolourSourceT3dToolStripMenuItem.Click
        Dim dl As New frmColour
        dl.ShowDialog()
    End Sub

    ''' <summary>
    ''' Shows the criterion 3 check report for the actual building, built from the whole project
    ''' rather than a single run.
    ''' </summary>
    Private Sub Criterion3CheckToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Criterion3CheckToolStripMenuItem.Click
        SetMainView(ViewType.Report)
        ReportView.Initialise(frmPdfExport.BuildingType.Actual_Building, frmPdfExport.ReportType.Criterion_3_Check, myProject)
    End Sub

    ''' <summary>
    ''' Shows the zone and system assignments report for the whole project, with the same constant
    ''' passed as both types.
    ''' </summary>
    Private Sub ZoneAndSystemAssignmentsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ZoneAndSystemAssignmentsToolStripMenuItem.Click
        SetMainView(ViewType.Report)
        ReportView.Initialise(frmPdfExport.Constants.Zone_and_System_Assignments, frmPdfExport.Constants.Zone_and_System_Assignments, myProject)
    End Sub

    ''' <summary>
    ''' Initialises and validates every wizard page that belongs to the TPDx wizard, then runs the
    ''' studio simulation into TestDirectory under the current directory. A page that fails
    ''' validation only shows a message; the simulation still runs.
    ''' </summary>
    Public Sub Simulate()
        For Each page As WizardPageBase In UKBRWizard.Pages
            ' Only pages found in the TPDx page collection are prepared; all other wizard pages
            ' are left as they are.
            If isTPDXItem(page) Then
                UKBRWizField.InitialisePage(page)
                ' A validation failure is reported but does not stop the loop or the simulation.
                If Not (page.Validate) Then
                    System.Windows.Forms.MessageBox.Show("Failed to validate wizard page")
                End If
            End If
        Next

        ' The output directory is built from the process's current directory, so it changes with
        ' whatever directory the process is in.
        pnlGeneration.Instance.SimulateStudioProject(IO.Path.Combine(IO.Directory.GetCurrentDirectory, "TestDirectory"))
    End Sub

    ''' <summary>
    ''' True when the page is part of the TPDx wizard's page collection, which TPDXWizard fetches
    ''' again on each call.
    ''' </summary>
    Private Function isTPDXItem(ByVal page As WizardPageBase)
        If TPDXWizard.Contains(page) Then
            Return (True)
        End If

        Return (False)
    End Function

End Class
