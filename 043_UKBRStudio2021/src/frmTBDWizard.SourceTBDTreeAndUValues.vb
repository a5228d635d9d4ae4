' Runs the wizard page that lists a project's source sets in a tree, edits them through a
' right-click menu and shows weighted U-value checks. Tree entries carry a SourceSetNode in their
' Tag, and that node's own Tag holds the SourceSet, so every menu handler changes the SourceSet
' and then refreshes the tree. Updating TBD files runs as a chain: each EvolveTBDThread handles
' one source set, and its completion handler advances SubsetIndex and starts the next one. After
' the last set it calls UpdateSourceTBDs. U-values are computed on a BackgroundWorker or directly,
' and then written into a country-specific table by PopulateUvalueTable.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports EDSL.Controls.FileAccess
Imports EDSL.Controls.IFC
Imports EDSL.Controls.Retry
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Wizard
Imports TBD
Imports TIC
Imports UKBRData2021
Imports UKBRData2021.HelperClasses
Imports UKBRData2021.Utilities


Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sorts ListViewItems by the text of one sub-item column using String.Compare, which is
    ''' culture-sensitive and case-aware. For example, "Floors" against "Walls" gives a negative
    ''' result when ascending and a positive one when descending. Only Descending reverses the
    ''' result, so SortOrder.None sorts the same as Ascending.
    ''' </summary>
    Public Class ListViewItemStringComparer
        Implements IComparer
        ''' <summary>
        ''' Index of the sub-item to compare; every compared item must have at least col+1
        ''' sub-items, or the SubItems indexer throws.
        ''' </summary>
        Private col As Integer
        Private order As SortOrder

        Public Sub New()
            col = 0
            order = SortOrder.Ascending
        End Sub

        Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
            col = column
            Me.order = order
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' The -1 is always replaced by the comparison result on the next line.
            Dim returnVal As Integer = -1
            returnVal = [String].Compare(DirectCast(x, ListViewItem).SubItems(col).Text, DirectCast(y, ListViewItem).SubItems(col).Text)
            If order = SortOrder.Descending Then
                returnVal *= -1
            End If
            Return returnVal
        End Function
    End Class

    ''' <summary>
    ''' Tree node that turns its SourceSet into the strings shown in the tree's columns; each
    ''' property returns an empty string when the TBD it reports on is absent.
    ''' </summary>
    Friend Class SourceSetNode
        Inherits EDSL.Controls.Tree.Node

        Private sourceSetField As SourceSet

        ''' <summary>
        ''' Leaves sourceSetField as Nothing, so SourceSet must be assigned before any display
        ''' property is read, because those properties dereference it outside any Try.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Property SourceSet As SourceSet
            Get
                Return sourceSetField
            End Get
            Set(value As SourceSet)
                sourceSetField = value
            End Set
        End Property

        ''' <summary>
        ''' Reports the full FilePath of the source TBD, whereas the PCM and notional columns report
        ''' FileName.
        ''' </summary>
        Public ReadOnly Property SourceTBDFile As String
            Get
                Dim returnVal As String = ""
                If sourceSetField.SourceTBD IsNot Nothing Then
                    returnVal = sourceSetField.SourceTBD.FilePath
                End If
                Return returnVal
            End Get
        End Property

        Public ReadOnly Property PCMSourceTBDFile As String
            Get
                Dim returnVal As String = ""
                If sourceSetField.PCMSourceTBD IsNot Nothing Then
                    returnVal = sourceSetField.PCMSourceTBD.FileName
                End If
                Return returnVal
            End Get
        End Property

        ''' <summary>
        ''' Has three outcomes: the re-export label when ReExport is set; otherwise the notional
        ''' file's name when its path differs from the source path, or the "Same as Source" label
        ''' when the paths match. String.Compare here is case-sensitive, so paths that differ only
        ''' in case count as different. Any exception, such as a missing NotionalTBD or SourceTBD,
        ''' leaves the empty string. For example, after UseActualSourceTBD copies the source path
        ''' into NotionalTBD, this returns "Same as Source for Actual".
        ''' </summary>
        Public ReadOnly Property NotionalSourceTBDFile As String
            Get
                Dim returnVal As String = ""
                If sourceSetField.ReExport Then
                    returnVal = "Re-export and Merge"
                Else
                    Try
                        If String.Compare(sourceSetField.NotionalTBD.FilePath, sourceSetField.SourceTBD.FilePath) <> 0 Then
                            returnVal = sourceSetField.NotionalTBD.FileName
                        Else
                            returnVal = "Same as Source for Actual"
                        End If
                    Catch ex As Exception
                    End Try
                End If
                Return returnVal
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Tree node for building-level details of a source set; GuideADescription joins the use text
    ''' and the size text with ", ", for example "use, size".
    ''' </summary>
    Friend Class SourceSetBuildingNode
        Inherits EDSL.Controls.Tree.Node

        Private sourceSetField As SourceSet
        Private buildFileTypeField As BuildFileType

        ''' <summary>
        ''' Creates a SourceSet up front so that the properties below reach a real object even if
        ''' SourceSet is never assigned.
        ''' </summary>
        Public Sub New()
            sourceSetField = New SourceSet
        End Sub

        Public Property SourceSet As SourceSet
            Get
                Return sourceSetField
            End Get
            Set(value As SourceSet)
                sourceSetField = value
            End Set
        End Property

        Public ReadOnly Property SourceTBDName As String
            Get
                Return SourceSet.SourceTBD.FileName
            End Get
        End Property

        Public ReadOnly Property GuideADescription As String
            Get
                Dim sizeText As String = ""
                Dim useText As String = Functions.CIBSEBuildingUseTypeToString(SourceSet.CIBSEBuildingType)
                sizeText = Functions.CIBSEBuildingSizeTypeToString(SourceSet.CIBSEBuildingSize)
                Return useText & ", " & sizeText
            End Get
        End Property

        ''' <summary>
        ''' Kept separately from the SourceSet; nothing here derives it from the set.
        ''' </summary>
        Public Property BuildingType As BuildFileType
            Get
                Return buildFileTypeField
            End Get
            Set(value As BuildFileType)
                buildFileTypeField = value
            End Set
        End Property

        ''' <summary>
        ''' Always returns an empty string, as does GetACH.
        ''' </summary>
        Public ReadOnly Property GetAirPermeability As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property GetACH As String
            Get
                Return ""
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Runs after each EvolveTBDThread finishes one source set. On failure it stops the whole
    ''' chain: it reports the error and resets SubsetIndex and the progress display. It then
    ''' rebuilds the tree, re-enables the buttons, unlocks both forms and refreshes the main file
    ''' list. The remaining source sets are not processed.
    ''' </summary>
    Private Sub evolveTBDObject_EvolveComplete() Handles evolveTBDObject.EvolveComplete
        If evolveTBDObject.ThreadResult <> DialogResult.OK Then
            ' The message is lowercased before the check, so this match ignores case. Choosing
            ' Cancel in the box that follows closes the whole application.
            If evolveTBDObject.ThreadMessage.ToLower.Contains("open the source") Then
                If MessageBox.Show(evolveTBDObject.ThreadMessage, "Error", MessageBoxButtons.OKCancel, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Cancel Then
                    Application.Exit()
                End If
            Else
                MessageBox.Show("Failed to replace internal conditions in TBD file with the following error: " & evolveTBDObject.ThreadMessage, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            SubsetIndex = 0
            ProgressBar1.Value = 0
            lblProg.Text = ""
            InitSourceTBDTree()
            btnSourceTBD.Enabled = True
            btnUpdateTBD.Enabled = True
            TheWizard.UnlockControls()
            frmMain.UnlockControls()
            frmMain.PopulateFileList()
            frmMain.CheckUpdated()
            Exit Sub
        End If

        ' A weather problem does not stop the chain. The user is told about it, or offered
        ' frmSelectWeather, and then processing moves on to the next set.
        If Not evolveTBDObject.WeatherWasSuccessfullyUpdated Then
            If evolveTBDObject.OriginalWeatherName Is Nothing Then
                MessageBox.Show("The source TBD has no weather file. Please close the studio and assign a weather year to the source TBD before proceeding.", "Invalid Weather", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                Dim answer = MessageBox.Show($"Failed to update the weather year in the source TBD file. The CIBSE 2016 TRY file corresponding to {evolveTBDObject.OriginalWeatherName} could not be found. Would you like to select it now?", "Weather Import", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                If answer = Windows.Forms.DialogResult.OK Then
                    ' SubsetIndex has not been incremented yet, so this refers to the source set
                    ' whose thread just finished.
                    Dim frmSelectWeather As New frmSelectWeather(evolveTBDObject.OriginalWeatherName, evolveTBDObject.projField.Building.SourceSets(SubsetIndex).SourceTBD.FilePath)
                    frmSelectWeather.ShowDialog()
                End If
            End If
        End If

        ' With three source sets, the completions for index 0 and index 1 start the threads for
        ' sets 1 and 2. After set 2 completes, SubsetIndex becomes 3, which is not less than 3, so
        ' the Else branch finishes. The count comes from tmpProj while the path comes from
        ' projField, so both must hold the same number of source sets.
        SubsetIndex += 1
        If SubsetIndex < tmpProj.Building.SourceSets.Count Then
            ' Each new thread reuses the same project and the same progress controls, and must
            ' raise EvolveComplete again for the chain to continue.
            evolveTBDObject = New EvolveTBDThread(evolveTBDObject.projField.Building.SourceSets(SubsetIndex).SourceTBD.FilePath, evolveTBDObject.projField, lblProg, ProgressBar1, tvwRpt)
            evolveTBDObject.Run()
        Else
            ' Reset so that the next update starts again from the first source set.
            SubsetIndex = 0
            ProgressBar1.Value = 0
            lblProg.Text = ""

            TheWizard.UnlockControls()
            frmMain.UnlockControls()
            ' Called only after the whole chain succeeds, using the project the threads worked on.
            UpdateSourceTBDs(evolveTBDObject.projField)
        End If
    End Sub

    ''' <summary>
    ''' When Delete is pressed and the user confirms, deletes the selected source sets and every run
    ''' directory. It then clears the run list, replaces the project with its Clean() result and
    ''' saves it. If any source sets remain, it updates from them.
    ''' </summary>
    Private Sub tvaSourceTBD_KeyUp(sender As Object, e As KeyEventArgs) Handles tvaSourceTBD.KeyUp
        If e.KeyData = Keys.Delete Then
            If tvaSourceTBD.SelectedNodes.Count > 0 Then
                If MsgBox("Delete Source Set(s)? This will also delete all run data purge old data by updating from remaining source sets.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    For Each N In tvaSourceTBD.SelectedNodes
                        Dim sN As Object = N.Tag
                        ' Only tree entries whose Tag is a SourceSetNode are acted on; the
                        ' SourceSet itself is read from that node's inherited Tag.
                        If sN.GetType() Is GetType(SourceSetNode) Then
                            Dim SourceSet As New SourceSet
                            SourceSet = sN.Tag
                            SourceSet.Delete()

                        End If
                    Next

                    For Each R As Run In frmMain.myProject.Runs
                        If Directory.Exists(R.RunDirectory) Then
                            Try
                                ' Deletes recursively. Any error is shown and the loop moves on,
                                ' so the remaining directories are still attempted.
                                Directory.Delete(R.RunDirectory, True)
                            Catch ex As IOException
                                MsgBox(ex.Message.ToString)
                            Catch ex As Exception
                                MsgBox(ex.Message.ToString)
                            End Try
                        End If
                    Next

                    frmMain.myProject.Runs.Clear()
                    ' Clean() returns a project that replaces myProject, so the save and update
                    ' that follow work on the cleaned instance.
                    frmMain.myProject = frmMain.myProject.Clean()
                    frmMain.PopulateFileList()
                    frmMain.myProject.SaveProject(True)

                    If frmMain.myProject.Building.SourceSets.Count > 0 Then
                        UpdateSourceTBDs(frmMain.myProject)
                    End If
                End If
            End If

            ' Runs on every Delete keypress, even when nothing is selected or the user cancels.
            InitSourceTBDTree()
        End If

    End Sub

    ''' <summary>
    ''' On a right-click, shows the source-set menu once at the cursor's screen position if any
    ''' selected entry is a source set. Exit For keeps the menu from opening once per selected
    ''' entry.
    ''' </summary>
    Private Sub tvaSourceTBD_MouseUp(sender As Object, e As MouseEventArgs) Handles tvaSourceTBD.MouseUp

        If e.Button = MouseButtons.Right Then 'Context Menu
            For Each N In tvaSourceTBD.SelectedNodes
                Dim sN As Object = N.Tag
                If sN.GetType() Is GetType(SourceSetNode) Then
                    ContextMenuSourceSet.Show(New Point(Cursor.Position.X, Cursor.Position.Y))
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Marks each selected set for re-export, so its notional column shows "Re-export and Merge"
    ''' after the refresh.
    ''' </summary>
    Private Sub ReExportAndMergeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReExportAndMergeToolStripMenuItem.Click
        For Each N In tvaSourceTBD.SelectedNodes
            Dim sN As Object = N.Tag
            If sN.GetType() Is GetType(SourceSetNode) Then
                CType(sN.Tag, SourceSet).ReExport = True
            End If
        Next
        tvaSourceTBD.Refresh()
    End Sub

    ''' <summary>
    ''' Points the notional TBD at the source TBD's path and clears ReExport, so the notional column
    ''' then shows "Same as Source for Actual".
    ''' </summary>
    Private Sub UseActualSourceTBDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UseActualSourceTBDToolStripMenuItem.Click
        For Each N In tvaSourceTBD.SelectedNodes
            Dim sN As Object = N.Tag
            If sN.GetType() Is GetType(SourceSetNode) Then
                Dim SS As SourceSet = sN.Tag
                SS.NotionalTBD.FilePath = SS.SourceTBD.FilePath
                SS.ReExport = False
            End If
        Next
        tvaSourceTBD.Refresh()
    End Sub

    ''' <summary>
    ''' For each selected source set, asks for a TBD file and opens it read-only through COM. The
    ''' file is accepted as the notional TBD only when its building GUID equals the set's GUID.
    ''' </summary>
    Private Sub SelectExistingTBDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectExistingTBDToolStripMenuItem.Click
        For Each N In tvaSourceTBD.SelectedNodes
            Dim sN As Object = N.Tag
            If sN.GetType() Is GetType(SourceSetNode) Then
                Dim SourceSet As New SourceSet
                SourceSet = CType(sN.Tag, SourceSet)
                Dim strPCMSourceTBD As String
                strPCMSourceTBD = ""
                With frmMain.OpenFileDialog1
                    ' The dialog belongs to frmMain and is shared, so every property is set again
                    ' on each use. The start folder comes from the VB registry setting, and
                    ' FileName is cleared so no earlier file is preselected.
                    .InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
                    .Filter = "tbd files (*.tbd)|*.tbd"
                    .FilterIndex = 1
                    .RestoreDirectory = True
                    .FileName = strPCMSourceTBD
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        strPCMSourceTBD = frmMain.OpenFileDialog1.FileName

                        Dim objTBD As ITBD = Nothing
                        ' The COM document is created through RetryAction with 5 and 100 as its
                        ' retry settings.
                        RetryAction(Sub() objTBD = New TBDDocument, 5, 100)

                        Try
                            ' If the file cannot be opened, the COM object is released and the
                            ' whole handler exits. Any remaining selected sets are skipped and the
                            ' tree is not refreshed.
                            If Not TryOpenFileReadOnly(strPCMSourceTBD, frmMain.AutomatedTest) Then
                                ClearCOMObject(objTBD)
                                objTBD = Nothing
                                Exit Sub
                            End If
                            objTBD.openReadOnly(strPCMSourceTBD)
                            If objTBD.Building.GUID = SourceSet.GUID Then
                                SourceSet.NotionalTBD.FilePath = strPCMSourceTBD
                                SourceSet.ReExport = False
                            Else
                                MsgBox("Selected TBD file has a different building GUID")
                            End If
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try

                        ' Runs after both the success path and the Catch, so the COM object is
                        ' released for every file that reached the Try.
                        ClearCOMObject(objTBD)
                        objTBD = Nothing
                    End If
                End With
            End If
        Next
        tvaSourceTBD.Refresh()
    End Sub

    ''' <summary>
    ''' For each selected set, asks for a PCM source TBD, with a dialog title naming the set's
    ''' source file, and stores the file if the building accepts it.
    ''' </summary>
    Private Sub AddPCMToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddPCMToolStripMenuItem.Click

        For Each N In tvaSourceTBD.SelectedNodes
            Dim sN As Object = N.Tag
            If sN.GetType() Is GetType(SourceSetNode) Then
                Dim SourceSet As New SourceSet
                SourceSet = sN.Tag
                Dim strPCMSourceTBD As String = ""
                With frmMain.OpenFileDialog1
                    .InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
                    .Filter = "tbd files (*.tbd)|*.tbd"
                    .FilterIndex = 1
                    .RestoreDirectory = True
                    .Title = "Open PCM Source TBD File for """ & SourceSet.SourceTBD.FileName & """"
                    .FileName = strPCMSourceTBD
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        strPCMSourceTBD = frmMain.OpenFileDialog1.FileName
                        Try
                            ' A file that cannot be opened exits the whole handler, skipping the
                            ' remaining sets and both refresh calls.
                            If Not TryOpenFile(strPCMSourceTBD) Then Exit Sub
                            ' A rejected file clears the PCM path, so choosing an invalid file
                            ' also removes any PCM file attached earlier.
                            If frmMain.myProject.Building.checkPCMSourceTBD(strPCMSourceTBD, SourceSet) Then
                                SourceSet.PCMSourceTBD.FilePath = strPCMSourceTBD
                                ' Records the file's last-modified time together with the newly
                                ' accepted path.
                                SourceSet.PCMSourceTBD.UpdateLastModified()
                            Else
                                SourceSet.PCMSourceTBD.FilePath = ""
                            End If
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try
                    End If
                End With
            End If
        Next
        tvaSourceTBD.Refresh()
        frmMain.PopulateFileList()
    End Sub

    ''' <summary>
    ''' Clears the PCM path of each selected set, then refreshes the tree and the main file list so
    ''' both show the change.
    ''' </summary>
    Private Sub RemovePCMToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemovePCMToolStripMenuItem.Click
        For Each N In tvaSourceTBD.SelectedNodes
            Dim sN As Object = N.Tag
            If sN.GetType() Is GetType(SourceSetNode) Then
                Dim SourceSet As New SourceSet
                SourceSet = sN.Tag
                SourceSet.PCMSourceTBD.FilePath = ""
            End If
        Next
        tvaSourceTBD.Refresh()
        frmMain.PopulateFileList()
    End Sub

    ''' <summary>
    ''' The menu item and the update button run the same update on the main form's project.
    ''' </summary>
    Private Sub UpdateSourceTBDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateSourceTBDToolStripMenuItem.Click
        UpdateSourceTBDs(frmMain.myProject)
    End Sub

    Private Sub btnUpdateTBD_Click(sender As Object, e As EventArgs) Handles btnUpdateTBD.Click
        UpdateSourceTBDs(frmMain.myProject)

    End Sub

    ''' <summary>
    ''' Adds one row with these columns: name, limit text, weighted U, maximum U, and the name of
    ''' the surface with the maximum. Only the weighted value is checked. Both it and the limit are
    ''' rounded to two decimals before comparing, so 0.264 gives "0.26", which is not above 0.26,
    ''' while 0.266 gives "0.27", which is shown in red.
    ''' </summary>
    Public Sub AddUValueItem(myWeightedUValue As WeightedUValueObj, itemName As String, weightedLimitText As String,
                             maxLimitText As String, weightedLimit As Single, maxLimit As Single)
        Dim item As New ListViewItem
        item = lvwUValues.Items.Add(itemName)
        item.SubItems.Add(weightedLimitText)
        item.SubItems.Add(Format(myWeightedUValue.WeightedUValue, "0.##"))
        item.SubItems.Add(Format(myWeightedUValue.MaxUValue, "0.##"))
        item.SubItems.Add(myWeightedUValue.MaxSurfName)
        ' Must be False for the sub-item ForeColor set below to take effect; otherwise the row's
        ' own style overrides it.
        item.UseItemStyleForSubItems = False
        If CDbl(Format(myWeightedUValue.WeightedUValue, "0.##")) > CDbl(Format(weightedLimit, "0.##")) Then
            ' Sub-item 2 is the weighted U-value cell.
            item.SubItems(2).ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Three-column version for the Ireland list. A weightedLimit of 0 turns off the red marking
    ''' for that row.
    ''' </summary>
    Public Sub AddUValueItemIreland(myWeightedUValue As WeightedUValueObj, itemName As String, weightedLimitText As String, weightedLimit As Single)
        Dim item As New ListViewItem
        item = lvwUValuesIreland.Items.Add(itemName)
        item.SubItems.Add(weightedLimitText)
        item.SubItems.Add(Format(myWeightedUValue.WeightedUValue, "0.##"))
        item.UseItemStyleForSubItems = False
        If CDbl(Format(myWeightedUValue.WeightedUValue, "0.##")) > CDbl(Format(weightedLimit, "0.##")) And weightedLimit <> 0 Then
            item.SubItems(2).ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Runs CalcWeightedUValue on the worker thread using the building passed as the argument. The
    ''' resulting collection goes to RunWorkerCompleted through e.Result.
    ''' </summary>
    Private Sub UValueThread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles UValueThread.DoWork
        Dim myBuilding As UKBRData2021.Building = CType(e.Argument, UKBRData2021.Building)
        e.Result = myBuilding.CalcWeightedUValue()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. Reading e.Result rethrows any exception from DoWork, wrapped in a
    ''' TargetInvocationException.
    ''' </summary>
    Private Sub UValueThread_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles UValueThread.RunWorkerCompleted
        ProgressBar2.Visible = False
        PopulateUvalueTable(CType(e.Result, Collection(Of WeightedUValueObj)))
    End Sub

    ''' <summary>
    ''' Clears both lists and shows the main one. Then, depending on the building's country, it sets
    ''' the page description and footnotes and adds one row per element category with that country's
    ''' limits. For example, in England walls with a weighted U of 0.30 exceed 0.26 and are shown in
    ''' red.
    ''' </summary>
    Private Sub PopulateUvalueTable(col As Collection(Of WeightedUValueObj))
        ' The country is read from the main project's building, so col should come from that same
        ' building for the rows to match.
        Dim myBuilding As UKBRData2021.Building = frmMain.myProject.Building
        lvwUValues.Items.Clear()
        lvwUValuesIreland.Items.Clear()

        Dim uValue As WeightedUValueObj
        Select Case myBuilding.Country
            Case CountryType.England
                lvwUValues.Visible = True
                lvwUValuesIreland.Visible = False
                Label10.Visible = True
                Label11.Visible = True
                Label12.Visible = True
                WizardPageBase5.Description = "Part L U-Value Check"
                lblStep4Label2.Text = "* Automatic U-value check by the tool does not apply to curtain walls whose limiting standards are similar to those for windows."
                lblStep4Label3.Text = "** Display windows and similar glazing are not required to meet the standard given in this table."
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.Walls, col)
                AddUValueItem(uValue, "Walls*", "0.26", "0.26", 0.26, 0.26)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.Floors, col)
                AddUValueItem(uValue, "Floors", "0.18", "0.18", 0.18, 0.18)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.PitchedRoofs, col)
                AddUValueItem(uValue, "Pitched roofs", "0.16", "0.16", 0.16, 0.16)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.FlatRoofs, col)
                AddUValueItem(uValue, "Flat roofs", "0.18", "0.18", 0.18, 0.18)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.WindowsRoofWindows, col)
                AddUValueItem(uValue, "Windows** and roof windows", "1.6", "1.6", 1.6, 1.6)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.Rooflights, col)
                AddUValueItem(uValue, "Rooflights", "2.2", "2.2", 2.2, 2.2)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.PersonnelDoors, col)
                AddUValueItem(uValue, "Personnel doors", "1.6", "1.6", 1.6, 1.6)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.VehicleAccessSimilarLargeDoors, col)
                AddUValueItem(uValue, "Vehicle access & similar large doors", "1.3", "1.3", 1.3, 1.3)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.HighUsageEntranceDoors, col)
                AddUValueItem(uValue, "High usage entrance doors", "3", "3", 3, 3)
            ' Scotland shows a separate maximum limit text for each element. Its roofs use a
            ' single AllRoofs row instead of separate pitched and flat rows.
            Case CountryType.Scotland 'Section 6
                lvwUValues.Visible = True
                lvwUValuesIreland.Visible = False
                Label10.Visible = True
                Label11.Visible = True
                Label12.Visible = True
                WizardPageBase5.Description = "Section 6 U-Value Check"
                lblStep4Label2.Text = "* Automatic U-value check by the tool does not apply to curtain walls whose limiting standards are similar to those for windows."
                lblStep4Label3.Text = "** Display windows and similar glazing are not required to meet the standard given in this table."
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.Walls, col)
                AddUValueItem(uValue, "Walls*", "0.21", "0.7", 0.21, 0.7)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.Floors, col)
                AddUValueItem(uValue, "Floors", "0.18", "0.7", 0.18, 0.7)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.AllRoofs, col)
                AddUValueItem(uValue, "Roofs", "0.16", "0.35", 0.16, 0.16)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.WindowsRoofWindows, col)
                AddUValueItem(uValue, "Windows** and roof windows", "1.6", "3.3", 1.6, 3.3)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.Rooflights, col)
                AddUValueItem(uValue, "Rooflights", "2.2", "3.8", 2.2, 3.8)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.PersonnelDoors, col)
                AddUValueItem(uValue, "Personnel doors", "1.4", "3.3", 1.4, 3.3)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.VehicleAccessSimilarLargeDoors, col)
                AddUValueItem(uValue, "Vehicle access & similar large doors", "1.5", "3.3", 1.5, 3.3)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.HighUsageEntranceDoors, col)
                AddUValueItem(uValue, "High usage entrance doors", "3", "3", 3, 3)
            ' Northern Ireland splits windows and roof windows into separate rows, each with its
            ' own limit.
            Case CountryType.NorthernIreland
                lvwUValues.Visible = True
                lvwUValuesIreland.Visible = False
                Label10.Visible = True
                Label11.Visible = True
                Label12.Visible = True
                WizardPageBase5.Description = "Part L U-Value Check"
                lblStep4Label2.Text = "* Automatic U-value check by the tool does not apply to curtain walls whose limiting standards are similar to those for windows."
                lblStep4Label3.Text = "** Display windows and similar glazing are not required to meet the standard given in this table."
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.Walls, col)
                AddUValueItem(uValue, "Walls*", "0.26", "0.26", 0.26, 0.26)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.Floors, col)
                AddUValueItem(uValue, "Floors", "0.22", "0.22", 0.22, 0.22)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.PitchedRoofs, col)
                AddUValueItem(uValue, "Pitched roofs", "0.2", "0.2", 0.2, 0.2)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.FlatRoofs, col)
                AddUValueItem(uValue, "Flat roofs", "0.2", "0.2", 0.2, 0.2)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.JustWindows, col)
                AddUValueItem(uValue, "Windows**", "1.6", "1.6", 1.6, 1.6)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.JustRoofWindows, col)
                AddUValueItem(uValue, "Roof windows", "1.8", "1.8", 1.8, 1.8)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.Rooflights, col)
                AddUValueItem(uValue, "Rooflights", "2.2", "2.2", 2.2, 2.2)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.PersonnelDoors, col)
                AddUValueItem(uValue, "Personnel doors", "1.8", "1.8", 1.8, 1.8)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.VehicleAccessSimilarLargeDoors, col)
                AddUValueItem(uValue, "Vehicle access & similar large doors", "1.3", "1.3", 1.3, 1.3)
                uValue = myBuilding.WeightedUValueByType(Functions.WeightedUValueObjType.HighUsageEntranceDoors, col)
                AddUValueItem(uValue, "High usage entrance doors", "3", "3", 3, 3)
            ' Any other country throws only after both lists were cleared, so the table is left
            ' empty.
            Case Else
                Throw New NotImplementedException
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the building-element tree first, then computes U-values on the UI thread without
    ''' using UValueThread or its progress bar.
    ''' </summary>
    Private Sub btnUVRefresh_Click(sender As Object, e As EventArgs) Handles btnUVRefresh.Click
        Dim myBuilding As UKBRData2021.Building = frmMain.myProject.Building
        InitBETree()
        PopulateUvalueTable(myBuilding.CalcWeightedUValue())
    End Sub

End Class
