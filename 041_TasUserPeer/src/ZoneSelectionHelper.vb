' Moves zone nodes between the Included and Excluded header nodes of a tree, by drag and drop or
' by a right-click menu, and also sorts them and exports or imports the split as text. The owning
' user control passes its controls and both headers to the constructor, and WithEvents fields wire
' their events to the handlers here. Every move updates three things together: which header's
' Nodes holds the zone, the zone's icon and flag, and both headers' GUID dictionaries.
' ImportZoneList first excludes everything and then includes zones by name, so any zone not listed
' ends up excluded.
Imports EDSL.Controls

Public Class ZoneSelectionHelper

    Private WithEvents tvSelectZones As EDSL.Controls.Tree.TreeViewAdv 'defined within the user control
    Private WithEvents RightClickMenu As ContextMenuStrip
    Private WithEvents ExcludeToolStripMenuItem As ToolStripMenuItem
    Private WithEvents _includeNode As IncludeExcludeNode
    Private WithEvents _excludeNode As IncludeExcludeNode
    Private WithEvents IncludeToolStripMenuItem As ToolStripMenuItem
    Private WithEvents _userControl As UserControl


    ''' <summary>
    ''' The arguments are only read and stored, never reassigned, so the helper shares these objects
    ''' with the user control.
    ''' </summary>
    Public Sub New(ByRef uc As UserControl, ByRef treeView As EDSL.Controls.Tree.TreeViewAdv, ByRef right_click_menu As ContextMenuStrip, ByRef incNode As IncludeExcludeNode, ByRef exNode As IncludeExcludeNode, ByRef includeMenu As ToolStripMenuItem, ByRef excludeMenu As ToolStripMenuItem)
        Me.tvSelectZones = treeView
        Me.RightClickMenu = right_click_menu
        Me.ExcludeToolStripMenuItem = excludeMenu
        Me.IncludeToolStripMenuItem = includeMenu
        Me._includeNode = incNode
        Me._excludeNode = exNode
        Me._userControl = uc
    End Sub

    Private Sub tvSelectZones_ItemDrag1(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles tvSelectZones.ItemDrag
        ' The drag payload is the current selection, and the drop handler reads SelectedNodes
        ' again rather than the dragged data.
        _userControl.DoDragDrop(Me.tvSelectZones.SelectedNodes, DragDropEffects.Move)
    End Sub

    Private Sub tvSelectZones_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvSelectZones.DragOver
        ' Only a move is allowed; if Move is not among the allowed effects, the result is None and
        ' no drop happens.
        e.Effect = e.AllowedEffect And DragDropEffects.Move
    End Sub

    Private Sub tvSelectZones_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvSelectZones.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right And Me.tvSelectZones.SelectedNodes.Count > 0 Then
            Me.RightClickMenu.Show(Me.tvSelectZones, e.Location)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both menu items and drop on the tree. When the sender is the tree,
    ''' the drop position decides the direction.
    ''' </summary>
    Private Sub ExcludeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcludeToolStripMenuItem.Click, tvSelectZones.DragDrop, IncludeToolStripMenuItem.Click
        ' Defaults to including; on a drop, a target whose label matches neither header name also
        ' leaves it False.
        Dim bDoExclude As Boolean = False

        If sender Is tvSelectZones Then 'dragging nodes onto something
            'drop position node refers to the include or excluded node (accounts for Null)
            If tvSelectZones.DropPosition.Node Is Nothing Then Exit Sub
            Dim dragDropTarget = TryCast(tvSelectZones.DropPosition.Node.Tag, IncludeExcludeNode)
            ' A drop on a zone rather than on a header falls back to that zone's parent, so the
            ' zone joins the group it was dropped into.
            If dragDropTarget Is Nothing Then dragDropTarget = TryCast(tvSelectZones.DropPosition.Node.Parent.Tag, IncludeExcludeNode)

            ' Matching is by label text, so these strings must equal the labels given when the
            ' headers were built.
            If dragDropTarget.zoneName = "Included" Then
                bDoExclude = False
            ElseIf dragDropTarget.zoneName = "Excluded" Then
                bDoExclude = True
            End If
        Else 'using the right click menu 
            bDoExclude = False

            If sender Is ExcludeToolStripMenuItem Then
                bDoExclude = True
            End If
        End If

        ' A selected header counts as selecting every zone under it.
        Dim allSelected = getAllSelectedZoneNodes(tvSelectZones.SelectedNodes)

        If allSelected.Count > 0 Then
            Dim subSelected As New Collection()
            For Each zone As ZoneNode In allSelected
                ' Keeps only zones that are on the other side. For example, when excluding
                ' (bDoExclude True), a zone with isIncluded True matches and moves, while an
                ' already excluded zone is skipped. This keeps Dictionary.Add from meeting a key
                ' that is already in the target.
                If zone.isIncluded = bDoExclude Then subSelected.Add(zone)
            Next
            'now we have a filtered list 
            For Each zone As ZoneNode In subSelected
                If bDoExclude Then 'include to exclude
                    _includeNode.Nodes.Remove(zone)
                    _excludeNode.Nodes.Add(zone)
                    zone.setIcon(ZoneNode.iconstate.zoneExcluded)
                    zone.isIncluded = False
                    _includeNode.zoneNodeCollection.Remove(zone.zoneGuid)
                    _excludeNode.zoneNodeCollection.Add(zone.zoneGuid, zone)
                Else
                    _excludeNode.Nodes.Remove(zone)
                    _includeNode.Nodes.Add(zone)
                    zone.setIcon(ZoneNode.iconstate.zoneIncluded)
                    zone.isIncluded = True
                    _includeNode.zoneNodeCollection.Add(zone.zoneGuid, zone)
                    _excludeNode.zoneNodeCollection.Remove(zone.zoneGuid)
                End If
            Next
            ' Both sides are re-sorted because Add appends moved zones at the end.
            SortNodeCollection(_includeNode.Nodes)
            SortNodeCollection(_excludeNode.Nodes)
        End If
    End Sub

    Private Sub SortNodeCollection(ByRef collection As System.Collections.ObjectModel.Collection(Of EDSL.Controls.Tree.Node))

        ' Orders by each node's Tag.zoneName, read late-bound, so every node's Tag must have a
        ' zoneName member.
        Dim sorted = (From item In collection Select item).OrderByAlphaNumeric(Function(s) CStr(s.Tag.zoneName)).ToList()

        ' ToList has already materialised the order, so clearing the collection does not empty the
        ' sequence being re-added.
        collection.Clear()
        For Each item In sorted
            collection.Add(item)
        Next
    End Sub

    Public Sub SortAllNodes()
        SortNodeCollection(_includeNode.Nodes)
        SortNodeCollection(_excludeNode.Nodes)
    End Sub


    Public Sub IncludeZoneByGUID(id As Guid)
        Dim found As ZoneNode = Nothing
        ' Searches only the excluded header, so a GUID that is already included or unknown changes
        ' nothing.
        For Each j As ZoneNode In _excludeNode.Nodes
            If j.zoneGuid.Equals(id) Then
                found = j
                Exit For
            End If
        Next
        If found IsNot Nothing Then
            _excludeNode.Nodes.Remove(found)
            _includeNode.Nodes.Add(found)
            found.setIcon(ZoneNode.iconstate.zoneIncluded)
            found.isIncluded = True
            _includeNode.zoneNodeCollection.Add(found.zoneGuid, found)
            _excludeNode.zoneNodeCollection.Remove(found.zoneGuid)
        End If
    End Sub

    Public Sub IncludeZoneByName(name As String)

        Dim found As ZoneNode = Nothing
        For Each j As ZoneNode In _excludeNode.Nodes
            ' The first zone whose name matches wins, so with duplicate names each call moves only
            ' one zone.
            If j.zoneName = name Then
                found = j
                Exit For
            End If
        Next
        If found IsNot Nothing Then
            _excludeNode.Nodes.Remove(found)
            _includeNode.Nodes.Add(found)
            found.setIcon(ZoneNode.iconstate.zoneIncluded)
            found.isIncluded = True
            _includeNode.zoneNodeCollection.Add(found.zoneGuid, found)
            _excludeNode.zoneNodeCollection.Remove(found.zoneGuid)
        End If
    End Sub

    Private Sub ExcludeAllZones()
        ' Appends zones to the excluded header in reverse of their included order. This relies on
        ' no GUID already being in the excluded dictionary, because Dictionary.Add throws on a
        ' duplicate key.
        For Each i As ZoneNode In _includeNode.Nodes.Reverse()
            _excludeNode.Nodes.Add(i)
            i.setIcon(ZoneNode.iconstate.zoneExcluded)
            i.isIncluded = False
            _excludeNode.zoneNodeCollection.Add(i.zoneGuid, i)
        Next


        ' The included side is emptied only after the loop, leaving every zone excluded.
        _includeNode.Nodes.Clear()
        _includeNode.zoneNodeCollection.Clear()
    End Sub

    ''' <summary>
    ''' nodes is untyped, so Tag is read late-bound. A zone tag adds that zone, and a header tag
    ''' adds each of its child zones.
    ''' </summary>
    Private Function getAllSelectedZoneNodes(ByVal nodes) As Collection
        Dim allSelected As New Collection()
        For Each tnode In nodes
            Dim zoneNode = TryCast(tnode.tag, ZoneNode)
            If zoneNode IsNot Nothing Then
                allSelected.add(zoneNode)
            Else
                Dim znode = TryCast(tnode.tag, IncludeExcludeNode)
                For Each j As ZoneNode In znode.Nodes
                    allSelected.Add(j)
                Next
            End If
        Next
        Return allSelected
    End Function

    Public Function ExportZoneList() As String
        Dim sb = New System.Text.StringBuilder()

        ' Writes one "name,flag" line per zone: included zones first with 1, e.g. "Office,1", then
        ' excluded zones with 0.
        For Each j As ZoneNode In _includeNode.Nodes
            sb.AppendLine(String.Format("{0},{1}", j.zoneName, 1))
        Next
        For Each j As ZoneNode In _excludeNode.Nodes
            sb.AppendLine(String.Format("{0},{1}", j.zoneName, 0))
        Next

        Return sb.ToString()
    End Function

    Public Sub ImportZoneList(ByVal list As String())
        ' Starting from all-excluded means only lines with a non-"0" flag decide what ends up
        ' included.
        ExcludeAllZones()
        For Each t As String In list
            ' Splits at the last comma so names containing commas survive: "Lab, North,1" gives
            ' the name "Lab, North" and the flag "1".
            Dim cut As Integer = t.LastIndexOf(",")
            Dim arrt As String() = If(cut < 0, New String() {t}, New String() {t.Substring(0, cut), t.Substring(cut + 1)})
            ' Any line without a comma throws, including a blank line. Lines before it have
            ' already been applied, so the tree stays partly imported.
            If arrt.Length < 2 Then Throw New InvalidFormatException
            ' Any flag other than exactly "0" includes the zone, e.g. "1" or "yes". Names not
            ' found among the excluded zones are ignored.
            If arrt(1) <> "0" Then
                Me.IncludeZoneByName(arrt(0))
            End If
        Next
    End Sub

End Class
