' Fills and drives the wizard's two tree views, one for the building elements of each source TBD
' set and one for lighting zones. InitBETree builds the element model and puts each "-pane"
' element with its "-frame" partner under one node. The context menu and UpdateBEType then act on
' the elements held by the selected nodes. InitLightingTree rebuilds the zone model whenever the
' zone group filter changes. EditLightingDialog opens the lighting editor for the selected zones
' inside a BeginChange/EndChange pair, then refreshes the undo and redo buttons.
Option Explicit On
Option Infer On
Imports EDSL.Controls.Tree
Imports System.Collections.ObjectModel
Imports UKBRData

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

#Region "BEs"
    ''' <summary>
    ''' Applies beType to every element of each selected building element node, so a pane and its
    ''' frame change together. Nodes of any other kind, such as the source file rows, are skipped.
    ''' </summary>
    Public Sub UpdateBEType(ByVal beType As BuildingElementType)
        Dim i As Integer

        For Each objNode In tvaBE.SelectedNodes
            Dim tag As Object = objNode.Tag
            If tag.GetType Is GetType(BuildingElementNode) Then
                Dim beColl As New Collection(Of BuildingElement)
                ' The view node's Tag is the model BuildingElementNode, and InitBETree set that
                ' node's own Tag to its BuildingElements collection, so these assignments reach
                ' the shared element objects.
                beColl = CType(tag.Tag, Collection(Of BuildingElement))
                ' Now update these building elements
                For i = 0 To beColl.Count - 1
                    beColl(i).BEType = beType
                Next
            End If
        Next
        tvaBE.Refresh()
    End Sub

    ''' <summary>
    ''' Rebuilds the element model from scratch, with one file node per source set and its element
    ''' nodes beneath it.
    ''' </summary>
    Private Sub InitBETree()
        beModelField.Nodes.Clear()

        For Each SSet In frmMain.myProject.Building.SourceSets
            Dim node As New Node
            node.Text = SSet.SourceTBD.FilePath
            node.Tag = SSet
            node.Image = imgList.Images("tbddoc")
            beModelField.Nodes.Add(node)

            For Each be In SSet.BuildingElements
                Dim frameID As String = ""
                ' Elements named "Null" and frame elements get no node of their own; frames are
                ' attached to their pane below.
                If be.Name <> "Null" And Microsoft.VisualBasic.Right(be.Name, 6) <> "-frame" Then

                    frameID = be.Name
                    Dim newNode As New BuildingElementNode

                    newNode.Image = imgList.Images("be")
                    newNode.BuildingElements.Add(be)
                    'Add the frame
                    If Microsoft.VisualBasic.Right(be.Name, 5) = "-pane" Then
                        ' Strips the five-character suffix, so "Window1-pane" gives frameID
                        ' "Window1". Any element named "Window1-frame" takes the pane's BEType and
                        ' joins the same node. A non-pane element keeps its full name as the node
                        ' text.
                        frameID = Microsoft.VisualBasic.Left(be.Name, Len(be.Name) - 5)
                        For Each possFrame In SSet.BuildingElements
                            If possFrame.Name = frameID & "-frame" Then
                                possFrame.BEType = be.BEType
                                newNode.BuildingElements.Add(possFrame)
                            End If
                        Next
                    End If
                    newNode.Text = frameID
                    ' The Tag points at the collection so UpdateBEType can reach the elements
                    ' through the node.
                    newNode.Tag = newNode.BuildingElements
                    node.Nodes.Add(newNode)


                End If

            Next
        Next
        tvaBE.Model = beModelField

    End Sub

    ''' <summary>
    ''' On a right-click, shows the element context menu at the cursor only when the selection holds
    ''' at least one building element node with elements. A selection of file rows alone shows
    ''' nothing.
    ''' </summary>
    Private Sub tvaBE_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvaBE.MouseUp
        If e.Button = MouseButtons.Right Then
            ' Double check:
            Dim beColl As New Collection(Of Object)
            For Each objNode In tvaBE.SelectedNodes
                Dim tag As Object = objNode.Tag
                If tag.GetType Is GetType(BuildingElementNode) Then
                    Dim beNode As BuildingElementNode = CType(tag, BuildingElementNode)
                    For Each be In beNode.BuildingElements
                        beColl.Add(be)
                    Next
                End If
            Next
            If beColl.Count >= 1 Then
                ContextMenuBE.Show(New Drawing.Point(Cursor.Position.X, Cursor.Position.Y))
            End If
        End If
    End Sub

    Private Sub tvaBE_ColumnClicked(sender As Object, e As EDSL.Controls.Tree.TreeColumnEventArgs) Handles tvaBE.ColumnClicked
        ' Any exception ends the sort silently. Examples are an empty tree, where First throws, or
        ' a column other than 0 or 1, which leaves nodes Nothing.
        Try
            Dim tree As TreeViewAdv = CType(sender, TreeViewAdv)
            ' Only the children of the first top-level node are sorted, so later source sets keep
            ' their order. The view node's Tag is its model Node.
            Dim firstCont As Node = CType(tree.Root.Children.First.Tag, Node)
            Dim nodes As IOrderedEnumerable(Of Node) = Nothing
            ' A column whose order is None or Ascending is sorted ascending now and marked
            ' Descending afterwards, so successive clicks alternate.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0
                            nodes = firstCont.Nodes.OrderBy(Of String)(Function(x) CType(x, BuildingElementNode).Text)
                        Case 1
                            nodes = firstCont.Nodes.OrderBy(Of String)(Function(x) CType(x, BuildingElementNode).Type)
                    End Select
                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0
                            nodes = firstCont.Nodes.OrderByDescending(Of String)(Function(x) CType(x, BuildingElementNode).Text)
                        Case 1
                            nodes = firstCont.Nodes.OrderByDescending(Of String)(Function(x) CType(x, BuildingElementNode).Type)
                    End Select
            End Select

            ' OrderBy buffers all nodes when enumeration starts. Removing and re-adding each node
            ' in sorted order therefore rebuilds the collection in that order without disturbing
            ' the loop.
            For Each node As BuildingElementNode In nodes
                firstCont.Nodes.Remove(node)
                firstCont.Nodes.Add(node)
            Next

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select

            tree.Update()
        Catch ex As Exception
        End Try
    End Sub

#End Region
#Region "Lighting"

    Private Sub btnConOpenDlg_Click(sender As Object, e As EventArgs) Handles btnConOpenDlg.Click
        Dim fileName As String = ""

        ' Starts in the folder stored in the CurrentProject setting, or an empty default when none
        ' is stored. RestoreDirectory restores the working directory after the dialog closes.
        frmMain.OpenFileDialog1.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
        frmMain.OpenFileDialog1.Filter = "tcd files (*.tcd)|*.tcd"
        frmMain.OpenFileDialog1.FilterIndex = 1
        frmMain.OpenFileDialog1.RestoreDirectory = True
        frmMain.OpenFileDialog1.FileName = fileName

        ' Cancelling leaves TCDPath and the text box unchanged.
        If frmMain.OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            fileName = frmMain.OpenFileDialog1.FileName
            frmMain.myProject.Building.TCDPath = fileName
            txtConDatabasePath.Text = frmMain.myProject.Building.TCDPath
        End If
    End Sub

    ''' <summary>
    ''' Builds the zone tree for the zone group type chosen in the filter combo. External zones are
    ''' excluded in every branch.
    ''' </summary>
    Private Sub InitLightingTree()
        Dim cmbItem As ComboItem = CType(cmbZGTFilter.SelectedItem, ComboItem)
        lightingModelField.Nodes.Clear()
        For Each SSet In frmMain.myProject.Building.SourceSets
            Dim zoneNode As LightingZoneNode
            Dim node As Node
            ' EnumValue -1 is the "All" entry, which places zones straight under the root with no
            ' file or group nodes.
            If cmbItem.EnumValue = -1 Then
                ' All: List all zones
                For Each zone In SSet.Zones
                    If zone.IsExternal = False Then
                        Dim zNode As New LightingZoneNode(zone)
                        zNode.Image = imgList.Images("zone")
                        lightingModelField.Nodes.Add(zNode)
                    End If
                Next
            Else
                node = New Node()
                node.Image = imgList.Images("tbddoc")
                node.Text = SSet.SourceTBD.FilePath
                node.Tag = SSet
                lightingModelField.Nodes.Add(node)
                For Each ZG In SSet.ZoneGroups
                    ' Only groups whose type equals the filter value are shown. A zone in two
                    ' matching groups appears under each of them.
                    If ZG.ZoneGroupType = cmbItem.EnumValue Then
                        Dim zoneGroupNode As New Node
                        zoneGroupNode.Image = imgList.Images("zonegroup")
                        zoneGroupNode.Text = ZG.Name
                        zoneGroupNode.Tag = ZG
                        node.Nodes.Add(zoneGroupNode)
                        For Each zone In ZG.Zones
                            If zone.IsExternal = False Then
                                zoneNode = New LightingZoneNode(zone)
                                zoneNode.Image = imgList.Images("zone")
                                zoneGroupNode.Nodes.Add(zoneNode)
                            End If
                        Next
                    End If
                Next
            End If
        Next

        tvaLighting.Model = lightingModelField
        tvaLighting.ExpandAll()
    End Sub


    ''' <summary>
    ''' Collects the Zone of every selected LightingZoneNode and ignores file and group rows.
    ''' Nothing opens if no zone is selected.
    ''' </summary>
    Private Sub EditLightingDialog()
        Dim itemColl As New System.Collections.ObjectModel.Collection(Of Object)
        For Each objNode In tvaLighting.SelectedNodes
            Dim tag As Object = objNode.Tag
            If tag.GetType Is GetType(LightingZoneNode) Then
                Dim zoneNode As LightingZoneNode = TryCast(tag, LightingZoneNode)
                itemColl.Add(zoneNode.Zone)
            End If
        Next
        If itemColl.Count >= 1 Then
            Dim objArray() = itemColl.ToArray
            ' The editor runs between BeginChange and EndChange, so its edits to the selected
            ' zones are grouped under "Lighting changes". The undo and redo buttons are then
            ' re-read after EndChange.
            frmMain.myProject.os.BeginChange("Lighting changes", objArray)
            ' myParent is set before ShowDialog so the modal editor can reach this form.
            frmLightEdit.myParent = Me
            frmLightEdit.ShowDialog()
            frmMain.myProject.os.EndChange()
            btnUndo.Enabled = frmMain.myProject.os.CanUndo
            btnRedo.Enabled = frmMain.myProject.os.CanRedo
            tvaLighting.Refresh()
        End If
    End Sub


    ''' <summary>
    ''' Each filter change rebuilds the lighting tree from scratch.
    ''' </summary>
    Private Sub cmbZGTFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbZGTFilter.SelectedIndexChanged
        InitLightingTree()
    End Sub

#End Region


End Class
