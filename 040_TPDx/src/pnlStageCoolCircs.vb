' Lets the user assign cooling coils and chilled beams from the project's HVAC systems to cooling
' circuits by dragging nodes between two trees. The left tree holds still-unassigned components
' under their system, and the right tree holds one node per circuit group with that group's
' components beneath it. InitTrees rebuilds both tree models from project data. Each drop, removal
' or new circuit first writes the group link onto the component object, then either moves nodes in
' place or rebuilds. Selecting a circuit fills the property grid and a diagram image, and
' ValidatePage rebuilds the trees before checking assignments and circuit value ranges.
Imports System.Globalization
Imports System.Threading
Imports EDSL.Controls.Tree

<System.Runtime.InteropServices.ComVisible(False)>
Public Class pnlStageCoolCircs
    Inherits pnlBase

    ''' <summary>
    ''' Model behind the left tree: top-level plain Node objects for systems (Tag is the
    ''' HVACSystem), each holding CircuitNode children for components not yet in a circuit.
    ''' </summary>
    Private componentModelField As New EDSL.Controls.Tree.TreeModel
    ''' <summary>
    ''' Model behind the right tree: top-level CircuitNode objects whose Tag is a CoolGroup or
    ''' RefGroup, with component CircuitNodes (Tag is the component) beneath them.
    ''' </summary>
    Private circuitModelField As New EDSL.Controls.Tree.TreeModel
    ''' <summary>
    ''' Set by each tree's ItemDrag handler before the drag starts, because both trees carry the
    ''' same data type and the drop handlers use this to tell where the nodes came from.
    ''' </summary>
    Private dragSource As EDSL.Controls.Tree.TreeViewAdv
    ''' <summary>
    ''' While True, pgCircuit_SelectedGridItemChanged returns at once, so selecting nodes or
    ''' refilling the grid in code does not pop up profile editor dialogs.
    ''' </summary>
    Private bInit As Boolean = False
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        ' The UI culture is set before InitializeComponent and before the rm lookups below, so
        ' both designer resources and these captions come out in the project's language.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())

        InitializeComponent()

        grpComponents.Text = rm.GetString("LBL_UnassignedComponents")
        tvwComponents.Text = rm.GetString("LBL_UnassignedZones")
        tcComps.Header = rm.GetString("LBL_Components")
        tcCompDetails.Header = rm.GetString("LBL_Details")
        btnExpandComps.Text = rm.GetString("LBL_Expand")
        btnCollapseComps.Text = rm.GetString("LBL_Collapse")
        btnRefreshComps.Text = rm.GetString("LBL_Refresh")
        grpCircuits.Text = rm.GetString("LBL_CoolingCircuits")
        ToolStripDropDownButton1.Text = rm.GetString("LBL_AddCoolingCircuit")
        SingleChillerToolStripMenuItem1.Text = rm.GetString("LBL_SingleChiller")
        btnRemCirc.ToolTipText = rm.GetString("LBL_RemoveCoolingCircuit")
        btnCircExpand.ToolTipText = rm.GetString("LBL_Expand")
        btnCircCollapse.ToolTipText = rm.GetString("LBL_Collapse")
        btnCircRefresh.ToolTipText = rm.GetString("LBL_Refresh")
        tvwCircuits.Text = rm.GetString("LBL_Systems")
        tcCircName.Header = rm.GetString("LBL_CircuitName")
        tcDetails.Header = rm.GetString("LBL_Details")
        btnRemoveSystem.Text = rm.GetString("LBL_Remove")
    End Sub

    Public Overrides Function Initialise() As Boolean

        ' Project data is purged first, so the trees are built from the cleaned-up state.
        theProject.PurgeBadData()
        InitTrees()
        ' A circuit is auto-selected only when nothing is selected yet, so re-initialising keeps
        ' the user's current selection; bInit is raised around it to keep the grid-item handler
        ' quiet.
        If tvwCircuits.SelectedNode Is Nothing Then
            bInit = True
            If tvwCircuits.Root IsNot Nothing AndAlso tvwCircuits.Root.Children.Count > 0 Then tvwCircuits.SelectedNode = tvwCircuits.Root.Children.Item(0)
            bInit = False
        End If

        ActiveGrid = pgCircuit

        Return True
    End Function

    ''' <summary>
    ''' Both models are emptied and rebuilt from the project on every call, so node objects and
    ''' expand state are replaced; all assignments survive because they live on the component
    ''' objects, not in the tree.
    ''' </summary>
    Private Sub InitTrees()
        componentModelField.Nodes.Clear()

        circuitModelField.Nodes.Clear()

        ' Maps each group to its circuit node so AddComp can drop an assigned component under the
        ' right circuit with one lookup; groups missing from this map are treated as having no
        ' circuit.
        Dim gmap As New Dictionary(Of BaseGroup, CircuitNode)
        Dim cnodes As CircuitNode

        ' Cool groups with no circuit are gathered here and removed from the project only after
        ' the loop, since removing from CoolGroups while For Each walks it would break the
        ' enumeration.
        Dim emptycircs As New Collections.ObjectModel.Collection(Of BaseGroup)

        For Each grp As CoolGroup In theProject.Plantroom.CoolGroups
            If grp.Circuit Is Nothing Then
                emptycircs.Add(grp)
            Else
                cnodes = New CircuitNode(grp.Circuit.Name, False, True, False)
                cnodes.Image = imgs.Images("coolcirc")
                ' The group is stored as the node's Tag; the drop, selection and removal handlers
                ' all cast it back to BaseGroup or CoolGroup.
                cnodes.Tag = grp
                cnodes.Details = grp.Circuit.TypeStr
                gmap.Add(grp, cnodes)
                circuitModelField.Nodes.Add(cnodes)
            End If
        Next
        ' Refrigerant groups without a circuit are skipped but, unlike cool groups, stay in the
        ' project; coils linked to them are then placed back under their system by AddComp.
        For Each grp As RefGroup In theProject.Plantroom.RefrigerantGroups
            If grp.Circuit IsNot Nothing Then
                cnodes = New CircuitNode(grp.Circuit.Name, False, True, True)
                cnodes.Image = imgs.Images("refcirc")
                cnodes.Tag = grp
                cnodes.Details = grp.Circuit.TypeStr
                gmap.Add(grp, cnodes)
                circuitModelField.Nodes.Add(cnodes)
            End If
        Next

        For i As Integer = emptycircs.Count - 1 To 0 Step -1
            theProject.Plantroom.CoolGroups.Remove(emptycircs.Item(i))
        Next

        ' Systems with no zones are skipped, and a system node is added only if at least one
        ' component stayed under it, so a system whose components are all assigned does not appear
        ' on the left.
        For Each sys As HVACSystem In theProject.Systems
            If sys.Zones.Count = 0 Then Continue For
            Dim sysnode As New Node
            sysnode.Text = sys.Name & " [" & sys.TypeStr & "]"
            sysnode.Image = imgs.Images("system")
            sysnode.Tag = sys

            ' System-level components are added without a member, so their details show only the
            ' system name; member components pass the member so the zone name is appended.
            For Each cmp As compBase In sys.Components
                AddComp(cmp, sys, sysnode, gmap)
            Next
            For Each mem As HVACSystemMember In sys.Members
                For Each cmp As compBase In mem.Components
                    AddComp(cmp, sys, sysnode, gmap, mem)
                Next
            Next
            If sysnode.Nodes.Count > 0 Then componentModelField.Nodes.Add(sysnode)

        Next

        tvwComponents.Model = componentModelField
        tvwComponents.ExpandAll()

        tvwCircuits.Model = circuitModelField
        tvwCircuits.ExpandAll()
    End Sub

    ''' <summary>
    ''' Places one component in the trees. Only cooling coils and chilled beams produce nodes; other
    ''' component types are ignored. A component goes under its group's circuit node when that group
    ''' is in grps, otherwise under the system node. A link to a group that has no circuit node is
    ''' cleared here, so rebuilding the trees also prunes stale links on the components.
    ''' </summary>
    Private Sub AddComp(ByVal _comp As compBase, ByVal _system As HVACSystem, ByVal _sysnode As Node, ByVal grps As Dictionary(Of BaseGroup, CircuitNode), Optional ByVal _member As HVACSystemMember = Nothing)
        Select Case _comp.ComponentType

            Case tpdxEnums.ComponentType.CoolCoil
                Dim ccoil As compCoolCoil = DirectCast(_comp, compCoolCoil)

                ' Operator precedence makes this: the UKBRStudio client, or a system type that is
                ' none of the three VRF types and Baseline1–4. For other clients those seven types
                ' fall to the Else branch, where the coil inherits a refrigerant group from its
                ' member instead of being freely assignable.
                If LaunchClient = LaunchClientType.UKBRStudio OrElse Not _system.Type = SystemType.sysVRF And _system.Type <> SystemType.sysVRFMechVent And _system.Type <> SystemType.sysVRFGrpMechVent And _system.Type <> SystemType.sysBaseline1 And _system.Type <> SystemType.sysBaseline2 And _system.Type <> SystemType.sysBaseline3 And _system.Type <> SystemType.sysBaseline4 Then
                    ' For non-UKBRStudio Baseline5/6 systems the coil is placed by its refrigerant
                    ' group rather than its cool group and gets the dx image; Exit Select leaves
                    ' the outer Select, so the chilled-water path below is skipped.
                    If LaunchClient <> LaunchClientType.UKBRStudio AndAlso (_system.Type = SystemType.sysBaseline5 Or _system.Type = SystemType.sysBaseline6) Then

                        Dim ccnode1 As New CircuitNode(ccoil.Name, False, False, False)

                        If _member IsNot Nothing Then
                            ccnode1.Details = _system.Name & ", " & _member.Zone.Name
                        Else
                            ccnode1.Details = _system.Name
                        End If

                        ccnode1.Tag = ccoil
                        ccnode1.Image = imgs.Images("dx")
                        If ccoil.RefrigerantGroup Is Nothing Then
                            _sysnode.Nodes.Add(ccnode1)
                        Else
                            If ccoil.RefrigerantGroup IsNot Nothing AndAlso grps.ContainsKey(ccoil.RefrigerantGroup) Then
                                grps.Item(ccoil.RefrigerantGroup).Nodes.Add(ccnode1)
                            Else
                                ' Reached when the refrigerant group has no circuit node, for
                                ' example a refrigerant group with no circuit that InitTrees
                                ' skipped; the link is dropped and the coil shown as unassigned.
                                ccoil.RefrigerantGroup = Nothing
                                _sysnode.Nodes.Add(ccnode1)
                            End If

                        End If
                        Exit Select
                    End If

                    ' Chilled-water path: the coil is shown under its cool group's circuit if it
                    ' has one, else under its system.
                    Dim ccnode As New CircuitNode(ccoil.Name, False, False, False)

                    If _member IsNot Nothing Then
                        ccnode.Details = _system.Name & ", " & _member.Zone.Name
                    Else
                        ccnode.Details = _system.Name
                    End If

                    ccnode.Tag = ccoil
                    ccnode.Image = imgs.Images("coolcoil")
                    If ccoil.CoolGroup Is Nothing Then
                        _sysnode.Nodes.Add(ccnode)
                    Else
                        If ccoil.CoolGroup IsNot Nothing AndAlso grps.ContainsKey(ccoil.CoolGroup) Then
                            grps.Item(ccoil.CoolGroup).Nodes.Add(ccnode)
                        Else
                            ' A cool group whose circuit was Nothing was removed from the project
                            ' in InitTrees and is not in grps, so coils still pointing at it are
                            ' unlinked here and reappear on the left.
                            ccoil.CoolGroup = Nothing
                            _sysnode.Nodes.Add(ccnode)
                        End If

                    End If
                    Exit Select
                Else
                    ' These cases read the group from the member's own coil, so they need a
                    ' member; a system-level component of these types would get Nothing from
                    ' DirectCast and fail on the property access.
                    Select Case _system.Type

                        ' VRF coils copy the refrigerant group of the member's heating coil and
                        ' get no node, so they appear in neither tree.
                        Case SystemType.sysVRF
                            Dim vrfmem As sysVRFMember = DirectCast(_member, sysVRFMember)
                            ccoil.RefrigerantGroup = vrfmem.HeatingCoil.RefrigerantGroup
                            Exit Select
                        Case SystemType.sysVRFMechVent
                            Dim vrfmem As sysVRFMechVentMember = DirectCast(_member, sysVRFMechVentMember)
                            ccoil.RefrigerantGroup = vrfmem.HeatingCoil.RefrigerantGroup
                            Exit Select
                        Case SystemType.sysVRFGrpMechVent
                            Dim vrfmem As sysVRFGrpMechVentMember = DirectCast(_member, sysVRFGrpMechVentMember)
                            ccoil.RefrigerantGroup = vrfmem.HeatingCoil.RefrigerantGroup
                            Exit Select

                        ' Baseline1–4 coils copy the member cooling coil's refrigerant group and
                        ' are added straight under that group's circuit node; grps.Item throws if
                        ' that group has no circuit node.
                        Case SystemType.sysBaseline1
                            Dim vrfmem As npoPTACMember = DirectCast(_member, npoPTACMember)
                            ccoil.RefrigerantGroup = vrfmem.CoolingCoil.RefrigerantGroup

                            Dim ccnode As New CircuitNode(ccoil.Name, False, False, True)
                            ccnode.Tag = ccoil
                            ccnode.Image = imgs.Images("dx")
                            ccnode.Details = _system.Name & ", " & _member.Zone.Name
                            grps.Item(ccoil.RefrigerantGroup).Nodes.Add(ccnode)
                            Exit Select
                        Case SystemType.sysBaseline2
                            Dim vrfmem As npoPTHPMember = DirectCast(_member, npoPTHPMember)
                            ccoil.RefrigerantGroup = vrfmem.CoolingCoil.RefrigerantGroup

                            Dim ccnode As New CircuitNode(ccoil.Name, False, False, True)
                            ccnode.Tag = ccoil
                            ccnode.Image = imgs.Images("dx")
                            ccnode.Details = _system.Name & ", " & _member.Zone.Name
                            grps.Item(ccoil.RefrigerantGroup).Nodes.Add(ccnode)
                            Exit Select
                        Case SystemType.sysBaseline3
                            Dim vrfmem As npoPSZACMember = DirectCast(_member, npoPSZACMember)
                            ccoil.RefrigerantGroup = vrfmem.CoolingCoil.RefrigerantGroup

                            Dim ccnode As New CircuitNode(ccoil.Name, False, False, True)
                            ccnode.Tag = ccoil
                            ccnode.Image = imgs.Images("dx")
                            ccnode.Details = _system.Name & ", " & _member.Zone.Name
                            grps.Item(ccoil.RefrigerantGroup).Nodes.Add(ccnode)
                            Exit Select
                        Case SystemType.sysBaseline4
                            Dim vrfmem As npoPSZHPMember = DirectCast(_member, npoPSZHPMember)
                            ccoil.RefrigerantGroup = vrfmem.CoolingCoil.RefrigerantGroup

                            Dim ccnode As New CircuitNode(ccoil.Name, False, False, True)
                            ccnode.Tag = ccoil
                            ccnode.Image = imgs.Images("dx")
                            ccnode.Details = _system.Name & ", " & _member.Zone.Name
                            grps.Item(ccoil.RefrigerantGroup).Nodes.Add(ccnode)
                            Exit Select

                    End Select

                End If

            ' Chilled beams always take the chilled-water path, whatever the client or system
            ' type.
            Case tpdxEnums.ComponentType.ChilledBeam

                Dim cbeam As compChilledBeam = DirectCast(_comp, compChilledBeam)

                Dim ccnode As New CircuitNode(cbeam.Name, False, False, False)

                If _member IsNot Nothing Then
                    ccnode.Details = _system.Name & ", " & _member.Zone.Name
                Else
                    ccnode.Details = _system.Name
                End If

                ccnode.Tag = cbeam
                ccnode.Image = imgs.Images("coolcoil")
                If cbeam.CoolGroup Is Nothing Then
                    _sysnode.Nodes.Add(ccnode)
                Else
                    If cbeam.CoolGroup IsNot Nothing AndAlso grps.ContainsKey(cbeam.CoolGroup) Then
                        grps.Item(cbeam.CoolGroup).Nodes.Add(ccnode)
                    Else
                        cbeam.CoolGroup = Nothing
                        _sysnode.Nodes.Add(ccnode)
                    End If
                End If

        End Select

    End Sub

    Private Sub btnExpandZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandComps.Click
        tvwComponents.ExpandAll()
    End Sub

    Private Sub btnCollapseZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollapseComps.Click
        tvwComponents.CollapseAll()
    End Sub

    ''' <summary>
    ''' Refresh rebuilds from project data; since every move has already been written to the
    ''' components, nothing assigned is lost.
    ''' </summary>
    Private Sub btnRefreshZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshComps.Click

        InitTrees()
    End Sub

    ''' <summary>
    ''' The remove button, btnRemoveSystem and the Delete key all route to RemoveSystems.
    ''' </summary>
    Private Sub btnRemSys_Click(sender As Object, e As EventArgs) Handles btnRemCirc.Click
        RemoveSystems()
    End Sub

    Private Sub btnSysExpand_Click(sender As Object, e As EventArgs) Handles btnCircExpand.Click
        tvwCircuits.ExpandAll()
    End Sub

    Private Sub btnSysCollapse_Click(sender As Object, e As EventArgs) Handles btnCircCollapse.Click
        tvwCircuits.CollapseAll()
    End Sub

    Private Sub btnSysRefresh_Click(sender As Object, e As EventArgs) Handles btnCircRefresh.Click
        InitTrees()
    End Sub

    ''' <summary>
    ''' dragSource is set before DoDragDrop, which blocks until the drop finishes, so the drop
    ''' handlers see the right source; the payload is the tree's selected nodes.
    ''' </summary>
    Private Sub tvwZones_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwComponents.ItemDrag
        dragSource = tvwComponents
        tvwComponents.DoDragDrop(tvwComponents.SelectedNodes, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' The circuits tree accepts drags from either tree: from the left to assign components, from
    ''' itself to move them between circuits.
    ''' </summary>
    Private Sub tvwSystems_DragEnter(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragEnter

        If e.Data.GetDataPresent(GetType(System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Finds the target group under the drop point, refuses locked circuits and refrigerant
    ''' targets, then moves every dragged coil or beam into that group. If the target cannot be
    ''' resolved, any exception in the first Try, such as a drop on empty space where
    ''' DropPosition.Node is Nothing, switches to creating a new single-chiller circuit instead.
    ''' </summary>
    Private Sub tvwSystems_DragDrop(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragDrop

        Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

        Dim group As BaseGroup = Nothing
        Dim newgrp As Boolean = False
        Dim newgrpnode As CircuitNode = Nothing

        Try

            ' DropPosition.Node is the view node; its Tag is the model CircuitNode.
            Dim cNode As CircuitNode = DirectCast(tvwCircuits.DropPosition.Node.Tag, CircuitNode)

            ' A drop on a circuit-flagged node is redirected to its first child; a drop on a
            ' component node then climbs to its parent, so the result is the group node.
            If cNode.IsCircuit Then
                cNode = DirectCast(cNode.Nodes.Item(0), CircuitNode)
            End If
            If Not cNode.IsCircuit And Not cNode.IsGroup Then cNode = DirectCast(cNode.Parent, CircuitNode)

            group = DirectCast(cNode.Tag, BaseGroup)
            newgrpnode = cNode

            ' Dropping onto a refrigerant group does nothing, so coils can only be assigned to
            ' cool groups by dragging.
            If cNode.IsRefrigerant Then Exit Sub

            If group IsNot Nothing Then
                If group.Circuit.Locked Then
                    MsgBox(rm.GetString("LBL_CannotModifyContentsOfASHRAECircuits"))
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            newgrp = True
            group = New CoolGroup
        End Try

        Dim nds As Collections.ObjectModel.Collection(Of Node) = Nothing

        ' Nodes from the right tree are collected by the IsCircuit/IsGroup flags; nodes from the
        ' left tree are collected by exact node type, because system nodes there are plain Node
        ' objects.
        If dragSource Is tvwCircuits Then
            nds = GetNodesFromRight(DirectCast(e.Data.GetData(GetType(System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))), System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)))
        Else
            nds = GetNodesFromLeft(DirectCast(e.Data.GetData(GetType(System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))), System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)))
        End If

        ' Each dragged component's current parent is checked before anything changes; one
        ' component in a locked circuit cancels the whole drop. Components from the left tree have
        ' a system node as parent whose Tag is an HVACSystem, so the cast throws and the check is
        ' skipped.
        For Each nd As CircuitNode In nds
            Try
                Dim g As BaseGroup = DirectCast(nd.Parent.Tag, BaseGroup)
                If g IsNot Nothing Then
                    If g.Circuit.Locked Then
                        MsgBox(rm.GetString("LBL_CannotModifyContentsOfASHRAECircuits"))
                        Exit Sub
                    End If
                End If

            Catch ex As Exception

            End Try

        Next

        ' The new circuit is registered only after the lock checks pass, so a refused drop never
        ' reaches NewCircuit. Its node is built and appended by hand instead of rebuilding, so the
        ' node objects being moved stay valid.
        If newgrp = True Then
            Dim ocircOneChiller = New ccircOneChiller(DirectCast(group, CoolGroup))
            NewCircuit(ocircOneChiller)
            newgrpnode = New CircuitNode(group.Circuit.Name, False, True, False)
            newgrpnode.Image = imgs.Images("coolcirc")
            newgrpnode.Tag = group
            newgrpnode.Details = group.Circuit.TypeStr
            circuitModelField.Nodes.Add(newgrpnode)

        End If


        ' Layout is suspended so both trees repaint once after all nodes move rather than once per
        ' node.
        tvwCircuits.SuspendLayout()
        tvwComponents.SuspendLayout()

        For Each nd As Node In nds


            Try

                Dim ccmp As compBase = DirectCast(nd.Tag, compBase)

                ' The old parent is captured before the node is re-added under the target group,
                ' so it can still be checked afterwards.
                Dim parent As Node = nd.Parent

                Select Case ccmp.ComponentType
                    Case ComponentType.CoolCoil
                        ' The group is written onto the component first, which is what keeps the
                        ' move when the trees are later rebuilt; the cast to CoolGroup holds
                        ' because refrigerant targets were rejected above.
                        DirectCast(nd.Tag, compCoolCoil).CoolGroup = DirectCast(group, CoolGroup)
                        newgrpnode.Nodes.Add(nd)
                    Case ComponentType.ChilledBeam
                        DirectCast(nd.Tag, compChilledBeam).CoolGroup = DirectCast(group, CoolGroup)
                        newgrpnode.Nodes.Add(nd)
                End Select

                ' An old parent that is now empty is removed only if it is a system node; empty
                ' circuit nodes stay, so ValidatePage can report circuits serving nothing.
                If parent.Nodes.Count = 0 AndAlso Not parent.GetType Is GetType(CircuitNode) Then parent.Parent.Nodes.Remove(parent)

            Catch ex As Exception
            End Try


        Next

        tvwCircuits.ResumeLayout()
        tvwComponents.ResumeLayout()

        ' The target circuit is re-selected by matching each root node's model Tag against the
        ' group, with bInit raised so no profile dialog opens.
        Dim newn As TreeNodeAdv
        For Each n As TreeNodeAdv In tvwCircuits.Root.Children
            If n.Tag.Tag Is group Then
                newn = n
                bInit = True
                tvwCircuits.SelectedNode = newn
                bInit = False
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Collects component nodes from a right-tree selection: for each selected node, its
    ''' non-circuit, non-group grandchildren and children, then the node itself if it is a
    ''' component. Selecting a circuit yields all its components; selecting one component yields
    ''' just that one. Selecting a circuit together with one of its components returns that
    ''' component twice.
    ''' </summary>
    Private Function GetNodesFromRight(ByVal data As System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)) As Collections.ObjectModel.Collection(Of Node)

        Dim ClipboardNodes As New Collections.ObjectModel.Collection(Of Node)

        For Each n As TreeNodeAdv In data
            Dim drvgrp As CircuitNode = DirectCast(n.Tag, CircuitNode)
            For Each cmp1 As CircuitNode In drvgrp.Nodes
                For Each cmp2 As CircuitNode In cmp1.Nodes
                    If Not cmp2.IsCircuit And Not cmp2.IsGroup Then ClipboardNodes.Add(cmp2)
                Next
                If Not cmp1.IsCircuit And Not cmp1.IsGroup Then ClipboardNodes.Add(cmp1)
            Next
            If Not drvgrp.IsCircuit And Not drvgrp.IsGroup Then ClipboardNodes.Add(drvgrp)
        Next

        Return ClipboardNodes

    End Function

    ''' <summary>
    ''' Same walk for the left tree, but a node counts when its exact type is CircuitNode and it has
    ''' a Tag, which excludes the plain system nodes; selecting a system node yields every component
    ''' under it.
    ''' </summary>
    Private Function GetNodesFromLeft(ByVal data As System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)) As Collections.ObjectModel.Collection(Of Node)

        Dim ClipboardNodes As New Collections.ObjectModel.Collection(Of Node)

        For Each n As TreeNodeAdv In data
            Dim drvgrp As Node = DirectCast(n.Tag, Node)
            For Each cmp1 As Node In drvgrp.Nodes
                For Each cmp2 As Node In cmp1.Nodes
                    If cmp2.Tag IsNot Nothing AndAlso cmp2.GetType Is GetType(CircuitNode) Then ClipboardNodes.Add(cmp2)
                Next

                If cmp1.Tag IsNot Nothing AndAlso cmp1.GetType Is GetType(CircuitNode) Then ClipboardNodes.Add(cmp1)
            Next

            If drvgrp.Tag IsNot Nothing AndAlso drvgrp.GetType Is GetType(CircuitNode) Then ClipboardNodes.Add(drvgrp)
        Next

        Return ClipboardNodes

    End Function

    Private Sub tvwSystems_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwCircuits.ItemDrag
        dragSource = tvwCircuits
        tvwCircuits.DoDragDrop(tvwCircuits.SelectedNodes, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' The components tree accepts only drags from the circuits tree, meaning "unassign"; dragging
    ''' within the left tree is refused.
    ''' </summary>
    Private Sub tvwZones_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwComponents.DragEnter
        If e.Data.GetDataPresent(GetType(System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))) And dragSource Is tvwCircuits Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Unassigns the dropped components. Every one is lock-checked before any change, then each has
    ''' its cool group cleared, its node detached from the circuit, and is re-parented under its
    ''' system's node on the left, which is created if it no longer exists.
    ''' </summary>
    Private Sub tvwZones_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwComponents.DragDrop

        Dim selNodes As System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv) = DirectCast(e.Data.GetData(GetType(System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))), System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))
        Dim items As Collections.ObjectModel.Collection(Of Node) = GetNodesFromRight(selNodes)

        For Each nd As CircuitNode In items

            If DirectCast(DirectCast(nd.Parent, CircuitNode).Tag, BaseGroup).Circuit.Locked Then
                MsgBox(rm.GetString("LBL_CannotModifyContentsOfASHRAECircuits"))
                Exit Sub
            End If

        Next

        For Each nd As CircuitNode In items

            Try
                Dim ccoil As compBase = DirectCast(nd.Tag, compBase)
                ' Anything that is not a chilled beam is treated as a cooling coil, since
                ' GetNodesFromRight only returns coil and beam nodes.
                If ccoil.ComponentType = tpdxEnums.ComponentType.ChilledBeam Then
                    DirectCast(ccoil, compChilledBeam).CoolGroup = Nothing
                Else
                    DirectCast(ccoil, compCoolCoil).CoolGroup = Nothing
                End If

                nd.Parent.Nodes.Remove(nd)

                Dim mysys As HVACSystem = Nothing

                ' The owning system is found by reference, searching system-level components and
                ' then each member's components; the Exit For at each level stops all three loops
                ' at the first hit.
                For Each sys As HVACSystem In theProject.Systems
                    For Each cmp As compBase In sys.Components
                        If cmp Is ccoil Then
                            mysys = sys
                            Exit For
                        End If
                    Next
                    If mysys IsNot Nothing Then Exit For

                    For Each pmem As HVACSystemMember In sys.Members
                        For Each cmp As compBase In pmem.Components
                            If cmp Is ccoil Then
                                mysys = sys
                                Exit For
                            End If
                        Next
                        If mysys IsNot Nothing Then Exit For
                    Next
                    If mysys IsNot Nothing Then Exit For

                Next

                Dim ps As Node = Nothing

                For Each chnode As Node In componentModelField.Nodes
                    If chnode.Tag Is mysys Then
                        ps = chnode
                        Exit For
                    End If
                Next

                ' The system node may have been dropped earlier because all of its components were
                ' assigned, so it is rebuilt with the same text, image and Tag that InitTrees
                ' uses.
                If ps Is Nothing Then
                    ps = New Node
                    ps.Text = mysys.Name & " [" & mysys.TypeStr & "]"
                    ps.Image = imgs.Images("system")
                    ps.Tag = mysys
                    componentModelField.Nodes.Add(ps)
                End If

                ps.Nodes.Add(nd)

            Catch ex As Exception
            End Try

        Next

    End Sub


    Public Overrides Function ValidatePage() As Boolean

        ' Initialise rebuilds the trees first, so the checks read current project data after stale
        ' group links have been pruned.
        Initialise()

        ' For the UKBRStudio client any system node left on the left means an unassigned coil or
        ' beam, because InitTrees adds a system node only when it has at least one.
        If LaunchClient = LaunchClientType.UKBRStudio AndAlso componentModelField.Nodes.Count > 0 Then
            MsgBox(rm.GetString("STR_NotAllComponentsAppliedToACoolingCircuit"))
            Return False
        End If

        ' Every cool-group circuit must serve at least one component unless it was already
        ' exported; refrigerant circuits are exempt.
        For Each cnode As CircuitNode In circuitModelField.Nodes
            If cnode.Nodes.Count = 0 Then
                If Not cnode.IsRefrigerant AndAlso Not DirectCast(cnode.Tag, CoolGroup).Circuit.AlreadyExported Then
                    MsgBox(String.Format(rm.GetString("FMT_NameDoesNotServeAnyComponents"), cnode.Text))
                    Return False
                End If

            End If
        Next

        ' Range checks run only on circuits not already exported, and the first failure shows its
        ' message and returns False. Serial and parallel circuits have no checks. Distribution
        ' efficiency is on a 0–100 scale and pump efficiency on a 0–1 scale: a distribution
        ' efficiency of 85 passes, but a pump efficiency of 85 fails the "no greater than 1"
        ' check.
        For Each ccirc As BaseCircuit In theProject.Plantroom.Circuits
            If Not ccirc.AlreadyExported Then
                Select Case ccirc.Type

                    Case tpdxEnums.CircuitType.C_Serial

                    Case tpdxEnums.CircuitType.C_Parrallel

                    Case tpdxEnums.CircuitType.C_OneChiller
                        Dim circ As ccircOneChiller = DirectCast(ccirc, ccircOneChiller)
                        If circ.CircuitLength < 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_CircuitLengthForNameShouldBeNoLessThan0"), ccirc.Name))
                            Return False
                        End If
                        If circ.CoolGroup.DistributionEfficiency <= 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0"), ccirc.Name))
                            Return False
                        End If
                        If circ.CoolGroup.DistributionEfficiency > 100 Then
                            MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100"), ccirc.Name))
                            Return False
                        End If
                        If circ.Pump.Efficiency <= 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeGreaterThan0"), ccirc.Name))
                            Return False
                        End If
                        If circ.Pump.Efficiency > 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1"), ccirc.Name))
                            Return False
                        End If
                    Case tpdxEnums.CircuitType.C_NPOWSChiller
                        Dim circ As npoCooling = DirectCast(ccirc, npoCooling)
                        If circ.CircuitLength < 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_CircuitLengthForNameShouldBeNoLessThan0"), ccirc.Name))
                            Return False
                        End If
                        If circ.CoolGroup.DistributionEfficiency <= 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0"), ccirc.Name))
                            Return False
                        End If
                        If circ.CoolGroup.DistributionEfficiency > 100 Then
                            MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100"), ccirc.Name))
                            Return False
                        End If
                        ' Motor efficiency is accepted from 0 to 100 inclusive; unlike the other
                        ' efficiencies, 0 passes.
                        If circ.Chiller.MotorEfficiency > 100 Or circ.Chiller.MotorEfficiency < 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_MotorEfficiencyForNameShouldBeBetween0And100"), ccirc.Name))
                            Return False
                        End If
                End Select
            End If
        Next

        Return True

    End Function


    ''' <summary>
    ''' Shows the diagram for the selected circuit. It climbs to the group node, uses the parent
    ''' circuit's type when the circuit has a parent, maps that type to an embedded PNG name, and
    ''' loads it from the assembly's manifest resources. With no selection, the cast in the first
    ''' Try throws and the image and grid are cleared.
    ''' </summary>
    Private Sub UpdateImage()

        Dim cNode As CircuitNode

        Try
            cNode = DirectCast(tvwCircuits.SelectedNode.Tag, CircuitNode)
        Catch ex As Exception
            circPanel.Image = Nothing
            circPanel.Refresh()
            pgCircuit.SelectedObject = Nothing
            Exit Sub
        End Try

        ' Climbs until a group node is reached; root nodes of the circuits tree are group nodes,
        ' so the loop stops there.
        While Not cNode.IsGroup
            cNode = DirectCast(cNode.Parent, CircuitNode)
        End While

        Dim iCirc As BaseCircuit = cNode.Tag.Circuit

        Dim newImage As Bitmap = Nothing
        Dim imagename As String = ""

        If iCirc IsNot Nothing Then

            Dim circtype As BaseCircuit = iCirc
            If iCirc.Parent IsNot Nothing Then circtype = iCirc.Parent

            ' Types without an image name, including H_BoilerCHP2Port, C_Abs and any type not
            ' listed, leave imagename empty; when no stream is found or the bitmap fails to load,
            ' the panel is cleared below.
            Select Case circtype.Type
                Case CircuitType.H_BoilerCHP2Port

                Case CircuitType.C_Abs

                Case CircuitType.C_OneChiller
                    imagename = "cool_circ"

                Case CircuitType.HDC_CHP
                    imagename = "trigen_c"

                Case CircuitType.HC_HP
                    imagename = "circ_ashp"

                Case CircuitType.HC_GSHP
                    imagename = "circ_gshp"

                Case CircuitType.HC_HPCoolTower
                    imagename = "circ_hpct"

                Case CircuitType.HC_HPDryCooler
                    imagename = "circ_hpdc"

                Case CircuitType.HC_HPSlinky
                    imagename = "circ_hpslinky"

                Case CircuitType.C_NPOWSChiller
                    imagename = "coolcirc_wschillertower"

            End Select
        Else
            pgCircuit.SelectedObject = Nothing
        End If

        Try

            ' Embedded resources are named by namespace plus file name, so the lookup uses this
            ' class's namespace with a .png suffix.
            imagename = Me.GetType().Namespace & "." & imagename & ".png"

            Dim resourceStream As IO.Stream = Me.GetType().Assembly.GetManifestResourceStream(imagename)
            If resourceStream IsNot Nothing Then newImage = New Bitmap(resourceStream)
        Catch ex As Exception
        End Try

        If newImage IsNot Nothing Then
            circPanel.SetSystemImage(newImage)
            circPanel.Init()
        Else
            circPanel.Image = Nothing
            circPanel.Refresh()
        End If

        FitImage()

    End Sub

    Private Sub btnRemoveSystem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSystem.Click
        RemoveSystems()
    End Sub

    ''' <summary>
    ''' The context menu opens only on right-click over a selected circuit-flagged node.
    ''' </summary>
    Private Sub tvwCircuits_NodeMouseClick(ByVal sender As Object, ByVal e As EDSL.Controls.Tree.TreeNodeAdvMouseEventArgs) Handles tvwCircuits.NodeMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso tvwCircuits.SelectedNode IsNot Nothing AndAlso DirectCast(tvwCircuits.SelectedNode.Tag, CircuitNode).IsCircuit Then
            mnuCircuits.Show(Cursor.Position.X, Cursor.Position.Y)
        End If
    End Sub

    ''' <summary>
    ''' Fills the property grid for the selected circuit. From a component node it moves up one
    ''' level to the group, then shows the circuit only when bit 2 of GroupTypes is set: GroupTypes
    ''' 3 gives 3 And 2 = 2, so it is shown; GroupTypes 1 gives 0, so the grid is cleared.
    ''' Exceptions, such as an empty selection, leave the grid unchanged, and bInit stays True
    ''' throughout so grid updates open no dialogs.
    ''' </summary>
    Private Sub tvwCircuits_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwCircuits.SelectionChanged

        bInit = True

        Try
            Dim cnode As CircuitNode = DirectCast(tvwCircuits.SelectedNodes.Item(0).Tag, CircuitNode)
            If Not cnode.IsGroup Then
                cnode = DirectCast(cnode.Parent, CircuitNode)
            End If

            Dim bc As BaseCircuit = cnode.Tag.Circuit
            If (bc.GroupTypes And 2) <> 0 Then

                pgCircuit.SelectedObject = bc
            Else
                pgCircuit.SelectedObject = Nothing
            End If
        Catch ex As Exception
        End Try


        UpdateImage()
        pgCircuit.ExpandAllGridItems()
        bInit = False

    End Sub

    ''' <summary>
    ''' Two passes: the first refuses the whole removal if any selected node's group is locked, and
    ''' the second unassigns. A selected group whose circuit has no parent has all its components
    ''' unlinked and the circuit cleared; it is removed from the project with its group unless
    ''' already exported. A selected component is simply unlinked. Refrigerant nodes are skipped,
    ''' and the trees are rebuilt from the updated project at the end.
    ''' </summary>
    Private Sub RemoveSystems()
        For Each node As TreeNodeAdv In tvwCircuits.SelectedNodes

            Dim s As CircuitNode = DirectCast(node.Tag, CircuitNode)
            If Not s.IsGroup Then s = DirectCast(s.Parent, CircuitNode)
            If DirectCast(s.Tag, BaseGroup).Circuit.Locked Then
                MsgBox(rm.GetString("STR_CannotDeleteCircuitsAssociatedWithASHRAESystems"))
                Exit Sub
            End If

        Next

        For Each node As TreeNodeAdv In tvwCircuits.SelectedNodes
            Dim n As CircuitNode = DirectCast(node.Tag, CircuitNode)

            If Not n.IsRefrigerant Then


                If n.IsGroup Then

                    Dim ccircgrp As BaseGroup = DirectCast(n.Tag, BaseGroup)
                    Dim ccirc As BaseCircuit = ccircgrp.Circuit

                    If ccirc.Parent Is Nothing Then
                        For Each item As Node In n.Nodes
                            Try
                                If DirectCast(item.Tag, compBase).ComponentType = tpdxEnums.ComponentType.ChilledBeam Then
                                    DirectCast(item.Tag, compChilledBeam).CoolGroup = Nothing
                                Else
                                    DirectCast(item.Tag, compCoolCoil).CoolGroup = Nothing
                                End If

                            Catch ex As Exception

                            End Try


                        Next

                        ccirc.Clear()
                        ' Exported circuits stay in the project, emptied, so they keep showing in
                        ' the circuits tree after the rebuild.
                        If Not ccirc.AlreadyExported Then
                            theProject.Plantroom.CoolGroups.Remove(DirectCast(ccircgrp, CoolGroup))
                            theProject.Plantroom.Circuits.Remove(ccirc)
                        End If
                    End If
                Else

                    Dim ccoil As compBase = DirectCast(n.Tag, compBase)
                    Try
                        If ccoil.ComponentType = tpdxEnums.ComponentType.ChilledBeam Then
                            DirectCast(ccoil, compChilledBeam).CoolGroup = Nothing
                        Else
                            DirectCast(ccoil, compCoolCoil).CoolGroup = Nothing
                        End If
                    Catch ex As Exception
                    End Try

                End If

            End If


        Next

        InitTrees()
    End Sub

    Private Sub tvwCircuits_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwCircuits.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveSystems()
        End If
    End Sub

    ''' <summary>
    ''' Registers a new circuit. For the UKBRStudio client, every chiller profile on the circuit's
    ''' chillers is pointed at the project's grid-supplied electricity fuel source, which is created
    ''' and added when none exists; the search loop does not stop early, so when several exist the
    ''' last one in the list is used.
    ''' </summary>
    Private Sub NewCircuit(ByVal newCirc As BaseCircuit)
        theProject.Plantroom.Circuits.Add(newCirc)

        If LaunchClient = LaunchClientType.UKBRStudio Then
            For Each ccomp As compBase In newCirc.Components
                If ccomp.ComponentType = ComponentType.Chiller Then
                    Dim cch As compChiller = DirectCast(ccomp, compChiller)
                    Dim fsrc As FuelSource = Nothing
                    For Each fs As FuelSource In theProject.Plantroom.FuelSources
                        If fs.Type = FuelType.GridSuppliedElectricity Then fsrc = fs
                    Next
                    If fsrc Is Nothing Then
                        fsrc = New FuelSource
                        fsrc.Name = rm.GetString("LBL_GridSuppliedElectricity")
                        fsrc.Type = FuelType.GridSuppliedElectricity
                        theProject.Plantroom.FuelSources.Add(fsrc)
                    End If

                    For Each cp As compChillerProfile In cch.ChillerProfiles
                        cp.FuelSource = fsrc
                    Next
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Creates an empty single-chiller circuit on a fresh cool group, then rebuilds the trees so it
    ''' appears.
    ''' </summary>
    Private Sub SingleChillerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SingleChillerToolStripMenuItem1.Click
        NewCircuit(New ccircOneChiller(New CoolGroup))
        InitTrees()

    End Sub

    ''' <summary>
    ''' Returns the distinct cool groups behind the selected nodes, climbing from component nodes to
    ''' their group. As a side effect, each group's top-level circuit (its parent if it has one) is
    ''' cleared and removed from the project the first time that group is seen; the Contains check
    ''' stops a circuit from being cleared twice when several of its nodes are selected. Every
    ''' selected node must belong to a cool group, or the CoolGroup cast throws.
    ''' </summary>
    Private Function GetGroups() As Collections.ObjectModel.Collection(Of BaseGroup)
        Dim nds As New Collections.ObjectModel.Collection(Of BaseGroup)
        For Each sItem As TreeNodeAdv In tvwCircuits.SelectedNodes
            Dim grp As CircuitNode = DirectCast(sItem.Tag, CircuitNode)
            While Not grp.IsGroup
                grp = DirectCast(grp.Parent, CircuitNode)
            End While


            Dim cg As CoolGroup = DirectCast(grp.Tag, CoolGroup)

            If Not nds.Contains(cg) Then
                Dim ocirc As BaseCircuit = cg.Circuit
                If ocirc.Parent IsNot Nothing Then ocirc = ocirc.Parent
                ocirc.Clear()
                theProject.Plantroom.Circuits.Remove(ocirc)
                nds.Add(cg)
            End If
        Next

        Return nds

    End Function

    ''' <summary>
    ''' Replaces the circuit of each selected group with a new single-chiller circuit built on the
    ''' same group, so the group and its assigned components are kept; GetGroups has already removed
    ''' the old circuits.
    ''' </summary>
    Private Sub SingleChillerToolStripMenuItem1_Click(sender As Object, e As EventArgs)
        Dim nds As Collections.ObjectModel.Collection(Of BaseGroup) = GetGroups()

        For Each g As CoolGroup In nds
            RemoveCircuit(g.Circuit)
            Dim ocircOneChiller = New ccircOneChiller(g)
            theProject.Plantroom.Circuits.Add(ocircOneChiller)
        Next

        InitTrees()
    End Sub


    ''' <summary>
    ''' Does nothing for Nothing; otherwise resolves to the top-level parent circuit and removes it
    ''' only if it was not already exported.
    ''' </summary>
    Private Sub RemoveCircuit(_circ As BaseCircuit)
        If _circ Is Nothing Then Exit Sub

        If _circ.Parent IsNot Nothing Then _circ = _circ.Parent
        If Not _circ.AlreadyExported Then theProject.Plantroom.Circuits.Remove(_circ)


    End Sub

    Private Sub circPanel_SizeChanged(sender As Object, e As EventArgs) Handles circPanel.SizeChanged
        FitImage()
    End Sub

    ''' <summary>
    ''' Zoom is used when the panel is smaller than the image in either dimension, otherwise the
    ''' image is centred at its natural size: a 400×300 panel with a 500×200 image zooms because the
    ''' width is too small, while a 600×300 panel centres it.
    ''' </summary>
    Private Sub FitImage()
        If circPanel.Image Is Nothing Then Exit Sub
        If circPanel.Size.Width < circPanel.Image.Size.Width Or circPanel.Size.Height < circPanel.Image.Size.Height Then
            circPanel.SizeMode = PictureBoxSizeMode.Zoom
        Else
            circPanel.SizeMode = PictureBoxSizeMode.CenterImage
        End If

    End Sub

    ''' <summary>
    ''' Opens a modal editor when the user selects a chiller-profiles or absorption-chiller-profiles
    ''' row. The ?. operator makes an empty value match neither branch. Each dialog is disposed
    ''' explicitly, because a form shown with ShowDialog is not disposed when it closes.
    ''' </summary>
    Private Sub pgCircuit_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles pgCircuit.SelectedGridItemChanged
        If bInit Then Exit Sub

        If pgCircuit.SelectedGridItem.Value?.GetType Is GetType(compChiller.ChillerProfilesObject) Then
            Dim pfdlg As New frmChillerProfileEditor(pgCircuit.SelectedGridItem.Value.profiles)
            pfdlg.ShowDialog()
            pfdlg.Dispose()

        ElseIf pgCircuit.SelectedGridItem.Value?.GetType Is GetType(compAbsChiller.AbsChillerProfilesObject) Then
            Dim acdlg As New frmChillerEditor(DirectCast(pgCircuit.SelectedGridItem.Value.profiles, Generic.List(Of COPPoint)))
            acdlg.ShowDialog()
            acdlg.Dispose()

        End If

    End Sub


End Class
