' Lets the user attach heating coils and radiators from the project's HVAC systems to heating or
' refrigerant circuits, using two trees backed by componentModel and circuitModel. InitTrees
' rebuilds both trees from project data: a coil or radiator with no usable group goes under its
' system node on the left, and one whose group has a circuit goes under that group's node on the
' right. Drag handlers move nodes between the trees and set or clear the group references on the
' component objects, and the toolbar, Delete key and remove button all use RemoveSystems, which
' ends with a rebuild. The add menu creates circuits through NewCircuit, while the set-as menu
' replaces the circuits of the selected groups through GetGroups and SetCircuit. bInit and
' dragSource are shared across handlers, and ValidatePage re-runs Initialise before checking
' assignments and plant values.
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports System.Globalization
Imports System.Threading

Public Class pnlStageHeatCircs : Inherits pnlBase

    ''' <summary>
    ''' Backs tvwComponents. Its top-level entries are plain Node objects tagged with an HVACSystem,
    ''' and their children are CircuitNodes tagged with an unassigned coil or radiator. InitTrees
    ''' rebuilds it, and tvwZones_DragDrop adds system nodes to it when needed.
    ''' </summary>
    Private componentModel As New TreeModel
    ''' <summary>
    ''' Backs tvwCircuits. Its top-level entries are CircuitNodes tagged with a BaseGroup, never
    ''' with the circuit itself, and their children are CircuitNodes tagged with the assigned
    ''' components. DragDrop, RemoveSystems, GetGroups and SetCircuit all read the group back from
    ''' that Tag.
    ''' </summary>
    Private circuitModel As New TreeModel
    ''' <summary>
    ''' Set by each ItemDrag handler just before DoDragDrop and never reset. tvwSystems_DragDrop
    ''' reads it to choose between GetNodesFromRight and GetNodesFromLeft, and tvwZones_DragEnter
    ''' only accepts a drop when it equals tvwCircuits.
    ''' </summary>
    Private dragSource As TreeViewAdv
    ''' <summary>
    ''' Raised around programmatic selection changes and for the whole of
    ''' tvwCircuits_SelectionChanged. While it is raised, pgCircuit_SelectedGridItemChanged returns
    ''' at once, so refilling the property grid cannot pop up the boiler or CHP editor dialogs.
    ''' </summary>
    Dim bInit As Boolean = False
    Dim rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Public Sub New()

    ' set the current culture
    Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(tpdxGlobals.OurLanguage())

        ' This call is required by the designer.
        InitializeComponent()

        ' Labels are assigned after InitializeComponent so they overwrite the designer text.
        ' GetString called without a culture uses the thread's CurrentUICulture, set just above,
        ' so every label follows tpdxGlobals.OurLanguage().
        grpComponents.Text = rm.GetString("LBL_UnassignedComponents")
        tvwComponents.Text = rm.GetString("LBL_UnassignedZones")
        tcComps.Header = rm.GetString("LBL_Components")
        tcCompDetails.Header = rm.GetString("LBL_Details")
        btnExpandComps.Text = rm.GetString("LBL_Expand")
        btnCollapseComps.Text = rm.GetString("LBL_Collapse")
        btnRefreshComps.Text = rm.GetString("LBL_Refresh")

        ' These entries belong to the add-circuit drop-down, whose Click handlers call NewCircuit.
        grpCircuits.Text = rm.GetString("LBL_HeatingCircuits")
        ToolStripDropDownButton1.Text = rm.GetString("LBL_AddHeatingCircuit")
        WaterCircuitsToolStripMenuItem.Text = rm.GetString("LBL_HotWaterCircuits")
        SingleBoilerToolStripMenuItem1.Text = rm.GetString("LBL_BasicHeatingCircuit")
        CombinationCircuitsGoHereToolStripMenuItem.Text = rm.GetString("LBL_BoilerHeatingDHWWithTank")
        BoilerHeatingDHWSHWWithTankToolStripMenuItem.Text = rm.GetString("LBL_BoilerHeatingDHWSHWWithTank")
        BoilerHeatingDHWSHWWithTwoTanksToolStripMenuItem.Text = rm.GetString("LBL_BoilerHeatingDHWSHWWithTwoTanks")
        CHPHeatingDHWBackupBoilersToolStripMenuItem.Text = rm.GetString("LBL_CHPHeatingDHWBackupBoilers")
        TriGenerationToolStripMenuItem.Text = rm.GetString("LBL_TriGeneration")
        RefrigerantCircuitsToolStripMenuItem.Text = rm.GetString("LBL_RefrigerantCircuits")
        BasicRefrigerantCircuitToolStripMenuItem.Text = rm.GetString("LBL_AirSourceHeatPump")
        HeatPumpCoolingTowersToolStripMenuItem.Text = rm.GetString("LBL_HeatPumpCoolingTowers")
        HeatPumpDryCoolersToolStripMenuItem.Text = rm.GetString("LBL_HeatPumpDryCoolers")
        GroundSourceHeatPumpToolStripMenuItem.Text = rm.GetString("LBL_HeatPumpWithVerticalBoreholes")
        HeatPumpSlinkyCoilToolStripMenuItem.Text = rm.GetString("LBL_HeatPumpSlinkyCoil")

        btnRemCirc.ToolTipText = rm.GetString("LBL_RemoveHeatingCircuit")
        btnCircExpand.ToolTipText = rm.GetString("LBL_Expand")
        btnCircCollapse.ToolTipText = rm.GetString("LBL_Collapse")
        btnCircRefresh.ToolTipText = rm.GetString("LBL_Refresh")

        tvwCircuits.Text = rm.GetString("LBL_Systems")
        tcCircName.Header = rm.GetString("LBL_CircuitName")
        tcDetails.Header = rm.GetString("LBL_Details")

        ' These entries are the set-as counterparts of the add-menu items, with the same label
        ' keys. Their handlers call SetCircuit on the selected groups instead of creating a new
        ' group.
        AddCircuitToolStripMenuItem.Text = rm.GetString("LBL_SetAs")
        HeatingCircuitsToolStripMenuItem.Text = rm.GetString("LBL_HeatingCircuits")
        SingleBoilerToolStripMenuItem.Text = rm.GetString("LBL_BasicHeatingCircuit")
        CombinationCircuitsGoHereToolStripMenuItem1.Text = rm.GetString("LBL_BoilerHeatingDHWWithTank")
        BoilerHeatingDHWSHWWithTankToolStripMenuItem1.Text = rm.GetString("LBL_BoilerHeatingDHWSHWWithTank")
        BoilerHeatingDHWWithTankToolStripMenuItem.Text = rm.GetString("LBL_BoilerHeatingDHWSHWWithTwoTanks")
        CHPHeatingDHWBackupBoilersToolStripMenuItem1.Text = rm.GetString("LBL_CHPHeatingDHWBackupBoilers")
        TriGenerationToolStripMenuItem1.Text = rm.GetString("LBL_TriGeneration")
        RefrigerantCircuitsToolStripMenuItem1.Text = rm.GetString("LBL_RefrigerantCircuits")
        BasicRefrigerantCircuitToolStripMenuItem1.Text = rm.GetString("LBL_AirSourceHeatPump")
        HeatPumpCoolingTowersToolStripMenuItem1.Text = rm.GetString("LBL_HeatPumpCoolingTowers")
        HeatPumpDryCoolersToolStripMenuItem1.Text = rm.GetString("LBL_HeatPumpDryCoolers")
        GroundSourceHeatPumpToolStripMenuItem1.Text = rm.GetString("LBL_HeatPumpWithVerticalBoreholes")
        HeatPumpSlinkyToolStripMenuItem.Text = rm.GetString("LBL_HeatPumpSlinkyCoil")


        btnRemoveSystem.Text = rm.GetString("LBL_Remove")
    End Sub

    ''' <summary>
    ''' Called when the page is shown and again by ValidatePage, so it must stay safe to repeat.
    ''' PurgeBadData runs before InitTrees so that the trees are built from the project as it stands
    ''' afterwards. The function always returns True.
    ''' </summary>
    Public Overrides Function Initialise() As Boolean

        'For UKBR Studio, remove options that are not suitable
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            'remove some options from set-as menus
            WaterCircuitsToolStripMenuItem.Visible = False
            ' This first block hides entries in the add-circuit drop-down.
            ToolStripSeparator2.Visible = False
            ToolStripSeparator3.Visible = False
            RefrigerantCircuitsToolStripMenuItem.Visible = False
            ToolStripSeparator4.Visible = False
            BasicRefrigerantCircuitToolStripMenuItem.Visible = False
            HeatPumpCoolingTowersToolStripMenuItem.Visible = False
            HeatPumpDryCoolersToolStripMenuItem.Visible = False
            GroundSourceHeatPumpToolStripMenuItem.Visible = False

            ' This block hides entries in the set-as menu. SetContextItems sets these visibilities
            ' again on every selection change, so, for example, the basic and ground-source
            ' refrigerant entries reappear when a refrigerant circuit is selected.
            HeatingCircuitsToolStripMenuItem.Visible = False
            ToolStripSeparator1.Visible = False
            ToolStripSeparator5.Visible = False
            RefrigerantCircuitsToolStripMenuItem1.Visible = False
            ToolStripSeparator6.Visible = False
            BasicRefrigerantCircuitToolStripMenuItem1.Visible = False
            HeatPumpCoolingTowersToolStripMenuItem1.Visible = False
            HeatPumpDryCoolersToolStripMenuItem1.Visible = False
            GroundSourceHeatPumpToolStripMenuItem1.Visible = False
            HeatPumpSlinkyCoilToolStripMenuItem.Visible = False
        End If

        tpdxGlobals.TheProject.PurgeBadData()
        InitTrees()

        ' A circuit is picked only when nothing is selected yet, so repeated calls keep the user's
        ' choice. With three circuit nodes the first one is chosen. If the tree is empty, nothing
        ' is selected.
        If tvwCircuits.SelectedNode Is Nothing Then
            bInit = True
            If tvwCircuits.Root.Children.Count > 0 Then tvwCircuits.SelectedNode = tvwCircuits.Root.Children(0)
            bInit = False
        End If

        ' The shared active grid is pointed at this page's property grid.
        tpdxGlobals.ActiveGrid = pgCircuit

        Return True
    End Function

    ''' <summary>
    ''' Both models are cleared first, so this method replaces the whole view rather than merging
    ''' into it, and it is safe to call after any change to group references. Circuit nodes are
    ''' built first so that AddComp can find them in htbl when it places components.
    ''' </summary>
    Private Sub InitTrees()

        componentModel.Nodes.Clear()
        circuitModel.Nodes.Clear()

        ' Maps each group object to its circuit node. Dictionary.Add throws on a duplicate key, so
        ' a group listed twice in HeatGroups or RefrigerantGroups would stop the rebuild with an
        ' ArgumentException.
        Dim htbl As New Dictionary(Of BaseGroup, CircuitNode)
        ' Groups without a circuit are collected here and removed only after both loops finish,
        ' because removing from a collection while a For Each walks it invalidates the enumerator.
        Dim glst As New ObjectModel.Collection(Of BaseGroup)

        For Each hg As HeatGroup In TheProject.Plantroom.HeatGroups
            If hg.Circuit Is Nothing Then
                glst.Add(hg)
            Else
                Dim cNode As New CircuitNode(hg.Circuit.Name, False, True, False)
                cNode.Image = imgs.Images("heatcirc")
                ' The Tag holds the group, and Details shows the circuit's TypeStr next to the
                ' circuit name.
                cNode.Tag = hg
                cNode.Details = hg.Circuit.TypeStr
                htbl.Add(hg, cNode)
                circuitModel.Nodes.Add(cNode)
            End If
        Next

        For Each rg As RefGroup In TheProject.Plantroom.RefrigerantGroups
            ' Cooling-only refrigerant groups are skipped entirely. They get no node, and they are
            ' not purged even when they have no circuit.
            If rg.CoolingOnly = False Then
                If rg.Circuit Is Nothing Then
                    glst.Add(rg)
                Else
                    Dim cNode As New CircuitNode(rg.Circuit.Name, False, True, True)
                    cNode.Image = imgs.Images("refcirc")
                    cNode.Tag = rg
                    cNode.Details = rg.Circuit.TypeStr
                    htbl.Add(rg, cNode)
                    circuitModel.Nodes.Add(cNode)
                End If
            End If
        Next

        ' Walks backwards over the collected groups. The exact GetType comparison means only
        ' objects whose runtime type is exactly HeatGroup or RefGroup are removed from their
        ' lists.
        For i = glst.Count - 1 To 0 Step -1
            If glst.Item(i).GetType() Is GetType(HeatGroup) Then
                TheProject.Plantroom.HeatGroups.Remove(glst.Item(i))
            End If
            If glst.Item(i).GetType() Is GetType(RefGroup) Then
                TheProject.Plantroom.RefrigerantGroups.Remove(glst.Item(i))
            End If
        Next

        'Model components in systems and lists of members, reflecting assigned zones
        For Each _sys As HVACSystem In TheProject.Systems
            ' Systems with no zones are skipped, so their components never appear in either tree.
            If _sys.Zones.Count = 0 Then Continue For
            Dim sysnode As New Node
            ' A system named AHU-1 whose TypeStr is VAV shows as "AHU-1 [VAV]".
            sysnode.Text = _sys.Name & " [" & _sys.TypeStr & "]"
            sysnode.Image = imgs.Images("system")
            sysnode.Tag = _sys
            ' System-level components are passed without a member, so their Details is just the
            ' system name. Member components below pass the member so the zone name can be added.
            For Each c As compBase In _sys.Components
                AddComp(c, _sys, sysnode, htbl)
            Next

            For Each m As HVACSystemMember In _sys.Members
                For Each c As compBase In m.Components
                    AddComp(c, _sys, sysnode, htbl, m)
                Next
            Next
            ' A system node is kept only if at least one component stayed unassigned. A system
            ' whose coils all sit on circuits therefore disappears from the left tree.
            If sysnode.Nodes.Count > 0 Then
                componentModel.Nodes.Add(sysnode)
            End If
        Next

        ' Models are assigned only after they are fully built, and both trees are then expanded.
        tvwComponents.Model = componentModel
        tvwComponents.ExpandAll()
        tvwCircuits.Model = circuitModel
        tvwCircuits.ExpandAll()

    End Sub

    ''' <summary>
    ''' Only HeatCoil and Radiator components get a node, and every other type returns early. The
    ''' method works out the display text, image key, target group and refrigerant flag. It then
    ''' puts the node under that group's circuit node if grps has it, and otherwise under the system
    ''' node, which marks the component as unassigned.
    ''' </summary>
    Private Sub AddComp(_comp As compBase, _system As HVACSystem, _sysnode As Node, grps As Dictionary(Of BaseGroup, CircuitNode), Optional _member As HVACSystemMember = Nothing)
        Dim cl As compHeatCoil = Nothing
        Dim cr As compZoneHeating = Nothing
        Dim _text As String = ""
        Dim _image As String = ""
        Dim _group As BaseGroup = Nothing
        Dim bRef As Boolean = False

        Select Case _comp.ComponentType
            Case tpdxEnums.ComponentType.HeatCoil
                cl = _comp
                _text = cl.Name
                _image = "heatcoil"
                _group = cl.HeatingGroup
                'if has a fuel or electric group, it's a domestic water heater, not a system component
                If cl.FuelGroup IsNot Nothing Or cl.ElecGroup IsNot Nothing Then Exit Sub 'handle elsewhere
                ' Pre-heat coils are handled before the general DX rule, and disabled ones are not
                ' listed. The GoTo skips the VRF test below. So a pre-heat coil uses its
                ' refrigerant group only on baseline 2 or 4 systems outside UKBRStudio, and on any
                ' other system it keeps its heating group.
                If _comp.GetType() Is GetType(compPreHeat) Then
                    Dim cf As compPreHeat = _comp
                    If cf.Enabled = False Then Exit Sub
                    If (tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio) And (_system.Type = tpdxEnums.SystemType.sysBaseline2 Or _system.Type = tpdxEnums.SystemType.sysBaseline4) Then
                        _image = "dx"
                        _group = cf.RefrigerantGroup
                        bRef = True
                    End If
                    GoTo lbl_MakeNode
                End If
                ' Outside UKBRStudio, a coil on a VRF or baseline 2/4 system is placed by its
                ' RefrigerantGroup instead of its HeatingGroup. For example, a coil with
                ' HeatingGroup G1 and RefrigerantGroup R1 on a sysVRF system ends up under R1's
                ' node and is flagged as refrigerant.
                If ((tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio) And (_system.Type = tpdxEnums.SystemType.sysVRF Or
            _system.Type = tpdxEnums.SystemType.sysVRFMechVent Or
            _system.Type = tpdxEnums.SystemType.sysVRFGrpMechVent Or
            _system.Type = tpdxEnums.SystemType.sysBaseline2 Or
            _system.Type = tpdxEnums.SystemType.sysBaseline4)) Then
                    _image = "dx"
                    _group = cl.RefrigerantGroup
                    bRef = True
                End If
            Case tpdxEnums.ComponentType.Radiator
                cr = _comp
                _text = cr.Name
                _image = "rad"
                _group = cr.Group
                'If it is of type fuel, then it is a space heater and does not belong in this list
                If Not _group Is Nothing Then
                    If _group.Type = tpdxEnums.GroupType.Fuel Then
                        Exit Sub
                    End If
                End If
            ' Any other component type is not listed in either tree.
            Case Else
                Exit Sub
        End Select

' The refrigerant flag given to the node is what the drag handlers later use to decide between
' RefrigerantGroup and HeatingGroup.
lbl_MakeNode:
        Dim _node As CircuitNode
        _node = New CircuitNode(_text, False, False, bRef)
        ' A member component shows "System, Zone", such as "AHU-1, Office 2". A system-level
        ' component shows only the system name.
        If _member IsNot Nothing Then
            _node.Details = _system.Name & ", " & _member.Zone.Name
        Else
            _node.Details = _system.Name
        End If
        _node.Tag = _comp
        _node.Image = imgs.Images(_image)
        ' A component without a group goes under its system node, so it appears in the left tree
        ' as unassigned.
        If _group Is Nothing Then
            _sysnode.Nodes.Add(_node)
        Else
            ' A group present in grps has a visible circuit, so the component goes into the right
            ' tree under that circuit and not under the system node.
            If grps.ContainsKey(_group) Then
                grps(_group).Nodes.Add(_node)
            Else
                'element on a circuit not otherwise shown in this view, i.e., a DHW tank, SHW port or pre-heat
                'clear references to circuit
                'since not on a group is just a component without a circuit linking up, these don't show up again in the tvwComp tree

                Select Case _comp.ComponentType()
                    ' For a coil, both the heating and refrigerant references are cleared,
                    ' whichever one was used for placement.
                    Case tpdxEnums.ComponentType.HeatCoil  ' compHeatcoil
                        Dim cc As compHeatCoil = _comp
                        cc.HeatingGroup = Nothing
                        cc.RefrigerantGroup = Nothing
                    Case tpdxEnums.ComponentType.Radiator
                        Dim rc As compZoneHeating = _comp
                        rc.Group = Nothing
                End Select

                ' After its references are cleared, the component is still added under its system
                ' node, so it shows as unassigned from now on.
                _sysnode.Nodes.Add(_node)

            End If
        End If
    End Sub

    Private Sub btnExpandZones_Click(sender As Object, e As EventArgs) Handles btnExpandComps.Click
        tvwComponents.ExpandAll()
    End Sub

    Private Sub btnCollapseZones_Click(sender As Object, e As EventArgs) Handles btnCollapseComps.Click
        tvwComponents.CollapseAll()
    End Sub

    ''' <summary>
    ''' Refresh rebuilds both trees, because InitTrees always clears both models together. Any
    ''' expand or collapse state is lost.
    ''' </summary>
    Private Sub btnRefreshZones_Click(sender As Object, e As EventArgs) Handles btnRefreshComps.Click
        InitTrees()
    End Sub

    ''' <summary>
    ''' The toolbar remove button, the panel's remove button and the Delete key all go through
    ''' RemoveSystems.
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
    ''' dragSource must be set before DoDragDrop, because that call does not return until the drop
    ''' has finished and the drop handlers read dragSource. The payload is SelectedNodes, which is
    ''' the ReadOnlyCollection type both DragEnter handlers test for.
    ''' </summary>
    Private Sub tvwZones_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwComponents.ItemDrag
        'keep track of tvw that started drag
        dragSource = tvwComponents
        tvwComponents.DoDragDrop(tvwComponents.SelectedNodes, DragDropEffects.All)
    End Sub


    ''' <summary>
    ''' Any drag carrying a node collection is accepted, whether it started here or in the
    ''' components tree, so moving components between circuits also ends up in tvwSystems_DragDrop.
    ''' </summary>
    Private Sub tvwSystems_DragEnter(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragEnter
        If e.Data.GetDataPresent(GetType(ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))) Then e.Effect = DragDropEffects.Move Else e.Effect = DragDropEffects.None
    End Sub


    ''' <summary>
    ''' Works out the target group from the drop point, refuses drops onto or out of locked
    ''' circuits, and creates a new circuit when the drop point has no usable group. It then sets
    ''' each dragged component's group reference and moves its node under the target. Finally it
    ''' prunes system nodes that became empty on the left and selects the target group.
    ''' </summary>
    Private Sub tvwSystems_DragDrop(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragDrop
        Dim grp As BaseGroup = Nothing
        Dim bInvalid As Boolean = False
        Dim _parent As CircuitNode = Nothing

        Try
            ' The code reads TreeNodeAdv.Tag as the model node. A circuit-flagged node is replaced
            ' by its first child, and a node that is neither circuit nor group, meaning a
            ' component, is replaced by its parent. For example, dropping onto a coil under group
            ' G resolves to G's node, so grp is G.
            Dim _dst As DropPosition = tvwCircuits.DropPosition
            _parent = _dst.Node.Tag
            If _parent.IsCircuit Then _parent = _parent.Nodes(0)
            If Not _parent.IsCircuit And Not _parent.IsGroup Then _parent = _parent.Parent
            grp = _parent.Tag
            'check if circuit is locked
            If grp IsNot Nothing Then
                If grp.Circuit.Locked Then
                    Dim msg As String = rm.GetString("LBL_CannotModifyContentsOfASHRAECircuits")
                    MsgBox(msg)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            'it's invalid
            bInvalid = True
            ' Any failure in the steps above ends up here. Examples are dropping on empty space,
            ' where the drop node is Nothing, a circuit node with no children, or a group whose
            ' Circuit is Nothing. In each case bInvalid makes the code below create a new circuit.
            grp = Nothing
        End Try

        Dim nl As ObjectModel.Collection(Of Node) = Nothing

        If dragSource Is tvwCircuits Then
            'Returns the top most node, above the selected node
            nl = GetNodesFromRight(e.Data.GetData(GetType(ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))))
        Else
            're-sort the circuit nodes if we are dragging from a zone
            'we sort them into the same order as the circuit nodes
            nl = GetNodesFromLeft(e.Data.GetData(GetType(ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))))
        End If

        'screen out attempts to modify locked SA circuits
        For Each _nd In nl
            ' For left-tree nodes the parent Tag is an HVACSystem, so the BaseGroup conversion
            ' throws and the node is skipped. Only nodes already on a circuit are checked for a
            ' lock.
            Try
                Dim hg As BaseGroup = _nd.Parent.Tag
                If hg IsNot Nothing Then
                    If hg.Circuit.Locked Then
                        Dim msg As String = rm.GetString("LBL_CannotModifyContentsOfASHRAECircuits") 'I18N
                        MsgBox(msg)
                        ' Returning here happens before anything is changed. So if one dragged
                        ' node comes from a locked circuit, none of the nodes move.
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
                'must not be in circuits tree, leave it alone
            End Try
        Next

        ' The kind of the new circuit follows the first dragged node: a refrigerant node gives a
        ' RefGroup with hcHeatPump, and any other node gives a HeatGroup with hcircOneBoiler. The
        ' name is read from grp.Circuit straight after the constructor, so the code expects the
        ' circuit constructor to have linked itself to the group.
        If bInvalid Then
            'if attempting to place at top level, HAVE to create a circuit here
            Dim cn As CircuitNode = nl.First
            Dim bc As BaseCircuit
            If cn.IsRefrigerant Then
                grp = New RefGroup
                bc = New hcHeatPump(grp)
            Else
                grp = New HeatGroup
                bc = New hcircOneBoiler(grp)
            End If
            TheProject.Plantroom.Circuits.Add(bc)
            _parent = New CircuitNode(grp.Circuit.Name, False, True, cn.IsRefrigerant)
            If cn.IsRefrigerant Then
                _parent.Image = imgs.Images("refcirc")
            Else
                _parent.Image = imgs.Images("heatcirc")
            End If
            _parent.Tag = grp
            _parent.Details = grp.Circuit.TypeStr
            circuitModel.Nodes.Add(_parent)
        End If

        ' Layout of both trees is suspended while nodes are moved, then resumed afterwards.
        tvwCircuits.SuspendLayout()
        tvwComponents.SuspendLayout()

        'Remove dragged node from tvwComponents
        For Each cn As CircuitNode In nl
            Try
                Dim c As compBase = cn.Tag
                Dim _parentNode As Node = cn.Parent

                Select Case c.ComponentType
                    Case tpdxEnums.ComponentType.HeatCoil '"compHeatCoil"
                        Dim hcc As compHeatCoil = c
                        If cn.IsRefrigerant Then
                            hcc.RefrigerantGroup = grp
                        Else
                            hcc.HeatingGroup = grp
                        End If
                        _parent.Nodes.Add(cn)
                    Case tpdxEnums.ComponentType.Radiator '"compRadiator"
                        ' A radiator dropped on a refrigerant circuit is left where it was, and
                        ' its group is not changed.
                        If _parent.IsRefrigerant Then
                        Else
                            Dim rc As compZoneHeating = cn.Tag
                            rc.Group = grp
                            _parent.Nodes.Add(cn)
                        End If
                End Select

                'delete from component model if it is now empty
                If _parentNode.Nodes.Count = 0 AndAlso
                    _parentNode.GetType IsNot GetType(CircuitNode) Then
                    _parentNode.Parent.Nodes.Remove(_parentNode)
                End If

            Catch ex As Exception
            End Try
        Next

        tvwCircuits.ResumeLayout()
        tvwComponents.ResumeLayout()

        'Select group that we just added
        For Each _n As TreeNodeAdv In tvwCircuits.Root.Children
            If _n.Tag.Tag Is grp Then
                bInit = True
                tvwCircuits.SelectedNode = _n
                bInit = False
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Flattens a selection in the circuits tree into component nodes. It checks each selected
    ''' node's grandchildren, then its children, then the node itself, and keeps those that are
    ''' neither circuit nor group. Selecting a group with two coils gives those two coils. Selecting
    ''' both the group and one of its coils adds that coil twice. Every node is cast to CircuitNode,
    ''' so this only suits right-tree data.
    ''' </summary>
    Private Function GetNodesFromRight(data As ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)) As ObjectModel.Collection(Of Node)
        Dim nl As New ObjectModel.Collection(Of Node)

        For Each dnode In data
            Dim t As CircuitNode = dnode.Tag
            For Each cn In t.Nodes
                Dim c As CircuitNode = cn
                For Each ch As CircuitNode In c.Nodes
                    If ch.IsCircuit = False And ch.IsGroup = False Then nl.Add(ch)
                Next
                If c.IsCircuit = False And c.IsGroup = False Then nl.Add(c)
            Next
            If t.IsCircuit = False And t.IsGroup = False Then nl.Add(t)
        Next

        Return nl
    End Function

    ''' <summary>
    ''' Does the same two-level walk as GetNodesFromRight, but keeps only nodes whose exact type is
    ''' CircuitNode and whose Tag is set. That excludes system nodes, so selecting a system node
    ''' collects all of its component nodes, grandchildren first.
    ''' </summary>
    Private Function GetNodesFromLeft(data As ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)) As ObjectModel.Collection(Of Node)
        Dim nl As New ObjectModel.Collection(Of Node)

        For Each dnode In data
            Dim t As Node = dnode.Tag
            For Each cn In t.Nodes
                Dim c As Node = cn
                For Each ch In c.Nodes
                    If ch.Tag IsNot Nothing Then
                        If ch.GetType Is GetType(CircuitNode) Then
                            nl.Add(ch)
                        End If
                    End If
                Next
                If c.Tag IsNot Nothing Then
                    If c.GetType Is GetType(CircuitNode) Then
                        nl.Add(c)
                    End If
                End If
            Next
            If t.Tag IsNot Nothing Then
                If t.GetType Is GetType(CircuitNode) Then
                    nl.Add(t)
                End If
            End If
        Next

        Return nl
    End Function

    ''' <summary>
    ''' Records the circuits tree as the drag source before starting the drag, so the drop handlers
    ''' collect nodes with GetNodesFromRight.
    ''' </summary>
    Private Sub tvwSystems_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwCircuits.ItemDrag
        dragSource = tvwCircuits
        tvwCircuits.DoDragDrop(tvwCircuits.SelectedNodes, DragDropEffects.All)
    End Sub


    ''' <summary>
    ''' Only drags that started in the circuits tree are accepted, so dropping left-tree nodes back
    ''' onto the left tree is refused.
    ''' </summary>
    Private Sub tvwZones_DragEnter(sender As Object, e As DragEventArgs) Handles tvwComponents.DragEnter
        If e.Data.GetDataPresent(GetType(ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))) And dragSource Is tvwCircuits Then e.Effect = DragDropEffects.Move Else e.Effect = DragDropEffects.None
    End Sub

    ''' <summary>
    ''' Unassigns components. It checks for locks, clears each component's group references and
    ''' detaches its node from the circuit. It then finds the system that owns the component by an
    ''' identity search, finds or creates that system's node and puts the component back under it.
    ''' </summary>
    Private Sub tvwZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvwComponents.DragDrop

        'Returns the top most node, above the selected node
        Dim data As ObjectModel.ReadOnlyCollection(Of TreeNodeAdv) = e.Data.GetData(GetType(ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)))
        Dim nl = GetNodesFromRight(data)

        'Screen out attempts to modify locked SA circuits
        For Each _cc In nl
            ' GetNodesFromRight returns only component nodes, whose parents are group nodes tagged
            ' with a BaseGroup, so the conversion matches the data. As in the other drop handler,
            ' one locked circuit stops the whole drop before any change.
            If CType(_cc.Parent.Tag, BaseGroup).Circuit.Locked Then
                Dim msg As String = rm.GetString("LBL_CannotModifyContentsOfASHRAECircuits") 'I18N
                MsgBox(msg)
                Exit Sub
            End If
        Next

        ' Each node has its own Try, so a failure part-way through leaves the earlier nodes moved
        ' and skips only the current one.
        For Each cn As CircuitNode In nl
            Try
                Dim c As compBase = cn.Tag
                Dim _parent As Node = cn.Parent

                Select Case c.ComponentType
                    Case tpdxEnums.ComponentType.HeatCoil '"compHeatCoil"
                        Dim hcc As compHeatCoil = c
                        hcc.HeatingGroup = Nothing
                        hcc.RefrigerantGroup = Nothing
                    Case tpdxEnums.ComponentType.Radiator '"compRadiator"
                        Dim rc As compZoneHeating = cn.Tag
                        rc.Group = Nothing
                End Select

                _parent.Nodes.Remove(cn)

                'Find corresponding system and add back to model
                Dim _sysm As HVACSystem = Nothing
                ' Searches system-level components and then member components, comparing
                ' references with Is. Each Exit For leaves only its own loop, so the _sysm checks
                ' are what break the outer loops. If nothing matches, _sysm stays Nothing and
                ' building the node text below throws, after the node has already been detached
                ' above.
                For Each _sys As HVACSystem In TheProject.Systems
                    For Each _c As compBase In _sys.Components
                        If _c Is c Then
                            _sysm = _sys
                            Exit For
                        End If
                    Next
                    If _sysm IsNot Nothing Then Exit For
                    For Each _mem As HVACSystemMember In _sys.Members
                        For Each _c As compBase In _mem.Components
                            If _c Is c Then
                                _sysm = _sys
                                Exit For
                            End If
                        Next
                        If _sysm IsNot Nothing Then Exit For
                    Next
                    If _sysm IsNot Nothing Then Exit For
                Next

                'find corresponding node in the model
                Dim sysnode As Node = Nothing
                ' An existing system node is reused. If the system was left out by InitTrees
                ' because all its components were assigned, a new node is created and appended at
                ' the end rather than in project order.
                For Each nd As Node In componentModel.Nodes
                    If nd.Tag Is _sysm Then
                        sysnode = nd
                        Exit For
                    End If
                Next

                If sysnode Is Nothing Then
                    sysnode = New Node
                    sysnode.Text = _sysm.Name & " [" & _sysm.TypeStr & "]"
                    sysnode.Image = imgs.Images("system")
                    sysnode.Tag = _sysm
                    componentModel.Nodes.Add(sysnode)
                End If

                sysnode.Nodes.Add(cn)

            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Initialise runs first, which purges and rebuilds both trees, so every check below reads
    ''' fresh models. Checks stop at the first failure, show a message and return False. The
    ''' function returns True only when every check passes.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        Initialise() 'set up troom and grp references

        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            For Each _circ In circuitModel.Nodes
                If _circ.Nodes.Count = 0 Then
                    Dim x As BaseCircuit
                    ' Nodes built by InitTrees carry a BaseGroup in their Tag, so this assignment
                    ' throws and the Catch reads the group's Circuit instead. The first branch
                    ' only succeeds for a Tag that is already a circuit.
                    Try
                        x = _circ.Tag
                    Catch ex As Exception
                        x = _circ.Tag.Circuit
                    End Try
                    If x.AlreadyExported = False Then
                        ' An empty circuit is judged by its parent circuit's type. A child whose
                        ' parent is HD_BoilerTank passes even with no components, while an empty,
                        ' unexported hcircOneBoiler fails.
                        If x.Parent IsNot Nothing Then
                            x = x.Parent
                        End If
                        If Not ((x.Type = tpdxEnums.CircuitType.HD_BoilerTank) Or
                        (x.Type = tpdxEnums.CircuitType.HD_BoilerTankSHW) Or
                        (x.Type = tpdxEnums.CircuitType.HD_Boiler2TankSHW)) Then
                            Dim msg As String = String.Format(rm.GetString("FMT_NameDoesNotServeAnyComponents"), _circ.Text)
                            MsgBox(msg)
                            Return False
                        End If
                    End If
                End If

            Next
            ' Any node still left in the components tree means some coil or radiator has no
            ' circuit.
            If componentModel.Nodes.Count > 0 Then
                MsgBox(rm.GetString("STR_NotAllComponentsAppliedToAHeatingCircuit"))
                Return False
            End If
        End If

        ' Exported circuits are skipped. The GoTo jumps to lbl_Next just before the outer Next, so
        ' the loop moves on to the next circuit.
        For Each circ In tpdxGlobals.TheProject.Plantroom.Circuits
            If circ.AlreadyExported Then GoTo lbl_Next
            For Each _comp In circ.Components
                Select Case _comp.ComponentType
                    Case tpdxEnums.ComponentType.Boiler
                        Dim _b As compBoiler = _comp
                        For Each _p As compBoilerProfile In _b.BoilerProfiles
                            ' Each boiler profile needs a positive capacity, and every efficiency
                            ' point needs Y above 0 and X between 0 and 100, inclusive at both
                            ' ends.
                            If _p.Capacity <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_NameBoilerNameNameBoilerCapMustBeGreaterThan0"), circ.Name, _b.Name, _p.Name))
                                Return False
                            End If
                            For Each e As EfficiencyPoint In _p.EfficiencyProfile
                                If e.Y <= 0 Then
                                    MsgBox(String.Format(rm.GetString("FMT_NameBoilerNameNameEfficiencyMustBeGreaterThan0"), circ.Name, _b.Name, _p.Name))
                                    Return False
                                End If
                                If e.X < 0 Then
                                    MsgBox(String.Format(rm.GetString("FMT_NameBoilerNameNamePartLoadMustBeNoLessThan0"), circ.Name, _b.Name, _p.Name))
                                    Return False
                                End If
                                If e.X > 100 Then
                                    MsgBox(String.Format(rm.GetString("FMT_NameBoilerNameNamePartLoadMustBeNoGreaterThan100"), circ.Name, _b.Name, _p.Name))
                                    Return False
                                End If
                            Next

                            ' Only neighbouring points are compared, starting from -1, which no
                            ' valid X can equal. Part-loads 0, 50, 50 are rejected at the third
                            ' point, while 50, 0, 50 are not flagged by this loop.
                            Dim x As Double = -1
                            For Each e As EfficiencyPoint In _p.EfficiencyProfile
                                If e.X = x Then
                                    MsgBox(String.Format(rm.GetString("FMT_NameNameCannotHaveTwoPointsAtTheSamePartLoad"), _b.Name, _p.Name))
                                    Return False
                                End If
                                x = e.X
                            Next
                        Next

                    Case tpdxEnums.ComponentType.CHP
                        Dim _chp As compCHP = _comp
                        ' Heat-to-power ratio and size fraction must both be above zero. A CHP
                        ' sized by cooling is rejected on an HD_BoilerCHP circuit.
                        If _chp.HeatPowerRatio <= 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_HeatToPowerRatioForNameShouldBeGreaterThan0"), circ.Name))
                            Return False
                        End If
                        If _chp.SizeFraction <= 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_SizedFractionForNameShouldBeGreaterThan0"), circ.Name))
                            Return False
                        End If
                        If circ.Type = tpdxEnums.CircuitType.HD_BoilerCHP And
                        _chp.SizeMethod = tpdxEnums.CHPSizeMethod.Cooling Then
                            MsgBox(String.Format(rm.GetString("FMT_SizeMethodForNameSetCoolingYetNoCooling"), circ.Name))
                            Return False
                        End If

                    Case tpdxEnums.ComponentType.PlantExchanger
                        Dim _plate As compPlantExchanger = _comp
                        ' The setpoint is only checked when the exchanger has a bypass. With
                        ' bypass None, any setpoint passes.
                        If _plate.Bypass <> tpdxEnums.HeatExchangerBypassType.None Then
                            If _plate.Setpoint <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_HeatExchangerSetpointForNameShouldBeGreaterThan0"), circ.Name))
                                Return False
                            End If
                        End If

                    Case tpdxEnums.ComponentType.Pump
                        Dim pump As compPump = _comp
                        ' Pump efficiency is treated as a fraction in the range from just above 0
                        ' up to 1. A value of 0.65 passes, and a value of 65 is rejected.
                        If pump.Efficiency <= 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeGreaterThan0"), circ.Name))
                            Return False
                        End If
                        If pump.Efficiency > 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1"), circ.Name))
                            Return False
                        End If

                    ' The remaining listed types have no checks, and types not listed fall through
                    ' the Select with no effect.
                    Case tpdxEnums.ComponentType.Chiller

                    Case tpdxEnums.ComponentType.Radiator

                    Case tpdxEnums.ComponentType.Tank

                    Case tpdxEnums.ComponentType.Damper

                    Case tpdxEnums.ComponentType.DirectElectric

                    Case tpdxEnums.ComponentType.AbsChiller

                End Select
            Next
lbl_Next:
        Next

        Return True

    End Function

    ''' <summary>
    ''' Shows a diagram for the selected circuit. It climbs from the selection to its group node,
    ''' takes that group's circuit (or the circuit's parent), maps the circuit type to an embedded
    ''' PNG name, loads the image and then fits it to the panel.
    ''' </summary>
    Private Sub UpdateImage()
        Dim _circ As CircuitNode
        ' With no selection, SelectedNode is Nothing and reading its Tag throws, so the image and
        ' the property grid are cleared instead.
        Try
            _circ = tvwCircuits.SelectedNode.Tag
        Catch ex As Exception
            circPanel.Image = Nothing
            circPanel.Refresh()
            pgCircuit.SelectedObject = Nothing
            Exit Sub
        End Try

        ' Climbs any number of levels until it reaches a group node.
        While (Not _circ.IsGroup())
            _circ = _circ.Parent
        End While


        ' Circuit is read late-bound from the group held in the node's Tag.
        Dim _bc As BaseCircuit = _circ.Tag.Circuit

        Dim bm As Bitmap = Nothing
        Dim imnm As String = ""
        If Not _bc Is Nothing Then
            If Not _bc.Parent Is Nothing Then
                _bc = _bc.Parent
            End If

            With _bc
                ' VB Case blocks do not fall through, so an empty Case such as H_BoilerPort leaves
                ' imnm empty. That type then gets no image and the panel is cleared. For
                ' H_OneBoiler the name becomes the namespace followed by
                ' ".heatcirc_oneboiler.png".
                Select Case _bc.Type
                    Case tpdxEnums.CircuitType.H_OneBoiler
                        imnm = "heatcirc_oneboiler"
                    Case tpdxEnums.CircuitType.H_BoilerPort
                    Case tpdxEnums.CircuitType.D_Tank
                    Case tpdxEnums.CircuitType.D_2Tank
                    Case tpdxEnums.CircuitType.HD_Boiler2TankSHW
                        imnm = "hdcirc_boiler2tankshw_h"
                    Case tpdxEnums.CircuitType.SHW_Port
                    Case tpdxEnums.CircuitType.H_BoilerCHPPort
                    Case tpdxEnums.CircuitType.D_BoilerExch
                    Case tpdxEnums.CircuitType.H_BoilerCHP2Port
                    Case tpdxEnums.CircuitType.HD_BoilerCHP
                        imnm = "hdcirc_chp_h"
                    Case tpdxEnums.CircuitType.HD_BoilerTank
                        imnm = "hdcirc_boilertank_h"
                    Case tpdxEnums.CircuitType.HD_BoilerTankSHW
                        imnm = "hdcirc_boilertankshw_h"
                    Case tpdxEnums.CircuitType.HDC_CHP
                        imnm = "trigen_h"
                    Case tpdxEnums.CircuitType.C_Abs
                    Case tpdxEnums.CircuitType.HC_HP
                        imnm = "circ_ashp"
                    Case tpdxEnums.CircuitType.HC_GSHP
                        imnm = "circ_gshp"
                    Case tpdxEnums.CircuitType.HC_HPCoolTower
                        imnm = "circ_hpct"
                    Case tpdxEnums.CircuitType.HC_HPDryCooler
                        imnm = "circ_hpdc"
                    Case tpdxEnums.CircuitType.HC_HPSlinky
                        imnm = "circ_hpslinky"
                End Select
            End With
        Else
            ' With no circuit, the grid is cleared, and the empty image name below finds no
            ' resource.
            pgCircuit.SelectedObject = Nothing
        End If


        Try
            ' Embedded resource names are the namespace plus the file name.
            ' GetManifestResourceStream returns Nothing for a missing name, which leaves bm as
            ' Nothing.
            imnm = Me.GetType.Namespace & "." & imnm & ".png"
            Dim _str As IO.Stream = Me.GetType.Assembly.GetManifestResourceStream(imnm)
            If Not _str Is Nothing Then
                bm = New Bitmap(_str)
            End If
        Catch ex As Exception

        End Try

        ' Both splitters are refreshed before the image is set, and FitImage then picks the size
        ' mode for the new image.
        If Not bm Is Nothing Then
            spltCirc.Refresh()
            spltStg3.Refresh()
            circPanel.SetSystemImage(bm)
            circPanel.Init()
        Else
            circPanel.Image = Nothing
            circPanel.Refresh()
        End If

        FitImage()

    End Sub


    Private Sub btnRemoveSystem_Click(sender As Object, e As EventArgs) Handles btnRemoveSystem.Click
        RemoveSystems()
    End Sub

    ''' <summary>
    ''' bInit stays raised for the whole handler, so refilling the grid cannot open editors. The
    ''' menu is enabled only when something is selected. Errors, such as having no selection, skip
    ''' the grid and menu setup, but UpdateImage still runs and clears the view.
    ''' </summary>
    Private Sub tvwCircuits_SelectionChanged(sender As Object, e As EventArgs) Handles tvwCircuits.SelectionChanged
        bInit = True
        If tvwCircuits.SelectedNodes.Count = 0 Then
            mnuCircuits.Enabled = False
        Else
            mnuCircuits.Enabled = True
        End If
        Try
            Dim n As CircuitNode = tvwCircuits.SelectedNodes(0).Tag
            ' Only one level is climbed, which is enough because component nodes sit directly
            ' under their group node.
            If Not n.IsGroup Then n = n.Parent
            Dim bc As BaseCircuit = n.Tag.Circuit

            'set datagrid to show BaseCircuit in terms of units/siunits
            If bc.GroupTypes And tpdxEnums.GroupType.Heating Then
                pgCircuit.SelectedObject = bc
            Else
                pgCircuit.SelectedObject = Nothing
            End If

            ' The refrigerant flag decides which set-as entries SetContextItems shows.
            If n.IsRefrigerant Then
                SetContextItems(2)
            Else
                SetContextItems(1)
            End If

        Catch ex As Exception
        End Try
        UpdateImage()
        Me.pgCircuit.ExpandAllGridItems()
        bInit = False
    End Sub


    ''' <summary>
    ''' Works in two passes. The first pass checks every selected node's group for a lock and aborts
    ''' before any change if one is locked. The second pass either removes whole circuits or
    ''' unassigns single components. The trees are rebuilt at the end rather than edited node by
    ''' node.
    ''' </summary>
    Private Sub RemoveSystems()
        Dim l As ObjectModel.ReadOnlyCollection(Of TreeNodeAdv) = tvwCircuits.SelectedNodes

        For Each nod As TreeNodeAdv In l
            Dim t As CircuitNode = nod.Tag
            If Not t.IsGroup Then
                t = t.Parent
            End If
            If CType(t.Tag, BaseGroup).Circuit.Locked Then
                Dim msg As String = rm.GetString("STR_CannotDeleteCircuitsAssociatedWithASHRAESystems") 'I18N
                MsgBox(msg)
                Exit Sub
            End If
        Next

        For Each nod As TreeNodeAdv In l
            Dim t As CircuitNode = nod.Tag
            ' A selected group node removes its whole circuit, while a selected component node
            ' only has its references cleared.
            If t.IsGroup Then

                Dim grp As BaseGroup = t.Tag
                Dim bc As BaseCircuit = grp.Circuit

                For Each cn As CircuitNode In t.Nodes
                    Try
                        Dim c As compBase = nod.Tag
                        Select Case c.ComponentType
                            Case tpdxEnums.ComponentType.HeatCoil '"compHeatCoil"
                                Dim hcc As compHeatCoil = c
                                hcc.HeatingGroup = Nothing
                                hcc.RefrigerantGroup = Nothing
                            Case tpdxEnums.ComponentType.Radiator '"compRadiator"
                                Dim rc As compZoneHeating = nod.Tag
                                rc.Group = Nothing
                        End Select
                    Catch ex As Exception

                    End Try
                Next

                ' Clear is called on the group's own circuit before bc moves to the parent. For a
                ' child circuit, only the child is cleared, while the parent is what gets removed
                ' from the plantroom.
                bc.Clear()


                If bc.Parent IsNot Nothing Then bc = bc.Parent
                ' Exported circuits keep their group and circuit registered; only their contents
                ' were cleared above.
                If Not bc.AlreadyExported Then
                    If grp.GetType Is GetType(HeatGroup) Then
                        TheProject.Plantroom.HeatGroups.Remove(grp)
                    Else
                        TheProject.Plantroom.RefrigerantGroups.Remove(grp)
                    End If
                    TheProject.Plantroom.Circuits.Remove(bc)
                End If
            Else
                ' Clearing the references is enough here, because the rebuild below then places
                ' the component under its system on the left.
                Try
                    Dim c As compBase = t.Tag
                    Select Case c.ComponentType
                        Case tpdxEnums.ComponentType.HeatCoil '"compHeatCoil"
                            Dim hcc As compHeatCoil = c
                            hcc.HeatingGroup = Nothing
                            hcc.RefrigerantGroup = Nothing
                        Case tpdxEnums.ComponentType.Radiator '"compRadiator"
                            Dim rc As compZoneHeating = t.Tag
                            rc.Group = Nothing
                    End Select
                Catch ex As Exception

                End Try
            End If
        Next

        ' The rebuild also drops the nodes of any groups removed above.
        InitTrees()
    End Sub

    ''' <summary>
    ''' The Delete key behaves the same as the remove buttons, including the lock check.
    ''' </summary>
    Private Sub tvwCircuits_KeyDown(sender As Object, e As KeyEventArgs) Handles tvwCircuits.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveSystems()
        End If
    End Sub

    ''' <summary>
    ''' The refrigerant flag comes from an exact RefGroup type test. The circuit is registered in
    ''' the plantroom, a group node is added with the matching image, and that node is selected. The
    ''' node name is read from hg.Circuit, so the circuit must already be linked to hg when this is
    ''' called.
    ''' </summary>
    Private Sub NewCircuit(newCirc As BaseCircuit, hg As BaseGroup)
        Dim refCirc As Boolean = False
        If hg.GetType Is GetType(RefGroup) Then refCirc = True

        TheProject.Plantroom.Circuits.Add(newCirc)
        Dim cNode As New CircuitNode(hg.Circuit.Name, False, True, refCirc)
        If Not refCirc Then
            cNode.Image = imgs.Images("heatcirc")
        Else
            cNode.Image = imgs.Images("refcirc")
        End If
        cNode.Tag = hg
        cNode.Details = hg.Circuit.TypeStr
        circuitModel.Nodes.Add(cNode)

        SetGroupSelected(hg)

    End Sub

    ''' <summary>
    ''' The selection is cleared first, so SelectionChanged runs and the image and grid refresh even
    ''' if the same group was already selected. If no top-level node holds hg, the tree is left with
    ''' nothing selected.
    ''' </summary>
    Public Sub SetGroupSelected(hg As BaseGroup)

        'Select group that we just added
        tvwCircuits.SelectedNode = Nothing
        For Each _n As TreeNodeAdv In tvwCircuits.Root.Children
            If _n.Tag.Tag Is hg Then
                tvwCircuits.SelectedNode = _n
                Exit Sub
            End If
        Next

    End Sub


    ''' <summary>
    ''' Each add-menu handler creates a new, empty HeatGroup and a circuit of the chosen kind
    ''' wrapping it. The DHW, SHW and cooling parts the circuit needs are new objects too.
    ''' </summary>
    Private Sub SingleBoilerToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles SingleBoilerToolStripMenuItem1.Click
        Dim hg As New HeatGroup
        NewCircuit(New hcircOneBoiler(hg), hg)
    End Sub

    Private Sub CombinationCircuitsGoHereToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CombinationCircuitsGoHereToolStripMenuItem.Click
        Dim hg As New HeatGroup
        NewCircuit(New hdcircBoilerTank(hg, New DHWGroup), hg)
    End Sub

    Private Sub BoilerHeatingDHWSHWWithTwoTanksToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BoilerHeatingDHWSHWWithTwoTanksToolStripMenuItem.Click
        Dim hg As New HeatGroup
        NewCircuit(New hdcircBoiler2TankSHW(hg, New DHWGroup, New SHWPanel), hg)
    End Sub

    Private Sub BoilerHeatingDHWSHWWithTankToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BoilerHeatingDHWSHWWithTankToolStripMenuItem.Click
        Dim hg As New HeatGroup
        NewCircuit(New hdcircBoiler1TankSHW(hg, New DHWGroup, New SHWPanel), hg)
    End Sub

    Private Sub CHPHeatingDHWBackupBoilersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CHPHeatingDHWBackupBoilersToolStripMenuItem.Click
        Dim hg As New HeatGroup
        NewCircuit(New hdcircBoilerCHP(hg, New DHWGroup), hg)
    End Sub

    Private Sub TriGenerationToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles TriGenerationToolStripMenuItem.Click
        Dim hg As New HeatGroup
        NewCircuit(New trigenCHPAbs(hg, New DHWGroup, New CoolGroup), hg)
    End Sub

    ''' <summary>
    ''' The refrigerant add-menu handlers follow the same pattern as the heating ones, but with a
    ''' new RefGroup and a heat-pump circuit.
    ''' </summary>
    Private Sub BasicRefrigerantCircuitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BasicRefrigerantCircuitToolStripMenuItem.Click
        Dim rg As New RefGroup
        NewCircuit(New hcHeatPump(rg), rg)
    End Sub

    Private Sub HeatPumpCoolingTowersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HeatPumpCoolingTowersToolStripMenuItem.Click
        Dim rg As New RefGroup
        NewCircuit(New hcHeatPumpCT(rg), rg)
    End Sub

    Private Sub HeatPumpDryCoolersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HeatPumpDryCoolersToolStripMenuItem.Click
        Dim rg As New RefGroup
        NewCircuit(New hcHeatPumpDC(rg), rg)
    End Sub

    Private Sub GroundSourceHeatPumpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GroundSourceHeatPumpToolStripMenuItem.Click
        Dim rg As New RefGroup
        NewCircuit(New hcGSHeatPump(rg), rg)
    End Sub

    Private Sub HeatPumpSlinkyCoilToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HeatPumpSlinkyCoilToolStripMenuItem.Click
        Dim rg As New RefGroup
        NewCircuit(New hcHeatPumpSlinky(rg), rg)
    End Sub

    ''' <summary>
    ''' Collects the distinct groups behind the selection, climbing from any component node to its
    ''' group. As a side effect, for each group seen for the first time, it clears that group's
    ''' circuit (or the circuit's parent) and removes it from the plantroom. This happens before
    ''' SetCircuit decides whether it can build a replacement.
    ''' </summary>
    Private Function GetGroups() As ObjectModel.Collection(Of BaseGroup)
        Dim bg As New ObjectModel.Collection(Of BaseGroup)
        For Each n As TreeNodeAdv In tvwCircuits.SelectedNodes
            Dim cn As CircuitNode = n.Tag
            While (Not cn.IsGroup())
                cn = cn.Parent
            End While
            Dim grp As BaseGroup = cn.Tag
            If Not bg.Contains(grp) Then
                Dim c As BaseCircuit = grp.Circuit
                If c.Parent IsNot Nothing Then
                    c = c.Parent
                End If
                c.Clear()
                TheProject.Plantroom.Circuits.Remove(c)
                bg.Add(grp)
            End If
        Next

        Return bg
    End Function

    ''' <summary>
    ''' Each set-as handler only maps its menu entry to a CircuitType and passes it to SetCircuit.
    ''' </summary>
    Private Sub SingleBoilerToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles SingleBoilerToolStripMenuItem.Click
        SetCircuit(tpdxEnums.CircuitType.H_OneBoiler)
    End Sub

    Private Sub CombinationCircuitsGoHereToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CombinationCircuitsGoHereToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HD_BoilerTank)
    End Sub

    Private Sub BoilerHeatingDHWSHWWithTankToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles BoilerHeatingDHWSHWWithTankToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HD_BoilerTankSHW)
    End Sub

    Private Sub BoilerHeatingDHWWithTankToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BoilerHeatingDHWWithTankToolStripMenuItem.Click
        SetCircuit(tpdxEnums.CircuitType.HD_Boiler2TankSHW)
    End Sub

    Private Sub CHPHeatingDHWBackupBoilersToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CHPHeatingDHWBackupBoilersToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HD_BoilerCHP)
    End Sub

    Private Sub TriGenerationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TriGenerationToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HDC_CHP)
    End Sub

    Private Sub BasicRefCircToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BasicRefrigerantCircuitToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HC_HP)
    End Sub

    Private Sub GroundSourceHeatPumpToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles GroundSourceHeatPumpToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HC_GSHP)
    End Sub

    Private Sub HeatPumpDryCoolersToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles HeatPumpDryCoolersToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HC_HPDryCooler)
    End Sub

    Private Sub HeatPumpCoolingTowersToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles HeatPumpCoolingTowersToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HC_HPCoolTower)
    End Sub

    Private Sub HeatPumpSlinkyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HeatPumpSlinkyToolStripMenuItem.Click
        SetCircuit(tpdxEnums.CircuitType.HC_HPSlinky)
    End Sub


    ''' <summary>
    ''' The kind of circuit is decided by the first selected group. Groups of the other kind are
    ''' skipped. For example, if the selection holds a HeatGroup first and then a RefGroup, only the
    ''' HeatGroup gets the new circuit. At the end the first group is reselected.
    ''' </summary>
    Private Sub SetCircuit(type As tpdxEnums.CircuitType)
        Dim bRef As Boolean = False
        Dim grpc As ObjectModel.Collection(Of BaseGroup) = GetGroups()

        If grpc.First.GetType Is GetType(RefGroup) Then
            bRef = True
        End If

        For Each grp In grpc
            Dim bc As BaseCircuit = Nothing

            If bRef Then
                If grp.GetType IsNot GetType(RefGroup) Then Continue For


                ' Only the five heat-pump types build a refrigerant circuit, and any other type
                ' continues without change.
                Select Case type
                    Case tpdxEnums.CircuitType.HC_HP
                        bc = New hcHeatPump(grp)
                    Case tpdxEnums.CircuitType.HC_HPCoolTower
                        bc = New hcHeatPumpCT(grp)
                    Case tpdxEnums.CircuitType.HC_HPDryCooler
                        bc = New hcHeatPumpDC(grp)
                    Case tpdxEnums.CircuitType.HC_GSHP
                        bc = New hcGSHeatPump(grp)
                    Case tpdxEnums.CircuitType.HC_HPSlinky
                        bc = New hcHeatPumpSlinky(grp)
                    Case Else
                        Continue For

                End Select
            Else
                If grp.GetType() IsNot GetType(HeatGroup) Then Continue For
                ' SHW_Port, H_BoilerCHPPort and D_BoilerExch have empty cases and do not fall
                ' through, so for them bc stays Nothing and no circuit is added.
                Select Case type
                    Case tpdxEnums.CircuitType.SHW_Port
                    Case tpdxEnums.CircuitType.H_BoilerCHPPort
                    Case tpdxEnums.CircuitType.D_BoilerExch
                    Case tpdxEnums.CircuitType.H_OneBoiler
                        bc = New hcircOneBoiler(grp)
                    Case tpdxEnums.CircuitType.HD_BoilerTank
                        bc = New hdcircBoilerTank(grp, New DHWGroup)
                    Case tpdxEnums.CircuitType.HD_BoilerTankSHW
                        bc = New hdcircBoiler1TankSHW(grp, New DHWGroup, New SHWPanel)
                    Case tpdxEnums.CircuitType.HD_Boiler2TankSHW
                        bc = New hdcircBoiler2TankSHW(grp, New DHWGroup, New SHWPanel)
                    Case tpdxEnums.CircuitType.HD_BoilerCHP
                        bc = New hdcircBoilerCHP(grp, New DHWGroup)
                    Case tpdxEnums.CircuitType.HDC_CHP
                        bc = New trigenCHPAbs(grp, New DHWGroup, New CoolGroup)
                End Select
            End If

            'replace circuit name with appropriate string and update circuit data object
            If (bc IsNot Nothing) Then
                ' The group's current circuit is removed through RemoveCircuit, which keeps
                ' exported circuits. The new one is then registered, and the node's Details is
                ' refreshed from grp.Circuit.TypeStr.
                RemoveCircuit(grp.Circuit)
                TheProject.Plantroom.Circuits.Add(bc)
                For Each n As CircuitNode In circuitModel.Nodes
                    If n.Tag Is grp Then
                        n.Details = grp.Circuit.TypeStr
                    End If
                Next

            End If

        Next

        'select the circuit that we just classified, since it vanished from the display
        SetGroupSelected(grpc.First)
    End Sub

    ''' <summary>
    ''' A Nothing circuit is ignored. A child circuit is resolved to its parent before removal, and
    ''' exported circuits are never removed.
    ''' </summary>
    Private Sub RemoveCircuit(_circ As BaseCircuit)
        If _circ IsNot Nothing Then
            If _circ.Parent IsNot Nothing Then
                _circ = _circ.Parent
            End If
            If Not _circ.AlreadyExported Then
                TheProject.Plantroom.Circuits.Remove(_circ)
            End If
        End If
    End Sub

    Private Sub circPanel_SizeChanged(sender As Object, e As EventArgs) Handles circPanel.SizeChanged
        FitImage()
    End Sub

    ''' <summary>
    ''' Zoom is used when the panel is smaller than the image in either dimension, and otherwise the
    ''' image is centred at its natural size. For example, a 400x300 panel with a 600x200 image uses
    ''' Zoom, because the width is too small.
    ''' </summary>
    Private Sub FitImage()
        If circPanel.Image Is Nothing Then Exit Sub
        If circPanel.Size.Width < circPanel.Image.Size.Width Or
            circPanel.Size.Height < circPanel.Image.Size.Height Then
            circPanel.SizeMode = PictureBoxSizeMode.Zoom
        Else
            circPanel.SizeMode = PictureBoxSizeMode.CenterImage
        End If
    End Sub

    ''' <summary>
    ''' The null-conditional operator means an empty grid value skips both checks. Selecting a
    ''' boiler-profiles or CHP-profile entry opens the matching editor as a modal dialog over its
    ''' late-bound profiles collection.
    ''' </summary>
    Private Sub pgCircuit_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles pgCircuit.SelectedGridItemChanged
        If bInit Then Exit Sub

        If pgCircuit.SelectedGridItem.Value?.GetType Is GetType(compBoiler.BoilerProfilesObject) Then
            Dim frm As New frmBoilerEditor(pgCircuit.SelectedGridItem.Value.profiles)
            frm.ShowDialog()
        End If

        If pgCircuit.SelectedGridItem.Value?.GetType Is GetType(compCHP.CHPProfileObject) Then
            Dim frm As New frmCHPEditor(pgCircuit.SelectedGridItem.Value.profiles)
            frm.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' The group headers, separators, cooling-tower and dry-cooler entries are always hidden. A
    ''' value of 1 shows the six water-circuit entries, and 2 shows the basic, ground-source and
    ''' slinky heat-pump entries. Any other value hides them all.
    ''' </summary>
    Public Sub SetContextItems(iType As Integer)
        ''how many items you want to show?
        '1 - water
        '2 - refrigerant

        HeatingCircuitsToolStripMenuItem.Visible = False
        ToolStripSeparator1.Visible = False
        SingleBoilerToolStripMenuItem.Visible = (iType = 1)
        CombinationCircuitsGoHereToolStripMenuItem1.Visible = (iType = 1)
        BoilerHeatingDHWSHWWithTankToolStripMenuItem1.Visible = (iType = 1)
        BoilerHeatingDHWWithTankToolStripMenuItem.Visible = (iType = 1)
        CHPHeatingDHWBackupBoilersToolStripMenuItem1.Visible = (iType = 1)
        TriGenerationToolStripMenuItem1.Visible = (iType = 1)

        ToolStripSeparator5.Visible = False
        RefrigerantCircuitsToolStripMenuItem1.Visible = False
        ToolStripSeparator6.Visible = False
        BasicRefrigerantCircuitToolStripMenuItem1.Visible = (iType = 2)
        HeatPumpCoolingTowersToolStripMenuItem1.Visible = False
        HeatPumpDryCoolersToolStripMenuItem1.Visible = False
        GroundSourceHeatPumpToolStripMenuItem1.Visible = (iType = 2)
        HeatPumpSlinkyToolStripMenuItem.Visible = (iType = 2)

    End Sub


End Class
