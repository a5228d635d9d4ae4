' Drives a page for assigning cooling coils and chilled beams to cooling circuits, using two
' linked trees, a property grid and a circuit picture. InitTrees rebuilds both tree models from
' the project: the circuit tree holds one row per cool or refrigerant group with its assigned
' components beneath it, and the component tree holds each system's components that are not
' assigned to any group. Drag and drop between the trees, removal and the add-circuit menu change
' the group references on the components and the plantroom's circuit and group collections. Most
' of these actions then rebuild or edit the tree models directly. Selecting a circuit row shows
' that circuit in pgCircuit and its diagram in circPanel, while bInit keeps the grid's editor
' dialogs from opening during changes the code makes itself.
Imports EDSL.Controls.Tree
Imports System.Collections.ObjectModel
Imports System.IO

Public Class pnlStageCoolCircs

    ''' <summary>
    ''' Project set by Initialise; every tree build, drop, removal and validation reads and changes
    ''' its Plantroom and Systems.
    ''' </summary>
    Private TheProject As Model

    ''' <summary>
    ''' Entry point for the page. It returns True whenever it completes, and ValidatePage calls it
    ''' again so that validation always sees freshly rebuilt trees.
    ''' </summary>
    Public Overrides Function Initialise(ByVal proj As Model) As Boolean

        TheProject = proj
        TheProject.PurgeBadData()

        InitTrees()

        ' Select the first circuit by default
        If tvwCircuits.SelectedNode Is Nothing Then
            ' Setting SelectedNode here raises SelectionChanged; bInit is held True so that the
            ' grid changes made during that event don't open the chiller profile editors.
            bInit = True
            If (tvwCircuits.Root IsNot Nothing) AndAlso (tvwCircuits.Root.Children.Count > 0) Then
                tvwCircuits.SelectedNode = tvwCircuits.Root.Children(0)
            End If
            bInit = False
        End If

        ' Records pgCircuit in the shared global so other code acting on the active grid works on
        ' this page's grid.
        tpdxGlobals.ActiveGrid = pgCircuit

        Return True
    End Function

    ''' <summary>
    ''' Clears and refills both tree models. Besides building the display, it has side effects on
    ''' the project: cool groups with no circuit are deleted from the plantroom, and AddComp clears
    ''' any group reference that points to a group with no row.
    ''' </summary>
    Private Sub InitTrees()

        componentModel.Nodes.Clear()
        circuitModel.Nodes.Clear()

        ' Maps each group to its circuit row so that AddComp can hang a component under the row of
        ' the group it references. Only groups that have a circuit get an entry.
        Dim groupLookup As New Dictionary(Of BaseGroup, CircuitNode)
        Dim tempCoolGroups As New Collection(Of BaseGroup)

        ' First build up the circuit view
        For Each grp As CoolGroup In TheProject.Plantroom.CoolGroups
            ' Temporary handling of deleted circuits with residual groups, should not be happening
            If grp.Circuit Is Nothing Then
                ' Collected and removed after the loop, because removing from CoolGroups while For
                ' Each is enumerating it would break the enumeration.
                tempCoolGroups.Add(grp)
            Else
                ' Cool-group rows use the flag pattern False, True, False; refrigerant-group rows
                ' below differ only in the last flag. The Tag holds the group itself, which the
                ' drag, selection and removal code cast back to BaseGroup.
                Dim cicircNode As New CircuitNode(grp.Circuit.Name, False, True, False)
                cicircNode.Image = imgs.Images("coolcirc")
                cicircNode.Tag = grp
                cicircNode.Details = grp.Circuit.TypeStr
                groupLookup.Add(grp, cicircNode)
                circuitModel.Nodes.Add(cicircNode)
            End If
        Next

        For Each grp As RefGroup In TheProject.Plantroom.RefrigerantGroups
            ' Refrigerant groups without a circuit are skipped but, unlike cool groups, are left
            ' in the plantroom.
            If grp.Circuit IsNot Nothing Then
                Dim refcircNode As New CircuitNode(grp.Circuit.Name, False, True, True)
                refcircNode.Image = imgs.Images("refcirc")
                refcircNode.Tag = grp
                refcircNode.Details = grp.Circuit.TypeStr
                groupLookup.Add(grp, refcircNode)
                circuitModel.Nodes.Add(refcircNode)
            End If
        Next

        ' Walks backwards by index. For example, with 3 orphaned groups the removals go 2, 1, 0.
        For i As Integer = tempCoolGroups.Count - 1 To 0 Step -1
            TheProject.Plantroom.CoolGroups.Remove(tempCoolGroups(i))
        Next

        ' Now fill up the component view
        For Each sys As HVACSystem In TheProject.Systems
            ' Zones.Count is used as a Boolean, so systems with zero zones are skipped entirely
            ' and their components appear in neither tree.
            If sys.Zones.Count Then
                Dim sysnode As New Node
                sysnode.Text = sys.Name & " [" & sys.TypeStr & "]"
                sysnode.Image = imgs.Images("system")
                sysnode.Tag = sys
                For Each comp As compBase In sys.Components
                    AddComp(comp, sys, sysnode, groupLookup)

                Next

                ' Plus any system members
                For Each mem As HVACSystemMember In sys.Members
                    For Each comp As compBase In mem.Components
                        AddComp(comp, sys, sysnode, groupLookup, mem)
                    Next
                Next

                ' Assigned components were placed under circuit rows by AddComp, so a system row
                ' is added only when at least one of its components is still unassigned.
                If sysnode.Nodes.Count > 0 Then
                    componentModel.Nodes.Add(sysnode)
                End If

            End If

        Next

        tvwComponents.Model = componentModel
        ' Resets every column's SortOrder to None after a rebuild, so the next header click sorts
        ' ascending. See tvwComponents_ColumnClicked.
        For Each col As TreeColumn In tvwComponents.Columns
            col.SortOrder = SortOrder.None
        Next
        tvwComponents.CollapseAll()

        tvwCircuits.Model = circuitModel
        For Each col As TreeColumn In tvwCircuits.Columns
            col.SortOrder = SortOrder.None
        Next
        tvwCircuits.CollapseAll()

    End Sub

    ''' <summary>
    ''' Places one component row either under its group's circuit row, found through grps, or under
    ''' _sysnode as unassigned. Only cooling coils and chilled beams get rows. _member is Nothing
    ''' for system-level components and set for member components, and several branches cast it
    ''' without checking it for Nothing.
    ''' </summary>
    Private Sub AddComp(ByVal _comp As compBase, ByVal _system As HVACSystem, ByVal _sysnode As Node, ByVal grps As Dictionary(Of BaseGroup, CircuitNode), Optional ByVal _member As HVACSystemMember = Nothing)
        Dim cnode As CircuitNode
        Select Case _comp.ComponentType
            Case tpdxEnums.ComponentType.CoolCoil
                Dim cc As compCoolCoil = DirectCast(_comp, compCoolCoil)

                ' When LCUKBR is False, coils in VRF and baseline 1 to 4 systems take their
                ' refrigerant group from the member's coil and never become ordinary cool-group
                ' rows. When LCUKBR is True, all cooling coils fall through to the generic
                ' handling further down.
                If Not tpdxMisc.LCUKBR() Then
                    If _system.Type = tpdxEnums.SystemType.sysVRF OrElse _system.Type = tpdxEnums.SystemType.sysVRFMechVent OrElse _system.Type = tpdxEnums.SystemType.sysVRFGrpMechVent _
OrElse _system.Type = tpdxEnums.SystemType.sysBaseline1 OrElse _system.Type = tpdxEnums.SystemType.sysBaseline2 OrElse _system.Type = tpdxEnums.SystemType.sysBaseline3 OrElse _system.Type = tpdxEnums.SystemType.sysBaseline4 Then
                        Select Case _system.Type
                            Case tpdxEnums.SystemType.sysOccupiedAndUnheated, _
                                tpdxEnums.SystemType.sysFancoilHeatingOnly, _
                                tpdxEnums.SystemType.sysPFPVAV, _
                                tpdxEnums.SystemType.sysChilledBeamGrp
                                Return

                            ' In the three VRF variants the cooling coil copies the refrigerant
                            ' group of its member's heating coil and returns without adding a row,
                            ' so these coils show up in neither tree.
                            Case tpdxEnums.SystemType.sysVRF
                                Dim mem As sysVRFMember = DirectCast(_member, sysVRFMember)
                                cc.RefrigerantGroup = mem.HeatingCoil.RefrigerantGroup
                                Return
                            Case tpdxEnums.SystemType.sysVRFMechVent
                                Dim mem As sysVRFMechVentMember = DirectCast(_member, sysVRFMechVentMember)
                                cc.RefrigerantGroup = mem.HeatingCoil.RefrigerantGroup
                                Return
                            Case tpdxEnums.SystemType.sysVRFGrpMechVent
                                Dim mem As sysVRFGrpMechVentMember = DirectCast(_member, sysVRFGrpMechVentMember)
                                cc.RefrigerantGroup = mem.HeatingCoil.RefrigerantGroup
                                Return
                            ' In baselines 1 to 4 the coil copies the member's cooling coil
                            ' refrigerant group and is shown as a DX row. This row is always added
                            ' under that group's circuit row and never under the system row.
                            Case tpdxEnums.SystemType.sysBaseline1
                                Dim mem As npoOneZoneCAVMember = DirectCast(_member, npoOneZoneCAVMember)
                                cc.RefrigerantGroup = mem.CoolingCoil.RefrigerantGroup
                                Dim newNode As New CircuitNode(cc.Name, False, False, True)
                                newNode.Tag = cc
                                newNode.Image = imgs.Images("dx")
                                newNode.Details = _system.Name & ", " & _member.Zone.Name
                                ' The Dictionary indexer needs the refrigerant group to have a
                                ' row; InitTrees adds rows only for refrigerant groups that have a
                                ' circuit.
                                grps(cc.RefrigerantGroup).Nodes.Add(newNode)
                                Return
                            Case tpdxEnums.SystemType.sysBaseline2
                                Dim mem As npoOneZoneCAVMember = DirectCast(_member, npoOneZoneCAVMember)
                                cc.RefrigerantGroup = mem.CoolingCoil.RefrigerantGroup
                                Dim newNode As New CircuitNode(cc.Name, False, False, True)
                                newNode.Tag = cc
                                newNode.Image = imgs.Images("dx")
                                newNode.Details = _system.Name & ", " & _member.Zone.Name
                                grps(cc.RefrigerantGroup).Nodes.Add(newNode)
                                Return
                            Case tpdxEnums.SystemType.sysBaseline3
                                Dim mem As npoOneZoneCAVMember = DirectCast(_member, npoOneZoneCAVMember)
                                cc.RefrigerantGroup = mem.CoolingCoil.RefrigerantGroup
                                Dim newNode As New CircuitNode(cc.Name, False, False, True)
                                newNode.Tag = cc
                                newNode.Image = imgs.Images("dx")
                                newNode.Details = _system.Name & ", " & _member.Zone.Name
                                grps(cc.RefrigerantGroup).Nodes.Add(newNode)
                                Return
                            Case tpdxEnums.SystemType.sysBaseline4
                                Dim mem As npoOneZoneCAVMember = DirectCast(_member, npoOneZoneCAVMember)
                                cc.RefrigerantGroup = mem.CoolingCoil.RefrigerantGroup
                                Dim newNode As New CircuitNode(cc.Name, False, False, True)
                                newNode.Tag = cc
                                newNode.Image = imgs.Images("dx")
                                newNode.Details = _system.Name & ", " & _member.Zone.Name

                                grps(cc.RefrigerantGroup).Nodes.Add(newNode)
                                Return
                            Case Else
                                Return
                        End Select
                    End If
                End If

                If Not tpdxMisc.LCUKBR() Then
                    ' Baselines 5 and 6 show their coils as DX rows under their refrigerant group,
                    ' falling back to the system row when the coil has none.
                    If _system.Type = tpdxEnums.SystemType.sysBaseline5 OrElse _system.Type = tpdxEnums.SystemType.sysBaseline6 Then
                        Dim cnodeDX As New CircuitNode(cc.Name, False, False, False)

                        If _member IsNot Nothing Then
                            cnodeDX.Details = _system.Name & ", " & _member.Zone.Name
                        Else
                            cnodeDX.Details = _system.Name
                        End If

                        cnodeDX.Tag = cc
                        cnodeDX.Image = imgs.Images("dx")


                        If cc.RefrigerantGroup Is Nothing Then
                            _sysnode.Nodes.Add(cnodeDX)
                        Else
                            ' A group reference with no row in grps (for example, its circuit was
                            ' deleted) is cleared here, so the coil returns to the unassigned list
                            ' and the model stays consistent with the tree.
                            If (cc.RefrigerantGroup IsNot Nothing) AndAlso grps.ContainsKey(cc.RefrigerantGroup) Then
                                grps(cc.RefrigerantGroup).Nodes.Add(cnodeDX)
                            Else
                                cc.RefrigerantGroup = Nothing
                                _sysnode.Nodes.Add(cnodeDX)
                            End If
                        End If
                        Return
                    End If
                End If

                ' Generic cooling coil: it goes under its cool group's row if that group has a
                ' circuit row, otherwise it stays unassigned under the system row.
                cnode = New CircuitNode(cc.Name, False, False, False)
                If _member IsNot Nothing Then
                    cnode.Details = _system.Name & ", " & _member.Zone.Name
                Else
                    cnode.Details = _system.Name
                End If
                cnode.Tag = cc
                cnode.Image = imgs.Images("coolcoil")

                If cc.CoolGroup Is Nothing Then
                    _sysnode.Nodes.Add(cnode)
                Else
                    If (cc.CoolGroup IsNot Nothing) AndAlso grps.ContainsKey(cc.CoolGroup) Then
                        grps(cc.CoolGroup).Nodes.Add(cnode)
                    Else
                        ' As with the refrigerant case, a stale CoolGroup reference is reset to
                        ' Nothing so that the component shows up as unassigned rather than
                        ' vanishing.
                        cc.CoolGroup = Nothing
                        _sysnode.Nodes.Add(cnode)
                    End If
                End If

            ' Chilled beams follow the same placement and stale-reference rules as the generic
            ' cooling coil, using their own CoolGroup.
            Case tpdxEnums.ComponentType.ChilledBeam
                Dim cb As compChilledBeam = DirectCast(_comp, compChilledBeam)
                cnode = New CircuitNode(cb.Name, False, False, False)
                If _member IsNot Nothing Then
                    cnode.Details = _system.Name & ", " & _member.Zone.Name
                Else
                    cnode.Details = _system.Name
                End If
                cnode.Tag = cb
                cnode.Image = imgs.Images("coolcoil")

                If cb.CoolGroup Is Nothing Then
                    _sysnode.Nodes.Add(cnode)
                Else
                    If (cb.CoolGroup IsNot Nothing) AndAlso grps.ContainsKey(cb.CoolGroup) Then
                        grps(cb.CoolGroup).Nodes.Add(cnode)
                    Else
                        cb.CoolGroup = Nothing
                        _sysnode.Nodes.Add(cnode)
                    End If
                End If
            ' Any other component type gets no row, so it can't be dragged onto a circuit.
            Case Else
                ' Do not process other component types
        End Select
    End Sub

    Private Sub btnExpandZones_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExpandComps.Click
        tvwComponents.ExpandAll()
    End Sub

    Private Sub btnCollapseZones_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCollapseComps.Click
        tvwComponents.CollapseAll()
    End Sub

    ''' <summary>
    ''' Rebuilds both trees from the project, not only the component tree, and drops any unsaved
    ''' expansion or sort state.
    ''' </summary>
    Private Sub btnRefreshZones_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefreshComps.Click
        InitTrees()
    End Sub

    Private Sub btnRemSys_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemCirc.Click
        RemoveSystems()
    End Sub

    Private Sub btnSysExpand_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCircExpand.Click
        tvwCircuits.ExpandAll()
    End Sub

    Private Sub btnSysCollapse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCircCollapse.Click
        tvwCircuits.CollapseAll()
    End Sub

    ''' <summary>
    ''' Same full rebuild as btnRefreshZones_Click.
    ''' </summary>
    Private Sub btnSysRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCircRefresh.Click
        InitTrees()
    End Sub

    ''' <summary>
    ''' Records which tree a drag started from. The drop handlers use it to decide how to read the
    ''' dragged rows, and tvwZones_DragEnter uses it to accept drops only from the circuit tree.
    ''' </summary>
    Private dragSource As TreeViewAdv

    Private Sub tvwZones_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwComponents.ItemDrag
        dragSource = tvwComponents
        ' The data is the SelectedNodes collection, so the drop side looks the payload up by the
        ' type ReadOnlyCollection(Of TreeNodeAdv).
        tvwComponents.DoDragDrop(tvwComponents.SelectedNodes, DragDropEffects.All)
    End Sub

    Private Sub tvwSystems_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwCircuits.DragEnter
        ' Accepts drops of tree rows from either tree; drags inside the circuit tree move
        ' components between groups.
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Moves the dragged components into the group under the drop point. A drop that can't be
    ''' resolved to a group creates a new single-chiller circuit to receive them. The order of steps
    ''' is: resolve the target, check locks on the target and the sources, create a circuit if
    ''' needed, move the rows, then reselect the target row.
    ''' </summary>
    Private Sub tvwSystems_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwCircuits.DragDrop
        Dim grp As BaseGroup = Nothing
        Dim wasNull As Boolean = False
        Dim cnode As CircuitNode = Nothing

        Try
            Dim nd As DropPosition = tvwCircuits.DropPosition
            ' DropPosition.Node is Nothing when the drop is not over a row. The exception that
            ' follows is caught below and starts the new-circuit path, as do a circuit row with no
            ' children and a Tag that is not a group.
            cnode = DirectCast(nd.Node.Tag, CircuitNode)
            ' Climbs from the row under the cursor to a group row: a circuit row is replaced by
            ' its first child, and a component row by its parent, so cnode.Tag can be cast to
            ' BaseGroup.
            If cnode.IsCircuit Then
                cnode = DirectCast(cnode.Nodes(0), CircuitNode)
            End If
            If Not cnode.IsCircuit AndAlso Not cnode.IsGroup Then
                cnode = DirectCast(cnode.Parent, CircuitNode)
            End If

            grp = DirectCast(cnode.Tag, BaseGroup)

            ' Dropping onto a refrigerant group row does nothing, so DX coils can only be assigned
            ' through the system data in AddComp.
            If cnode.IsRefrigerant Then
                Exit Sub
            End If

            ' A locked circuit blocks the whole drop before any component is changed.
            If grp IsNot Nothing AndAlso grp.Circuit.Locked Then
                MsgBox(tpdxGlobals.RM.GetString("LBL_CannotModifyContentsOfASHRAECircuits"))
                Return
            End If

        Catch ex As Exception
            ' Every failure to resolve a target ends here. The new CoolGroup is attached to a
            ' circuit only after the source lock check below passes.
            wasNull = True
            grp = New CoolGroup(TheProject.Plantroom)
        End Try

        Dim comps As Collection(Of Node) = Nothing
        ' Rows dragged from the circuit tree are read with GetNodesFromRight and rows from the
        ' component tree with GetNodesFromLeft, because the two trees nest components differently.
        If dragSource Is tvwCircuits Then
            comps = GetNodesFromRight(DirectCast(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv)))
        Else
            comps = GetNodesFromLeft(DirectCast(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv)))
        End If


        ' Checks every dragged row's current group. If any row comes from a locked circuit,
        ' nothing moves at all. Rows whose parent is a system row give a Nothing from TryCast and
        ' pass.
        For Each n As CircuitNode In comps
            Try
                Dim ggg As BaseGroup = TryCast(n.Parent.Tag, BaseGroup)
                If ggg IsNot Nothing AndAlso ggg.Circuit.Locked Then
                    MsgBox(tpdxGlobals.RM.GetString("LBL_CannotModifyContentsOfASHRAECircuits"))
                    Return
                End If
            Catch ex As Exception
                ' No components or groups
            End Try
        Next

        ' Creates the circuit around grp, registers it through NewCircuit so the LCUKBR fuel
        ' source setup applies, and adds a top-level row for it the same way InitTrees does.
        If wasNull Then
            ' Create a new Circuit and Circuit Node if we can't find one and put it somewhere sensible
            Dim newCirc As ccircOneChiller = New ccircOneChiller(TheProject.Plantroom, grp)
            NewCircuit(newCirc)
            cnode = New CircuitNode(grp.Circuit.Name, False, True, False)
            cnode.Image = imgs.Images("coolcirc")
            cnode.Tag = grp
            cnode.Details = grp.Circuit.TypeStr
            circuitModel.Nodes.Add(cnode)
        End If

        ' Layout is suspended while rows are moved one by one, and resumed after the loop.
        tvwCircuits.SuspendLayout()
        tvwComponents.SuspendLayout()

        For Each n As Node In comps
            Try
                Dim mycomp As compBase = DirectCast(n.Tag, compBase)
                ' n.Parent is read before the move so that the row it came from can be checked
                ' once the component has been added under cnode.
                Dim _j As Node = n.Parent
                Select Case mycomp.ComponentType
                    Case tpdxEnums.ComponentType.CoolCoil
                        Dim cc As compCoolCoil = DirectCast(mycomp, compCoolCoil)
                        ' The component's group reference is changed first, then its row is put
                        ' under the target group row, so the model and the tree agree without a
                        ' rebuild.
                        cc.CoolGroup = grp
                        cnode.Nodes.Add(n)
                    Case tpdxEnums.ComponentType.ChilledBeam
                        Dim cb As compChilledBeam = DirectCast(n.Tag, compChilledBeam)
                        cb.CoolGroup = grp
                        cnode.Nodes.Add(n)
                    Case Else
                        ' Do not process anything else
                End Select

                ' Removes a system row from the component tree once its last component has left
                ' it. Circuit rows are CircuitNode and are kept even when they become empty.
                If (_j.Nodes.Count = 0) AndAlso _j.GetType() IsNot GetType(CircuitNode) Then
                    _j.Parent.Nodes.Remove(_j)
                End If
            Catch ex As Exception
                ' Just making sure not to crash on drag and drop in the event of unusual circumstances
            End Try
        Next

        tvwCircuits.ResumeLayout()
        tvwComponents.ResumeLayout()

        ' Reselects the target group's row so that the grid and picture show it. Only top-level
        ' rows are searched. bInit keeps the grid's editor dialogs from opening during this
        ' selection.
        For Each n As TreeNodeAdv In tvwCircuits.Root.Children
            If n.Tag.Tag Is grp Then
                bInit = True
                tvwCircuits.SelectedNode = n
                bInit = False
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns dragged circuit-tree rows into a flat list of component rows. It looks at each
    ''' selected row, its children and its grandchildren, and keeps only rows that are neither
    ''' circuit nor group. For example, selecting a group row yields all the components under it.
    ''' </summary>
    Private Function GetNodesFromRight(ByVal data As ReadOnlyCollection(Of TreeNodeAdv)) As Collection(Of Node)
        Dim ret As New Collection(Of Node)
        For Each n As TreeNodeAdv In data
            Dim bn As CircuitNode = DirectCast(n.Tag, CircuitNode)
            For Each n3 As CircuitNode In bn.Nodes
                For Each n2 As CircuitNode In n3.Nodes
                    If (Not n2.IsCircuit) AndAlso (Not n2.IsGroup) Then
                        ret.Add(n2)
                    End If
                Next
                If Not n3.IsCircuit AndAlso Not n3.IsGroup Then
                    ret.Add(n3)
                End If
            Next
            If (Not bn.IsCircuit) AndAlso (Not bn.IsGroup) Then
                ret.Add(bn)
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Component-tree equivalent of GetNodesFromRight. System rows are plain Node and component
    ''' rows are CircuitNode, so the exact-type test keeps only component rows at each of the three
    ''' levels.
    ''' </summary>
    Private Function GetNodesFromLeft(ByVal data As ReadOnlyCollection(Of TreeNodeAdv)) As Collection(Of Node)
        Dim ret As New Collection(Of Node)
        For Each n As TreeNodeAdv In data
            Dim bn As Node = DirectCast(n.Tag, Node)
            For Each n3 As Node In bn.Nodes
                For Each n2 As Node In n3.Nodes
                    ' Uses GetType() Is GetType(...) rather than TypeOf, so only rows whose
                    ' runtime type is exactly CircuitNode are kept.
                    If n2.Tag IsNot Nothing AndAlso n2.GetType() Is GetType(CircuitNode) Then
                        ret.Add(n2)
                    End If
                Next
                If n3.Tag IsNot Nothing AndAlso n3.GetType() Is GetType(CircuitNode) Then
                    ret.Add(n3)
                End If
            Next
            If bn.Tag IsNot Nothing AndAlso bn.GetType() Is GetType(CircuitNode) Then
                ret.Add(bn)
            End If

        Next
        Return ret
    End Function

    ''' <summary>
    ''' Mirror of tvwZones_ItemDrag for the circuit tree. dragSource then tells tvwSystems_DragDrop
    ''' to read the rows with GetNodesFromRight.
    ''' </summary>
    Private Sub tvwSystems_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwCircuits.ItemDrag
        dragSource = tvwCircuits
        tvwCircuits.DoDragDrop(tvwCircuits.SelectedNodes, DragDropEffects.All)
    End Sub

    Private Sub tvwZones_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwComponents.DragEnter
        ' The component tree only accepts rows dragged out of the circuit tree, so it can't be
        ' reordered by dragging within itself.
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) AndAlso dragSource Is tvwCircuits Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Unassigns the dropped components: it clears each one's group and puts its row back under its
    ''' owning system's row, creating that row if the system currently has none.
    ''' </summary>
    Private Sub tvwZones_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwComponents.DragDrop
        Dim comps As ReadOnlyCollection(Of TreeNodeAdv) = DirectCast(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))
        Dim nds As Collection(Of Node) = GetNodesFromRight(comps)

        ' All lock checks run before any change, so one locked circuit cancels the whole drop.
        For Each n As CircuitNode In nds
            Dim grp As BaseGroup = DirectCast(DirectCast(n.Parent, CircuitNode).Tag, BaseGroup)
            If grp.Circuit.Locked Then
                MsgBox(tpdxGlobals.RM.GetString("LBL_CannotModifyContentsOfASHRAECircuits"))
                Return
            End If
        Next

        For Each n As CircuitNode In nds
            Try
                Dim cc As compBase = DirectCast(n.Tag, compBase)
                If cc.ComponentType = tpdxEnums.ComponentType.ChilledBeam Then
                    ' Any component other than a chilled beam is treated as a cooling coil here,
                    ' which covers both the coil rows and the DX rows.
                    DirectCast(cc, compChilledBeam).CoolGroup = Nothing
                Else
                    DirectCast(cc, compCoolCoil).CoolGroup = Nothing
                End If
                n.Parent.Nodes.Remove(n)

                ' Now find which system it came from and add to the Components View
                Dim sys As HVACSystem = Nothing
                ' Finds the system owning the component by reference, searching system-level
                ' components first and then each member's components. The exits stop all three
                ' loops at the first match.
                For Each _s As HVACSystem In TheProject.Systems
                    For Each _c As compBase In _s.Components
                        If _c Is cc Then
                            sys = _s
                            Exit For
                        End If
                    Next
                    If sys IsNot Nothing Then
                        Exit For
                    End If
                    For Each mem As HVACSystemMember In _s.Members
                        For Each _c As compBase In mem.Components
                            If _c Is cc Then
                                sys = _s
                                Exit For
                            End If
                        Next
                        If sys IsNot Nothing Then
                            Exit For
                        End If
                    Next
                    If sys IsNot Nothing Then
                        Exit For
                    End If
                Next

                ' Reuses the system's existing row in the component tree when there is one.
                ' Otherwise a new row is built the same way InitTrees builds system rows.
                Dim Sysnode As Node = Nothing
                For Each n3 As Node In componentModel.Nodes
                    If n3.Tag Is sys Then
                        Sysnode = n3
                        Exit For
                    End If
                Next

                If Sysnode Is Nothing Then
                    Sysnode = New Node
                    Sysnode.Text = sys.Name & " [" & sys.TypeStr & "]"
                    Sysnode.Image = imgs.Images("system")
                    Sysnode.Tag = sys
                    componentModel.Nodes.Add(Sysnode)
                End If
                Sysnode.Nodes.Add(n)
            Catch ex As Exception
                ' Don't crash here, just ignore drag and drop if it proves impossible....
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Called when leaving the page. It returns False after showing the first problem found, and
    ''' True only when every check passes.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean

        ' Rebuilds the trees from the project first, so the checks below see current assignments
        ' and the cleanup done by InitTrees.
        Initialise(TheProject)

        ' When LCUKBR is True, any row left in the component tree means a cooling component with
        ' no circuit, which blocks the page.
        If tpdxMisc.LCUKBR Then
            If componentModel.Nodes.Count > 0 Then
                MsgBox(tpdxGlobals.RM.GetString("STR_NotAllComponentsAppliedToACoolingCircuit"))
                Return False
            End If
        End If

        ' A non-refrigerant circuit row with no components fails unless its circuit is already
        ' exported.
        For Each n As CircuitNode In circuitModel.Nodes
            If n.Nodes.Count = 0 Then
                If Not n.IsRefrigerant Then
                    If Not (DirectCast(n.Tag, CoolGroup)).Circuit.AlreadyExported Then
                        MsgBox(tpdxMisc.FmtStr("FMT_NameDoesNotServeAnyComponents", n.Text))
                        Return False
                    End If
                End If
            End If
        Next

        ' Range checks run only on circuits not yet exported. Serial and parallel circuit types
        ' have no checks here.
        For Each cir As BaseCircuit In TheProject.Plantroom.Circuits
            If Not cir.AlreadyExported Then
                Select Case cir.Type
                    Case tpdxEnums.CircuitType.C_Serial
                    Case tpdxEnums.CircuitType.C_Parrallel
                    Case tpdxEnums.CircuitType.C_OneChiller
                        Dim oneChill As ccircOneChiller = DirectCast(cir, ccircOneChiller)
                        ' CircuitLength may be zero; only negative lengths are rejected.
                        If oneChill.CircuitLength < 0 Then
                            MsgBox(tpdxMisc.FmtStr("FMT_CircuitLengthForNameShouldBeNoLessThan0", cir.Name))
                            Return False
                        End If

                        ' DistributionEfficiency is on a 0 to 100 scale: the allowed range
                        ' excludes 0 and includes 100. For example, 85 passes and 0 fails.
                        If oneChill.CoolGroup.DistributionEfficiency <= 0 Then
                            MsgBox(tpdxMisc.FmtStr("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0", cir.Name))
                            Return False
                        End If

                        If oneChill.CoolGroup.DistributionEfficiency > 100 Then
                            MsgBox(tpdxMisc.FmtStr("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100", cir.Name))
                            Return False
                        End If

                        ' Pump efficiency is on a 0 to 1 scale instead: 0.65 passes, while 65
                        ' would fail the check below.
                        If oneChill.Pump.Efficiency <= 0 Then
                            MsgBox(tpdxMisc.FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", cir.Name))
                            Return False
                        End If

                        If oneChill.Pump.Efficiency > 1 Then
                            MsgBox(tpdxMisc.FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", cir.Name))
                            Return False
                        End If
                    ' Both water-side NPO cooling circuit types are cast to npoCooling and share
                    ' the length and distribution efficiency checks used for single-chiller
                    ' circuits.
                    Case tpdxEnums.CircuitType.C_NPOWSChiller, tpdxEnums.CircuitType.C_NPOWSEconomiser
                        Dim npoC As npoCooling = DirectCast(cir, npoCooling)
                        If npoC.CircuitLength < 0 Then
                            MsgBox(tpdxMisc.FmtStr("FMT_CircuitLengthForNameShouldBeNoLessThan0", cir.Name))
                            Return False
                        End If

                        If npoC.CoolGroup.DistributionEfficiency <= 0 Then
                            MsgBox(tpdxMisc.FmtStr("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0", cir.Name))
                            Return False
                        End If

                        If npoC.CoolGroup.DistributionEfficiency > 100 Then
                            MsgBox(tpdxMisc.FmtStr("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100", cir.Name))
                            Return False
                        End If

                        ' Motor efficiency accepts the closed range 0 to 100, so 0 and 100 both
                        ' pass.
                        If npoC.Chiller.MotorEfficiency > 100 OrElse npoC.Chiller.MotorEfficiency < 0 Then
                            MsgBox(tpdxMisc.FmtStr("FMT_MotorEfficiencyForNameShouldBeBetween0And100", cir.Name))
                            Return False
                        End If
                End Select

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Shows the diagram for the selected row's circuit. It climbs to the group row, uses the
    ''' parent circuit when there is one, maps the circuit type to an embedded PNG name, and clears
    ''' the picture when no resource matches.
    ''' </summary>
    Private Sub UpdateImage()
        If tvwCircuits.SelectedNode Is Nothing Then
            circPanel.Image = Nothing
            circPanel.Refresh()
            pgCircuit.SelectedObject = Nothing
            Exit Sub
        End If

        Dim cnode As CircuitNode
        Try
            ' When the selected row's Tag is not a CircuitNode, the cast throws and the picture
            ' and grid are both cleared.
            cnode = DirectCast(tvwCircuits.SelectedNode.Tag, CircuitNode)
        Catch ex As Exception
            circPanel.Image = Nothing
            circPanel.Refresh()
            pgCircuit.SelectedObject = Nothing
            Exit Sub    ' Already reported the error at initialisation; we don't need a second exception message
        End Try

        ' User may have selected a Refrigerant heating coil, in which case we move back to the parent Circuit/Group 
        While Not cnode.IsGroup
            cnode = DirectCast(cnode.Parent, CircuitNode)
        End While

        ' Tag is late-bound here; the group row's Tag is a group whose Circuit is used for the
        ' picture.
        Dim _c As BaseCircuit = cnode.Tag.Circuit
        Dim _b As Bitmap = Nothing
        Dim resourceName As String = ""
        If _c IsNot Nothing Then
            Dim _cc As BaseCircuit = _c
            If _c.Parent IsNot Nothing Then
                _cc = _c.Parent
            End If
            ' The type is taken from the parent circuit when there is one, so a child circuit
            ' shows its parent's diagram.
            Select Case _cc.Type
                ' These types leave resourceName empty, so the lookup below finds no resource and
                ' the picture is cleared.
                Case tpdxEnums.CircuitType.H_BoilerCHP2Port
                Case tpdxEnums.CircuitType.C_Abs
                Case tpdxEnums.CircuitType.H_NPOBoiler
                Case tpdxEnums.CircuitType.C_OneChiller
                    resourceName = "cool_circ"
                Case tpdxEnums.CircuitType.HDC_CHP
                    resourceName = "trigen_c"
                Case tpdxEnums.CircuitType.HC_HP, tpdxEnums.CircuitType.HC_NPOASHP
                    resourceName = "circ_ashp"
                Case tpdxEnums.CircuitType.HC_GSHP
                    resourceName = "circ_gshp"
                Case tpdxEnums.CircuitType.HC_HPCoolTower
                    resourceName = "circ_hpct"
                Case tpdxEnums.CircuitType.HC_HPDryCooler
                    resourceName = "circ_hpdc"
                Case tpdxEnums.CircuitType.HC_HPSlinky
                    resourceName = "circ_hpslinky"
                Case tpdxEnums.CircuitType.C_NPOWSChiller, tpdxEnums.CircuitType.C_NPOWSEconomiser
                    resourceName = "coolcirc_wschillertower"
                Case Else
                    ' Do not handle any other circuit types here as we don't want an image or a control to edit it in
            End Select
        Else
            pgCircuit.SelectedObject = Nothing
        End If

        Try
            ' The manifest name is the class namespace plus the file name. For example,
            ' C_OneChiller gives "<namespace>.cool_circ.png". GetManifestResourceStream returns
            ' Nothing for a name with no resource, which leaves _b as Nothing.
            resourceName = Me.GetType().Namespace + "." + resourceName + ".png"
            Dim imgfile As Stream = Me.GetType().Assembly.GetManifestResourceStream(resourceName)
            If imgfile IsNot Nothing Then
                _b = New Bitmap(imgfile)
            End If
        Catch ex As Exception
            ' Already reported this kind of error at startup time, no need for redundant error being displayed
        End Try

        ' SetSystemImage and Init are called only when a diagram was loaded; otherwise the old
        ' image is removed. FitImage then sets the size mode for whichever image is showing.
        If _b IsNot Nothing Then
            circPanel.SetSystemImage(_b)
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
    ''' A right click shows the circuit context menu at the cursor, but only when the currently
    ''' selected row is a circuit row. The menu acts on the selection, not on the clicked row.
    ''' </summary>
    Private Sub tvwCircuits_NodeMouseClick(ByVal sender As Object, ByVal e As EDSL.Controls.Tree.TreeNodeAdvMouseEventArgs) Handles tvwCircuits.NodeMouseClick
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            If Not (tvwCircuits.SelectedNode Is Nothing) Then
                Dim cnode As CircuitNode = DirectCast(tvwCircuits.SelectedNode.Tag, CircuitNode)
                If cnode.IsCircuit Then
                    mnuCircuits.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' bInit stays set for the whole handler, including ExpandAllGridItems, so grid item changes
    ''' made here open no editor. Only circuits whose GroupTypes is not 0 go to the grid.
    ''' </summary>
    Private Sub tvwCircuits_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tvwCircuits.SelectionChanged
        bInit = True
        Try
            If tvwCircuits.SelectedNodes.Count > 0 Then
                Dim testNode As CircuitNode = DirectCast(tvwCircuits.SelectedNodes.Item(0).Tag, CircuitNode)
                ' Climbs only one level, which is enough because component rows sit directly under
                ' group rows.
                If Not testNode.IsGroup Then
                    testNode = DirectCast(testNode.Parent, CircuitNode)
                End If
                Dim testCircuit As BaseCircuit = testNode.Tag.Circuit
                ' Circuits whose GroupTypes is 0 clear the grid instead of being shown.
                If testCircuit.GroupTypes <> 0 Then
                    pgCircuit.SelectedObject = testCircuit
                Else
                    pgCircuit.SelectedObject = Nothing
                End If
            End If
        Catch ex As Exception
            ' Already reported this kind of error at startup time, no need for redundant error being displayed
        End Try
        UpdateImage()
        pgCircuit.ExpandAllGridItems()
        bInit = False
    End Sub


    ''' <summary>
    ''' Deletes the selected circuits or unassigns the selected components, then rebuilds both
    ''' trees. It works in three passes over the same selection: lock checks, the VRF cleanup for
    ''' the Systems client, and then the removals.
    ''' </summary>
    Private Sub RemoveSystems()
        Dim nodelist As ReadOnlyCollection(Of TreeNodeAdv) = tvwCircuits.SelectedNodes

        ' If any selected row belongs to a locked circuit, the method returns before any pass
        ' changes the project.
        For Each node As TreeNodeAdv In nodelist
            Dim cnode As CircuitNode = DirectCast(node.Tag, CircuitNode)
            If Not cnode.IsGroup Then
                cnode = DirectCast(cnode.Parent, CircuitNode)
            End If
            If (DirectCast(cnode.Tag, BaseGroup)).Circuit.Locked Then
                MsgBox(tpdxGlobals.RM.GetString("STR_CannotDeleteCircuitsAssociatedWithASHRAESystems"))
                Return
            End If
        Next

        ' In the Systems client, VRF member cooling coils still pointing at a removed group are
        ' detached here too, since they never appear as rows.
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.Systems Then
            For Each node As TreeNodeAdv In nodelist
                Dim cnode As CircuitNode = DirectCast(node.Tag, CircuitNode)

                If Not cnode.IsGroup Then
                    cnode = DirectCast(cnode.Parent, CircuitNode)
                End If

                Dim grp As BaseGroup = DirectCast(cnode.Tag, BaseGroup)
                ' Runs backwards by index over the systems but removes none of them; it only
                ' clears matching coil references.
                For sys As Integer = TheProject.Systems.Count - 1 To 0 Step -1
                    Dim S As HVACSystem = TheProject.Systems.Item(sys)
                    Select Case S.Type
                        Case tpdxEnums.SystemType.sysVRF
                            Dim j As sysVRF = DirectCast(S, sysVRF)
                            For Each mem As sysVRFMember In j.Members
                                If mem.CoolingCoil.CoolGroup Is grp Then
                                    mem.CoolingCoil.CoolGroup = Nothing
                                End If
                            Next
                        Case tpdxEnums.SystemType.sysVRFMechVent
                            Dim j As sysVRFMechVent = DirectCast(S, sysVRFMechVent)
                            For Each mem As sysVRFMechVentMember In j.Members
                                If mem.CoolingCoil.CoolGroup Is grp Then
                                    mem.CoolingCoil.CoolGroup = Nothing
                                End If
                            Next
                        Case Else
                    End Select
                Next
            Next
        End If

        ' Refrigerant rows are ignored, so neither refrigerant groups nor DX assignments can be
        ' deleted here.
        For Each node As TreeNodeAdv In nodelist

            Dim cnode As CircuitNode = DirectCast(node.Tag, CircuitNode)
            If Not cnode.IsRefrigerant Then
                If cnode.IsGroup Then
                    Dim grp As BaseGroup = DirectCast(cnode.Tag, BaseGroup)
                    Dim circ As BaseCircuit = grp.Circuit
                    ' Only top-level circuits are deleted; a group whose circuit has a parent is
                    ' left unchanged. Each component under the row is unassigned first, and
                    ' failures on individual rows are ignored.
                    If circ.Parent Is Nothing Then
                        For Each n As Node In cnode.Nodes
                            Try
                                If DirectCast(n.Tag, compBase).ComponentType = tpdxEnums.ComponentType.ChilledBeam Then
                                    DirectCast(n.Tag, compChilledBeam).CoolGroup = Nothing
                                Else
                                    Dim cc As compCoolCoil = DirectCast(n.Tag, compCoolCoil)
                                    cc.CoolGroup = Nothing
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                        ' The circuit is cleared in every case, but its group and the circuit
                        ' itself are removed from the plantroom only when it has not been
                        ' exported.
                        circ.Clear()
                        If Not circ.AlreadyExported Then
                            TheProject.Plantroom.CoolGroups.Remove(DirectCast(grp, CoolGroup))
                            TheProject.Plantroom.Circuits.Remove(circ)
                        End If
                    End If
                Else
                    ' A selected component row is only unassigned; its group and circuit stay.
                    Dim cc As compBase = DirectCast(cnode.Tag, compBase)
                    Try
                        If cc.ComponentType = tpdxEnums.ComponentType.ChilledBeam Then
                            DirectCast(cc, compChilledBeam).CoolGroup = Nothing
                        Else
                            Dim ccc As compCoolCoil = DirectCast(cc, compCoolCoil)
                            ccc.CoolGroup = Nothing
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Next

        ' The rebuild moves unassigned components back to the component tree and drops rows for
        ' deleted circuits.
        InitTrees()

    End Sub

    Private Sub tvwCircuits_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwCircuits.KeyDown
        ' Delete in the circuit tree runs the same removal as the remove buttons.
        If e.KeyCode = Keys.Delete Then
            RemoveSystems()
        End If
    End Sub

    Public Sub New()
        ' The UI culture is set before InitializeComponent so that the designer's resources and
        ' the label strings below load in the chosen language.
        System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(tpdxGlobals.OurLanguage)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        grpComponents.Text = tpdxGlobals.RM.GetString("LBL_UnassignedComponents")
        tvwComponents.Text = tpdxGlobals.RM.GetString("LBL_UnassignedZones")
        tcComps.Header = tpdxGlobals.RM.GetString("LBL_Components")
        tcCompDetails.Header = tpdxGlobals.RM.GetString("LBL_Details")
        btnExpandComps.Text = tpdxGlobals.RM.GetString("LBL_Expand")
        btnCollapseComps.Text = tpdxGlobals.RM.GetString("LBL_Collapse")
        btnRefreshComps.Text = tpdxGlobals.RM.GetString("LBL_Refresh")
        grpCircuits.Text = tpdxGlobals.RM.GetString("LBL_CoolingCircuits")
        ToolStripDropDownButton1.Text = tpdxGlobals.RM.GetString("LBL_AddCoolingCircuit")
        btnRemCirc.ToolTipText = tpdxGlobals.RM.GetString("LBL_RemoveCoolingCircuit")
        btnCircExpand.ToolTipText = tpdxGlobals.RM.GetString("LBL_Expand")
        btnCircCollapse.ToolTipText = tpdxGlobals.RM.GetString("LBL_Collapse")
        btnCircRefresh.ToolTipText = tpdxGlobals.RM.GetString("LBL_Refresh")
        tvwCircuits.Text = tpdxGlobals.RM.GetString("LBL_Systems")
        tcCircName.Header = tpdxGlobals.RM.GetString("LBL_CircuitName")
        tcDetails.Header = tpdxGlobals.RM.GetString("LBL_Details")
        btnRemoveSystem.Text = tpdxGlobals.RM.GetString("LBL_Remove")

        ' The LCUKBR setting only changes the label of the single-chiller menu item.
        If tpdxMisc.LCUKBR Then
            SingleChillerToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_SingleCS")
        Else
            SingleChillerToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_SingleChiller")
        End If
    End Sub

    ''' <summary>
    ''' Both models are field initialisers, so they exist before the constructor body runs and
    ''' before InitTrees fills them.
    ''' </summary>
    Private componentModel As New TreeModel
    Private circuitModel As New TreeModel

    ''' <summary>
    ''' Sorts only the top-level system rows of the component tree by Text. Columns 0 and 1 both use
    ''' Text, then the column's SortOrder is toggled so that the next click reverses the order.
    ''' </summary>
    Private Sub tvwComponents_ColumnClicked(ByVal sender As Object, ByVal e As TreeColumnEventArgs) Handles tvwComponents.ColumnClicked
        Try

            Dim tv As TreeViewAdv = DirectCast(sender, TreeViewAdv)
            Dim model As TreeModel = DirectCast(tv.Model, TreeModel)
            ' Don't think that we can sort on hidden columns...

            Dim ord As IOrderedEnumerable(Of Node) = Nothing
            ' None and Ascending both lead to an ascending sort. InitTrees resets every column to
            ' None, so the first click after a rebuild always sorts ascending.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0
                            ' For any other column index ord stays Nothing, the loop below throws,
                            ' and the catch leaves both the order and the column's SortOrder
                            ' unchanged.
                            ord = model.Nodes.OrderBy(Function(ByVal x) (x.Text), New NaturalStringComparer())
                        Case 1
                            ord = model.Nodes.OrderBy(Function(ByVal x) (x.Text), New NaturalStringComparer())
                        Case Else
                    End Select
                Case Else
                    Select Case e.Column.Index
                        Case 0
                            ord = model.Nodes.OrderByDescending(Function(ByVal x) (x.Text), New NaturalStringComparer())
                        Case 1
                            ord = model.Nodes.OrderByDescending(Function(ByVal x) (x.Text), New NaturalStringComparer())
                        Case Else
                    End Select
            End Select

            ' OrderBy buffers the whole source when enumeration starts, so removing and re-adding
            ' nodes inside the loop doesn't disturb it. For example, rows B, A, C become B, C, A,
            ' then C, A, B, then A, B, C.
            For Each n As Node In ord
                model.Nodes.Remove(n)
                model.Nodes.Add(n)
            Next

            ' The new SortOrder is the reverse of the direction just applied.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case Else
                    e.Column.SortOrder = SortOrder.Ascending
            End Select

            tv.Update()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same sort-and-toggle scheme as the component tree, applied to the top-level circuit rows.
    ''' </summary>
    Private Sub tvwCircuits_ColumnClicked(ByVal sender As Object, ByVal e As TreeColumnEventArgs) Handles tvwCircuits.ColumnClicked
        Try
            Dim tv As TreeViewAdv = DirectCast(sender, TreeViewAdv)
            Dim model As TreeModel = DirectCast(tv.Model, TreeModel)
            ' Don't think that we can sort on hidden columns...

            Dim ord As IOrderedEnumerable(Of Node) = Nothing
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0
                            ' Column 0 sorts by CircuitNode.Name and column 1 by Details; every
                            ' top-level row must be a CircuitNode for the cast to succeed.
                            ord = model.Nodes.OrderBy(Function(ByVal x) (DirectCast(x, CircuitNode).Name), New NaturalStringComparer())
                        Case 1
                            ord = model.Nodes.OrderBy(Function(ByVal x) (DirectCast(x, CircuitNode).Details), New NaturalStringComparer())
                        Case Else
                    End Select
                Case Else
                    Select Case e.Column.Index
                        Case 0
                            ord = model.Nodes.OrderByDescending(Function(ByVal x) (DirectCast(x, CircuitNode).Name), New NaturalStringComparer())
                        Case 1
                            ord = model.Nodes.OrderByDescending(Function(ByVal x) (DirectCast(x, CircuitNode).Details), New NaturalStringComparer())
                        Case Else
                    End Select
            End Select

            For Each n As CircuitNode In ord
                model.Nodes.Remove(n)
                model.Nodes.Add(n)
            Next

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case Else
                    e.Column.SortOrder = SortOrder.Ascending
            End Select

            tv.Update()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the circuit to the plantroom. When LCUKBR is True it also points every profile of each
    ''' chiller in the circuit at a grid-supplied electricity fuel source.
    ''' </summary>
    Private Sub NewCircuit(ByVal newCirc As BaseCircuit)

        TheProject.Plantroom.Circuits.Add(newCirc)

        If tpdxMisc.LCUKBR Then ' The FuelSource associated with Chiller is grid electrified

            '-------------------------------------------------------------------
            ' This might be better done with a setting on the chiller component profile object   

            For Each comp As compBase In newCirc.Components
                ' For each chiller component found, the plantroom's first grid-electricity fuel
                ' source is reused; one is created and added only when none exists. Later chillers
                ' in the same circuit then find the one just added.
                If comp.ComponentType = tpdxEnums.ComponentType.Chiller Then
                    Dim chillerProfile As compChiller = DirectCast(comp, compChiller)
                    Dim electricityFuelSource As IFuelSource = Nothing
                    For Each fs As IFuelSource In TheProject.Plantroom.FuelSources
                        If fs.Type = tpdxEnums.FuelType.GridSuppliedElectricity Then
                            electricityFuelSource = fs
                            Exit For
                        End If
                    Next
                    If electricityFuelSource Is Nothing Then
                        electricityFuelSource = New FuelSourceDefaults(tpdxEnums.FuelType.GridSuppliedElectricity)
                        TheProject.Plantroom.FuelSources.Add(electricityFuelSource)
                    End If
                    ' Every profile of the chiller gets the same fuel source object.
                    For Each cp As compChillerProfile In chillerProfile.ChillerProfiles
                        cp.FuelSource = electricityFuelSource
                    Next
                End If
            Next
            '-------------------------------------------------------------------

        End If

    End Sub

    ''' <summary>
    ''' Creates a fresh CoolGroup with a single-chiller circuit around it, registers it through
    ''' NewCircuit, and rebuilds the trees so the new empty circuit row appears.
    ''' </summary>
    Private Sub SingleChillerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SingleChillerToolStripMenuItem1.Click
        NewCircuit(New ccircOneChiller(TheProject.Plantroom, New CoolGroup(TheProject.Plantroom)))
        InitTrees()
    End Sub

    ''' <summary>
    ''' Returns the distinct cool groups under the selected rows, climbing from any row to its
    ''' group. As a side effect, it clears each group's top-level circuit and removes it from the
    ''' plantroom.
    ''' </summary>
    Private Function GetGroups() As Collection(Of BaseGroup)

        Dim grps As New Collection(Of BaseGroup)

        For Each node As TreeNodeAdv In tvwCircuits.SelectedNodes
            Dim cnode As CircuitNode = DirectCast(node.Tag, CircuitNode)
            While Not cnode.IsGroup
                cnode = DirectCast(cnode.Parent, CircuitNode)
            End While
            Dim grp As CoolGroup = DirectCast(cnode.Tag, CoolGroup)
            ' Contains stops a group from being processed twice when several of its rows are
            ' selected.
            If Not grps.Contains(grp) Then
                Dim circ As BaseCircuit = grp.Circuit
                ' A child circuit is replaced by its parent, so the whole parent circuit is
                ' cleared and removed.
                If circ.Parent IsNot Nothing Then
                    circ = circ.Parent
                End If
                circ.Clear()
                TheProject.Plantroom.Circuits.Remove(circ)
                grps.Add(grp)
            End If
        Next

        Return grps
    End Function

    ''' <summary>
    ''' Replaces the circuits of the selected groups with single-chiller circuits that keep the same
    ''' groups. Unlike the menu handler above, it adds the circuits directly rather than through
    ''' NewCircuit, so the LCUKBR fuel source step does not run.
    ''' </summary>
    Private Sub SingleChillerToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        For Each grp As CoolGroup In GetGroups()
            ' GetGroups has already cleared and removed the old circuits; RemoveCircuit only
            ' removes them again if they are still present and not exported.
            RemoveCircuit(grp.Circuit)
            Dim newCirc As New ccircOneChiller(TheProject.Plantroom, grp)
            TheProject.Plantroom.Circuits.Add(newCirc)
        Next

        InitTrees()

    End Sub

    ''' <summary>
    ''' Removes the top-level circuit from the plantroom. It uses the parent when there is one,
    ''' ignores Nothing, and leaves exported circuits in place.
    ''' </summary>
    Private Sub RemoveCircuit(ByVal _circ As BaseCircuit)
        If _circ IsNot Nothing Then
            If _circ.Parent IsNot Nothing Then
                _circ = _circ.Parent
            End If
            If Not _circ.AlreadyExported Then
                TheProject.Plantroom.Circuits.Remove(_circ)
            End If
        End If
    End Sub

    Private Sub circPanel_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles circPanel.SizeChanged
        FitImage()
    End Sub

    ''' <summary>
    ''' Zooms when the image is larger than the panel in either dimension, and centres it otherwise.
    ''' For example, a 400x300 panel with a 500x200 image uses Zoom, while a 600x400 panel uses
    ''' CenterImage. With no image the mode is left unchanged.
    ''' </summary>
    Private Sub FitImage()
        If circPanel.Image IsNot Nothing Then
            If circPanel.Size.Width < (circPanel.Image.Size.Width) OrElse circPanel.Size.Height < (circPanel.Image.Size.Height) Then
                circPanel.SizeMode = PictureBoxSizeMode.Zoom
            Else
                circPanel.SizeMode = PictureBoxSizeMode.CenterImage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Guard flag set True while the code itself changes the tree selection or the grid's selected
    ''' object, so pgCircuit_SelectedGridItemChanged opens no dialogs during those changes.
    ''' </summary>
    Private bInit As Boolean = False
    Private Sub pgCircuit_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgCircuit.SelectedGridItemChanged
        If bInit = False Then
            ' The null-conditional gives Nothing for an empty value, so the type test fails
            ' instead of throwing. The test matches the exact type, not derived types.
            If pgCircuit.SelectedGridItem.Value?.GetType() Is GetType(compChiller.ChillerProfilesObject) Then
                ' Project and profiles are read late-bound from the grid value. The dialog is
                ' modal and is disposed as soon as it closes.
                Dim f As New frmChillerProfileEditor(pgCircuit.SelectedGridItem.Value.Project,
                                                     pgCircuit.SelectedGridItem.Value.profiles)
                f.ShowDialog()
                f.Dispose()
            End If
            If pgCircuit.SelectedGridItem.Value?.GetType() Is GetType(compAbsChiller.AbsChillerProfilesObject) Then
                Dim fe As New frmChillerEditor(pgCircuit.SelectedGridItem.Value.profiles)
                fe.ShowDialog()
                fe.Dispose()
            End If
        End If
    End Sub
End Class
