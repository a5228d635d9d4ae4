' Runs a multi-page wizard that loads building data from a TBD file and lets the user assign
' element categories, regulation year, climate zone, construction database and zone types, then
' generates buildings from the project. Every page change goes through InitialisePage, which fills
' that page's controls from My.Forms.frmMain.myProject.WzdGeometry and decides which wizard
' buttons show. Two BackgroundWorkers keep the long steps off the UI thread: bgwImport loads the
' TBD data when the file page is first shown or the file has changed, and bgw runs generation from
' the Run button. The form stays disabled while either worker runs, and the worker's completion
' handler re-enables or closes it. Tree models are rebuilt from the project on each visit, and
' edits made through menus, combos and the zone panel go straight into the shared project objects.
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Wizard
Imports EDSL.Controls
Imports System.Threading
Imports System.ComponentModel
Imports System.Globalization
Imports System.Collections.ObjectModel
Imports NPOData

Public Class frmGeometryWzd
    ''' <summary>
    ''' Gives callers the wizard control so they can reach its pages and buttons; InitialisePage
    ''' uses it to choose which buttons to show.
    ''' </summary>
    Public ReadOnly Property TheWizard As WizardForm
        Get
            Return wzdGeometry
        End Get
    End Property

    ''' <summary>
    ''' Model behind tvaBE. InitBETree clears and refills it each time the element page is shown,
    ''' and the column-click sort reorders it in place.
    ''' </summary>
    Private beModelField As New TreeModel
    ''' <summary>
    ''' Model behind tvaZones. InitZoneTree rebuilds it whenever the zone page is shown or the
    ''' group-type filter changes.
    ''' </summary>
    Private zoneModelField As New TreeModel
    ''' <summary>
    ''' Zone editing panel, created once with this form and docked into the zone page's right-hand
    ''' split panel on the first visit only.
    ''' </summary>
    Private pnlZones As New pnlZonesEdit(Me)
    ''' <summary>
    ''' True from InitialiseWzd until the import worker completes, so the first visit to the file
    ''' page loads the data even when the file is unchanged.
    ''' </summary>
    Private bInitialize As Boolean
    ''' <summary>
    ''' Passed to CreateBPRM when generation runs; set by InitialiseWzd.
    ''' </summary>
    Private bUseT3D As Boolean
    ''' <summary>
    ''' Written by bgw_DoWork on the worker thread and read in bgw_RunWorkerCompleted on the UI
    ''' thread, after the work has finished.
    ''' </summary>
    Private GenerationSucceeded As Boolean

    ''' <summary>
    ''' Resource lookup for the user-facing text on this form.
    ''' </summary>
    Dim rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager

    ''' <summary>
    ''' Works out the page the wizard is moving to. When that page is index 5, it checks the
    ''' construction database path against the regulation year. It then prepares the target page and
    ''' saves the project.
    ''' </summary>
    Private Sub WizardForm1_Next(ByVal sender As System.Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles wzdGeometry.Next

        Dim nextIndex As Integer = 0
        nextIndex = wzdGeometry.PageIndex + 1
        ' Clamps the target to the last page. With 7 pages and PageIndex 6, nextIndex would be 7
        ' and is set back to 6.
        If wzdGeometry.PageIndex + 1 > wzdGeometry.Pages.Count - 1 Then nextIndex = wzdGeometry.Pages.Count - 1

        ' The check only warns: whatever the user answers, navigation continues and the path is
        ' not changed.
        If (nextIndex = 5) Then 'regulation or climate zone changed
            Dim tcdPath As String = My.Forms.frmMain.myProject.WzdGeometry.Building.TCDPath

            ' Each case warns when the TCD path contains one of the year strings listed in it; a
            ' stored regulation value with no case here gets no check. Contains is case-sensitive
            ' and matches anywhere in the path, folder names included.
            Select Case My.Forms.frmMain.myProject.WzdGeometry.WzdGeometryRegYear

                Case 0 'regulation year is 2004
                    If tcdPath.Contains("2010") OrElse tcdPath.Contains("2013") OrElse tcdPath.Contains("2016") OrElse tcdPath.Contains("2019") Then
                        MsgBox(rm.GetString("STR_TCDMayBeWrongVersion"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
                    End If

                Case 1 'regulation year is 2010
                    If tcdPath.Contains("2007") OrElse tcdPath.Contains("2013") OrElse tcdPath.Contains("2016") OrElse tcdPath.Contains("2019") Then
                        MsgBox(rm.GetString("STR_TCDMayBeWrongVersion"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
                    End If

                Case 2 'regulation year is 2013
                    If tcdPath.Contains("2007") OrElse tcdPath.Contains("2010") OrElse tcdPath.Contains("2016") OrElse tcdPath.Contains("2019") Then
                        MsgBox(rm.GetString("STR_TCDMayBeWrongVersion"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
                    End If

                Case 3 'regulation year is 2016
                    If tcdPath.Contains("2007") OrElse tcdPath.Contains("2010") OrElse tcdPath.Contains("2013") OrElse tcdPath.Contains("2019") Then
                        MsgBox(rm.GetString("STR_TCDMayBeWrongVersion"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
                    End If

            End Select

        End If

        ' The target page is prepared before the wizard shows it, and the project is saved on
        ' every forward step.
        InitialisePage(wzdGeometry.Pages.Item(nextIndex))
        My.Forms.frmMain.myProject.SaveProject(True)
    End Sub

    Private Sub WizardForm1_Back(ByVal sender As System.Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles wzdGeometry.Back
        ' Re-prepares the page the event reports as current; unlike Next, nothing is saved here.
        InitialisePage(e.CurrentPage)
    End Sub

    ''' <summary>
    ''' Entry point before the wizard is shown: stores the source TBD in the project, returns to the
    ''' welcome page and prepares it.
    ''' </summary>
    Sub InitialiseWzd(ByVal myFile As FileDetails, ByVal bT3D As Boolean)
        ' Set first so the file page forces an import on its first visit.
        bInitialize = True

        My.Forms.frmMain.myProject.WzdGeometry.SourceTBD = myFile

        wzdGeometry.PageIndex = WizardWelcomePage1.Index

        bUseT3D = bT3D

        InitialisePage(wzdGeometry.Pages(0))
    End Sub

    ''' <summary>
    ''' Fills one page's controls from the shared project data and sets the wizard buttons. Select
    ''' Case True runs only the branch whose page reference matches the given page.
    ''' </summary>
    Sub InitialisePage(ByVal page As WizardPageBase)
        Dim myWzdGeometry As WzdGeometry = My.Forms.frmMain.myProject.WzdGeometry

        ' Next is offered on every page but the last, which generates with its own Run button.
        Dim canClickNext As Boolean = page.Index < wzdGeometry.Pages.Count - 1

        Select Case True

            ' The welcome page needs nothing filled in, so its case is empty.
            Case (page Is WizardWelcomePage1)

            Case (page Is WizardPageBase2) 'read and initialise the TBD file
                txtProg.Text = ""
                ' The bar is sized for five steps. bgwImport_ProgressChanged adds one step per
                ' progress report, and the completion handler fills the bar to Maximum.
                prgLoading.Maximum = 5
                prgLoading.Value = 0
                txtTBDFile.Text = myWzdGeometry.SourceTBD.FilePath

                Dim bFileChanged As Boolean = False

                If IO.File.Exists(myWzdGeometry.SourceTBD.FilePath) Then

                    ' If the file's write time differs from the one stored when it was last
                    ' loaded, the user is asked whether to reload; answering No keeps the data
                    ' already loaded.
                    If IO.File.GetLastWriteTime(myWzdGeometry.SourceTBD.FilePath) <> myWzdGeometry.SourceTBD.LastModified Then
                        If MsgBox(FmtStr("FMT_SourceFileNameHasChangedUpdateSourceFile", myWzdGeometry.SourceTBD.FileName), MsgBoxStyle.Question + MsgBoxStyle.YesNo, rm.GetString("LBL_BuildingGeneratorWizard")) = MsgBoxResult.Yes Then

                            bFileChanged = True

                        End If
                    End If

                    ' Import runs if the user asked for a reload or if this is the first visit
                    ' after InitialiseWzd; otherwise the data already in the project is used.
                    If bFileChanged OrElse bInitialize Then

                        ' Stays disabled until bgwImport_RunWorkerCompleted re-enables the form or
                        ' closes it.
                        Me.Enabled = False

                        bgwImport.RunWorkerAsync(myWzdGeometry)

                        ' Leaves before the button update at the end of this method, so the page
                        ' keeps whatever buttons it had.
                        Exit Sub

                    End If

                Else
                    ' With the file missing, only a message is shown; the page stays open with the
                    ' stored path displayed.
                    MsgBox(FmtStr("FMT_TheSourceFilePathIsInvalidPath", myWzdGeometry.SourceTBD.FilePath) + vbNewLine + vbNewLine + rm.GetString("STR_TheFileHasBeenMovedOrDeleted") + vbNewLine + vbNewLine + rm.GetString("STR_PleaseReplaceTheFile"), MsgBoxStyle.Exclamation, rm.GetString("LBL_BuildingGeneratorWizard"))
                End If



            Case (page Is WizardPageBase6) 'Set Climate Zone and Reg year

                ' The list is rebuilt on each visit from four fixed regulation years.
                cmbRegulation.Items.Clear()
                cmbRegulation.Items.Add(New ComboItem(regYear.reg2007, Project.RegYearToString(regYear.reg2007)))
                cmbRegulation.Items.Add(New ComboItem(regYear.reg2010, Project.RegYearToString(regYear.reg2010)))
                cmbRegulation.Items.Add(New ComboItem(regYear.reg2013, Project.RegYearToString(regYear.reg2013)))
                cmbRegulation.Items.Add(New ComboItem(regYear.reg2016, Project.RegYearToString(regYear.reg2016)))

                ' Setting SelectedIndex raises cmbRegulation_SelectedIndexChanged, which writes
                ' the year back to the project and rebuilds the climate zone list. If the stored
                ' year is not among the four, nothing is selected.
                For i As Integer = 0 To cmbRegulation.Items.Count - 1
                    If CType(cmbRegulation.Items(i), ComboItem).EnumValue = My.Forms.frmMain.myProject.WzdGeometry.WzdGeometryRegYear Then
                        cmbRegulation.SelectedIndex = i
                        Exit For
                    End If
                Next

                ' Built again here so the climate list exists even when no regulation item was
                ' selected above.
                InitClimateZoneCombo()

            Case (page Is WizardPageBase3) 'make and initialise BE groups

                ' The element tree is rebuilt from the building on every visit, so categories
                ' already set on elements show again.
                InitBETree(myWzdGeometry)


            Case (page Is WizardPageBase5) 'set the 90.1 construction DB path
                ' Shows the stored TCD path; btnConOpenDlg_Click is the only place on this form
                ' that changes it.
                txtConDBPath.Text = My.Forms.frmMain.myProject.WzdGeometry.Building.TCDPath

            Case (page Is WizardPageBase7) 'set the zone category and zone types
                ' Index 0 is the no-filter entry with value -1 and index 4 is zone sets; the
                ' selection below and tvaZones_ColumnClicked rely on this order.
                cmbZGTFilter.Items.Clear()

                Dim ci As ComboItem = New ComboItem(-1, rm.GetString("LBL_NoFilter"))
                Dim ci1 As ComboItem = New ComboItem(TBD.ZoneGroupType.ZoneGroupType_ZoneGroups, TBDZoneGroupTypeToString(TBD.ZoneGroupType.ZoneGroupType_ZoneGroups))
                Dim ci2 As ComboItem = New ComboItem(TBD.ZoneGroupType.ZoneGroupType_HVACSystemGroups, TBDZoneGroupTypeToString(TBD.ZoneGroupType.ZoneGroupType_HVACSystemGroups))
                Dim ci3 As ComboItem = New ComboItem(TBD.ZoneGroupType.ZoneGroupType_OutputGroups, TBDZoneGroupTypeToString(TBD.ZoneGroupType.ZoneGroupType_OutputGroups))
                Dim ci4 As ComboItem = New ComboItem(TBD.ZoneGroupType.ZoneGroupType_ZoneSets, TBDZoneGroupTypeToString(TBD.ZoneGroupType.ZoneGroupType_ZoneSets))
                cmbZGTFilter.Items.Add(ci)
                cmbZGTFilter.Items.Add(ci1)
                cmbZGTFilter.Items.Add(ci2)
                cmbZGTFilter.Items.Add(ci3)
                cmbZGTFilter.Items.Add(ci4)

                ' Zone sets are preselected when the building has at least one such group;
                ' otherwise the flat zone list is shown.
                Dim bDoConditioned As Boolean = False
                For Each zg As ZoneGroup In My.Forms.frmMain.myProject.WzdGeometry.Building.ZoneGroups
                    If zg.ZoneGroupType = TBD.ZoneGroupType.ZoneGroupType_ZoneSets Then
                        bDoConditioned = True
                        Exit For
                    End If
                Next

                ' Setting the index raises cmbZGTFilter_SelectedIndexChanged when the index
                ' changes, and that handler also calls InitZoneTree.
                If bDoConditioned Then
                    cmbZGTFilter.SelectedIndex = 4
                Else
                    cmbZGTFilter.SelectedIndex = 0
                End If

                ' Builds the tree directly, whether or not the event above fired.
                InitZoneTree()

                ' The panel is added only when Panel2 is empty, so returning to this page does not
                ' add it twice.
                If (SplitContainer1.Panel2.Controls.Count = 0) Then
                    SplitContainer1.Panel2.Controls.Add(pnlZones)
                    pnlZones.Dock = DockStyle.Fill
                End If

        End Select

        If canClickNext Then
            TheWizard.WizardButtons = WizardForm.TWizardsButtons.All
        Else
            ' TWizardsButtons values are combined by addition here to show Back and Cancel
            ' together.
            TheWizard.WizardButtons = WizardForm.TWizardsButtons.Back + Wizard.WizardForm.TWizardsButtons.Cancel
        End If

        ' Forces a full collection after each page is prepared, then writes the page title to the
        ' console.
        GC.Collect()
        Console.WriteLine(page.Title)
    End Sub

    ''' <summary>
    ''' Builds one tree node per building element. It skips the element named by LBL_Null and any
    ''' element whose name ends with the LBL_Frame text. An element ending in the LBL_Pane text is
    ''' shown without that suffix, and its matching frame element is attached to the same node.
    ''' </summary>
    Private Sub InitBETree(ByVal myWzd As WzdGeometry)
        beModelField.Nodes.Clear()

        Dim beNode As BuildingElementNode

        ' Suffix lengths used with Right and Left to test for and strip the pane and frame labels.
        Dim NumPaneChars As Int16 = Len(rm.GetString("LBL_Pane"))
        Dim numFrameChars As Int16 = Len(rm.GetString("LBL_Frame"))

        Dim paneName As String

        For Each be As BuildingElement In myWzd.Building.BuildingElements

            paneName = ""

            ' Frames are skipped here because they are reached through their pane below.
            If (be.Name <> rm.GetString("LBL_Null")) AndAlso (Microsoft.VisualBasic.Right(be.Name, numFrameChars) <> rm.GetString("LBL_Frame")) Then

                paneName = be.Name

                beNode = New BuildingElementNode
                beNode.Image = imgList.Images.Item("be")

                beNode.BuildingElements.Add(be)

                ' Example with pane label P and frame label F: element "Win1P" gives base "Win1",
                ' so the node shows "Win1" and also holds the element named "Win1F" if one exists.
                If Microsoft.VisualBasic.Right(be.Name, NumPaneChars) = rm.GetString("LBL_Pane") Then
                    paneName = Microsoft.VisualBasic.Left(be.Name, Len(be.Name) - NumPaneChars)
                    'find the frame
                    For Each be2 As BuildingElement In myWzd.Building.BuildingElements
                        If be2.Name = paneName & rm.GetString("LBL_Frame") Then
                            ' The frame takes the pane's BEType, so both parts carry the same
                            ' type.
                            be2.BEType = be.BEType
                            beNode.BuildingElements.Add(be2)
                        End If
                    Next
                End If

                beNode.Text = paneName
                ' UpdateBEType reads this collection back from the node's Tag, so a category set
                ' on the node reaches the pane and its frame together.
                beNode.Tag = beNode.BuildingElements

                beModelField.Nodes.Add(beNode)
            End If
        Next

        tvaBE.Model = beModelField

    End Sub

    ''' <summary>
    ''' Maps a zone group type to its localised label; any other value gives an empty string.
    ''' </summary>
    Function TBDZoneGroupTypeToString(ByVal value As TBD.ZoneGroupType) As String
        Dim zgts As String = ""

        Select Case value
            Case TBD.ZoneGroupType.ZoneGroupType_ZoneGroups
                zgts = rm.GetString("LBL_ZoneGroups")
            Case TBD.ZoneGroupType.ZoneGroupType_HVACSystemGroups
                zgts = rm.GetString("LBL_HVACGroups")
            Case TBD.ZoneGroupType.ZoneGroupType_OutputGroups
                zgts = rm.GetString("LBL_OutputGroups")
            Case TBD.ZoneGroupType.ZoneGroupType_ZoneSets
                zgts = rm.GetString("LBL_ZoneSets")
        End Select

        Return zgts

    End Function

    ''' <summary>
    ''' Each context-menu item from here on sets one ComponentType on the selected element nodes
    ''' through UpdateBEType.
    ''' </summary>
    Private Sub RoofsInsulationEntirelyAboveDeckToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RoofsInsulationEntirelyAboveDeckToolStripMenuItem.Click
        UpdateBEType(ComponentType.Roofs_InsulationEntirelyAboveDeck)
    End Sub

    Private Sub RoofsMetalBuildingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RoofsMetalBuildingToolStripMenuItem.Click
        UpdateBEType(ComponentType.Roofs_MetalBuilding)
    End Sub

    Private Sub RoofsAtticAndOtherToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RoofsAtticAndOtherToolStripMenuItem.Click
        UpdateBEType(ComponentType.Roofs_AtticAndOther)
    End Sub

    Private Sub WallsAboveGradeMassToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WallsAboveGradeMassToolStripMenuItem.Click
        UpdateBEType(ComponentType.WallsAboveGrade_Mass)
    End Sub

    Private Sub WallsAboveGradeMetalBuildingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WallsAboveGradeMetalBuildingToolStripMenuItem.Click
        UpdateBEType(ComponentType.WallsAboveGrade_MetalBuilding)
    End Sub

    Private Sub WallsAboveGradeSteelFramedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WallsAboveGradeSteelFramedToolStripMenuItem.Click
        UpdateBEType(ComponentType.WallsAboveGrade_SteelFramed)
    End Sub

    Private Sub WallsAboveGradeWoodFramedAndOtherToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WallsAboveGradeWoodFramedAndOtherToolStripMenuItem.Click
        UpdateBEType(ComponentType.WallsAboveGrade_WoodFramedAndOther)
    End Sub

    Private Sub WallsBelowGradeBelowGradeWallToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WallsBelowGradeBelowGradeWallToolStripMenuItem.Click
        UpdateBEType(ComponentType.WallsBelowGrade_BelowGradeWall)
    End Sub

    Private Sub FloorsMassToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FloorsMassToolStripMenuItem.Click
        UpdateBEType(ComponentType.Floors_Mass)
    End Sub

    Private Sub FloorsSteelJoistToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FloorsSteelJoistToolStripMenuItem.Click
        UpdateBEType(ComponentType.Floors_SteelJoist)
    End Sub

    Private Sub FloorsWoodFramedAndOtherToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FloorsWoodFramedAndOtherToolStripMenuItem.Click
        UpdateBEType(ComponentType.Floors_WoodFramedAndOther)
    End Sub

    Private Sub SlabOnGradeFloorsUnheatedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SlabOnGradeFloorsUnheatedToolStripMenuItem.Click
        UpdateBEType(ComponentType.SlabOnGradeFloors_Unheated)
    End Sub

    Private Sub SlabOnGradeFloorsHeatedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SlabOnGradeFloorsHeatedToolStripMenuItem.Click
        UpdateBEType(ComponentType.SlabOnGradeFloors_Heated)
    End Sub

    Private Sub OpaqueDoorsSwingingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpaqueDoorsSwingingToolStripMenuItem.Click
        UpdateBEType(ComponentType.OpaqueDoors_Swinging)
    End Sub

    Private Sub OpaqueDoorsNonswingingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpaqueDoorsNonswingingToolStripMenuItem.Click
        UpdateBEType(ComponentType.OpaqueDoors_NonSwinging)
    End Sub

    Private Sub VerticalGlazingNonmetalFramingallToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerticalGlazingNonmetalFramingallToolStripMenuItem.Click
        UpdateBEType(ComponentType.VerticalGlazing_NonMetalFraming_All)
    End Sub

    Private Sub VerticalGlazingMetalFramingcurtainwallstorefrontToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerticalGlazingMetalFramingcurtainwallstorefrontToolStripMenuItem.Click
        UpdateBEType(ComponentType.VerticalGlazing_MetalFraming_CurtainWall_StoreFront)
    End Sub

    Private Sub VerticalGlazingMetalFramingentranceDoorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerticalGlazingMetalFramingentranceDoorToolStripMenuItem.Click
        UpdateBEType(ComponentType.VerticalGlazing_MetalFraming_EntranceDoor)
    End Sub

    Private Sub VerticalGlazingMetalFramingallOtherToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerticalGlazingMetalFramingallOtherToolStripMenuItem.Click
        UpdateBEType(ComponentType.VerticalGlazing_MetalFraming_AllOther)
    End Sub

    Private Sub SkylightWithCurbGlassToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SkylightWithCurbGlassToolStripMenuItem.Click
        UpdateBEType(ComponentType.SkylightWithCurb_Glass)
    End Sub

    Private Sub SkylightWithCurbPlasticToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SkylightWithCurbPlasticToolStripMenuItem.Click
        UpdateBEType(ComponentType.SkylightWithCurb_Plastic)
    End Sub

    Private Sub SkylightWithoutCurbAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SkylightWithoutCurbAllToolStripMenuItem.Click
        UpdateBEType(ComponentType.SkylightWithoutCurb_All)
    End Sub

    Private Sub UnassignedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UnassignedToolStripMenuItem.Click
        UpdateBEType(ComponentType.Unassigned)
    End Sub

    ''' <summary>
    ''' Sets the given category on every element held by each selected element node. n.Tag is the
    ''' model node behind the tree row, and that node's Tag is the element collection set in
    ''' InitBETree.
    ''' </summary>
    Sub UpdateBEType(ByVal beType As ComponentType)
        For Each n As TreeNodeAdv In tvaBE.SelectedNodes
            Dim o As Object = n.Tag
            If o.GetType() Is (GetType(BuildingElementNode)) Then
                Dim bec As New Collection(Of BuildingElement)
                bec = o.Tag
                For i As Integer = 0 To bec.Count - 1
                    bec(i).ComponentType = beType
                Next
            End If
        Next

        ' Repaints so the changed category shows in the tree.
        tvaBE.Refresh()
    End Sub

    Private Sub tvaBE_MouseUp(sender As Object, e As MouseEventArgs) Handles tvaBE.MouseUp

        ' The menu appears at the cursor only on a right-click with at least one element node
        ' selected. It is shown once, however many nodes are selected.
        If (e.Button = MouseButtons.Right) Then
            For Each n As TreeNodeAdv In tvaBE.SelectedNodes
                Dim o As Object = n.Tag
                If o.GetType() Is (GetType(BuildingElementNode)) Then
                    ContextMenuBE.Show(New Point(Cursor.Position.X, Cursor.Position.Y))
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Checks that the construction database, the proposed TBD file and any proposed T3D file
    ''' exist, and that the TBD refers to that T3D. It then starts generation on bgw with the form
    ''' disabled.
    ''' </summary>
    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click

        ' Dir returns an empty string when no file matches the path; each existence check here
        ' relies on that.
        If Dir(My.Forms.frmMain.myProject.WzdGeometry.Building.TCDPath, 0) = "" Then
            MsgBox(rm.GetString("STR_CannotLocateTCD"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
            Exit Sub
        End If

        Dim t3d As FileDetails = Nothing
        Dim tbdFile As FileDetails = Nothing
        For Each file As FileDetails In My.Forms.frmMain.myProject.ProposedFiles
            ' If several files share an extension, the last one in ProposedFiles wins. EndsWith
            ' ignores case here, as the project tree does.
            If file.FileName.EndsWith(".t3d", StringComparison.OrdinalIgnoreCase) Then
                t3d = file
            End If

            If file.FileName.EndsWith(".tbd", StringComparison.OrdinalIgnoreCase) Then
                tbdFile = file
            End If
        Next

        ' Without a .tbd entry in ProposedFiles, generation cannot run.
        If tbdFile Is Nothing Then
            ' The message names the wizard's source TBD, since no proposed TBD file was found to
            ' name.
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", My.Forms.frmMain.myProject.WzdGeometry.SourceTBD.FileName), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
            Exit Sub
        End If

        If Dir(tbdFile.FilePath, 0) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", tbdFile.FileName), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
            Exit Sub
        End If

        ' A T3D file is optional; its path is checked only when ProposedFiles contains one.
        If t3d IsNot Nothing AndAlso Dir(t3d.FilePath, 0) = "" Then
            MsgBox(FmtStr("FMT_FileMovedOrDeleted", t3d.FileName), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
            Exit Sub
        End If

        Dim myTBD As New TBD.TBDDocument
        ' The TBD is opened read-only just to read its stored 3D file path, and it is closed on
        ' both branches below.
        myTBD.openReadOnly(tbdFile.FilePath)

        ' The paths are compared ignoring case; when they differ, generation is refused.
        If t3d IsNot Nothing AndAlso String.Compare(myTBD.Building.path3DFile, t3d.FilePath, True) <> 0 Then
            myTBD.close()
            myTBD = Nothing
            MsgBox(FmtStr("STR_3DFilePathNotMatch", tbdFile.FileName), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
            Exit Sub
        Else
            myTBD.close()
            myTBD = Nothing
        End If

        Cursor.Current = Cursors.WaitCursor

        lstOutput.Items.Clear()
        ' Seeds the output list with the first task line. bgw_ProgressChanged ticks the last line
        ' and adds the next, so this line must exist before any progress arrives.
        lstOutput.Items.Add(New ListViewItem(rm.GetString("LBL_CreatingBuildingPerformanceRatingMethodBuildings"), "line"))

        ' Stays disabled until bgw_RunWorkerCompleted, which closes the form.
        Me.Enabled = False

        ' A VB Collection is 1-based, so bgw_DoWork reads the worker at Item(1) and the project at
        ' Item(2).
        Dim bgwargs As New Collection From {bgw, My.Forms.frmMain.myProject}

        bgw.RunWorkerAsync(bgwargs)

    End Sub

    ''' <summary>
    ''' Lets the user pick a TCD file through the main form's shared OpenFileDialog. The chosen path
    ''' is stored on the project building and shown in the text box; cancelling leaves the stored
    ''' path unchanged.
    ''' </summary>
    Private Sub btnConOpenDlg_Click(sender As Object, e As EventArgs) Handles btnConOpenDlg.Click
        Dim strFile As String = ""

        ' Starts in the folder saved in the application settings for the current project, or in
        ' the dialog's default when none is saved.
        My.Forms.frmMain.OpenFileDialog1.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")

        My.Forms.frmMain.OpenFileDialog1.Filter = FmtStr("FMT_TCDFileFilter", "(*.tcd)|*.tcd")
        My.Forms.frmMain.OpenFileDialog1.FilterIndex = 1
        My.Forms.frmMain.OpenFileDialog1.RestoreDirectory = True
        My.Forms.frmMain.OpenFileDialog1.FileName = strFile

        If My.Forms.frmMain.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strFile = My.Forms.frmMain.OpenFileDialog1.FileName

            My.Forms.frmMain.myProject.WzdGeometry.Building.TCDPath = strFile

            txtConDBPath.Text = My.Forms.frmMain.myProject.WzdGeometry.Building.TCDPath

        End If

    End Sub


    ''' <summary>
    ''' Rebuilds the zone tree for the filter selected in cmbZGTFilter. Value -1 lists every
    ''' building zone at the root. Any other value adds a node for each zone group of that type,
    ''' with its zones as children, so a zone that belongs to several such groups appears under
    ''' each.
    ''' </summary>
    Private Sub InitZoneTree()
        Dim ZoneCatType As ComboItem = cmbZGTFilter.SelectedItem
        Dim IconZone As ZoneTypeNode
        Dim zoneGroupNode As EDSL.Controls.Tree.Node

        zoneModelField.Nodes.Clear()
        ' Relies on cmbZGTFilter having a selected item.
        Dim selectedZGT As Integer = ZoneCatType.EnumValue
        If selectedZGT = -1 Then
            For Each zn As Zone In My.Forms.frmMain.myProject.WzdGeometry.Building.Zones
                IconZone = New ZoneTypeNode(zn)
                IconZone.Image = imgList.Images.Item("zone")
                ' tvaZones_SelectionChanged reads the zone back from this Tag.
                IconZone.Tag = zn
                zoneModelField.Nodes.Add(IconZone)
            Next
        Else
            For Each zg As ZoneGroup In My.Forms.frmMain.myProject.WzdGeometry.Building.ZoneGroups
                If zg.ZoneGroupType = ZoneCatType.EnumValue OrElse ZoneCatType.EnumValue = -1 Then
                    zoneGroupNode = New EDSL.Controls.Tree.Node
                    zoneGroupNode.Image = imgList.Images.Item("zonegroup")
                    zoneGroupNode.Text = zg.Name
                    ' Group nodes carry the ZoneGroup in their Tag. The selection handler skips
                    ' them because they are not ZoneTypeNode.
                    zoneGroupNode.Tag = zg
                    zoneModelField.Nodes.Add(zoneGroupNode)

                    For Each zn As Zone In zg.Zones
                        IconZone = New ZoneTypeNode(zn)
                        IconZone.Image = imgList.Images.Item("zone")
                        IconZone.Tag = zn
                        zoneGroupNode.Nodes.Add(IconZone)
                    Next

                End If
            Next
        End If
        tvaZones.Model = zoneModelField
        ' Expanded so the zones under each group are visible without clicking.
        tvaZones.ExpandAll()
    End Sub
    ''' <summary>
    ''' Any change of filter rebuilds the whole tree, which drops the current selection and sort.
    ''' </summary>
    Private Sub cmbZGTFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbZGTFilter.SelectedIndexChanged
        InitZoneTree()
    End Sub

    ''' <summary>
    ''' Writes the chosen climate zone straight into the project; nothing else on this form stores
    ''' it.
    ''' </summary>
    Private Sub cmbClimateZone_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbClimateZone.SelectedIndexChanged
        Dim item As ComboItem = cmbClimateZone.Items.Item(cmbClimateZone.SelectedIndex)

        My.Forms.frmMain.myProject.ClimateZone = CType(item.EnumValue, ClimateZone)
    End Sub

    ''' <summary>
    ''' Gathers the zones behind the selected zone rows, ignoring group rows, and hands them to the
    ''' zone panel. With no zone selected, the panel is hidden instead.
    ''' </summary>
    Private Sub tvaZones_SelectionChanged(sender As Object, e As EventArgs) Handles tvaZones.SelectionChanged
        Dim Zones As New Collection(Of Zone)
        For Each node As TreeNodeAdv In tvaZones.SelectedNodes
            Dim o As Object = node.Tag

            If o.GetType() Is (GetType(ZoneTypeNode)) Then
                ' o is the model ZoneTypeNode; its tag is the Zone set in InitZoneTree.
                Zones.Add(o.tag)
            End If

        Next

        If Zones.Count = 0 Then
            SplitContainer1.Panel2Collapsed = True
            Exit Sub
        End If

        SplitContainer1.Panel2Collapsed = False

        pnlZones.SetSelection(Zones)
    End Sub


    ''' <summary>
    ''' Runs on a worker thread, so the UI culture is set again here for any resource text produced
    ''' during generation.
    ''' </summary>
    Private Sub bgw_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgw.DoWork
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())

        Dim bgwargs As Collection = e.Argument
        Dim backgroundWorker1 As BackgroundWorker = bgwargs.Item(1)
        Dim myProject As Project = bgwargs.Item(2)

        ' The result is kept in a field rather than in e.Result; bgw_RunWorkerCompleted reads it.
        GenerationSucceeded = myProject.WzdGeometry.CreateBPRM(backgroundWorker1, bUseT3D)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after generation. It reports success or failure and closes the wizard
    ''' in both cases.
    ''' </summary>
    Private Sub bgw_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgw.RunWorkerCompleted
        Cursor.Current = Cursors.Default

        If GenerationSucceeded Then
            MsgBox(rm.GetString("LBL_BuildingsGenerated"), MsgBoxStyle.Information, rm.GetString("LBL_BuildingGeneratorWizard"))
        Else
            MsgBox(rm.GetString("LBL_BuildingGenerationFailed"), MsgBoxStyle.Exclamation, rm.GetString("LBL_BuildingGeneratorWizard"))
        End If

        lstOutput.Items.Clear()

        Me.Enabled = True ' Mono drops Close on a disabled form
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ticks the line for the step just finished and adds a line for the next step, using the text
    ''' the worker reported.
    ''' </summary>
    Private Sub bgw_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgw.ProgressChanged
        lstOutput.Items(lstOutput.Items.Count - 1).ImageKey = "tick"
        lstOutput.Items.Add(New ListViewItem(e.UserState.ToString(), "line"))
    End Sub

    ''' <summary>
    ''' Loads the TBD data on a worker thread and reports progress through bgwImport. A failed load
    ''' is marked by a Result of -1; success leaves Result unset.
    ''' </summary>
    Private Sub bgwImport_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgwImport.DoWork
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())

        Dim successful As Boolean = DirectCast(e.Argument, WzdGeometry).LoadTBDData(bgwImport)

        If Not successful Then
            e.Result = -1
        End If
    End Sub

    Private Sub bgwImport_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bgwImport.ProgressChanged
        ' Each report moves the bar one of the five steps set in InitialisePage.
        prgLoading.Value += 1
        txtProg.Text = CStr(e.UserState)
    End Sub

    ''' <summary>
    ''' Clears the first-visit flag whatever the outcome, so later visits import only when the file
    ''' has changed and the user agrees.
    ''' </summary>
    Private Sub bgwImport_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgwImport.RunWorkerCompleted
        bInitialize = False

        ' A failed load closes the wizard. An unset Result does not equal -1, so a successful load
        ' continues below.
        If e.Result = -1 Then
            Me.Close()
            Exit Sub
        End If

        txtProg.Text = rm.GetString("LBL_ImportComplete")
        ' Fills the bar even if fewer than five reports arrived.
        prgLoading.Value = prgLoading.Maximum
        Me.Enabled = True
    End Sub


    ''' <summary>
    ''' Sorts the element tree's root nodes by the clicked column, using natural string order:
    ''' column 0 by name, 1 by TasBEType, 2 by Type. The column's stored order picks this sort's
    ''' direction and is then flipped, so repeated clicks alternate between ascending and
    ''' descending.
    ''' </summary>
    Private Sub tvaBE_ColumnClicked(ByVal sender As Object, ByVal e As EDSL.Controls.Tree.TreeColumnEventArgs) Handles tvaBE.ColumnClicked
        ' Any failure ends the click with the nodes in their current order. This includes a column
        ' index with no case, which leaves sortedNodes Nothing.
        Try
            Dim tree As TreeViewAdv = CType(sender, TreeViewAdv)
            Dim model As TreeModel = CType(tree.Model, TreeModel)
            Dim sortedNodes As IOrderedEnumerable(Of EDSL.Controls.Tree.Node) = Nothing

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    'Initial Sort of all the root nodes, then the children

                    Select Case e.Column.Index
                        Case 0
                            ' The lambdas take BuildingElementNode, and every root node InitBETree
                            ' adds is one.
                            sortedNodes = model.Nodes.OrderBy(Function(beNode As BuildingElementNode) beNode.Text, New NaturalStringComparer())

                        Case 1
                            sortedNodes = model.Nodes.OrderBy(Function(beNode As BuildingElementNode) beNode.TasBEType, New NaturalStringComparer())

                        Case 2
                            sortedNodes = model.Nodes.OrderBy(Function(beNode As BuildingElementNode) beNode.Type, New NaturalStringComparer())

                    End Select

                Case SortOrder.Descending ' Do a descending sort

                    Select Case e.Column.Index
                        Case 0
                            sortedNodes = model.Nodes.OrderByDescending(Function(beNode As BuildingElementNode) beNode.Text, New NaturalStringComparer())

                        Case 1
                            sortedNodes = model.Nodes.OrderByDescending(Function(beNode As BuildingElementNode) beNode.TasBEType, New NaturalStringComparer())

                        Case 2
                            sortedNodes = model.Nodes.OrderByDescending(Function(beNode As BuildingElementNode) beNode.Type, New NaturalStringComparer())

                    End Select

            End Select

            ' OrderBy sorts its whole source when enumeration begins, so removing and re-adding
            ' nodes inside the loop does not disturb the iteration. Afterwards the model holds the
            ' nodes in sorted order.
            For Each spctNode As BuildingElementNode In sortedNodes

                model.Nodes.Remove(spctNode)
                model.Nodes.Add(spctNode)

            Next

            ' None and Ascending both become Descending, so the first click sorts ascending and
            ' the next one sorts descending.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending

                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending

            End Select

            ' Update the sorting of the tree
            tree.Update()

        Catch ex As Exception
            'Unable To sort
        End Try


    End Sub


    ''' <summary>
    ''' Sorts the zone tree by column: 0 by name, 1 by zone category, 2 by space type, 3 by building
    ''' area type. With no filter the root zones are sorted. With a group filter, each group's zones
    ''' are sorted within that group and the groups keep their order.
    ''' </summary>
    Private Sub tvaZones_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvaZones.ColumnClicked
        Try
            Dim tree As TreeViewAdv = CType(sender, TreeViewAdv)
            Dim model As TreeModel = CType(tree.Model, TreeModel)
            Dim sortedNodes As IOrderedEnumerable(Of EDSL.Controls.Tree.Node) = Nothing

            ' Filter index 0 is the no-filter entry, whose tree InitZoneTree builds as a flat list
            ' of zones.
            If (cmbZGTFilter.SelectedIndex = 0) Then
                Select Case e.Column.SortOrder
                    Case SortOrder.None, SortOrder.Ascending
                        'Initial Sort of all the root nodes, then the children

                        Select Case e.Column.Index
                            Case 0
                                sortedNodes = model.Nodes.OrderBy(Function(zgt As ZoneTypeNode) zgt.Text, New NaturalStringComparer())
                            Case 1
                                sortedNodes = model.Nodes.OrderBy(Function(zc As ZoneTypeNode) zc.ZoneCategory, New NaturalStringComparer())
                            Case 2
                                sortedNodes = model.Nodes.OrderBy(Function(st As ZoneTypeNode) st.SpaceType, New NaturalStringComparer())
                            Case 3
                                sortedNodes = model.Nodes.OrderBy(Function(bat As ZoneTypeNode) bat.BuildingAreaType, New NaturalStringComparer())
                        End Select

                    Case SortOrder.Descending ' Do a descending sort

                        Select Case e.Column.Index
                            Case 0
                                sortedNodes = model.Nodes.OrderByDescending(Function(zgt As ZoneTypeNode) zgt.Text, New NaturalStringComparer())
                            Case 1
                                sortedNodes = model.Nodes.OrderByDescending(Function(zc As ZoneTypeNode) zc.ZoneCategory, New NaturalStringComparer())
                            Case 2
                                sortedNodes = model.Nodes.OrderByDescending(Function(st As ZoneTypeNode) st.SpaceType, New NaturalStringComparer())
                            Case 3
                                sortedNodes = model.Nodes.OrderByDescending(Function(bat As ZoneTypeNode) bat.BuildingAreaType, New NaturalStringComparer())
                        End Select

                End Select

                For Each spctNode As ZoneTypeNode In sortedNodes

                    model.Nodes.Remove(spctNode)
                    model.Nodes.Add(spctNode)

                Next

            Else
                ' Each root row's Tag is the group's model node, and its Nodes hold that group's
                ' zones.
                Dim limit As Integer = tree.Root.Children.Count - 1

                For i As Integer = 0 To limit

                    Dim zoneGroupNode As EDSL.Controls.Tree.Node = tree.Root.Children.Item(i).Tag
                    Dim groupSortedNodes As IOrderedEnumerable(Of EDSL.Controls.Tree.Node) = Nothing

                    Select Case e.Column.SortOrder
                        Case SortOrder.None, SortOrder.Ascending
                            'Initial Sort of all the root nodes, then the children

                            Select Case e.Column.Index
                                Case 0
                                    groupSortedNodes = zoneGroupNode.Nodes.OrderBy(Function(zc As ZoneTypeNode) zc.Text, New NaturalStringComparer())
                                Case 1
                                    groupSortedNodes = zoneGroupNode.Nodes.OrderBy(Function(zc As ZoneTypeNode) zc.ZoneCategory, New NaturalStringComparer())
                                Case 2
                                    groupSortedNodes = zoneGroupNode.Nodes.OrderBy(Function(st As ZoneTypeNode) st.SpaceType, New NaturalStringComparer())
                                Case 3
                                    groupSortedNodes = zoneGroupNode.Nodes.OrderBy(Function(bat As ZoneTypeNode) bat.BuildingAreaType, New NaturalStringComparer())
                            End Select

                        Case SortOrder.Descending ' Do a descending sort

                            Select Case e.Column.Index
                                Case 0
                                    groupSortedNodes = zoneGroupNode.Nodes.OrderByDescending(Function(zc As ZoneTypeNode) zc.Text, New NaturalStringComparer())
                                Case 1
                                    groupSortedNodes = zoneGroupNode.Nodes.OrderByDescending(Function(zc As ZoneTypeNode) zc.ZoneCategory, New NaturalStringComparer())
                                Case 2
                                    groupSortedNodes = zoneGroupNode.Nodes.OrderByDescending(Function(st As ZoneTypeNode) st.SpaceType, New NaturalStringComparer())
                                Case 3
                                    groupSortedNodes = zoneGroupNode.Nodes.OrderByDescending(Function(bat As ZoneTypeNode) bat.BuildingAreaType, New NaturalStringComparer())
                            End Select

                    End Select

                    ' The same remove-and-add reordering as in the flat case, applied to one
                    ' group's children.
                    For Each spctNode As ZoneTypeNode In groupSortedNodes

                        zoneGroupNode.Nodes.Remove(spctNode)
                        zoneGroupNode.Nodes.Add(spctNode)

                    Next

                Next
            End If

            ' The same direction toggle as in tvaBE_ColumnClicked, applied once for the whole
            ' tree.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending

                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending

            End Select

            ' Update the sorting of the tree
            tree.Update()

        Catch ex As Exception
            'Unable To sort
        End Try
    End Sub

    ''' <summary>
    ''' Sets the thread's UI culture before InitializeComponent, so designer resources load in the
    ''' chosen language. It then sets each menu item, page, label and column caption from the
    ''' resource file.
    ''' </summary>
    Sub New()

        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())

        InitializeComponent()

        RoofsInsulationEntirelyAboveDeckToolStripMenuItem.Text = rm.GetString("LBL_RoofsInsulationEntirelyAboveDeck")
        RoofsMetalBuildingToolStripMenuItem.Text = rm.GetString("LBL_RoofsMetalBuilding")
        RoofsAtticAndOtherToolStripMenuItem.Text = rm.GetString("LBL_RoofsAtticAndOther")
        WallsAboveGradeMassToolStripMenuItem.Text = rm.GetString("LBL_WallsAboveGradeMass")
        WallsAboveGradeMetalBuildingToolStripMenuItem.Text = rm.GetString("LBL_WallsAboveGradeMetalBuilding")
        WallsAboveGradeSteelFramedToolStripMenuItem.Text = rm.GetString("LBL_WallsAboveGradeSteelFramed")
        WallsAboveGradeWoodFramedAndOtherToolStripMenuItem.Text = rm.GetString("LBL_WallsAboveGradeWoodFramedAndOther")
        WallsBelowGradeBelowGradeWallToolStripMenuItem.Text = rm.GetString("LBL_WallsBelowGradeBelowGradeWall")
        FloorsMassToolStripMenuItem.Text = rm.GetString("LBL_FloorsMass")
        FloorsSteelJoistToolStripMenuItem.Text = rm.GetString("LBL_FloorsSteelJoist")
        FloorsWoodFramedAndOtherToolStripMenuItem.Text = rm.GetString("LBL_FloorsWoodFramedAndOther")
        SlabOnGradeFloorsUnheatedToolStripMenuItem.Text = rm.GetString("LBL_SlabOnGradeFloorsUnheated")
        SlabOnGradeFloorsHeatedToolStripMenuItem.Text = rm.GetString("LBL_SlabOnGradeFloorsHeated")
        OpaqueDoorsSwingingToolStripMenuItem.Text = rm.GetString("LBL_OpaqueDoorsSwinging")
        OpaqueDoorsNonswingingToolStripMenuItem.Text = rm.GetString("LBL_OpaqueDoorsNonswinging")
        VerticalGlazingNonmetalFramingallToolStripMenuItem.Text = rm.GetString("LBL_VerticalGlazingNonmetalFramingAll")
        VerticalGlazingMetalFramingcurtainwallstorefrontToolStripMenuItem.Text = rm.GetString("LBL_VerticalGlazingMetalFramingCurtainWallStoreFront")
        VerticalGlazingMetalFramingentranceDoorToolStripMenuItem.Text = rm.GetString("LBL_VerticalGlazingMetalFramingEntranceDoor")
        VerticalGlazingMetalFramingallOtherToolStripMenuItem.Text = rm.GetString("LBL_VerticalGlazingMetalFramingAllOther")
        SkylightWithCurbGlassToolStripMenuItem.Text = rm.GetString("LBL_SkylightWithCurbGlass")
        SkylightWithCurbPlasticToolStripMenuItem.Text = rm.GetString("LBL_SkylightWithCurbPlastic")
        SkylightWithoutCurbAllToolStripMenuItem.Text = rm.GetString("LBL_SkylightWithoutCurbAll")
        UnassignedToolStripMenuItem.Text = rm.GetString("LBL_DashUnassignedDash")
        ' The wizard pages get their titles and descriptions here rather than from the designer.
        WizardWelcomePage1.Description = rm.GetString("STR_ThisWizardWillGuideYouThroughEtcBaselineEtc")
        WizardWelcomePage1.Title = rm.GetString("LBL_BaselineGenerationWizard")
        WizardPageBase2.Description = rm.GetString("STR_SelectTheTBDFileToCreateTheBaselineFilesFrom")
        WizardPageBase2.Title = rm.GetString("LBL_SelectTBDPath")
        Label1.Text = rm.GetString("STR_TBDFilePath")
        WizardPageBase6.Description = rm.GetString("STR_SetTheClimateZoneForYourBuilding")
        WizardPageBase6.Title = rm.GetString("LBL_SelectClimateZone")
        Label3.Text = rm.GetString("LBL_ClimateZone")
        WizardPageBase3.Description = rm.GetString("LBL_SpecifyTheBuildingElementsCategory")
        WizardPageBase3.Title = rm.GetString("LBL_AssignBuildingElements")
        tcBE.Header = rm.GetString("LBL_BuildingElement")
        tcBEType.Header = rm.GetString("LBL_SurfaceType")
        tcTasType.Header = rm.GetString("LBL_TasBEType")
        WizardPageBase5.Description = rm.GetString("LBL_EnterThePathToThe901ConstructionsDatabase")
        WizardPageBase5.Title = rm.GetString("LBL_Select901ConstructionsDatabase")
        Label2.Text = rm.GetString("LBL_901ConstructionDatabaseTCD")
        WizardPageBase7.Description = rm.GetString("STR_SpecifyTheSpaceTypeForAZoneEtcSetTheZoneCategoryEtc")
        WizardPageBase7.Title = rm.GetString("LBL_SpecifySpaceTypeAndZoneCategory")
        Label4.Text = rm.GetString("LBL_ZoneGroupTypeFilter")
        tvaZones.Text = rm.GetString("LBL_Zones")
        clnZones.Header = rm.GetString("LBL_Zone")
        clnCategory.Header = rm.GetString("LBL_Category")
        clnSpaceType.Header = rm.GetString("LBL_SpaceType")
        WizardPageBase4.Description = rm.GetString("STR_CreateBaselineBuildings")
        WizardPageBase4.Title = rm.GetString("LBL_GenerateTheBaselineBuildings")
        btnRun.Text = rm.GetString("LBL_Run")
        colTask.Text = rm.GetString("LBL_Task")
        WizardPageBase1.Description = rm.GetString("LBL_SelectTheSourceTBDFile")
        WizardPageBase1.Title = rm.GetString("LBL_SelectTheSourceTBD")
        Me.Text = rm.GetString("LBL_BaselineGenerationWizard")
    End Sub

    ''' <summary>
    ''' Stores the chosen year on both the geometry and lighting wizards, then rebuilds the climate
    ''' list, which depends on the year.
    ''' </summary>
    Private Sub cmbRegulation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRegulation.SelectedIndexChanged
        Dim item As ComboItem = cmbRegulation.Items.Item(cmbRegulation.SelectedIndex)

        My.Forms.frmMain.myProject.WzdGeometry.WzdGeometryRegYear = CType(item.EnumValue, regYear)
        My.Forms.frmMain.myProject.WzdLighting.RegYear = CType(item.EnumValue, regYear)
        InitClimateZoneCombo()
    End Sub

    ''' <summary>
    ''' Rebuilds the climate zone list for the current regulation year and reselects the project's
    ''' zone.
    ''' </summary>
    Private Sub InitClimateZoneCombo()
        cmbClimateZone.Items.Clear()

        ' Only reg2016 adds zones 0A and 0B, which go at the top of the list.
        If My.Forms.frmMain.myProject.WzdGeometry.WzdGeometryRegYear = regYear.reg2016 Then
            cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ0A, Project.ClimateZoneToString(ClimateZone.CZ0A)))
            cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ0B, Project.ClimateZoneToString(ClimateZone.CZ0B)))
        End If

        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ1A, Project.ClimateZoneToString(ClimateZone.CZ1A)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ1B, Project.ClimateZoneToString(ClimateZone.CZ1B)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ2A, Project.ClimateZoneToString(ClimateZone.CZ2A)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ2B, Project.ClimateZoneToString(ClimateZone.CZ2B)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ3A, Project.ClimateZoneToString(ClimateZone.CZ3A)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ3B, Project.ClimateZoneToString(ClimateZone.CZ3B)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ3C, Project.ClimateZoneToString(ClimateZone.CZ3C)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ4A, Project.ClimateZoneToString(ClimateZone.CZ4A)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ4B, Project.ClimateZoneToString(ClimateZone.CZ4B)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ4C, Project.ClimateZoneToString(ClimateZone.CZ4C)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ5A, Project.ClimateZoneToString(ClimateZone.CZ5A)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ5B, Project.ClimateZoneToString(ClimateZone.CZ5B)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ5C, Project.ClimateZoneToString(ClimateZone.CZ5C)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ6A, Project.ClimateZoneToString(ClimateZone.CZ6A)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ6B, Project.ClimateZoneToString(ClimateZone.CZ6B)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ7A, Project.ClimateZoneToString(ClimateZone.CZ7A)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ7B, Project.ClimateZoneToString(ClimateZone.CZ7B)))
        cmbClimateZone.Items.Add(New ComboItem(ClimateZone.CZ8, Project.ClimateZoneToString(ClimateZone.CZ8)))

        ' Setting SelectedIndex raises cmbClimateZone_SelectedIndexChanged, which writes the same
        ' zone back to the project. If the stored zone is not in the list, such as 0A after the
        ' year changes from reg2016, nothing is selected and the project keeps its old zone until
        ' the user picks one.
        For i As Integer = 0 To cmbClimateZone.Items.Count - 1
            If CType(cmbClimateZone.Items(i), ComboItem).EnumValue = My.Forms.frmMain.myProject.ClimateZone Then
                cmbClimateZone.SelectedIndex = i
                Exit For
            End If
        Next


    End Sub

End Class
