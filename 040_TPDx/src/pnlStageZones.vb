' Builds and edits the wizard page that assigns project zones to HVAC systems, using two trees:
' unassigned zones listed under their zone groups, and the systems with their zones. Initialise
' rebuilds both tree models from TheProject, and ValidatePage calls it again before checking that
' each listed system has zones. Zone nodes carry collections of ZoneNode between the trees by drag
' and drop; tvwSystems_DragDrop attaches zones to an existing system or to new sysOccupiedUnheated
' systems according to the tscAddBy mode. RemoveZoneNodes sends zones back to their groups. Every
' move changes the model objects (Zone, HVACSystem, TheProject.Systems) and the tree nodes in the
' same step, so the two stay in step.
Imports System.Collections.Generic
Imports EDSL.Controls.Tree
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms

<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class pnlStageZones
    Inherits pnlBase

    ''' <summary>
    ''' Tree node for both a zone group and a zone. Group nodes use the three-argument constructor
    ''' and carry the group's IsSystem flag. Zone leaves use the two-argument one, so their
    ''' TPDSystem stays False.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Private Class ZoneNode
        Inherits Node

        Private nameField As String
        Private isGroupField As Boolean
        Private tpdSystemField As Boolean

        ''' <summary>
        ''' Used for zone leaves; tpdSystemField keeps its default of False.
        ''' </summary>
        Public Sub New(ByVal _name As String, ByVal _isGroup As Boolean)
            nameField = _name
            isGroupField = _isGroup
        End Sub
        ''' <summary>
        ''' _isSys marks a group that is itself a system; the drop handlers then move the whole
        ''' group when any one of its zones is dragged.
        ''' </summary>
        Public Sub New(ByVal _name As String, ByVal _isGroup As Boolean, ByVal _isSys As Boolean)
            nameField = _name
            isGroupField = _isGroup
            tpdSystemField = _isSys
        End Sub
        Public ReadOnly Property Name() As String
            Get
                Return nameField
            End Get
        End Property
        Public ReadOnly Property IsGroup() As Boolean
            Get
                Return isGroupField
            End Get
        End Property

        Public ReadOnly Property TPDSystem() As Boolean
            Get
                Return tpdSystemField
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Top-level node of the systems tree; its Tag is the HVACSystem and its child nodes are the
    ''' system's zones.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Private Class SystemNode
        Inherits Node
        Private nameField As String
        Private typeField As String
        Private isSystemField As Boolean
        Public Sub New()

        End Sub

        Public Property Name() As String
            Get
                Return nameField
            End Get

            Set(ByVal value As String)
                nameField = value
                ' Tag is read late-bound, so Tag must already hold the HVACSystem before Name is
                ' set, as every call site here does. Renaming the node also renames the system.
                Me.Tag.Name = value
            End Set
        End Property

        ''' <summary>
        ''' Counted from the child nodes, not from the system object. This is the value shown and
        ''' sorted in column 1.
        ''' </summary>
        Public ReadOnly Property ZoneCount() As Integer
            Get
                Return Me.Nodes.Count
            End Get
        End Property

        Public Property Type() As String
            Get
                Return typeField
            End Get
            Set(ByVal value As String)
                typeField = value
            End Set
        End Property

        Public Property IsSystem() As Boolean
            Get
                Return isSystemField
            End Get
            Set(ByVal value As Boolean)
                isSystemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Sets up the page text in the chosen language. Initialise fills the trees later.
    ''' </summary>
    Public Sub New()
        ' Set before InitializeComponent, so the designer code and the RM lookups below run under
        ' the chosen UI culture.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())

        InitializeComponent()

        Me.tvwZones.Text = RM.GetString("LBL_UnassignedZones")
        tcZones.Header = RM.GetString("LBL_Zones")

        grpZones.Text = RM.GetString("LBL_UnassignedZones")
        btnExpandZones.Text = RM.GetString("LBL_Expand")
        btnCollapseZones.Text = RM.GetString("LBL_Collapse")
        btnRefreshZones.Text = RM.GetString("LBL_Refresh")

        grpSystems.Text = RM.GetString("LBL_Systems")
        btnNewSys.ToolTipText = RM.GetString("LBL_AddASystem")
        btnRemSys.ToolTipText = RM.GetString("LBL_RemoveSystems")
        btnSysExpand.ToolTipText = RM.GetString("LBL_Expand")
        btnSysCollapse.ToolTipText = RM.GetString("LBL_Collapse")
        btnSysRefresh.ToolTipText = RM.GetString("LBL_Refresh")

        Me.tvwSystems.Text = RM.GetString("LBL_Systems")
        Me.tcSystemName.Header = RM.GetString("LBL_SystemName")
        Me.tcSystemZoneCount.Header = RM.GetString("LBL_Zones")
        Me.tcSystemType.Header = RM.GetString("LBL_Type")
        Me.btnRemoveSystem.Text = RM.GetString("LBL_Remove")

        ' Item order matters: tvwSystems_DragDrop reads index 0 as default (one new system for the
        ' whole drop), 1 as one system per group, and any other index as one system per zone.
        tscAddBy.Items.AddRange(New Object() {RM.GetString("LBL_Default"), RM.GetString("LBL_SystemPerGroup"), RM.GetString("LBL_SystemPerZone")})
    End Sub

    ''' <summary>
    ''' Backing models for tvwZones and tvwSystems. The handlers change these node collections
    ''' directly.
    ''' </summary>
    Private zoneModelField As New TreeModel
    Private systemModelField As New TreeModel

    ''' <summary>
    ''' Rebuilds both tree models from TheProject, dropping any unsaved tree state. Group nodes are
    ''' made first so that zones can be hung under them by dictionary lookup. Errors are only
    ''' written to the console, so a failure can leave a partly built tree.
    ''' </summary>
    Public Overrides Function Initialise() As Boolean
        Dim result As Boolean

        Try
            Me.tscAddBy.SelectedIndex = 0
            ' Cleared and refilled in place, so the same model object stays bound to tvwZones.
            zoneModelField.Nodes.Clear()
            Dim zoneGroupNodeDictionary As New Dictionary(Of ZoneGroup, ZoneNode)
            For Each zoneGroup As ZoneGroup In TheProject.ZoneGroups
                ' Every zone group gets a node at first; those left empty are removed after the
                ' zones are placed.
                Dim zoneNode As New ZoneNode(zoneGroup.Name, True, zoneGroup.IsSystem)
                zoneNode.Tag = zoneGroup
                If zoneGroup.IsSystem Then
                    zoneNode.Image = imgs.Images("system")
                Else
                    zoneNode.Image = imgs.Images("zonegroup")
                End If
                zoneGroupNodeDictionary.Add(zoneGroup, zoneNode)
                zoneModelField.Nodes.Add(zoneNode)
            Next

            systemModelField.Nodes.Clear()
            Dim systemNodeDictionary As New Dictionary(Of HVACSystem, SystemNode)
            For Each system As HVACSystem In TheProject.Systems
                ' Systems whose Type is sysUnassigned are never listed. ValidatePage skips them too, and their
                ' zones fall back to their groups below.
                If system.Type <> tpdxEnums.SystemType.sysUnassigned Then
                    Dim systemNode As New SystemNode
                    systemNode.Tag = system
                    systemNode.Name = system.Name
                    systemNode.Image = imgs.Images("system")
                    systemNode.Type = system.TypeStr
                    systemNodeDictionary.Add(system, systemNode)
                    systemModelField.Nodes.Add(systemNode)
                End If
            Next

            ' Hidden zones (Visible False) appear in neither tree.
            For Each zone As Zone In TheProject.Zones
                If zone.Visible Then
                    If zone.System IsNot Nothing Then
                        ' It belongs to a system. Add it to the system
                        Dim sysnode As SystemNode = Nothing
                        If systemNodeDictionary.ContainsKey(zone.System) Then
                            sysnode = systemNodeDictionary(zone.System)
                        End If
                        If sysnode Is Nothing Then
                            ' The system didn't appear in the list.
                            ' So simply put the zone in each group that it belongs to.
                            For Each zg As ZoneGroup In zone.ZoneGroups
                                ' A new node is made for each group, so a zone in three groups
                                ' shows three times in the zones tree, with the same Zone as Tag
                                ' each time.
                                Dim zoneNode As New ZoneNode(zone.Name, False)
                                zoneNode.Tag = zone
                                zoneNode.Image = imgs.Images("zone")
                                zoneGroupNodeDictionary(zg).Nodes.Add(zoneNode)
                            Next
                        Else
                            Dim zoneNode As New ZoneNode(zone.Name, False)
                            zoneNode.Tag = zone
                            zoneNode.Image = imgs.Images("zone")
                            sysnode.Nodes.Add(zoneNode)
                        End If
                    Else
                        ' It doesn't belong to a system. Add it to each zone group
                        ' that it belongs to.
                        For Each zg As ZoneGroup In zone.ZoneGroups
                            Dim zoneNode As New ZoneNode(zone.Name, False)
                            zoneNode.Tag = zone
                            zoneNode.Image = imgs.Images("zone")
                            zoneGroupNodeDictionary(zg).Nodes.Add(zoneNode)
                        Next
                    End If
                End If
            Next
            ' Counts down so that removing a group does not shift the indices still to be checked.
            ' Only groups that got at least one zone remain.
            For iGroupNode As Integer = zoneModelField.Nodes.Count - 1 To 0 Step -1
                Dim groupNode As ZoneNode = DirectCast(zoneModelField.Nodes(iGroupNode), ZoneNode)
                If groupNode.Nodes.Count = 0 Then
                    zoneModelField.Nodes.Remove(groupNode)
                End If
            Next
            Me.tvwZones.Model = zoneModelField
            Dim col As TreeColumn
            ' Resetting to None makes the next header click sort ascending (see
            ' tvwZones_ColumnClicked).
            For Each col In Me.tvwZones.Columns
                col.SortOrder = SortOrder.None
            Next

            Me.tvwSystems.Model = systemModelField
            For Each col In Me.tvwSystems.Columns
                col.SortOrder = SortOrder.None
            Next

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Matches by name, not by reference, and searches only the top-level nodes. With duplicate
    ''' names the first node wins, and Nothing comes back if the group node was removed because it
    ''' was empty.
    ''' </summary>
    Private Function FindZoneGroupNode(ByVal zg As ZoneGroup) As ZoneNode
        ' Find Container for zones with no systems
        Dim zoneNode As ZoneNode = Nothing
        For Each node As ZoneNode In zoneModelField.Nodes
            If node.Name = zg.Name Then
                zoneNode = node
                Exit For
            End If
        Next
        Return zoneNode

    End Function

    ''' <summary>
    ''' Initialise runs first, so the check uses freshly rebuilt trees. Its own return value is
    ''' ignored.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        Dim res As Boolean = True

        Initialise()
        'If all zones belong to a system and system unheated then able to continue

        If TheProject.Systems.Count = 0 Then
            ' Any system counts here, including sysUnassigned ones. A project with only unassigned
            ' systems passes this test and the loop below finds nothing to reject.
            MsgBox(RM.GetString("STR_ThereAreNoSystems"))
            res = False
        End If

        For Each system As HVACSystem In TheProject.Systems
            If system.Type <> tpdxEnums.SystemType.sysUnassigned Then
                ' Only the first empty listed system is reported. Exit For stops the search after
                ' one message.
                If system.Zones.Count = 0 Then
                    MsgBox(tpdxMisc.FmtStr("FMT_SystemNameHasNoZonesAppliedToIt", system.Name))
                    res = False
                    Exit For
                End If
            End If
        Next
        Return res
    End Function

    ''' <summary>
    ''' Sorts group nodes by name and then the zones inside each group, using a natural comparer (so
    ''' "Zone 2" comes before "Zone 10"). Nodes are reordered by removing each one and adding it
    ''' back in sorted order.
    ''' </summary>
    Private Sub tvwZones_ColumnClicked(ByVal sender As Object, ByVal e As TreeColumnEventArgs) Handles tvwZones.ColumnClicked

        Try
            Dim tv As TreeViewAdv = DirectCast(sender, TreeViewAdv)
            Dim model As TreeModel = DirectCast(tv.Model, TreeModel)
            Dim sortedNodes As IOrderedEnumerable(Of Node) = Nothing

            ' The column's stored SortOrder picks the direction: None or Ascending sorts
            ' ascending, Descending sorts descending. Only column 0 has a key. Any other index
            ' leaves sortedNodes Nothing, and the empty Catch ends the handler without changing
            ' the tree.
            Select Case e.Column.SortOrder

                Case SortOrder.Ascending, SortOrder.None
                    Select Case e.Column.Index
                        Case 0
                            sortedNodes = model.Nodes.OrderBy(Of String)(Function(x) DirectCast(x, ZoneNode).Name, New NaturalStringComparer)
                    End Select

                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0
                            sortedNodes = model.Nodes.OrderByDescending(Of String)(Function(x) DirectCast(x, ZoneNode).Name, New NaturalStringComparer)
                    End Select
            End Select

            Dim zn As ZoneNode
            ' OrderBy buffers its source when enumeration begins, so removing and re-adding inside
            ' this loop does not upset it. Each For Each runs the sort again.
            For Each zn In sortedNodes
                model.Nodes.Remove(zn)
                model.Nodes.Add(zn)
            Next

            Dim parent As ZoneNode
            ' Enumerating sortedNodes again gives the same group order, now applied to the
            ' reordered collection. The children of each group are then sorted the same way.
            For Each parent In sortedNodes
                Dim orderedzns As IOrderedEnumerable(Of Node) = Nothing

                Select Case e.Column.SortOrder

                    Case SortOrder.Ascending, SortOrder.None
                        Select Case e.Column.Index
                            Case 0
                                orderedzns = parent.Nodes.OrderBy(Of String)(Function(x) DirectCast(x, ZoneNode).Name, New NaturalStringComparer)
                        End Select

                    Case SortOrder.Descending
                        Select Case e.Column.Index
                            Case 0
                                orderedzns = parent.Nodes.OrderByDescending(Of String)(Function(x) DirectCast(x, ZoneNode).Name, New NaturalStringComparer)
                        End Select
                End Select

                Dim child As ZoneNode
                For Each child In orderedzns
                    parent.Nodes.Remove(child)
                    parent.Nodes.Add(child)
                Next
            Next

            ' Flips the stored order so the next click sorts the other way: after an ascending
            ' sort the column holds Descending.
            Select Case e.Column.SortOrder
                Case SortOrder.Ascending, SortOrder.None
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select
            tv.Update()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Sorts only the top-level system nodes, by name, zone count or type for columns 0, 1 and 2.
    ''' Zones inside a system keep their order.
    ''' </summary>
    Private Sub tvwSystems_ColumnClicked(ByVal sender As Object, ByVal e As TreeColumnEventArgs) Handles tvwSystems.ColumnClicked

        Try
            Dim tv As TreeViewAdv = DirectCast(sender, TreeViewAdv)
            Dim model As TreeModel = DirectCast(tv.Model, TreeModel)
            Dim sortedNodes As IOrderedEnumerable(Of Node) = Nothing

            Select Case e.Column.SortOrder

                Case SortOrder.Ascending, SortOrder.None
                    Select Case e.Column.Index
                        Case 0
                            sortedNodes = model.Nodes.OrderBy(Of String)(Function(x) DirectCast(x, SystemNode).Name, New NaturalStringComparer)
                        Case 1
                            ' ZoneCount is numeric, so a system with 10 zones sorts after one with
                            ' 9 and not as text.
                            sortedNodes = model.Nodes.OrderBy(Of Integer)(Function(x) DirectCast(x, SystemNode).ZoneCount)
                        Case 2
                            sortedNodes = model.Nodes.OrderBy(Of String)(Function(x) DirectCast(x, SystemNode).Type, New NaturalStringComparer)
                    End Select

                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0
                            sortedNodes = model.Nodes.OrderByDescending(Of String)(Function(x) DirectCast(x, SystemNode).Name, New NaturalStringComparer)
                        Case 1
                            sortedNodes = model.Nodes.OrderByDescending(Of Integer)(Function(x) DirectCast(x, SystemNode).ZoneCount)
                        Case 2
                            sortedNodes = model.Nodes.OrderByDescending(Of String)(Function(x) DirectCast(x, SystemNode).Type, New NaturalStringComparer)
                    End Select
            End Select

            Dim groupNode As SystemNode
            For Each groupNode In sortedNodes
                model.Nodes.Remove(groupNode)
                model.Nodes.Add(groupNode)
            Next

            Select Case e.Column.SortOrder
                Case SortOrder.Ascending, SortOrder.None
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select
            tv.Update()

        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnExpandZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandZones.Click
        tvwZones.ExpandAll()
    End Sub

    Private Sub btnCollapseZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollapseZones.Click
        tvwZones.CollapseAll()
    End Sub

    Private Sub btnRefreshZones_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefreshZones.Click
        Initialise()
    End Sub

    ''' <summary>
    ''' Adds an empty sysOccupiedUnheated both to TheProject.Systems and to the tree, so the project
    ''' and the view change together.
    ''' </summary>
    Private Sub btnNewSys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewSys.Click
        Dim system As New sysOccupiedUnheated()
        system.Name = RM.GetString("LBL_NewHVACSystem")
        system.Multiplicity = 1
        TheProject.Systems.Add(system)

        Dim systemNode As New SystemNode
        systemNode.Tag = system
        systemNode.IsSystem = True
        systemNode.Name = system.Name
        ' Picked by index 2, unlike Initialise, which picks by the key "system".
        systemNode.Image = imgs.Images(2)
        systemNode.Type = system.TypeStr

        Me.systemModelField.Nodes.Add(systemNode)
        Me.tvwSystems.Refresh()
    End Sub

    Private Sub btnRemSys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemSys.Click
        ButtonRemove()
    End Sub

    Private Sub btnRemoveSystem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSystem.Click
        ButtonRemove()
    End Sub

    ''' <summary>
    ''' Serves both remove buttons and the Delete key. Zones are collected from the selection before
    ''' any node is moved, then returned to their groups, and only then are selected systems
    ''' deleted.
    ''' </summary>
    Private Sub ButtonRemove()
        'get zone nodes that are selected
        ' For each zone node, remove the zone from the system
        ' transfer the object from under one system to under the zone groups in the gui
        Dim data As Collections.ObjectModel.Collection(Of ZoneNode) = GetSelectedZones()

        ' This must run before RemoveSystems. Deleting system nodes first would leave their zones
        ' with no system node to move from.
        RemoveZoneNodes(data)

        ' if a system is removed then delete that system and remove under the system node.. 

        RemoveSystems()
    End Sub

    ''' <summary>
    ''' Deletes each selected system from the project and the tree. The nodes to drop are gathered
    ''' first and removed in a second loop, so SelectedNodes is not changed while it is being
    ''' enumerated.
    ''' </summary>
    Private Sub RemoveSystems()
        Dim removeList As New Collections.ObjectModel.Collection(Of SystemNode)
        'loop thru selected nodes in system tree
        For Each snode As TreeNodeAdv In tvwSystems.SelectedNodes
            'is it a system?
            If snode.Tag IsNot Nothing AndAlso snode.Tag.GetType Is GetType(SystemNode) Then
                Dim systemNode As SystemNode = DirectCast(snode.Tag, SystemNode)
                ' ClearSystem runs with sysOccupiedAndUnheated before the system leaves
                ' TheProject.Systems.
                DirectCast(systemNode.Tag, HVACSystem).ClearSystem(tpdxEnums.SystemType.sysOccupiedAndUnheated)
                TheProject.Systems.Remove(DirectCast(systemNode.Tag, HVACSystem))
                ' delete system node and remove under selection list
                removeList.Add(systemNode)
            End If
        Next
        For Each snode As SystemNode In removeList
            snode.Parent.Nodes.Remove(snode)
        Next
    End Sub

    Private Sub btnSysExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSysExpand.Click
        tvwSystems.ExpandAll()
    End Sub

    Private Sub btnSysCollapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSysCollapse.Click
        tvwSystems.CollapseAll()
    End Sub

    Private Sub btnSysRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSysRefresh.Click
        Initialise()
    End Sub

    Private Sub tvwSystems_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwSystems.KeyDown
        If e.KeyCode = Keys.Delete Then
            ButtonRemove()
        End If
    End Sub

    ''' <summary>
    ''' Packs the selected zones-tree model nodes, both groups and zones, into one Collection(Of
    ''' ZoneNode). That type is the only data both trees accept on drop.
    ''' </summary>
    Private Sub tvwZones_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwZones.ItemDrag
        Dim zonecollection As New Collections.ObjectModel.Collection(Of ZoneNode)
        For Each node As TreeNodeAdv In tvwZones.SelectedNodes
            ' node.Tag is the model node behind the tree row, passed to the collection late-bound.
            zonecollection.Add(node.Tag)
        Next
        Me.tvwZones.DoDragDrop(zonecollection, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Accepts only a drag that carries a Collection(Of ZoneNode). Everything else shows the
    ''' no-drop cursor.
    ''' </summary>
    Private Sub tvwSystems_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwSystems.DragEnter
        If e.Data.GetDataPresent(GetType(Collections.ObjectModel.Collection(Of ZoneNode))) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Attaches dropped zones to a system. The target comes from the node under the drop point: a
    ''' system row, a zone row (its parent system), or empty space (a new system). When no target
    ''' system results, the loop after Return builds systems per group or per zone, following
    ''' tscAddBy.
    ''' </summary>
    Private Sub tvwSystems_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwSystems.DragDrop
        Dim zoneNodeCollection As Collections.ObjectModel.Collection(Of ZoneNode) = DirectCast(e.Data.GetData(GetType(Collections.ObjectModel.Collection(Of ZoneNode))), Collections.ObjectModel.Collection(Of ZoneNode))
        Dim targetNode As SystemNode = Nothing
        Dim typeSystemNode As Type = GetType(SystemNode)
        Dim typeZoneNode As Type = GetType(ZoneNode)
        Dim typeDropTarget As Type = Nothing
        ' Both checks leave typeDropTarget Nothing for a drop on empty space or on a row without a
        ' Tag.
        If tvwSystems.DropPosition.Node IsNot Nothing Then
            If tvwSystems.DropPosition.Node.Tag IsNot Nothing Then
                typeDropTarget = tvwSystems.DropPosition.Node.Tag.GetType
            End If
        End If

        ' Cases are tested in order and stop at the first match. The Nothing case must stay first,
        ' because the later cases call Equals on typeDropTarget.
        Select Case True
            Case typeDropTarget Is Nothing
                ' In default mode a drop on empty space makes one system for everything dropped.
                ' In the other modes targetNode stays Nothing and the code after Return handles
                ' the drop.
                If Me.tscAddBy.SelectedIndex = 0 Then
                    ' create a system & add the zonenode to the system tag & child nodes for the zone
                    Dim system As New sysOccupiedUnheated()
                    system.Name = RM.GetString("LBL_NewHVACSystem")
                    system.Multiplicity = 1
                    TheProject.Systems.Add(system)

                    targetNode = New SystemNode
                    targetNode.Tag = system
                    targetNode.IsSystem = True
                    targetNode.Name = system.Name
                    targetNode.Image = imgs.Images(2)
                    targetNode.Type = system.TypeStr
                    ' With exactly one node dropped, the new system takes that node's name. For
                    ' example, dropping only "Kitchen" gives a system named "Kitchen", not the
                    ' default new-system label.
                    If zoneNodeCollection.Count = 1 Then
                        system.Name = zoneNodeCollection(0).Name
                        targetNode.Name = zoneNodeCollection(0).Name
                    End If

                    Me.systemModelField.Nodes.Add(targetNode)
                End If

            Case typeDropTarget.Equals(typeSystemNode)
                ' assign zone
                targetNode = DirectCast(tvwSystems.DropPosition.Node.Tag, SystemNode)
            ' A drop onto a zone row counts as a drop onto the system that contains it.
            Case typeDropTarget.Equals(typeZoneNode)
                ' get zonenode.parent 
                ' assign zone
                targetNode = DirectCast(tvwSystems.DropPosition.Node.Parent.Tag, SystemNode)
        End Select


        If targetNode IsNot Nothing Then
            ' Counts down through the dragged nodes; nodes are taken from their parents as they
            ' move.
            For iZoneNode As Integer = zoneNodeCollection.Count - 1 To 0 Step -1
                Dim zoneNode As ZoneNode = zoneNodeCollection(iZoneNode)
                ' A zone whose group is itself a system brings its whole group, so the group's
                ' zones stay together in one system.
                If zoneNode.Parent IsNot Nothing AndAlso zoneNode.Parent.GetType Is GetType(ZoneNode) Then
                    Dim parentnode As ZoneNode = DirectCast(zoneNode.Parent, ZoneNode)
                    If parentnode.TPDSystem Then
                        zoneNode = parentnode
                    End If
                End If
                ' For a group, each child zone leaves its current system, moves under the target,
                ' and is taken out of every zone-group node that still lists it.
                If zoneNode.IsGroup OrElse zoneNode.TPDSystem Then
                    ' Counting down keeps the remaining indices valid as children leave zoneNode
                    ' for targetNode.
                    For iZone As Integer = zoneNode.Nodes.Count - 1 To 0 Step -1
                        Dim cnode As ZoneNode = DirectCast(zoneNode.Nodes(iZone), ZoneNode)
                        Dim zone As Zone = DirectCast(cnode.Tag, Zone)
                        If zone.System IsNot Nothing Then
                            zone.System.RemoveZone(zone)
                        End If
                        targetNode.Nodes.Add(cnode)
                        targetNode.Tag.AddZone(zone)
                        ' One zone can sit in several groups, so its copy is removed from each
                        ' group node. A group node left empty is removed from the zones tree, as
                        ' Initialise does.
                        For iZoneGroup As Integer = zone.ZoneGroups.Count - 1 To 0 Step -1
                            Dim zoneGroup As ZoneGroup = zone.ZoneGroups(iZoneGroup)
                            Dim zgNode As ZoneNode = FindZoneGroupNode(zoneGroup)
                            For iGZone As Integer = zgNode.Nodes.Count - 1 To 0 Step -1
                                Dim gzone As ZoneNode = DirectCast(zgNode.Nodes(iGZone), ZoneNode)
                                ' Compared by reference to the Zone object, since the group nodes
                                ' hold separate ZoneNode copies of the same zone.
                                If gzone.Tag Is zone Then
                                    zgNode.Nodes.Remove(gzone)
                                    Exit For
                                End If
                            Next
                            If zgNode.Nodes.Count = 0 Then zoneModelField.Nodes.Remove(zgNode)
                        Next
                    Next
                Else
                    Dim zone As Zone = DirectCast(zoneNode.Tag, Zone)
                    ' A zone with no system comes from the zones tree, so its copies in the group
                    ' nodes must be cleared as well.
                    If zone.System Is Nothing Then
                        If targetNode IsNot Nothing Then
                            targetNode.Nodes.Add(zoneNode)
                            targetNode.Tag.AddZone(zone)
                            For iZoneGroup As Integer = zone.ZoneGroups.Count - 1 To 0 Step -1
                                Dim zoneGroup As ZoneGroup = zone.ZoneGroups(iZoneGroup)
                                Dim zgNode As ZoneNode = FindZoneGroupNode(zoneGroup)
                                For iGZone As Integer = zgNode.Nodes.Count - 1 To 0 Step -1
                                    Dim gzone As ZoneNode = DirectCast(zgNode.Nodes(iGZone), ZoneNode)
                                    If gzone.Tag Is zone Then
                                        zgNode.Nodes.Remove(gzone)
                                        Exit For
                                    End If
                                Next
                                If zgNode.Nodes.Count = 0 Then zoneModelField.Nodes.Remove(zgNode)
                            Next
                        End If
                    Else
                        ' Remove zone from the existing system
                        ' remove zone node from the parent system node
                        ' add zone nodes to the new system  node as the target node and set that as the parent for the zone node.
                        ' add zone to the new system the system field is nothing.
                        Dim parentnode As SystemNode = FindSystemNode(zone.System)
                        ' The zone's current system is found through its tree node. A system with
                        ' no node (a sysUnassigned one) leaves system Nothing, and the zone is not
                        ' moved.
                        Dim system As HVACSystem = Nothing
                        If parentnode IsNot Nothing Then
                            system = DirectCast(parentnode.Tag, HVACSystem)
                        End If
                        ' Moving between systems touches only the systems tree; the zone had no
                        ' copies under groups.
                        If system IsNot Nothing Then
                            system.RemoveZone(zone)
                            targetNode.Tag.AddZone(zone)
                            parentnode.Nodes.Remove(zoneNode)
                            targetNode.Nodes.Add(zoneNode)
                        End If
                    End If
                End If
            Next

            ' Dropping onto a target is complete. The per-group and per-zone handling below runs
            ' only when targetNode is still Nothing.
            Return 'EXIT SUB
        End If
        ' ADD NEW SYSTEMS TO THE TARGET NODE THAT IS NOTHING
        For iZoneNode As Integer = zoneNodeCollection.Count - 1 To 0 Step -1
            Dim zoneNode As ZoneNode = zoneNodeCollection(iZoneNode)
            ' Per-group mode: only group nodes, or zones whose group is a system, lead to a new
            ' system. A plain zone dragged alone in this mode is skipped.
            If Me.tscAddBy.SelectedIndex = 1 Then
                If zoneNode.Parent IsNot Nothing AndAlso zoneNode.Parent.GetType Is GetType(ZoneNode) Then
                    Dim parentnode As ZoneNode = DirectCast(zoneNode.Parent, ZoneNode)
                    If parentnode.TPDSystem Then
                        zoneNode = parentnode
                    End If
                End If
                ' For example, dragging zones A and B of system-group G makes B, taken first,
                ' stand for G: a system "G" is created and all of G's zones move into it. When A
                ' comes next, its parent is now a SystemNode, so it is a plain zone and is
                ' skipped, and only one system is made.
                If zoneNode.IsGroup OrElse zoneNode.TPDSystem Then
                    ' Create a new system for the group
                    Dim system As New sysOccupiedUnheated()
                    system.Name = zoneNode.Name
                    system.Multiplicity = 1
                    TheProject.Systems.Add(system)

                    targetNode = New SystemNode
                    targetNode.Tag = system
                    targetNode.IsSystem = True
                    targetNode.Name = system.Name
                    targetNode.Image = imgs.Images(2)
                    targetNode.Type = system.TypeStr

                    Me.systemModelField.Nodes.Add(targetNode)
                    ' Same move as the drop-on-target case: out of the old system, under the new
                    ' node, out of every group node.
                    For iZone As Integer = zoneNode.Nodes.Count - 1 To 0 Step -1
                        Dim cnode As ZoneNode = DirectCast(zoneNode.Nodes(iZone), ZoneNode)
                        Dim zone As Zone = DirectCast(cnode.Tag, Zone)
                        If zone.System IsNot Nothing Then
                            zone.System.RemoveZone(zone)
                        End If
                        targetNode.Nodes.Add(cnode)
                        targetNode.Tag.AddZone(zone)
                        For iZoneGroup As Integer = zone.ZoneGroups.Count - 1 To 0 Step -1
                            Dim zoneGroup As ZoneGroup = zone.ZoneGroups(iZoneGroup)
                            Dim zgNode As ZoneNode = FindZoneGroupNode(zoneGroup)
                            For iGZone As Integer = zgNode.Nodes.Count - 1 To 0 Step -1
                                Dim gzone As ZoneNode = DirectCast(zgNode.Nodes(iGZone), ZoneNode)
                                If gzone.Tag Is zone Then
                                    zgNode.Nodes.Remove(gzone)
                                    Exit For
                                End If
                            Next
                            If zgNode.Nodes.Count = 0 Then zoneModelField.Nodes.Remove(zgNode)
                        Next
                    Next
                End If

            Else
                ' Per-zone mode, used for index 2 and for any other index that reaches here: every
                ' zone ends up in a system of its own, named after the zone.
                If zoneNode.Parent IsNot Nothing AndAlso zoneNode.Parent.GetType Is GetType(ZoneNode) Then
                    Dim parentnode As ZoneNode = DirectCast(zoneNode.Parent, ZoneNode)
                    If parentnode.TPDSystem Then
                        zoneNode = parentnode
                    End If
                End If
                If zoneNode.IsGroup OrElse zoneNode.TPDSystem Then
                    For iZone As Integer = zoneNode.Nodes.Count - 1 To 0 Step -1
                        Dim cnode As ZoneNode = DirectCast(zoneNode.Nodes(iZone), ZoneNode)
                        Dim zone As Zone = DirectCast(cnode.Tag, Zone)
                        If zone.System IsNot Nothing Then
                            zone.System.RemoveZone(zone)
                        End If
                        ' A group's zones each get their own new system, so dropping a group of 5
                        ' zones adds 5 systems.
                        Dim system As New sysOccupiedUnheated()
                        system.Name = zone.Name
                        system.Multiplicity = 1
                        TheProject.Systems.Add(system)

                        targetNode = New SystemNode
                        targetNode.Tag = system
                        targetNode.IsSystem = True
                        targetNode.Name = system.Name
                        targetNode.Image = imgs.Images(2)
                        targetNode.Type = system.TypeStr

                        Me.systemModelField.Nodes.Add(targetNode)
                        targetNode.Nodes.Add(cnode)
                        targetNode.Tag.AddZone(zone)
                        For iZoneGroup As Integer = zone.ZoneGroups.Count - 1 To 0 Step -1
                            Dim zoneGroup As ZoneGroup = zone.ZoneGroups(iZoneGroup)
                            Dim zgNode As ZoneNode = FindZoneGroupNode(zoneGroup)
                            For iGZone As Integer = zgNode.Nodes.Count - 1 To 0 Step -1
                                Dim gzone As ZoneNode = DirectCast(zgNode.Nodes(iGZone), ZoneNode)
                                If gzone.Tag Is zone Then
                                    zgNode.Nodes.Remove(gzone)
                                    Exit For
                                End If
                            Next
                            If zgNode.Nodes.Count = 0 Then zoneModelField.Nodes.Remove(zgNode)
                        Next
                    Next
                Else
                    ' A single zone with no system is given a new system and taken out of its
                    ' group nodes.
                    Dim zone As Zone = DirectCast(zoneNode.Tag, Zone)
                    If zone.System Is Nothing Then
                        Dim system As New sysOccupiedUnheated()
                        system.Name = zone.Name
                        system.Multiplicity = 1
                        TheProject.Systems.Add(system)

                        targetNode = New SystemNode
                        targetNode.Tag = system
                        targetNode.IsSystem = True
                        targetNode.Name = system.Name
                        targetNode.Image = imgs.Images(2)
                        targetNode.Type = system.TypeStr

                        Me.systemModelField.Nodes.Add(targetNode)
                        targetNode.Nodes.Add(zoneNode)
                        targetNode.Tag.AddZone(zone)
                        For iZoneGroup As Integer = zone.ZoneGroups.Count - 1 To 0 Step -1
                            Dim zoneGroup As ZoneGroup = zone.ZoneGroups(iZoneGroup)
                            Dim zgNode As ZoneNode = FindZoneGroupNode(zoneGroup)
                            For iGZone As Integer = zgNode.Nodes.Count - 1 To 0 Step -1
                                Dim gzone As ZoneNode = DirectCast(zgNode.Nodes(iGZone), ZoneNode)
                                If gzone.Tag Is zone Then
                                    zgNode.Nodes.Remove(gzone)
                                    Exit For
                                End If
                            Next
                            If zgNode.Nodes.Count = 0 Then zoneModelField.Nodes.Remove(zgNode)
                        Next
                    Else
                        Dim parentnode As SystemNode = FindSystemNode(zone.System)
                        ' A zone already in a listed system is moved to a new system of its own.
                        ' If its system has no node here, nothing is created.
                        Dim system As HVACSystem = Nothing
                        If parentnode IsNot Nothing Then
                            system = DirectCast(parentnode.Tag, HVACSystem)
                        End If
                        If system IsNot Nothing Then
                            system.RemoveZone(zone)
                            Dim newSystem As New sysOccupiedUnheated()
                            newSystem.Name = zone.Name
                            newSystem.Multiplicity = 1
                            TheProject.Systems.Add(newSystem)

                            targetNode = New SystemNode
                            targetNode.Tag = newSystem
                            targetNode.IsSystem = True
                            targetNode.Name = newSystem.Name
                            targetNode.Image = imgs.Images(2)
                            targetNode.Type = newSystem.TypeStr

                            Me.systemModelField.Nodes.Add(targetNode)

                            targetNode.Tag.AddZone(zone)

                            parentnode.Nodes.Remove(zoneNode)
                            targetNode.Nodes.Add(zoneNode)
                        End If
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Looks only at the top-level system nodes. It builds a dictionary keyed by each node's Tag on
    ''' every call, and returns Nothing when the system has no node (for example a sysUnassigned
    ''' one).
    ''' </summary>
    Private Function FindSystemNode(ByVal system As HVACSystem) As SystemNode
        ' Keys compare with the default Object equality of the Tag, so the lookup depends on how
        ' HVACSystem compares.
        Dim systeNodeDict As Dictionary(Of Object, Node) = Me.systemModelField.Nodes.ToDictionary(Of Object)(Function(x) x.Tag)
        Dim sysnode As SystemNode
        If systeNodeDict.ContainsKey(system) Then
            sysnode = DirectCast(systeNodeDict(system), SystemNode)
        Else
            sysnode = Nothing
        End If

        Return sysnode
    End Function

    ''' <summary>
    ''' Dragging from the systems tree carries the same zone collection that removal uses. Dragging
    ''' a system row therefore drags all its zones.
    ''' </summary>
    Private Sub tvwSystems_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwSystems.ItemDrag
        Dim zcollection As Collections.ObjectModel.Collection(Of ZoneNode) = GetSelectedZones()
        Me.tvwSystems.DoDragDrop(zcollection, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Turns the systems-tree selection into a list of zone nodes without duplicates. A selected
    ''' system contributes all its zones. A selected zone whose only group is a system group pulls
    ''' in every zone of that group, from any system.
    ''' </summary>
    Private Function GetSelectedZones() As Collections.ObjectModel.Collection(Of ZoneNode)
        Dim nodeCollection As New Collections.ObjectModel.Collection(Of ZoneNode)
        Dim typeSystemNode As Type = GetType(SystemNode)
        Dim typeZoneNode As Type = GetType(ZoneNode)
        ' Only the Systems tree selection is read, whether called from tvwSystems_ItemDrag or
        ' ButtonRemove.
        For Each node As TreeNodeAdv In tvwSystems.SelectedNodes
            Dim nodeTagType As Type

            ' A row without a Tag makes GetType throw; the Catch turns that into Nothing, and the
            ' row is skipped.
            Try
                nodeTagType = node.Tag.GetType
            Catch ex As Exception
                nodeTagType = Nothing
            End Try

            Select Case True
                Case nodeTagType Is Nothing
                Case nodeTagType Is typeZoneNode
                    ' Contains stops a zone from being added twice, for example when both it and
                    ' its system are selected.
                    If Not nodeCollection.Contains(node.Tag) Then
                        nodeCollection.Add(node.Tag)
                    End If

                    Dim zone As ZoneNode = DirectCast(node.Tag, ZoneNode)
                    Dim zoneObj As Zone = DirectCast(zone.Tag, Zone)
                    ' Group expansion applies only when the zone belongs to exactly one group and
                    ' that group is a system.
                    Dim zg As ZoneGroup = zoneObj.ZoneGroups.First
                    If zoneObj.ZoneGroups.Count = 1 AndAlso zg.IsSystem Then
                        ' The zone's parent is its SystemNode and that node's parent is the model
                        ' root, so this scans the zones of every system in the tree.
                        Dim parentNode As Node = zone.Parent.Parent
                        For Each gnode As Node In parentNode.Nodes
                            For Each znode As Node In gnode.Nodes
                                Dim gzoneObj As Zone = DirectCast(znode.Tag, Zone)
                                If gzoneObj.ZoneGroups.Count = 1 AndAlso gzoneObj.ZoneGroups.First Is zg Then
                                    If Not nodeCollection.Contains(DirectCast(znode, ZoneNode)) Then
                                        nodeCollection.Add(DirectCast(znode, ZoneNode))
                                    End If
                                End If
                            Next
                        Next
                    End If

                ' A selected system row adds all of its child zones.
                Case nodeTagType Is typeSystemNode
                    For Each znode As TreeNodeAdv In node.Children
                        If Not nodeCollection.Contains(znode.Tag) Then
                            nodeCollection.Add(znode.Tag)
                        End If
                    Next

            End Select
        Next
        Return nodeCollection
    End Function

    ''' <summary>
    ''' Takes zones out of their systems and puts a copy of each under every group it belongs to in
    ''' the zones tree. A group node in the list ends the whole loop at once, so nodes after it are
    ''' not processed.
    ''' </summary>
    Private Sub RemoveZoneNodes(ByVal data As System.Collections.ObjectModel.Collection(Of ZoneNode))

        For Each node As ZoneNode In data
            If node.IsGroup Then
                Exit Sub
            End If
            ' remove sys from zone, update sys view
            Dim zone As Zone = DirectCast(node.Tag, Zone)
            Dim system As HVACSystem = zone.System
            ' zone.System is cleared before the system is told to remove the zone, and the old
            ' system is kept in a local for the lookup below.
            zone.System = Nothing
            system.RemoveZone(zone)
            ' The zone's row is removed from the systems tree only when that system has a node
            ' there.
            Dim sysNode As SystemNode = FindSystemNode(system)

            If sysNode IsNot Nothing Then
                sysNode.Nodes.Remove(node)
            End If

            ' update zone group in zone view
            For Each zonegroup As ZoneGroup In zone.ZoneGroups

                ' A group node removed earlier because it was empty is rebuilt here, the same way
                ' Initialise builds it.
                Dim zNodeGroup As ZoneNode = FindZoneGroupNode(zonegroup)

                If zNodeGroup Is Nothing Then
                    zNodeGroup = New ZoneNode(zonegroup.Name, True, zonegroup.IsSystem)
                    Me.zoneModelField.Nodes.Add(zNodeGroup)
                    zNodeGroup.Tag = zonegroup
                    If zonegroup.IsSystem Then
                        zNodeGroup.Image = imgs.Images("system")
                    Else
                        zNodeGroup.Image = imgs.Images("zonegroup")
                    End If
                End If
                ' Clone the zone
                Dim zcopy As New ZoneNode(node.Name, False)
                ' A node can have only one parent, so each group gets a new ZoneNode that shares
                ' the image and the Zone Tag.
                zcopy.Image = node.Image
                zcopy.Tag = node.Tag
                zNodeGroup.Nodes.Add(zcopy)
                ' For a group that is itself a system, the zone is handed back to that group's own
                ' System once the move is done.
                If zonegroup.IsSystem Then
                    zonegroup.System.AddZone(zone)
                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' Same rule as the systems tree: only a Collection(Of ZoneNode) can be dropped.
    ''' </summary>
    Private Sub tvwZones_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwZones.DragEnter
        If e.Data.GetDataPresent(GetType(Collections.ObjectModel.Collection(Of ZoneNode))) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Dropping onto the zones tree returns zones to their groups. Rows dragged from the zones tree
    ''' itself are ignored.
    ''' </summary>
    Private Sub tvwZones_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwZones.DragDrop
        Dim dragged As Collections.ObjectModel.Collection(Of ZoneNode) = DirectCast(e.Data.GetData(GetType(Collections.ObjectModel.Collection(Of ZoneNode))), Collections.ObjectModel.Collection(Of ZoneNode))
        Dim data As New Collections.ObjectModel.Collection(Of ZoneNode)
        ' Only dragged zones that sit under a system node are moved back to their groups.
        For Each node As ZoneNode In dragged
            ' Only zones whose parent is a system node are affected. This also keeps group nodes
            ' out of RemoveZoneNodes, where one would end the loop early.
            If TypeOf node.Parent Is SystemNode Then
                data.Add(node)
            End If
        Next
        RemoveZoneNodes(data)
    End Sub

    ''' <summary>
    ''' Name editing is allowed only when the selected row is a system. Zone rows stay read-only,
    ''' and an empty selection leaves the setting as it was.
    ''' </summary>
    Private Sub tvwSystems_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwSystems.SelectionChanged
        If tvwSystems.SelectedNode IsNot Nothing Then
            Dim typeSystemNode As Type = GetType(SystemNode)
            ' As elsewhere, Tag holds the model node, and its type tells the kind of row.
            If tvwSystems.SelectedNode.Tag.GetType Is typeSystemNode Then
                nodSysName.EditEnabled = True
            Else
                nodSysName.EditEnabled = False
            End If
        End If
    End Sub
End Class
