' Lets the user assign building zones to domestic hot water (DHW) circuits by dragging them
' between two trees. The left tree lists each HVAC system's zones that have no DHW group. The
' right tree lists each DHW group under its circuit name, with the zones it serves. InitTrees
' rebuilds both tree models from TheProject, and the drag, remove and circuit-type handlers change
' zone DHWGroup links or the plantroom circuit list before rebuilding or moving nodes. Selecting a
' node on the right shows its group's circuit in pgCircuit and a schematic image, while
' ValidatePage checks zone coverage and each unexported circuit's numeric fields.
Imports EDSL.Controls
Imports EDSL.Controls.Tree
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Globalization
Imports System.Threading


''' <summary>
''' Works directly on the shared TheProject model, and the tree nodes only mirror it, so every
''' change to a zone's DHWGroup or to the plantroom circuits must be followed by InitTrees or a
''' matching node move to keep both trees in step.
''' </summary>
Public Class pnlStageDHWCircs

    '   Circuit/Zone tree model
    Private componentModelField As New TreeModel
    ''' <summary>
    ''' componentModelField above backs the left tree: one plain Node per HVAC system tagged with
    ''' the system, holding CircuitNode children for its unassigned zones. circuitModelField backs
    ''' the right tree: one CircuitNode per DHW group that has a circuit, tagged with the DHWGroup,
    ''' whose children are zone nodes tagged with their Zone.
    ''' </summary>
    Private circuitModelField As New TreeModel
    ''' <summary>
    ''' Holds the tree that started the most recent drag. The drop handlers read it to decide how
    ''' dragged nodes are gathered and whether the left tree accepts a drop. It is not reset when a
    ''' drag ends.
    ''' </summary>
    Private dragSource As TreeViewAdv

    ''' <summary>
    ''' Set while code, rather than the user, changes the tree selection or refills the property
    ''' grid, so pgCircuit_SelectedGridItemChanged does not open profile editor dialogs at those
    ''' times.
    ''' </summary>
    Private bInit As Boolean = False
    ''' <summary>
    ''' GetString resolves strings by the thread's CurrentUICulture, which the constructor sets
    ''' before any caption is read.
    ''' </summary>
    Private rm As ResourceManager = My.Resources.Resources.ResourceManager

    Public Sub New()

        ' Set before InitializeComponent so that both the designer resources and the GetString
        ' calls below resolve in the chosen language; the culture change stays on this thread for
        ' all later lookups.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(tpdxGlobals.OurLanguage())
        InitializeComponent()

        ' Captions are assigned after the designer code has run, so these resource strings replace
        ' any text set in the designer.
        grpComponents.Text = rm.GetString("LBL_UnassignedZones")
        tvwComponents.Text = rm.GetString("LBL_UnassignedZones")

        tcComps.Header = rm.GetString("LBL_Zones")

        btnExpandComps.Text = rm.GetString("LBL_Expand")
        btnCollapseComps.Text = rm.GetString("LBL_Collapse")
        btnRefreshComps.Text = rm.GetString("LBL_Refresh")

        grpCircuits.Text = rm.GetString("LBL_DomesticHotWaterCircuits")

        ToolStripDropDownButton1.Text = rm.GetString("LBL_AddDHWCircuit")
        BoilerNoTankToolStripMenuItem.Text = rm.GetString("LBL_BoilerNoTank")

        btnRemCirc.ToolTipText = rm.GetString("LBL_RemoveDHWCircuit")
        btnCircExpand.ToolTipText = rm.GetString("LBL_Expand")
        btnCircCollapse.ToolTipText = rm.GetString("LBL_Collapse")
        btnCircRefresh.ToolTipText = rm.GetString("LBL_Refresh")

        tvwCircuits.Text = rm.GetString("LBL_Systems")

        tcCircName.Header = rm.GetString("LBL_CircuitName")
        tcDetails.Header = rm.GetString("LBL_Details")

        SetAsToolStripMenuItem.Text = rm.GetString("LBL_SetAs")
        BoilerNoTankToolStripMenuItem1.Text = rm.GetString("LBL_BoilerNoTank")
        BoilerWithTankToolStripMenuItem1.Text = rm.GetString("LBL_BoilerWithTank")
        CombinationCircuitsGoHereToolStripMenuItem1.Text = rm.GetString("LBL_CombinationCircuitsGoHere")

        btnRemoveSystem.Text = rm.GetString("LBL_Remove")
        
    End Sub

    ''' <summary>
    ''' Rebuilds the page from the project each time it is called. PurgeBadData runs first, so
    ''' InitTrees only sees data that survived the purge. Always returns True.
    ''' </summary>
    Public Overrides Function Initialise() As Boolean

        '	Remove any bad data.
        TheProject.PurgeBadData()

        '   Initialise the Zone and Circuit trees.
        InitTrees()
        ' When nothing is selected yet, the first group node is selected so that the grid and the
        ' image have content. bInit keeps this programmatic selection from opening editor dialogs.
        ' If the right tree is empty, the selection stays Nothing.
        If tvwCircuits.SelectedNode Is Nothing Then
            bInit = True
            If tvwCircuits.Root IsNot Nothing Then
                If tvwCircuits.Root.Children.Count > 0 Then
                    tvwCircuits.SelectedNode = tvwCircuits.Root.Children(0)
                End If
            End If
            bInit = False
        End If
        ActiveGrid = pgCircuit

        Return True
    End Function

    ''' <summary>
    ''' Returns False at the first failing check after showing that check's message, so each call
    ''' reports at most one problem. Initialise runs first so the trees and zone links reflect the
    ''' current project before they are checked.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean

        '	Initialise the page data and the trees.
        Initialise()

        ' For this client every zone must be in a DHW group. InitTrees adds a system node to the
        ' left model only when that system has at least one unassigned zone, so any top-level node
        ' there means some zone is unassigned.
        If LaunchClient = LaunchClientType.UKBRStudio Then
            If componentModelField.Nodes.Count > 0 Then
                MsgBox(rm.GetString("STR_NotAllZonesAppliedToADHWCircuit"), MsgBoxStyle.OkOnly)
                Return False
            End If
        End If

        '	Check if all of the circuits have been assigned at least one zone.
        For Each node In circuitModelField.Nodes
            ' A group node with no children serves no zones. Circuits already exported are let
            ' through even when they are empty.
            If node.Nodes.Count = 0 Then
                '	This is not correct.
                If Not CType(node.Tag, DHWGroup).Circuit.AlreadyExported Then
                    MsgBox(String.Format(rm.GetString("FMT_NameDoesNotServeAnyZones"), node.Text), MsgBoxStyle.OkOnly)
                    Return False
                End If
            End If
        Next

        '	Check if all of the circuit fields are filled in.
        For Each c As BaseCircuit In TheProject.Plantroom.Circuits
            ' Exported circuits skip every field check, and circuit types without a Case below
            ' pass with no checks at all.
            If Not c.AlreadyExported Then
                ' Each case checks the same core ranges: circuit length must be 0 or more,
                ' distribution efficiency must be in (0, 100] and pump efficiency must be in (0,
                ' 1]. Tank cases also require a positive height, insulation conductivity,
                ' insulation thickness and volume.
                Select Case c.Type
                    Case CircuitType.D_OneBoiler
                        ' The plain boiler circuit holds its own length, group and pump, while the
                        ' other types reach them through their DHWCircuit member.
                        With CType(c, dcircBoilerNoTank)
                            '	Circuit Length
                            If .CircuitLength < 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_CircuitLengthForNameShouldBeNoLessThan0"), c.Name))
                                Return False
                            End If
                            '	Distribution Efficiency
                            If .DHWGroup.DistributionEfficiency <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            ' Distribution efficiency is checked on a 0 to 100 scale: 85 and 100
                            ' pass, while 0 and 100.5 fail.
                            If .DHWGroup.DistributionEfficiency > 100 Then
                                MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100"), c.Name))
                                Return False
                            End If
                            '	Pump
                            If .Pump.Efficiency <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            ' Pump efficiency is checked as a fraction: 0.7 and 1 pass, while
                            ' 1.05, or a value entered as 70, fails.
                            If .Pump.Efficiency > 1 Then
                                MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1"), c.Name))
                                Return False
                            End If
                        End With
                    Case CircuitType.HD_BoilerTank
                        With CType(c, hdcircBoilerTank).DHWCircuit
                            '	Circuit Length
                            If .CircuitLength < 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_CircuitLengthForNameShouldBeNoLessThan0"), c.Name))
                                Return False
                            End If
                            '	Distribution Efficiency
                            If .DHWGroup.DistributionEfficiency <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .DHWGroup.DistributionEfficiency > 100 Then
                                MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100"), c.Name))
                                Return False
                            End If
                            '	Pump
                            If .Pump.Efficiency <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .Pump.Efficiency > 1 Then
                                MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1"), c.Name))
                                Return False
                            End If
                            '	Tank
                            If .Tank.Height <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_TankHeightForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .Tank.InsulationConductivity <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_TankInsCondForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .Tank.InsulationThickness <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_TankInsThicknessForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .Tank.Volume <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_TankVolumeForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                        End With
                    ' Same checks as the single-tank case; the tank is read from this type's
                    ' DHWCircuit.
                    Case CircuitType.HD_BoilerTankSHW
                        With CType(c, hdcircBoiler1TankSHW).DHWCircuit
                            '	Circuit Length
                            If .CircuitLength < 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_CircuitLengthForNameShouldBeNoLessThan0"), c.Name))
                                Return False
                            End If
                            '	Distribution Efficiency
                            If .DHWGroup.DistributionEfficiency <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .DHWGroup.DistributionEfficiency > 100 Then
                                MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100"), c.Name))
                                Return False
                            End If
                            '	Pump
                            If .Pump.Efficiency <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .Pump.Efficiency > 1 Then
                                MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1"), c.Name))
                                Return False
                            End If
                            '	Tank
                            If .Tank.Height <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_TankHeightForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .Tank.InsulationConductivity <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_TankInsCondForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .Tank.InsulationThickness <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_TankInsThicknessForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .Tank.Volume <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_TankVolumeForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                        End With
                    ' This type has a primary and a secondary tank, each checked separately with
                    ' its own messages.
                    Case CircuitType.HD_Boiler2TankSHW
                        With CType(c, hdcircBoiler2TankSHW).DHWCircuit
                            '	Circuit Length
                            If .CircuitLength < 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_CircuitLengthForNameShouldBeNoLessThan0"), c.Name))
                                Return False
                            End If
                            '	Distribution Efficiency
                            If .DHWGroup.DistributionEfficiency <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .DHWGroup.DistributionEfficiency > 100 Then
                                MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100"), c.Name))
                                Return False
                            End If
                            '	Pump
                            If .Pump.Efficiency <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .Pump.Efficiency > 1 Then
                                MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1"), c.Name))
                                Return False
                            End If
                            '	Primary Tank
                            If .PrimaryTank.Height <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_PrimaryTankHeightForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .PrimaryTank.InsulationConductivity <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_PrimaryTankInsCondForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .PrimaryTank.InsulationThickness <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_PrimaryTankInsThickForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .PrimaryTank.Volume <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_PrimaryTankVolumeForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            '	Secondary Tank
                            If .SecondaryTank.Height <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_SecondaryTankHeightForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .SecondaryTank.InsulationConductivity <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_SecondaryTankInsCondForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .SecondaryTank.InsulationThickness <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_SecondaryTankInsThickForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .SecondaryTank.Volume <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_SecondaryTankVolumeForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                        End With
                    ' The CHP case has no tank checks and adds the exchanger check below instead.
                    Case CircuitType.HD_BoilerCHP
                        With CType(c, hdcircBoilerCHP).DHWCircuit
                            '	Circuit Length
                            If .CircuitLength < 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_CircuitLengthForNameShouldBeNoLessThan0"), c.Name))
                                Return False
                            End If
                            '	Distribution Efficiency
                            If .DHWGroup.DistributionEfficiency <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .DHWGroup.DistributionEfficiency > 100 Then
                                MsgBox(String.Format(rm.GetString("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100"), c.Name))
                                Return False
                            End If
                            '	Pump
                            If .Pump.Efficiency <= 0 Then
                                MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeGreaterThan0"), c.Name))
                                Return False
                            End If
                            If .Pump.Efficiency > 1 Then
                                MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1"), c.Name))
                                Return False
                            End If
                            ' The exchanger setpoint is only checked when a bypass is set; with
                            ' HeatExchangerBypassType.None any setpoint is accepted.
                            If .Exchanger.Bypass <> HeatExchangerBypassType.None Then
                                If CDbl(.Exchanger.Setpoint) <= 0 Then
                                    MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameShouldBeGreaterThan0"), c.Name))
                                    Return False
                                End If
                            End If
                        End With
                End Select
            End If
        Next

        '	Validate completed.
        Return True

    End Function

    ''' <summary>
    ''' Rebuilds both tree models from TheProject, discarding every existing node, and then expands
    ''' both trees fully. The selection, drag and removal handlers call it to resync the views after
    ''' editing the model.
    ''' </summary>
    Private Sub InitTrees()

        '   Zones Tree
        Dim cnode As CircuitNode
        ' Both models are cleared first so that repeated calls do not duplicate nodes.
        circuitModelField.Nodes.Clear()
        componentModelField.Nodes.Clear()

        '   First do the circuits tree
        Dim hg As DHWGroup
        ' Maps each listed group to its node so that the second pass can place assigned zones
        ' under their group.
        Dim nodeTable As New Dictionary(Of BaseGroup, CircuitNode)
        Dim groupRemoves As New Collection(Of BaseGroup)

        For Each hg In TheProject.Plantroom.DHWGroups
            ' A group without a circuit gets no node and is queued for removal from the project.
            ' Zones still pointing at such a group end up in the Catch below and are unlinked.
            If hg.Circuit Is Nothing Then
                groupRemoves.Add(hg)
            Else
                cnode = New CircuitNode(hg.Circuit.Name, False, True, False)
                cnode.Image = imgs.Images("dhwcirc")
                cnode.Tag = hg
                cnode.Details = hg.Circuit.TypeStr
                ' Dictionary.Add throws on a duplicate key, so the same group object appearing
                ' twice in DHWGroups ends the rebuild here.
                nodeTable.Add(hg, cnode)
                circuitModelField.Nodes.Add(cnode)
            End If
        Next

        '	Purge empty groups
        For i As Integer = groupRemoves.Count - 1 To 0 Step -1
            ' Removal is done after the loop above so that DHWGroups is not changed while it is
            ' being enumerated.
            TheProject.Plantroom.DHWGroups.Remove(groupRemoves.Item(i))
        Next i

        Dim hs As HVACSystem
        Dim tnode As Node
        Dim z As Zone
        Dim cn As CircuitNode
        ' Second pass: one node per HVAC system, labelled with its name and its type in brackets,
        ' holding only that system's unassigned zones. Assigned zones go under their group node on
        ' the right instead.
        For Each hs In TheProject.Systems
            tnode = New Node()
            tnode.Text = hs.Name & " [" & hs.TypeStr & "]"
            tnode.Image = imgs.Images("system")
            tnode.Tag = hs
            For Each z In hs.Zones
                cn = New CircuitNode(z.Name, False, False, False)
                cn.Details = hs.Name
                cn.Tag = z
                cn.Image = imgs.Images("zload")
                If z.DHWGroup Is Nothing Then
                    tnode.Nodes.Add(cn)
                Else
                    Try
                        ' The Dictionary indexer throws when the zone's group has no node, for
                        ' example a group dropped above for having no circuit, or one missing from
                        ' DHWGroups. The zone is then unlinked and shown as unassigned.
                        nodeTable(z.DHWGroup).Nodes.Add(cn)
                    Catch ex As Exception
                        z.DHWGroup = Nothing
                        tnode.Nodes.Add(cn)
                    End Try
                End If
            Next
            ' Systems with no unassigned zone are left out of the left tree; ValidatePage relies
            ' on this to detect unassigned zones.
            If tnode.Nodes.Count > 0 Then componentModelField.Nodes.Add(tnode)
        Next
        tvwComponents.Model = componentModelField
        tvwComponents.ExpandAll()

        '   Finally expand the systems tree.
        tvwCircuits.Model = circuitModelField
        tvwCircuits.ExpandAll()

    End Sub

    '	Expand all nodes
    Private Sub btnExpandZones_Click(sender As Object, e As EventArgs) Handles btnExpandComps.Click
        tvwComponents.ExpandAll()
    End Sub

    '	Collapse all nodes
    Private Sub btnCollapseZones_Click(sender As Object, e As EventArgs) Handles btnCollapseComps.Click
        tvwComponents.CollapseAll()
    End Sub

    '   Refresh the zones tree
    Private Sub btnRefreshZones_Click(sender As Object, e As EventArgs) Handles btnRefreshComps.Click
        ' Rebuilds both trees, not only the zones tree.
        InitTrees()
    End Sub

    '   Remove the selected circuit from the project (and any linkages).
    '   This will move any zones belonging to the group to the left side - the zones remain in the project.
    Private Sub btnRemSys_Click(sender As Object, e As EventArgs) Handles btnRemCirc.Click
        RemoveSystems()
    End Sub

    '   Expand all nodes
    Private Sub btnSysExpand_Click(sender As Object, e As EventArgs) Handles btnCircExpand.Click
        tvwCircuits.ExpandAll()
    End Sub

    '	Collapse all nodes
    Private Sub btnSysCollapse_Click(sender As Object, e As EventArgs) Handles btnCircCollapse.Click
        tvwCircuits.CollapseAll()
    End Sub

    '   Refresh the systems tree
    Private Sub btnSysRefresh_Click(sender As Object, e As EventArgs) Handles btnCircRefresh.Click
        ' Performs the same full rebuild of both trees as the zones refresh button.
        InitTrees()
    End Sub

    '   Start the drag operation on the "Unassigned Zones" tree
    Private Sub tvwZones_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwComponents.ItemDrag
        '   This picks the list of nodes from this control from the TAG property
        dragSource = tvwComponents
        ' Passes the selected TreeNodeAdv collection as the drag data. The drop handlers read each
        ' item's Tag to reach the underlying model Node.
        tvwComponents.DoDragDrop(tvwComponents.SelectedNodes, DragDropEffects.All)
    End Sub

    '	Allow the drop operation if a collection of Treenodes is being dragged.
    Private Sub tvwSystems_DragEnter(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragEnter

        '   Only accept drops if it is a collection of TreeNodes being dragged.
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) Then
            ' Drops from either tree are accepted, so zones can also be moved from one group to
            ' another within this tree.
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    '	Collect the dragged items into a group on the system model
    Private Sub tvwSystems_DragDrop(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragDrop

        '	Get the selected DHW group, or create a new one
        Dim dhwg As DHWGroup = Nothing
        Dim cnode As CircuitNode = Nothing
        ' Any failure while resolving the drop target lands in the Catch, which creates a new
        ' group with a default boiler-no-tank circuit and a node for it. Examples are dropping on
        ' empty space, where DropPosition.Node is Nothing, or onto a node whose Tag is not a
        ' DHWGroup. The first drop onto an empty right tree takes this path too.
        Try
            '	Try to find a DHW Circuit node here. We may have to find its parent if we released on a component.
            Dim dropTarget As TreeNodeAdv = tvwCircuits.DropPosition.[Node]
            cnode = CType(dropTarget.Tag, CircuitNode)
            ' A circuit node is replaced by its first child and a zone node by its parent, so
            ' dropping onto a zone adds to that zone's group. A circuit node with no children
            ' throws here and goes to the Catch.
            If cnode.IsCircuit Then cnode = cnode.Nodes(0)
            If Not (cnode.IsCircuit Or cnode.IsGroup) Then cnode = cnode.Parent()
            dhwg = CType(cnode.Tag, DHWGroup)
        Catch ex As Exception
            dhwg = New DHWGroup
            Dim dc As New dcircBoilerNoTank(dhwg)
            ' The new circuit is added to the plantroom here, and its group node is added to the
            ' right model directly rather than through InitTrees.
            TheProject.Plantroom.Circuits.Add(dc)
            cnode = New CircuitNode(dhwg.Circuit.Name, False, True, False)
            cnode.Image = imgs.Images("dhwcirc")
            cnode.Tag = dhwg
            cnode.Details = dhwg.Circuit.TypeStr
            circuitModelField.Nodes.Add(cnode)
        End Try

        '	Get the dragged nodes.
        Dim tNodes As Collection(Of Node) = Nothing
        ' Nodes dragged within the right tree are gathered by their IsCircuit and IsGroup flags,
        ' and nodes from the left tree by their node type; both paths return only zone nodes.
        If dragSource Is tvwCircuits Then
            tNodes = GetNodesFromRight(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))))
        Else
            tNodes = GetNodesFromLeft(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))))
        End If

        '	Connect the zone objects to the new group.
        '   Moving the tree nodes between models isn't possible in the T93 tree so copy and delete the dragged nodes.
        tvwCircuits.SuspendLayout()
        tvwComponents.SuspendLayout()
        ' Each zone's DHWGroup is relinked first, and then its node is added under the target
        ' group node.
        For Each tnode As Node In tNodes
            Dim parentNode As Node = tnode.Parent
            CType(tnode.Tag, Zone).DHWGroup = dhwg
            cnode.Nodes.Add(tnode)
            ' parentNode is read before the Add, and this check relies on Add having detached the
            ' node from it. A left-hand system node that is now empty is removed, while an emptied
            ' group node, which is a CircuitNode, stays so that the empty circuit remains listed.
            If parentNode.Nodes.Count = 0 Then
                If Not parentNode.GetType() = GetType(CircuitNode) Then
                    parentNode.Parent.Nodes.Remove(parentNode)
                End If
            End If
        Next
        tvwCircuits.ResumeLayout()
        tvwComponents.ResumeLayout()

    End Sub

    '   Return a colleciton of nodes from the right side tree.
    Private Function GetNodesFromRight(data As ReadOnlyCollection(Of TreeNodeAdv)) As Collection(Of Node)

        ' Looks at each selected node and up to two levels below it, keeping only zone nodes
        ' (those that are neither circuit nor group), so selecting a group collects all of its
        ' zones. A zone selected together with its group is listed twice. Every node is cast to
        ' CircuitNode, which matches how the right-hand model is built.
        Dim nodes As New Collection(Of Node)
        For Each tnadv As TreeNodeAdv In data
            Dim cnode As CircuitNode = CType(tnadv.Tag, CircuitNode)
            For Each ctnode As CircuitNode In cnode.Nodes
                '   Add any child zones
                For Each tnode As CircuitNode In ctnode.Nodes
                    If Not (tnode.IsCircuit Or tnode.IsGroup) Then nodes.Add(tnode)
                Next
                If Not (ctnode.IsCircuit Or ctnode.IsGroup) Then nodes.Add(ctnode)
            Next
            If Not (cnode.IsCircuit Or cnode.IsGroup) Then nodes.Add(cnode)
        Next

        Return nodes

    End Function

    '   Return a colleciton of nodes from the left side tree.
    Private Function GetNodesFromLeft(data As ReadOnlyCollection(Of TreeNodeAdv)) As Collection(Of Node)

        ' Keeps nodes that are exactly of type CircuitNode and have a Tag, found at the selected
        ' node and up to two levels beneath it. System nodes are plain Node objects and are
        ' skipped, so selecting a system gathers all of its unassigned zones.
        Dim nodes As New Collection(Of Node)
        For Each tnadv As TreeNodeAdv In data
            Dim cnode As Node = CType(tnadv.Tag, Node)
            For Each ctnode As Node In cnode.Nodes
                '   Add any child zones
                For Each tnode As Node In ctnode.Nodes
                    If tnode.Tag IsNot Nothing Then
                        If tnode.GetType() Is GetType(CircuitNode) Then nodes.Add(tnode)
                    End If
                Next
                If ctnode.Tag IsNot Nothing Then
                    If ctnode.GetType() Is GetType(CircuitNode) Then nodes.Add(ctnode)
                End If
            Next
            If cnode.Tag IsNot Nothing Then
                If cnode.GetType() Is GetType(CircuitNode) Then nodes.Add(cnode)
            End If
        Next

        Return nodes

    End Function

    '	Start the drag operation on the systems tree
    Private Sub tvwSystems_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwCircuits.ItemDrag
        '   This picks the list of nodes from this control from the TAG property
        dragSource = tvwCircuits
        ' Setting dragSource here lets tvwZones_DragEnter accept this drag and makes
        ' tvwSystems_DragDrop read the data as right-tree nodes.
        tvwCircuits.DoDragDrop(tvwCircuits.SelectedNodes, DragDropEffects.All)
    End Sub

    '   Allow the drop operation if a collection of Treenodes is being dragged.
    Private Sub tvwZones_DragEnter(sender As Object, e As DragEventArgs) Handles tvwComponents.DragEnter

        '   Only accept drops if it is a collection of TreeNodes from the systems tree being dragged.
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) And dragSource Is tvwCircuits Then
            ' The left tree accepts a drop only while dragSource is the right tree, so zones
            ' cannot be dropped from the left tree back onto itself.
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    '   Send the dragged items back down to the component model.
    Private Sub tvwZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvwComponents.DragDrop

        '	Get the dragged nodes.
        Dim d As ReadOnlyCollection(Of TreeNodeAdv) = e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv)))
        ' Always gathered as right-tree nodes, since tvwZones_DragEnter only allows drops that
        ' started in that tree.
        Dim tNodes As Collection(Of Node) = GetNodesFromRight(d)

        '	Connect the zone objects to the new group.
        For Each tnode As CircuitNode In tNodes
            ' Each zone is handled in its own Try, and any exception is swallowed, so one failure
            ' does not stop the others. The unlink and the removal from the right tree happen
            ' first, so a later failure leaves that zone out of both trees until the next
            ' InitTrees.
            Try
                Dim z As Zone = CType(tnode.Tag, Zone)
                z.DHWGroup = Nothing
                tnode.Parent.Nodes.Remove(tnode)

                ' get the parent system
                Dim hs As HVACSystem = Nothing
                ' Finds the system that owns the zone by GUID and stops at the first match. If no
                ' system matches, hs stays Nothing and building the node label below throws into
                ' the Catch.
                For Each sys As HVACSystem In TheProject.Systems
                    If sys.FindMemberByGUID(z.GUID) IsNot Nothing Then hs = sys
                    If Not hs Is Nothing Then Exit For
                Next

                ' get the tree node that corresponds to the parent
                Dim parentNode As Node = Nothing
                ' Matches by reference on Tag, since left-hand system nodes are tagged with their
                ' HVACSystem.
                For Each nod As Node In componentModelField.Nodes
                    If nod.Tag Is hs Then
                        parentNode = nod
                        Exit For
                    End If
                Next

                ' if no parent node, need to create it
                If parentNode Is Nothing Then
                    ' A system node is missing when all of that system's zones had been assigned,
                    ' because InitTrees omits such systems.
                    parentNode = New Node()
                    parentNode.Text = hs.Name & " [" & hs.TypeStr & "]"
                    parentNode.Image = imgs.Images("system")
                    parentNode.Tag = hs
                    componentModelField.Nodes.Add(parentNode)
                End If

                ' add the tree node to the parent
                parentNode.Nodes.Add(tnode)
            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Shows a schematic of the selected group's circuit in circPanel, loaded as an embedded PNG
    ''' resource named after the circuit type.
    ''' </summary>
    Private Sub UpdateImage()
        Dim c As CircuitNode
        ' Reading SelectedNode.Tag fails when nothing is selected; the panel image and the grid
        ' are then cleared.
        Try
            c = CType(tvwCircuits.SelectedNode.Tag, CircuitNode)
        Catch ex As Exception
            '	No image available
            circPanel.Image = Nothing
            circPanel.Refresh()
            pgCircuit.SelectedObject = Nothing
            Exit Sub
        End Try

        ' get the ancestor group
        While Not c.IsGroup
            ' Walks up from a zone node to its group node, whose Tag is the DHWGroup; its Circuit
            ' is then read late-bound.
            c = c.Parent
        End While
        Dim circ As BaseCircuit = c.Tag.Circuit

        '	Get the circuit type
        Dim pic As Bitmap = Nothing
        Dim res As String = ""
        If circ IsNot Nothing Then
            ' find the top level circuit
            Dim t As BaseCircuit = circ
            ' Only one level of Parent is followed, so for a nested DHW circuit the image is
            ' chosen from the circuit that encloses it.
            If t.Parent IsNot Nothing Then t = t.Parent

            ' The first three cases choose no image and leave res empty, as do types with no Case
            ' at all.
            Select Case t.Type()
                Case CircuitType.SHW_Port
                Case CircuitType.H_BoilerCHPPort
                Case CircuitType.D_BoilerExch
                Case CircuitType.D_OneBoiler
                    res = "dhwcirc_boilernotank"
                Case CircuitType.HD_Boiler2TankSHW
                    res = "hdcirc_boiler2tankshw_d"
                Case CircuitType.HD_BoilerCHP
                    res = "hdcirc_chp_d"
                Case CircuitType.HD_BoilerTank
                    res = "hdcirc_boilertank_d"
                Case CircuitType.HD_BoilerTankSHW
                    res = "hdcirc_boilertankshw_d"
                Case CircuitType.HDC_CHP
                    res = "trigen_d"
            End Select
        Else
            pgCircuit.SelectedObject = Nothing
        End If

        '	Try to get the image
        Try
            ' The resource name is the class's namespace, then res, then .png. When no stream is
            ' found, or creating the Bitmap fails and the exception is swallowed, pic stays
            ' Nothing and the panel is cleared below.
            res = Me.GetType().Namespace & "." & res & ".png"

            Dim aStream As Stream = Me.GetType().Assembly().GetManifestResourceStream(res)
            If aStream IsNot Nothing Then
                pic = New Bitmap(aStream)
            End If
        Catch ex As Exception
        End Try

        If pic IsNot Nothing Then
            circPanel.SetSystemImage(pic)
            circPanel.Init()
        Else
            circPanel.Image = Nothing
            circPanel.Refresh()
        End If

        ' Reapplies the size mode for whichever image is now shown, or leaves the mode unchanged
        ' when the image was cleared.
        FitImage()

    End Sub

    Private Sub btnRemoveSystem_Click(sender As Object, e As EventArgs) Handles btnRemoveSystem.Click
        RemoveSystems()
    End Sub

#Region "System Selection"

    ''' <summary>
    ''' The menu opens for the current selection rather than the node under the cursor, and only
    ''' when that node reports IsCircuit.
    ''' </summary>
    Private Sub tvwCircuits_NodeMouseClick(sender As Object, e As TreeNodeAdvMouseEventArgs) Handles tvwCircuits.NodeMouseClick

        '	Check for Right Click
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If tvwCircuits.SelectedNode Is Nothing Then Exit Sub

            Dim n As Node = tvwCircuits.SelectedNode.Tag
            If CType(n, CircuitNode).IsCircuit Then
                mnuCircuits.Show(Cursor.Position.X, Cursor.Position.Y)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the selected node's group circuit in the grid; with several nodes selected, only the
    ''' first one is used.
    ''' </summary>
    Private Sub tvwCircuits_SelectionChanged(sender As Object, e As EventArgs) Handles tvwCircuits.SelectionChanged

        ' bInit stays True across the grid refill, UpdateImage and ExpandAllGridItems, so
        ' grid-item changes made during this code do not open editor dialogs.
        bInit = True
        Try
            ' Failures, such as an empty selection, are swallowed and leave the grid's previous
            ' object in place; UpdateImage then clears the grid if nothing is selected.
            Dim cn As CircuitNode = CType(tvwCircuits.SelectedNodes(0).Tag, CircuitNode)
            If Not cn.IsGroup Then
                ' Only one step up is taken, which covers zone nodes that sit directly under a
                ' group.
                cn = cn.Parent
            End If
            Dim c As BaseCircuit = cn.Tag.Circuit
            pgCircuit.SelectedObject = c
        Catch ex As Exception
        End Try
        UpdateImage()
        pgCircuit.ExpandAllGridItems()
        bInit = False

    End Sub

#End Region

#Region "System Manipulation"

    '   Remove the selected circuits from the project (and any corresponding groups).
    Private Sub RemoveSystems()

        ' Works from the current selection and edits only the project model, then rebuilds both
        ' trees with InitTrees instead of removing nodes one at a time.
        Dim nodes As ReadOnlyCollection(Of TreeNodeAdv) = tvwCircuits.SelectedNodes

        For Each n As TreeNodeAdv In nodes
            Dim cn As CircuitNode = n.Tag

            '   Ensure we have the Group object.  If we do then remove all Zones from it.
            '   If this Group is not associated with any other circuits in the project, remove it.
            If cn.IsGroup Then
                Dim g As BaseGroup = cn.Tag
                Dim c As BaseCircuit = g.Circuit
                ' Groups whose circuit has a Parent are skipped entirely: their zones stay linked
                ' and nothing is removed.
                If c.Parent Is Nothing Then
                    For Each z As CircuitNode In cn.Nodes
                        CType(z.Tag, Zone).DHWGroup = Nothing
                    Next
                    ' The circuit is cleared and its zones unlinked even when it is already
                    ' exported. Only the removal of the group and circuit from the plantroom is
                    ' held back for exported circuits.
                    c.Clear()
                    If Not c.AlreadyExported Then
                        TheProject.Plantroom.DHWGroups.Remove(g)
                        TheProject.Plantroom.Circuits.Remove(c)
                    End If
                End If
            Else
                '   We are only viewing Zones in this tree so remove the Zone from the DHW group
                CType(cn.Tag, Zone).DHWGroup = Nothing
            End If

        Next

        ' The rebuild puts every unlinked zone back under its system in the left tree.
        InitTrees()

    End Sub

    '   Respond to the Delete key.
    Private Sub tvwCircuits_KeyDown(sender As Object, e As KeyEventArgs) Handles tvwCircuits.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveSystems()
        End If
    End Sub

    Private Sub NewCircuit(newCirc As BaseCircuit)

        ' The circuit is added and the trees rebuilt. InitTrees lists groups from
        ' Plantroom.DHWGroups, so a node appears only if the circuit's group is in that list.
        TheProject.Plantroom.Circuits.Add(newCirc)
        InitTrees()

    End Sub

    ''' <summary>
    ''' Get the unique groups associated with the selected nodes.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetGroups() As Collection(Of BaseGroup)

        ' Besides collecting the distinct groups, this clears each group's top-level circuit and
        ' removes it from the plantroom, so callers must attach a new circuit afterwards.
        Dim nodes As ReadOnlyCollection(Of TreeNodeAdv) = tvwCircuits.SelectedNodes
        Dim groupSet As New Collection(Of BaseGroup)
        Dim cnode As CircuitNode

        For Each n As TreeNodeAdv In nodes
            cnode = n.Tag
            ' Walks up from any selected node to its group node, so several selected zones of one
            ' group yield that group only once.
            While Not cnode.IsGroup
                cnode = cnode.Parent
            End While
            Dim group As HeatGroup = cnode.Tag

            '	Only add the group once
            If Not groupSet.Contains(group) Then
                Dim c As BaseCircuit = group.Circuit
                ' A circuit nested under a parent is cleared and removed through its parent, which
                ' is the circuit held in the plantroom list.
                If c.Parent IsNot Nothing Then c = c.Parent
                c.Clear()
                TheProject.Plantroom.Circuits.Remove(c)
                groupSet.Add(group)
            End If
        Next

        Return groupSet

    End Function

#End Region

    ''' <summary>
    ''' Replaces each selected group's circuit with a new boiler-no-tank circuit built on the same
    ''' group, so the group's zone links carry over.
    ''' </summary>
    Private Sub BoilerNoTankToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles BoilerNoTankToolStripMenuItem1.Click

        '   First, validate the selection.
        '   If there are any ZoneNodes selected then ensure that they all have the same parent.
        '   If the selection is a CircuitNode then fine.
        Dim g As Collection(Of BaseGroup) = GetGroups()

        '	If there are any groups selected then replace the current circuit assigned to the group with the appropriate options.
        For Each group As DHWGroup In g
            ' GetGroups has already cleared and removed the top-level circuits; RemoveCircuit
            ' repeats the removal through the same parent step unless the circuit is marked
            ' exported.
            RemoveCircuit(group.Circuit)
            Dim c As New dcircBoilerNoTank(group)
            TheProject.Plantroom.Circuits.Add(c)
        Next
        ' The rebuild shows the new circuit names and type text.
        InitTrees()

    End Sub

    Private Sub BoilerNoTankToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BoilerNoTankToolStripMenuItem.Click
        ' Creates a circuit with its own new, empty group; zones are assigned to it afterwards by
        ' dragging.
        NewCircuit(New dcircBoilerNoTank(New DHWGroup()))
    End Sub

    ''' <summary>
    ''' Removes the circuit's top-level owner from the plantroom. Nothing is ignored, only one
    ''' Parent level is followed, and exported circuits are kept.
    ''' </summary>
    Private Sub RemoveCircuit(_circ As BaseCircuit)

        If _circ Is Nothing Then Exit Sub
        If _circ.Parent IsNot Nothing Then _circ = _circ.Parent
        If _circ.AlreadyExported Then Exit Sub
        TheProject.Plantroom.Circuits.Remove(_circ)

    End Sub

    ''' <summary>
    ''' Reapplies the size mode whenever the panel is resized.
    ''' </summary>
    Private Sub circPanel_SizeChanged(sender As Object, e As EventArgs) Handles circPanel.SizeChanged
        FitImage()
    End Sub

    ''' <summary>
    ''' Zooms when the image is larger than the panel in either dimension and otherwise centres it
    ''' at full size. For example, a 500x200 image in a 400x300 panel zooms because 400 is less than
    ''' 500, while in a 600x400 panel it is centred. With no image, nothing changes.
    ''' </summary>
    Private Sub FitImage()
        If circPanel.Image IsNot Nothing Then
            If circPanel.Size.Width < circPanel.Image.Size.Width Or circPanel.Size.Height < circPanel.Image.Size.Height Then
                circPanel.SizeMode = PictureBoxSizeMode.Zoom
            Else
                circPanel.SizeMode = PictureBoxSizeMode.CenterImage
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the user picks a grid item holding boiler or CHP profiles, opens the matching modal
    ''' editor on that value's late-bound profiles member. The null-conditional makes items with no
    ''' value match neither type, and each dialog is disposed once it closes.
    ''' </summary>
    Private Sub pgCircuit_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles pgCircuit.SelectedGridItemChanged
        If bInit = False Then
            If pgCircuit.SelectedGridItem.Value?.GetType() Is GetType(compBoiler.BoilerProfilesObject) Then
                Dim f As New frmBoilerEditor(pgCircuit.SelectedGridItem.Value.profiles)
                f.ShowDialog()
                f.Dispose()
            End If
            If pgCircuit.SelectedGridItem.Value?.GetType() Is GetType(compCHP.CHPProfileObject) Then
                Dim f As New frmCHPEditor(pgCircuit.SelectedGridItem.Value.profiles)
                f.ShowDialog()
                f.Dispose()
            End If
        End If
    End Sub

End Class
