' Links heating components to heating and refrigerant circuits through two trees. Initialise
' stores the model, may hide menu items, purges bad data and calls InitTrees. InitTrees builds one
' circuit node per heat or refrigerant group that has a circuit, and drops groups that have none
' from the plantroom. It then hands each system's components to AddComp, which hangs a component
' under its group's circuit node or, failing that, under its system node. Items dragged from the
' component tree carry the selected nodes, and the circuit tree accepts them as a move.
Imports System.Windows.Forms
Imports EDSL.Controls
Imports EDSL.Controls.Tree

Partial Public Class pnlStageHeatCircs
    Inherits pnlBase


#Region "Constructor and Destructor"
#Region "Initialisation"


    ''' <summary>
    ''' Always returns True. The order matters: data is purged before the trees are built, and the
    ''' menu state is set from the selection that the tree build leaves behind.
    ''' </summary>
    Public Overrides Function Initialise(ByVal model As Model) As Boolean

        TheProject = model

        ' When LCUKBR() is True, two parallel sets of menu items and separators are hidden, one of
        ' them with names ending in 1.
        If LCUKBR() Then

            WaterCircuitsToolStripMenuItem.Visible = False
            ToolStripSeparator2.Visible = False
            ToolStripSeparator3.Visible = False
            RefrigerantCircuitsToolStripMenuItem.Visible = False
            ToolStripSeparator4.Visible = False
            BasicRefrigerantCircuitToolStripMenuItem.Visible = False
            HeatPumpCoolingTowersToolStripMenuItem.Visible = False
            HeatPumpDryCoolersToolStripMenuItem.Visible = False
            GroundSourceHeatPumpToolStripMenuItem.Visible = False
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
            CHPHeatingDHWTankToolStripMenuItem1.Visible = False

        End If

        Me.TheProject.PurgeBadData()

        InitTrees()
        ' bInit is raised only while the first circuit node is selected in code, so code that
        ' checks bInit can tell this selection from one made by the user. With no circuits,
        ' nothing is selected.
        If Me.tvwCircuits.SelectedNode Is Nothing Then

            Me.bInit = True
            If Me.tvwCircuits.Root.Children.Count > 0 Then
                Me.tvwCircuits.SelectedNode = Me.tvwCircuits.Root.Children(0)
            End If

            Me.bInit = False

        End If

        ' An empty circuit tree or an empty selection leaves the circuit menu disabled.
        If Me.tvwCircuits.SelectedNodes.Count = 0 Then

            Me.mnuCircuits.Enabled = False

        Else

            Me.mnuCircuits.Enabled = True

        End If

        ' Set the default active grid
        ActiveGrid = Me.pgCircuit

        Return True

    End Function

    ''' <summary>
    ''' Rebuilds both tree models from scratch, so the refresh buttons can call it again at any
    ''' time. Calling it can also change the model, because groups without circuits are removed and
    ''' AddComp may clear group links.
    ''' </summary>
    Private Sub InitTrees()

        ' Clear the trees.
        componentModelField.Nodes.Clear()
        circuitModelField.Nodes.Clear()

        ' grps lets AddComp find the circuit node for a component's group. Groups that have no
        ' circuit are gathered in nogrps and removed only after the loops, so the collections
        ' being enumerated are never changed during enumeration.
        Dim grps As New Dictionary(Of BaseGroup, CircuitNode)
        Dim nogrps As New ObjectModel.Collection(Of BaseGroup)

        'Create heating circuit nodes
        For Each grp As HeatGroup In TheProject.Plantroom.HeatGroups

            'if grp is a non-heating group then remove it!
            If grp.Circuit Is Nothing Then
                nogrps.Add(grp)
                Continue For
            End If

            ' The last constructor flag is False for heating circuits and True for refrigerant
            ' circuits, matching the hascoolGroup flag that AddComp passes for component nodes.
            Dim n As New CircuitNode(grp.Circuit.Name, False, True, False)
            n.Image = imgs.Images("heatcirc")
            n.Tag = grp
            n.Details = grp.Circuit.TypeStr
            grps.Add(grp, n)
            circuitModelField.Nodes.Add(n)

        Next

        'Create refrigerant circuit nodes
        For Each grp As RefGroup In TheProject.Plantroom.RefrigerantGroups

            'if grp is a non-refrigerant group then remove it!
            If grp.CoolingOnly Then Continue For

            ' Cooling-only groups are skipped before this check, so they get no node and are never
            ' put in nogrps for removal.
            If grp.Circuit Is Nothing Then
                nogrps.Add(grp)
                Continue For
            End If

            Dim n As New CircuitNode(grp.Circuit.Name, False, True, True)
            n.Image = imgs.Images("refcirc")
            n.Tag = grp
            n.Details = grp.Circuit.TypeStr
            grps.Add(grp, n)
            circuitModelField.Nodes.Add(n)

        Next

        'remove non-heating groups here!
        For i As Integer = nogrps.Count - 1 To 0 Step -1

            ' The type must match exactly. An object whose type only derives from HeatGroup or
            ' RefGroup is not removed here.
            If nogrps(i).GetType Is GetType(HeatGroup) Then
                TheProject.Plantroom.HeatGroups.Remove(DirectCast(nogrps(i), HeatGroup))
            End If
            If nogrps(i).GetType Is GetType(RefGroup) Then
                TheProject.Plantroom.RefrigerantGroups.Remove(DirectCast(nogrps(i), RefGroup))
            End If

        Next


        'Add comps that have groups to groups and add system nodes to component tree
        For Each _system As HVACSystem In TheProject.Systems
            ' Systems without zones are skipped. A system node is added only if AddComp placed at
            ' least one component directly under it.
            If _system.Zones.Count = 0 Then Continue For
            'component tree stuff
            Dim sys As New Node
            sys.Text = _system.Name & " [" & _system.TypeStr & "]"
            sys.Image = imgs.Images("system")
            sys.Tag = _system
            For Each comp As compBase In _system.Components
                AddComp(comp, _system, sys, grps)
            Next
            ' Member components pass their member, so their details show the zone name as well as
            ' the system name.
            For Each _member As HVACSystemMember In _system.Members
                For Each comp As compBase In _member.Components
                    AddComp(comp, _system, sys, grps, _member)
                Next
            Next
            If sys.Nodes.Count > 0 Then componentModelField.Nodes.Add(sys)
        Next

        ' Sorting is turned off after each model is assigned, so nodes keep the order in which
        ' they were built. Both trees start collapsed.
        tvwComponents.Model = componentModelField
        For Each col As TreeColumn In tvwComponents.Columns
            col.SortOrder = SortOrder.None
        Next
        tvwComponents.CollapseAll()

        tvwCircuits.Model = circuitModelField
        For Each col As TreeColumn In tvwCircuits.Columns
            col.SortOrder = SortOrder.None
        Next
        tvwCircuits.CollapseAll()

    End Sub

    ''' <summary>
    ''' Only heat coils and radiators get nodes. tmptype serves both as the image key and as the
    ''' type label. For example, an enabled preheat coil with no fuel or electric group on
    ''' sysBaseline2 gets "dx" and hangs under its refrigerant group's node. The same coil with a
    ''' fuel group is skipped.
    ''' </summary>
    Private Sub AddComp(ByVal _comp As compBase,
                            ByVal _system As HVACSystem,
                            ByVal _sysnode As Node,
                            ByVal grps As Dictionary(Of BaseGroup, CircuitNode),
                            Optional ByVal _member As HVACSystemMember = Nothing)

        Dim hc As compHeatCoil = Nothing
        Dim ht As compZoneHeating = Nothing

        Dim tmpname As String = ""
        Dim tmptype As String = ""
        Dim tmpgrp As BaseGroup = Nothing
        Dim hascoolGroup As Boolean = False

        Select Case _comp.ComponentType

            Case tpdxEnums.ComponentType.HeatCoil
                hc = DirectCast(_comp, compHeatCoil)
                tmpname = hc.Name
                tmptype = "heatcoil"
                ' By default a heat coil hangs under its heating group. The dx branches below
                ' replace this with the refrigerant group.
                tmpgrp = hc.HeatingGroup

                ' Coils that have a fuel or electric group are left out of the tree.
                If hc.FuelGroup Is Nothing AndAlso hc.ElecGroup Is Nothing Then
                    ' Preheat may allow heat pumps to present with fuel groups.
                    If _comp.GetType Is GetType(compPreHeat) Then
                        Dim ht2 As compPreHeat = DirectCast(_comp, compPreHeat)
                        ' A disabled preheat coil is skipped. An enabled one on any other system
                        ' type keeps the "heatcoil" image and its heating group.
                        If ht2.Enabled Then
                            If Not LCUKBR() Then
                                If _system.Type = tpdxEnums.SystemType.sysBaseline2 OrElse
                                    _system.Type = tpdxEnums.SystemType.sysBaseline4 Then
                                    tmptype = "dx"
                                    tmpgrp = ht2.RefrigerantGroup
                                    hascoolGroup = True
                                End If
                            End If
                        Else
                            Exit Sub
                        End If
                    Else
                        ' A plain heat coil switches to its refrigerant group only on the VRF and
                        ' Baseline2/4 system types, and only when LCUKBR() is False.
                        If Not LCUKBR() Then
                            If _system.Type = tpdxEnums.SystemType.sysVRF OrElse
                                _system.Type = tpdxEnums.SystemType.sysVRFMechVent OrElse
                                _system.Type = tpdxEnums.SystemType.sysVRFGrpMechVent OrElse
                                _system.Type = tpdxEnums.SystemType.sysBaseline2 OrElse
                                _system.Type = tpdxEnums.SystemType.sysBaseline4 Then
                                tmptype = "dx"
                                tmpgrp = hc.RefrigerantGroup
                                hascoolGroup = True
                            End If
                        End If
                    End If
                Else
                    Exit Sub
                End If

            Case tpdxEnums.ComponentType.Radiator
                ht = DirectCast(_comp, compZoneHeating)
                tmpname = ht.Name
                tmptype = "rad"
                tmpgrp = ht.Group
                ' A radiator whose group is of type Fuel is skipped. A radiator with no group
                ' still gets a node under its system.
                If Not tmpgrp Is Nothing AndAlso tmpgrp.Type = tpdxEnums.GroupType.Fuel Then Exit Sub

            ' Any other component type gets no node.
            Case Else
                Exit Sub

        End Select

        Dim newnode As New CircuitNode(tmpname, False, False, hascoolGroup)
        If Not _member Is Nothing Then
            newnode.Details = _system.Name & ", " & _member.Zone.Name
        Else
            newnode.Details = _system.Name
        End If
        newnode.Tag = _comp
        newnode.Image = imgs.Images(tmptype)
        ' When the component's group has no node in grps, for example because it lacked a circuit
        ' or is cooling-only, the component's group links are cleared in the model and the node
        ' goes under the system instead. For a heat coil, both the heating and the refrigerant
        ' links are cleared.
        If tmpgrp Is Nothing Then
            _sysnode.Nodes.Add(newnode)
        ElseIf grps.ContainsKey(tmpgrp) Then
            grps(tmpgrp).Nodes.Add(newnode)
        Else
            Select Case _comp.ComponentType
                Case tpdxEnums.ComponentType.HeatCoil
                    hc.HeatingGroup = Nothing
                    hc.RefrigerantGroup = Nothing
                Case tpdxEnums.ComponentType.Radiator
                    ht.Group = Nothing
            End Select
            _sysnode.Nodes.Add(newnode)
        End If

    End Sub

#End Region

#End Region

#Region "Event Procedures"

    Private Sub btnExpandZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandComps.Click
        'Expand the Zone Tree
        Me.tvwComponents.ExpandAll()
    End Sub

    Private Sub btnCollapseZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollapseComps.Click
        'Collapse the zone tree
        Me.tvwComponents.CollapseAll()
    End Sub

    ''' <summary>
    ''' Rebuilds both trees, not only the component tree.
    ''' </summary>
    Private Sub btnRefreshZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshComps.Click
        'refresh the zone tree
        InitTrees()
    End Sub

    ''' <summary>
    ''' Removal of the selected circuits is left to RemoveSystems.
    ''' </summary>
    Private Sub btnRemSys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemCirc.Click
        'remove a circuit
        RemoveSystems()
    End Sub

    Private Sub btnSysExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCircExpand.Click
        'Expand the system Tree
        Me.tvwCircuits.ExpandAll()
    End Sub
    Private Sub btnSysCollapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCircCollapse.Click
        'collapse the system Tree
        Me.tvwCircuits.CollapseAll()
    End Sub
    ''' <summary>
    ''' Calls the same full rebuild as the component refresh button.
    ''' </summary>
    Private Sub btnSysRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCircRefresh.Click
        'refresh the system Tree
        InitTrees()
    End Sub

    Private Sub tvwZones_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwComponents.ItemDrag
        ' Records the component tree as dragSource, then starts a drag whose data is the tree's
        ' selected nodes.
        dragSource = Me.tvwComponents
        Me.tvwComponents.DoDragDrop(Me.tvwComponents.SelectedNodes, DragDropEffects.All)
    End Sub

    Private Sub tvwSystems_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwCircuits.DragEnter


        ' Only data whose type is ReadOnlyCollection(Of TreeNodeAdv) is accepted, and always as a
        ' move. Any other data is refused.
        If e.Data.GetDataPresent(GetType(ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub
#End Region

End Class
