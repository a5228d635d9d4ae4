' Backs the wizard's lighting-setup list, splitter sizing, foundation-area and S63 inputs,
' building-element tree, constructions-file picker and lighting-zone tree, with each handler
' writing straight into frmMain.myProject. Three model objects (lightingSetupField, beModelField,
' lightingModelField) are rebuilt from the project data and hold the nodes the tree views show.
' The lighting-setup handlers keep two records of the active setup in step:
' Building.LightingSetupSource and the Active flag and star image on each list node. After a copy
' or delete, PopulateLightSetups rebuilds the list so it matches the project again.
' Building-element nodes keep their element collection in Tag, and UpdateBEType reads it back from
' there to retype the elements picked in the tree.
Imports System.IO
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows
Imports UKBRStudio2021.TextBoxValidation
Imports EDSL.Controls.Tree
Imports EDSL.Controls.GridView
Imports UKBRData2021

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the list from scratch, one LightingSetupNode per project setup in collection order,
    ''' and then hands the model to tvwLSSetups. The label is also reset from LightingSetupSource,
    ''' so it always ends up showing the active setup.
    ''' </summary>
    Private Sub PopulateLightSetups()
        lblLSName.Text = frmMain.myProject.Building.LightingSetupSource.Name
        lightingSetupField.Nodes.Clear()
        For Each Setup As LightingSetup In frmMain.myProject.Building.LightSetups
            Dim node As New LightingSetupNode(Setup, lblName)
            ' This is a reference test, so only the exact object held in LightingSetupSource is
            ' starred, not a setup with equal contents.
            If Setup Is frmMain.myProject.Building.LightingSetupSource Then
                node.Active = True
                node.Image = imgList.Images("star")
            End If
            lightingSetupField.Nodes.Add(node)
        Next
        tvwLSSetups.Model = lightingSetupField
    End Sub

    ''' <summary>
    ''' Makes the selected setup the active one. It does nothing when no node is selected or when
    ''' the selected setup is already active. SelectedNode.Tag holds the LightingSetupNode model
    ''' object, not the view node.
    ''' </summary>
    Private Sub btnLSAdd_Click(sender As Object, e As EventArgs) Handles btnLSAdd.Click
        If tvwLSSetups.SelectedNode Is Nothing Then Return
        Dim Setup As LightingSetup = DirectCast(tvwLSSetups.SelectedNode.Tag, LightingSetupNode).Setup
        If frmMain.myProject.Building.LightingSetupSource Is Setup Then Return
        lblLSName.Text = Setup.Name
        frmMain.SetLightingSetup(Setup)
        ' The nodes are updated in place rather than rebuilt, so the star moves to the selected
        ' setup and is cleared from every other node.
        For Each Node As LightingSetupNode In lightingSetupField.Nodes
            If Node.Setup Is Setup Then
                Node.Active = True
                Node.Image = imgList.Images("star")
            Else
                Node.Active = False
                Node.Image = Nothing
            End If
        Next
        ' A redraw is needed because only node properties changed and the model was not replaced.
        tvwLSSetups.Refresh()
    End Sub

    ''' <summary>
    ''' Duplicates the selected setup and leaves the same setup active as before. The previously
    ''' active setup is read from the nodes' Active flags before anything else, because
    ''' SetLightingSetup below changes LightingSetupSource.
    ''' </summary>
    Private Sub btnLSCopy_Click(sender As Object, e As EventArgs) Handles btnLSCopy.Click
        If tvwLSSetups.SelectedNode Is Nothing Then Return
        Dim Setup As LightingSetup = DirectCast(tvwLSSetups.SelectedNode.Tag, LightingSetupNode).Setup
        Dim ActiveSetup As LightingSetup = Nothing

        'Change lighting setup to Setup if not already active
        For Each Node As LightingSetupNode In lightingSetupField.Nodes
            If Node.Active Then
                ActiveSetup = Node.Setup
                Exit For
            End If
        Next
        ' The clone is taken while the selected setup is the active one.
        If frmMain.myProject.Building.LightingSetupSource IsNot Setup Then
            lblLSName.Text = Setup.Name
            frmMain.SetLightingSetup(Setup)
        End If

        'Now Copy setup to new setup in the set of setups
        Dim newSetup As LightingSetup = Setup.Clone
        ' The copy is appended, so after the rebuild it appears last in the list.
        frmMain.myProject.Building.LightSetups.Add(newSetup)

        'Change the lighting setup back to that which was active (if relevant)
        If ActiveSetup IsNot Nothing AndAlso
            frmMain.myProject.Building.LightingSetupSource IsNot ActiveSetup Then
            lblLSName.Text = Setup.Name
            frmMain.SetLightingSetup(ActiveSetup)
        End If

        ' The rebuild also overwrites lblLSName from LightingSetupSource, so the label ends up
        ' showing the setup that is active at this point.
        PopulateLightSetups()
    End Sub

    ''' <summary>
    ''' Deletes the selected setup. The count guard stops the last remaining setup from being
    ''' removed, so the list never becomes empty through this button.
    ''' </summary>
    Private Sub btnLSDel_Click(sender As Object, e As EventArgs) Handles btnLSDel.Click
        If frmMain.myProject.Building.LightSetups.Count = 1 Then Return
        If tvwLSSetups.SelectedNode Is Nothing Then Return
        Dim Setup As LightingSetup = DirectCast(tvwLSSetups.SelectedNode.Tag, LightingSetupNode).Setup
        ' If the active setup is being deleted, the first other setup becomes active through
        ' frmMain.SetLightingSetup. Otherwise the active setup is kept.
        If frmMain.myProject.Building.LightingSetupSource Is Setup Then
            Dim Deleted As LightingSetup = Setup
            frmMain.SetLightingSetup(frmMain.myProject.Building.LightSetups.First(Function(s) s IsNot Deleted))
        End If
        frmMain.myProject.Building.LightSetups.Remove(Setup)
        Setup = Nothing
        PopulateLightSetups()
    End Sub

    ''' <summary>
    ''' Collapses everything and then expands each node whose parent is the hidden root. The tree is
    ''' left showing its first two levels: top-level nodes open, deeper nodes closed.
    ''' </summary>
    Private Sub tsButtonLightingControlCollapse_Click(sender As Object, e As EventArgs) Handles tsButtonLightingControlCollapse.Click
        tvaLighting.CollapseAll()
        Dim ParentNode As TreeNodeAdv
        For Each tmpNode As TreeNodeAdv In tvaLighting.AllNodes
            ParentNode = tmpNode.Parent
            If ParentNode.Parent Is Nothing Then
                tmpNode.Expand()
            End If
        Next
    End Sub

    Private Sub tsButtonLightingControlExpand_Click(sender As Object, e As EventArgs) Handles tsButtonLightingControlExpand.Click
        tvaLighting.ExpandAll()
    End Sub

#Region "Foundation Area & Number of Storeys Section Code"
    ''' <summary>
    ''' The widest Panel2 may become and the narrowest Panel1 may become, in pixels, enforced by the
    ''' three splitter handlers below.
    ''' </summary>
    Private Const Panel2MaxWidth As Integer = 590
    Private Const Panel1MinWidth As Integer = 300

    ''' <summary>
    ''' Once a drag ends, the minimum drops back to 300, undoing the higher minimum set while the
    ''' splitter was moving.
    ''' </summary>
    Private Sub SplitContainer1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        SplitContainer1.Panel1MinSize = Panel1MinWidth
    End Sub

    Private Sub SplitContainer1_SizeChanged(sender As Object, e As EventArgs) Handles SplitContainer1.SizeChanged
        ' When the two panels together are wider than the container, the splitter is reset to 330.
        If SplitContainer1.Width < (SplitContainer1.Panel2.Width + SplitContainer1.Panel1.Width) Then
            SplitContainer1.SplitterDistance = 330
        End If

        ' Example: with a container 1000 wide and Panel2 at 700, the splitter moves to 410, which
        ' brings Panel2 back to about 590 less the splitter's own width.
        If SplitContainer1.Panel2.Width > Panel2MaxWidth Then ' resize panel2 to max width: if panel1 is contracted then SplitContainer1.Panel1MinSize causes the panel2 to expand more than my prefered Panel2MaxWidth 
            SplitContainer1.SplitterDistance = SplitContainer1.Size.Width - Panel2MaxWidth
        End If
    End Sub

    ''' <summary>
    ''' While dragging, Panel1's minimum is raised so that Panel2 cannot grow past 590. A width of
    ''' 1000 gives max(410, 300) = 410, and a width of 800 gives max(210, 300) = 300.
    ''' </summary>
    Private Sub SplitContainer1_SplitterMoving(sender As Object, e As SplitterCancelEventArgs) Handles SplitContainer1.SplitterMoving
        SplitContainer1.Panel1MinSize = Math.Max(SplitContainer1.Size.Width - Panel2MaxWidth, Panel1MinWidth)
    End Sub

    ''' <summary>
    ''' The project value is written only when the shared validator accepts the text. The validator
    ''' is also given the event args and ErrorProvider1.
    ''' </summary>
    Private Sub txtFoundationArea_Validating(sender As Object, e As CancelEventArgs) Handles txtFoundationArea.Validating
        If ValidateTextEntryIsANumBiggerThanOrEqualToZero(txtFoundationArea, e, ErrorProvider1) Then
            frmMain.myProject.Building.FoundationArea = CType(txtFoundationArea.Text, Double)
        End If
    End Sub

    Private Sub txtNumberStoreys_Validating(sender As Object, e As CancelEventArgs) Handles txtNumStoreys.Validating
        If ValidateTextEntryIsAnIntegerNumBiggerThanOrEqualToOne(txtNumStoreys, e, ErrorProvider1) Then
            ' The text goes through Double before CInt. CInt rounds to the nearest integer,
            ' sending ties to the even one, so a text such as "2.5" would become 2.
            frmMain.myProject.Building.NumberOfStoreys = CInt(CType(txtNumStoreys.Text, Double))
        End If
    End Sub

    Private Sub rbFoundationCalculate_CheckedChanged(sender As Object, e As EventArgs) Handles rbFoundationCalculate.CheckedChanged
        updateFoundationArea()
    End Sub

    Private Sub rbFoundationSpecify_CheckedChanged(sender As Object, e As EventArgs) Handles rbFoundationSpecify.CheckedChanged
        updateFoundationArea()
    End Sub

    ''' <summary>
    ''' Both radio handlers land here. Switching options raises CheckedChanged on both buttons, so
    ''' this runs twice, but the result is the same each time because it reads only
    ''' rbFoundationCalculate. Only the input that matches the chosen method stays enabled, and the
    ''' project's FoundationAreaMethod is set to match.
    ''' </summary>
    Private Sub updateFoundationArea()
        If rbFoundationCalculate.Checked Then
            ' The Calculate option has been selected
            lblNumStoreys.Enabled = True
            txtNumStoreys.Enabled = True
            lblFoundationArea.Enabled = False
            txtFoundationArea.Enabled = False
            frmMain.myProject.Building.FoundationAreaMethod = FoundationAreaMethod.Calculate
        Else
            ' The Calculate option has not been selected
            lblNumStoreys.Enabled = False
            txtNumStoreys.Enabled = False
            lblFoundationArea.Enabled = True
            txtFoundationArea.Enabled = True
            frmMain.myProject.Building.FoundationAreaMethod = FoundationAreaMethod.Specify_Value
        End If
    End Sub

    ''' <summary>
    ''' The four S63 check boxes copy their state straight into S63APData, with no validation.
    ''' </summary>
    Private Sub CBS63APheatingcontrols_CheckedChanged(sender As Object, e As EventArgs) Handles CBS63APheatingcontrols.CheckedChanged
        frmMain.myProject.S63APData.TickedHeatingControls = CBS63APheatingcontrols.Checked
    End Sub

    Private Sub CBS63APtankinsulation_CheckedChanged(sender As Object, e As EventArgs) Handles CBS63APtankinsulation.CheckedChanged
        frmMain.myProject.S63APData.TickedUninsulatedWaterTank = CBS63APtankinsulation.Checked
    End Sub

    Private Sub CBS63APloftaccess_CheckedChanged(sender As Object, e As EventArgs) Handles CBS63APloftaccess.CheckedChanged
        frmMain.myProject.S63APData.TickedRoofSpaceAccess = CBS63APloftaccess.Checked
    End Sub

    Private Sub CBS63APoldboiler_CheckedChanged(sender As Object, e As EventArgs) Handles CBS63APoldboiler.CheckedChanged
        frmMain.myProject.S63APData.TickedOldBoiler = CBS63APoldboiler.Checked
    End Sub

    Private Sub TBS63carbon_LostFocus(sender As Object, e As EventArgs) Handles TBS63carbon.LostFocus
        ' If parsing fails, TryParse stores 0. The box is then rewritten from the stored value, so
        ' "abc" becomes "0", and the text always shows what was saved.
        Double.TryParse(Me.TBS63carbon.Text, frmMain.myProject.S63APData.PrescriptiveCarbon)
        Me.TBS63carbon.Text = frmMain.myProject.S63APData.PrescriptiveCarbon
    End Sub

    Private Sub TBS63energy_LostFocus(sender As Object, e As EventArgs) Handles TBS63energy.LostFocus
        Double.TryParse(Me.TBS63energy.Text, frmMain.myProject.S63APData.PrescriptiveEnergy)
        Me.TBS63energy.Text = frmMain.myProject.S63APData.PrescriptiveEnergy
    End Sub

#End Region

#Region "BE Tree Code"
    ''' <summary>
    ''' Each menu item passes one BuildingElementType to UpdateBEType for the current selection.
    ''' </summary>
    Private Sub mnuBEWalls_Click(sender As Object, e As EventArgs) Handles mnuBEWalls.Click
        UpdateBEType(BuildingElementType.ExternalWalls)
    End Sub
    Private Sub mnuBECurtainWall_Click(sender As Object, e As EventArgs) Handles mnuBECurtainWall.Click
        UpdateBEType(BuildingElementType.CurtainWalling)
    End Sub
    Private Sub mnuBEWin_Click(sender As Object, e As EventArgs) Handles mnuBEWin.Click
        UpdateBEType(BuildingElementType.Windows)
    End Sub
    Private Sub mnuBEFloors_Click(sender As Object, e As EventArgs) Handles mnuBEFloors.Click
        UpdateBEType(BuildingElementType.ExposedAndGroundFloors)
    End Sub
    Private Sub mnuBEPitchedRoof_Click(sender As Object, e As EventArgs) Handles mnuBEPitchedRoof.Click
        UpdateBEType(BuildingElementType.PitchedRoof)
    End Sub
    Private Sub mnuBEFlatRoof_Click(sender As Object, e As EventArgs) Handles mnuBEFlatRoof.Click
        UpdateBEType(BuildingElementType.FlatRoof)
    End Sub
    Private Sub mnuBERooflights_Click(sender As Object, e As EventArgs) Handles mnuBERooflights.Click
        UpdateBEType(BuildingElementType.Rooflights)
    End Sub
    Private Sub mnuBERoofWin_Click(sender As Object, e As EventArgs) Handles mnuBERoofWin.Click
        UpdateBEType(BuildingElementType.RoofWindows)
    End Sub
    Private Sub mnuBEIntWalls_Click(sender As Object, e As EventArgs) Handles mnuBEIntWalls.Click
        UpdateBEType(BuildingElementType.InternalWalls)
    End Sub
    Private Sub mnuBEIntWin_Click(sender As Object, e As EventArgs) Handles mnuBEIntWin.Click
        UpdateBEType(BuildingElementType.InternalWindows)
    End Sub
    Private Sub mnuBEIntFloors_Click(sender As Object, e As EventArgs) Handles mnuBEIntFloors.Click
        UpdateBEType(BuildingElementType.InternalFloors)
    End Sub
    Private Sub mnuBEPedDoors_Click(sender As Object, e As EventArgs) Handles mnuBEPedDoors.Click
        UpdateBEType(BuildingElementType.PedestrianDoors)
    End Sub
    Private Sub mnuBEDisplayWin_Click(sender As Object, e As EventArgs) Handles mnuBEDisplayWin.Click
        UpdateBEType(BuildingElementType.DisplayWindows)
    End Sub
    Private Sub mnuBEVehAccDoors_Click(sender As Object, e As EventArgs) Handles mnuBEVehAccDoors.Click
        UpdateBEType(BuildingElementType.VehicleAccessDoors)
    End Sub
    Private Sub mnuBEHUEDoors_Click(sender As Object, e As EventArgs) Handles mnuBEHUEDoors.Click
        UpdateBEType(BuildingElementType.HighUsageEntranceDoors)
    End Sub
    Private Sub mnuBEUnassigned_Click(sender As Object, e As EventArgs) Handles mnuBEUnassigned.Click
        UpdateBEType(BuildingElementType.Unassigned)
    End Sub

    ''' <summary>
    ''' Sets the given type on every selected BuildingElementNode. A type test with GetType Is
    ''' matches only that exact class, so source-set nodes are skipped. The node's Tag is the
    ''' element collection set up in InitBETree, so a pane and its matched frames always change type
    ''' together.
    ''' </summary>
    Public Sub UpdateBEType(beType As BuildingElementType)
        ' First, get the selected building nodes and change their type
        For Each nodeAdv As TreeNodeAdv In tvaBE.SelectedNodes
            Dim targetNode As Object = nodeAdv.Tag
            Dim i As Integer
            If targetNode.GetType Is GetType(BuildingElementNode) Then
                Dim BESF As Collection(Of BuildingElement) = New Collection(Of BuildingElement)
                BESF = targetNode.Tag
                For i = 0 To BESF.Count - 1
                    BESF.Item(i).BEType = beType
                Next
            End If
        Next
        ' The refresh redraws the type column, since the elements were changed without touching
        ' the model.
        tvaBE.Refresh()
    End Sub

    ''' <summary>
    ''' Builds one top-level node per SourceSet, labelled with its TBD file path and tagged with the
    ''' set. Under it goes one BuildingElementNode for each element that is kept.
    ''' </summary>
    Private Sub InitBETree()
        beModelField.Nodes.Clear()
        'populate a treeview that just contains building element types (under a source ettv source)
        Dim maintreenode As Node
        Dim subtreenode As BuildingElementNode
        For Each sst As SourceSet In frmMain.myProject.Building.SourceSets
            maintreenode = New Node
            maintreenode.Text = sst.SourceTBD.FilePath
            maintreenode.Tag = sst
            maintreenode.Image = imgList.Images("tbddoc")
            beModelField.Nodes.Add(maintreenode)
            For Each be As BuildingElement In sst.BuildingElements
                Dim strBaseElement As String = ""
                ' Elements named "Null" or ending in "-frame" get no node of their own. Frames
                ' appear only inside their pane's node.
                If Not (If(be.Name = "Null", True, False) Or If(Strings.Right(be.Name, 6) = "-frame", True, False)) Then
                    strBaseElement = be.Name
                    subtreenode = New BuildingElementNode
                    subtreenode.Image = imgList.Images("be")
                    subtreenode.BuildingElements.Add(be)
                    ' Example: "W1-pane" gives the node text "W1", and any element named
                    ' "W1-frame" is added to that node with its BEType overwritten by the pane's
                    ' type.
                    If Strings.Right(be.Name, 5) = "-pane" Then
                        strBaseElement = Strings.Left(be.Name, Len(be.Name) - 5)
                        For Each hw As BuildingElement In sst.BuildingElements
                            If hw.Name = strBaseElement & "-frame" Then
                                hw.BEType = be.BEType
                                subtreenode.BuildingElements.Add(hw)
                            End If
                        Next
                    End If
                    subtreenode.Text = strBaseElement
                    ' UpdateBEType depends on Tag holding this same collection.
                    subtreenode.Tag = subtreenode.BuildingElements
                    maintreenode.Nodes.Add(subtreenode)
                End If
            Next
        Next
        tvaBE.Model = beModelField
    End Sub

    ''' <summary>
    ''' On a right click, the context menu opens at the cursor only when the selection includes at
    ''' least one BuildingElementNode that holds an element. The collection is used only for its
    ''' count.
    ''' </summary>
    Private Sub tvaBE_MouseUp(sender As Object, e As MouseEventArgs) Handles tvaBE.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' find out if a leaf node has been selected
            Dim LeafCount As Collection(Of Object) = New Collection(Of Object)
            For Each tmpNode As TreeNodeAdv In tvaBE.SelectedNodes
                Dim targetNode As Object = tmpNode.Tag
                Dim subBE As BuildingElementNode
                Dim be As BuildingElement
                If targetNode.GetType Is GetType(BuildingElementNode) Then
                    subBE = targetNode
                    For Each be In subBE.BuildingElements
                        LeafCount.Add(be)
                    Next
                End If
            Next
            If LeafCount.Count >= 1 Then
                ContextMenuBE.Show(New System.Drawing.Point(Cursor.Position.X, Cursor.Position.Y))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reorders the children of the first top-level node only, by name (column 0) or type (column
    ''' 1), using natural string order.
    ''' </summary>
    Private Sub tvaBE_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvaBE.ColumnClicked
        Try
            Dim TreeCtrl As TreeViewAdv = DirectCast(sender, TreeViewAdv)
            ' If the tree is empty, First throws. The Catch below absorbs this, as it does for a
            ' column index other than 0 or 1, where Items stays Nothing; in both cases nothing is
            ' reordered and the sort order is not toggled.
            Dim MainNode As Node = TreeCtrl.Root.Children.First.Tag
            Dim Items As IOrderedEnumerable(Of Node) = Nothing
            Select Case e.Column.SortOrder
                Case Forms.SortOrder.None, Forms.SortOrder.Ascending
                    Select Case (e.Column.Index)
                        Case 0
                            Items = MainNode.Nodes.OrderBy(Function(x) DirectCast(x, BuildingElementNode).Text, New NaturalStringComparer)
                        Case 1
                            Items = MainNode.Nodes.OrderBy(Function(x) DirectCast(x, BuildingElementNode).Type, New NaturalStringComparer)
                    End Select
                Case Forms.SortOrder.Descending
                    Select Case (e.Column.Index)
                        Case 0
                            Items = MainNode.Nodes.OrderByDescending(Function(x) DirectCast(x, BuildingElementNode).Text, New NaturalStringComparer)
                        Case 1
                            Items = MainNode.Nodes.OrderByDescending(Function(x) DirectCast(x, BuildingElementNode).Type, New NaturalStringComparer)
                    End Select
            End Select

            Dim Item As BuildingElementNode
            ' OrderBy reads the whole source the first time it is enumerated, so changing Nodes
            ' inside this loop is allowed. Removing each item and adding it back moves it to the
            ' end, which leaves the nodes in sorted order.
            For Each Item In Items
                MainNode.Nodes.Remove(Item)
                MainNode.Nodes.Add(Item)
            Next

            ' The stored order flips after each sort, so the first click sorts ascending and the
            ' next click sorts descending.
            Select Case e.Column.SortOrder
                Case Forms.SortOrder.None, Forms.SortOrder.Ascending
                    e.Column.SortOrder = Forms.SortOrder.Descending
                Case Forms.SortOrder.Descending
                    e.Column.SortOrder = Forms.SortOrder.Ascending
            End Select
            TreeCtrl.Update()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "S63 Section Code"

    ''' <summary>
    ''' Lets the user choose a .tcd file, starting in the folder saved under the "TasManager"
    ''' registry setting. The file name always starts empty. Only OK stores the chosen path in
    ''' Building.TCDPath and echoes it in the text box.
    ''' </summary>
    Private Sub btnConOpenDlg_Click(sender As Object, e As EventArgs) Handles btnConOpenDlg.Click
        Dim lastFileName As String = ""
        frmMain.OpenFileDialog1.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
        frmMain.OpenFileDialog1.Filter = "tcd files (*.tcd)|*.tcd"
        frmMain.OpenFileDialog1.FilterIndex = 1
        frmMain.OpenFileDialog1.RestoreDirectory = True
        frmMain.OpenFileDialog1.FileName = lastFileName
        If frmMain.OpenFileDialog1.ShowDialog = Forms.DialogResult.OK Then
            lastFileName = frmMain.OpenFileDialog1.FileName
            frmMain.myProject.Building.TCDPath = lastFileName
            Me.txtConDatabasePath.Text = frmMain.myProject.Building.TCDPath
        End If
    End Sub

#End Region

#Region "Lighting Tree Code"

    ''' <summary>
    ''' Rebuilds the lighting-zone tree for the zone-group type selected in cmbZGTFilter, leaving
    ''' out external zones.
    ''' </summary>
    Private Sub InitLightingTree()
        Dim Selectedtype As ComboItem = CType(cmbZGTFilter.SelectedItem, ComboItem)
        'populate a treeview with all the building zones
        lightingModelField.Nodes.Clear()
        Dim SSTNode, ZGTNode As Node
        Dim LZN As LightingZoneNode
        For Each sst As SourceSet In frmMain.myProject.Building.SourceSets
            ' EnumValue -1 stands for "All Types". In that case every internal zone from every
            ' source set is listed flat at the top level, with no source-set or group nodes.
            If Selectedtype.EnumValue = -1 Then ' "All Types" is to be shown at the top level
                For Each zone As Zone In sst.Zones
                    If zone.IsExternal = False Then
                        LZN = New LightingZoneNode(zone)
                        LZN.Image = imgList.Images("zone")
                        lightingModelField.Nodes.Add(LZN)
                    End If
                Next
                Continue For
            End If
            'otherwise we want to show a specific zone group type
            SSTNode = New Node
            SSTNode.Image = imgList.Images("tbddoc")
            SSTNode.Text = sst.SourceTBD.FilePath
            SSTNode.Tag = sst
            ' The source-set node is added even when none of its groups match, so it can appear
            ' with no children.
            lightingModelField.Nodes.Add(SSTNode)
            For Each zg As ZoneGroup In sst.ZoneGroups
                If (zg.ZoneGroupType = Selectedtype.EnumValue) Then
                    ZGTNode = New Node
                    ZGTNode.Image = imgList.Images("zonegroup")
                    ZGTNode.Text = zg.Name
                    ZGTNode.Tag = zg
                    SSTNode.Nodes.Add(ZGTNode)
                    ' A zone that belongs to more than one matching group is listed once under
                    ' each of them.
                    For Each zone As Zone In zg.Zones
                        If zone.IsExternal = False Then
                            LZN = New LightingZoneNode(zone)
                            LZN.Image = imgList.Images("zone")
                            ZGTNode.Nodes.Add(LZN)
                        End If
                    Next
                End If
            Next
        Next
        CheckLightingTextFilter()
    End Sub

    ''' <summary>
    ''' Any change to the filter rebuilds the whole lighting tree.
    ''' </summary>
    Private Sub cmbZGTFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbZGTFilter.SelectedIndexChanged
        InitLightingTree()
    End Sub
#End Region

End Class
