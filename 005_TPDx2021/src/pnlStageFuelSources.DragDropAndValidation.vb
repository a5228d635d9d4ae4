' Lets the user bind plant components and circuits to fuel sources by dragging between two trees,
' set a source's fuel type from a context menu, detach items or delete sources, and checks the
' result before the page is left. Each tree row reaches the model through its Tag. A fuel-source
' parent row's Tag is the IFuelSource itself, while other fuel rows carry a Tag whose FuelSource
' or ElecSource property gets reassigned. Changes are written straight to those model objects and
' to TheProject.Plantroom.FuelSources, then InitTrees redraws from the model instead of moving
' rows in place. The dragSource field, set when a drag starts in the circuits tree, tells the drop
' handlers where the dragged rows came from.
Option Explicit On
Imports System.Collections.ObjectModel
Imports EDSL.Controls.Tree
Imports EDSL.Utils

Partial Public Class pnlStageFuelSources
    Inherits TPDx2021.pnlBase

    ''' <summary>
    ''' Handles a drop onto the circuits tree. It finds the target fuel source, creating one if the
    ''' drop is not on a source, collects the dragged items that should point at it, and rewires
    ''' them. Dragged fuel-source parent rows are never attached themselves, so dropping one source
    ''' onto another moves all its child items to the target, and the emptied source stays in the
    ''' project list.
    ''' </summary>
    Private Sub tvwSystems_DragDrop(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragDrop

        ' The payload type matches what tvwSystems_ItemDrag hands to DoDragDrop and what the
        ' components tree's DragEnter checks for.
        Dim arrSelectedNodes As ReadOnlyCollection(Of TreeNodeAdv) = CType(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))
        Dim thisFuelSource As IFuelSource = Nothing

        Try
            ' Climbs from the row under the cursor to its fuel-source parent, so dropping on any
            ' child row still targets that row's source. A drop on empty space leaves
            ' thisFuelSource as Nothing. Any cast or null failure during the climb is swallowed
            ' with the same result.
            If Not tvwCircuits.DropPosition.Node Is Nothing Then
                Dim DropNode As FuelNode = CType(tvwCircuits.DropPosition.Node.Tag, FuelNode)
                Do While Not DropNode.IsFuelSourceParentNode
                    DropNode = CType(DropNode.Parent, FuelNode)
                Loop
                thisFuelSource = CType(DropNode.Tag, IFuelSource)
            End If
        Catch ex As Exception

        End Try

        'if no fuel source recognised, add a new one
        If thisFuelSource Is Nothing Then
            ' The new source starts as FuelType.Unassigned, so ValidatePage rejects it until it is
            ' given a type from the context menu.
            thisFuelSource = New FuelSourceDefaults(FuelType.Unassigned)
            TheProject.Plantroom.FuelSources.Add(thisFuelSource)
        End If

        ' Holds model nodes rather than tree rows. Every entry is later cast to FuelNode, whose
        ' Tag exposes FuelSource and ElecSource.
        Dim NodesToAttach As New Collection(Of Node)

        'generate a list of compliant nodes which need attaching
        If dragSource Is tvwCircuits Then
            ' Within the circuits tree, children are gathered before their parent item.
            ' Fuel-source parent rows are skipped at both levels, so a source is never attached to
            ' another source.
            For Each itemDragged As TreeNodeAdv In arrSelectedNodes
                Dim thisItem As FuelNode = CType(itemDragged.Tag, FuelNode)

                'loop thru. any children circuits' children adding them immediately
                For Each n In thisItem.Nodes
                    Dim fn As FuelNode = CType(n, FuelNode)
                    If Not fn.IsFuelSourceParentNode Then NodesToAttach.Add(fn)
                Next

                '...then add the 'parent' circuit if it's a normal circuit (CHP has no parent node)
                If Not thisItem.IsFuelSourceParentNode Then NodesToAttach.Add(thisItem)
            Next
        Else
            ' From any other drag source, each dragged row is walked three levels deep: circuit,
            ' circulations, then components. Entries are added bottom-up, and only when their Tag
            ' is not Nothing.
            For Each circuitNode As TreeNodeAdv In arrSelectedNodes
                Dim thisCircuit As Node = CType(circuitNode.Tag, Node)
                For Each n In thisCircuit.Nodes 'loop thru. circulations
                    For Each compo As Node In n.Nodes
                        If compo.Tag IsNot Nothing Then NodesToAttach.Add(compo)
                    Next
                    If n.Tag IsNot Nothing Then NodesToAttach.Add(n)
                Next
                If thisCircuit.Tag IsNot Nothing Then NodesToAttach.Add(thisCircuit)
            Next
        End If

        'switch 'nodes to attach' onto the fuel source
        For Each nodeToAttach As FuelNode In NodesToAttach
            ' A node flagged CHPElec gets the source as ElecSource, and every other node gets it
            ' as FuelSource. For example, with two collected nodes where only one is flagged, both
            ' end up linked to the same target, but through different properties.
            If nodeToAttach.CHPElec Then
                nodeToAttach.Tag.ElecSource = thisFuelSource
            Else
                nodeToAttach.Tag.FuelSource = thisFuelSource
            End If
        Next

        ' Redraws from the changed model. The rows themselves were never moved, so without this
        ' the display would still show the old assignment.
        InitTrees()

    End Sub

    ''' <summary>
    ''' Records tvwCircuits as dragSource before the drag starts. Both drop handlers rely on that
    ''' value: the in-tree drop uses it to pick its collection rule, and the components tree's
    ''' DragEnter uses it to decide whether to accept the drop.
    ''' </summary>
    Private Sub tvwSystems_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwCircuits.ItemDrag

        dragSource = tvwCircuits
        tvwCircuits.DoDragDrop(tvwCircuits.SelectedNodes, DragDropEffects.All)

    End Sub

    ''' <summary>
    ''' Accepts a drop onto the components tree only when the payload is a tree-row selection and
    ''' the drag began in the circuits tree. Anything else gets DragDropEffects.None, so the drop
    ''' handler below receives circuit-tree selections.
    ''' </summary>
    Private Sub tvwZones_DragEnter(ByVal sender As Object,
                                   ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwComponents.DragEnter

        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) _
        AndAlso dragSource Is tvwCircuits Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    '**************************************************************************
    ' Purpose: handle dropping circuit nodes onto the components tree, detaching them from their fuel source
    '**************************************************************************
    Private Sub tvwZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvwComponents.DragDrop

        ' Uses the same collection rule as the in-tree drop: each item's non-parent children, then
        ' the item itself unless it is a fuel-source parent row. Dropping a whole source therefore
        ' unhooks all its items but leaves the source in the project list.
        Dim selectedCircuitNodes As ReadOnlyCollection(Of TreeNodeAdv) = CType(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))
        Dim NodesToDetach As New Collection(Of FuelNode)
        For Each treeNodeAdv As TreeNodeAdv In selectedCircuitNodes
            Dim circuitNode As FuelNode = CType(treeNodeAdv.Tag, FuelNode)
            For Each n In circuitNode.Nodes
                Dim fn As FuelNode = CType(n, FuelNode)
                If Not fn.IsFuelSourceParentNode Then NodesToDetach.Add(fn)
            Next
            If Not circuitNode.IsFuelSourceParentNode Then NodesToDetach.Add(circuitNode)
        Next
        ' Clearing the link is what detaches an item. CHPElec nodes lose ElecSource, and the rest
        ' lose FuelSource.
        For Each nodeToDetach As FuelNode In NodesToDetach
            If nodeToDetach.CHPElec Then
                nodeToDetach.Tag.ElecSource = Nothing
            Else
                nodeToDetach.Tag.FuelSource = Nothing
            End If
        Next
        ' Redraws from the model, so the detached items no longer appear under any source.
        InitTrees()

    End Sub

    ''' <summary>
    ''' Shows a message and returns False at the first blocking problem. Checks run in this order:
    ''' leftover components and chiller fuels (LCUKBR projects only), then each fuel source's name,
    ''' type and library link. The district-heating efficiency check only warns and never blocks.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean

        ' Must run before any check, because every check below reads TheProject rather than the
        ' trees.
        Initialise(TheProject) 'update objects from control contents

        If LCUKBR() Then 'rule for LCUKBR only

            'ensure all components are applied to a fuel source
            If componentModelField.Nodes.Count > 0 Then
                ' A non-empty components model is the test used here; even one leftover node fails
                ' validation.
                MsgBox(RM.GetString("STR_NotAllComponentsAppliedToAFuelSource"))
                Return False
            End If

            'disallow chillers attached to incompatible fuels
            For Each circuit In TheProject.Plantroom.Circuits
                ' Every component of every circuit is visited. Component types other than Boiler
                ' and Chiller pass without checks.
                For Each cmp In circuit.Components
                    Select Case cmp.ComponentType
                        Case ComponentType.Boiler
                            Dim boiler As compBoiler = CType(cmp, compBoiler)
                            For Each prf As compBoilerProfile In boiler.BoilerProfiles
                                ' Only profiles whose source is set and counts as district heating
                                ' are examined. The message treats each point's Y as the
                                ' generation efficiency in percent.
                                If prf.FuelSource IsNot Nothing AndAlso FuelIsDistrictHeating(prf.FuelSource.Type) Then
                                    For Each pt In prf.EfficiencyProfile
                                        If Not pt.Y = 100 Then
                                            MsgBox(String.Format("{0}, boiler {1} - {2}: Generation efficiency should be set to 100% for district heating networks; see online documentation.", circuit.Name, boiler.Name, prf.Name))
                                            ' Exit For leaves only the point loop, so each profile
                                            ' gets at most one message and validation carries on.
                                            ' For example, a profile with points 100, 95, 90 warns
                                            ' once at 95, and the page can still pass.
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                        Case ComponentType.Chiller
                            Dim ch As compChiller = CType(cmp, compChiller)
                            For Each prf As compChillerProfile In ch.ChillerProfiles
                                ' The five listed fuel types fall into the empty Case and pass.
                                ' Any other type, Unassigned included, shows the allowed list and
                                ' fails at once.
                                Select Case prf.FuelSource.Type
                                    Case FuelType.Biogas, FuelType.NaturalGas,
                                         FuelType.LPG, FuelType.FuelOil, FuelType.GridSuppliedElectricity
                                    Case Else
                                        MsgBox(RM.GetString("STR_ChillersMayOnlyBeAppliedTo") & vbCrLf _
                                           & RM.GetString("LBL_Biogas") & vbCrLf _
                                           & RM.GetString("LBL_GridSuppliedElectricity") & vbCrLf _
                                           & RM.GetString("LBL_LPG") & vbCrLf _
                                           & RM.GetString("LBL_NaturalGas") & vbCrLf _
                                           & RM.GetString("LBL_Oil")
                                       )
                                        Return False
                                End Select
                            Next
                    End Select
                Next
            Next

        End If

        'ensure fuel sources have unique names
        Dim theseNames As New List(Of String)
        ' Each source is checked for its name first, then its type. Names are compared with
        ' List.Contains default string equality, which is exact and case-sensitive, so "Gas" and
        ' "gas" both pass. For sources named Gas, Oil, Gas, the third fails on its name before its
        ' type is looked at.
        For Each fuelSource As IFuelSource In TheProject.Plantroom.FuelSources
            If theseNames.Contains(fuelSource.Name) Then
                MsgBox(FmtStr("FMT_DuplicatedFuelSource", fuelSource.Name))
                Return False
            End If
            theseNames.Add(fuelSource.Name)
            ' Sources created by a drop onto empty space start Unassigned and fail here until the
            ' menu gives them a type.
            If fuelSource.Type = FuelType.Unassigned Then
                MsgBox(RM.GetString("STR_FuelSourceDoesNotHaveATypeApplied"))
                Return False
            End If
            ' An Imported source is accepted only if its TPDObject is set.
            If fuelSource.Type = FuelType.Imported AndAlso fuelSource.TPDObject Is Nothing Then
                MsgBox(RM.GetString("STR_FuelSourceNotFoundInLibraryCannotProceed"))
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Same action as pressing Delete in the circuits tree.
    ''' </summary>
    Private Sub btnRemoveSystem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveSystem.Click

        RemoveSystems()

    End Sub

    ''' <summary>
    ''' Opens the fuel-type menu only on a right-click over a row whose Tag is a CircuitNode with
    ''' IsCircuit set. Any other Tag makes the cast or the property access throw, and the empty
    ''' Catch means no menu appears.
    ''' </summary>
    Private Sub tvwCircuits_NodeMouseClick(sender As Object, e As TreeNodeAdvMouseEventArgs) Handles tvwCircuits.NodeMouseClick

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            If tvwCircuits.SelectedNode IsNot Nothing Then
                Try
                    Dim clickedNode As CircuitNode = CType(tvwCircuits.SelectedNode.Tag, CircuitNode)
                    If Not clickedNode.IsCircuit Then Exit Sub
                    mnuFuelSources.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

    Private Sub tvwCircuits_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tvwCircuits.SelectionChanged

        If tvwCircuits.SelectedNodes.Count > 0 Then
            If TypeOf tvwCircuits.SelectedNodes(0).Tag Is CircuitNode Then
                Try
                    Dim clickedNode As CircuitNode = CType(tvwCircuits.SelectedNodes(0).Tag, CircuitNode)
                    If Not clickedNode.IsCircuit Then clickedNode = CType(clickedNode.Parent, CircuitNode)
                    Dim boilerSource As IFuelSource = CType(clickedNode.Tag, IFuelSource)
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Deletes whole fuel sources, not single items. Each selected row is mapped to its fuel-source
    ''' parent, so selecting one item removes that entire source and unhooks all its items. The
    ''' mapping climbs only one level, so a deeper row would map to its immediate parent instead.
    ''' </summary>
    Private Sub RemoveSystems()

        'remove the selected node from the fuel source
        Dim arrSelectedNodes As ReadOnlyCollection(Of TreeNodeAdv) = tvwCircuits.SelectedNodes
        Dim NodesToDetach As New Collection(Of FuelNode)

        'remove duplicate fuel sources
        For Each itemDragged As TreeNodeAdv In arrSelectedNodes
            Dim thisItem As FuelNode = CType(itemDragged.Tag, FuelNode)
            If Not thisItem.IsFuelSourceParentNode Then thisItem = CType(thisItem.Parent, FuelNode)
            ' Contains keeps each source once. For example, two selected items under the same
            ' source plus that source's own row yield a single entry.
            If Not NodesToDetach.Contains(thisItem) Then NodesToDetach.Add(thisItem)
        Next

        For Each nodeToDetach As FuelNode In NodesToDetach
            ' The parent row's Tag is the IFuelSource to drop. Its child rows carry the items
            ' whose links to it are cleared next.
            Dim thisCHPFS As IFuelSource = CType(nodeToDetach.Tag, IFuelSource)
            For Each n As FuelNode In nodeToDetach.Nodes
                If n.CHPElec Then
                    n.Tag.ElecSource = Nothing
                Else
                    n.Tag.FuelSource = Nothing
                End If
            Next
            ' A source flagged AlreadyExported stays in the project list, although its items were
            ' still unhooked above. Other sources are removed outright.
            If Not thisCHPFS.AlreadyExported Then TheProject.Plantroom.FuelSources.Remove(thisCHPFS)
        Next

        'reload the tree
        InitTrees()

    End Sub

    ''' <summary>
    ''' Shared handler for every fuel-type menu entry. It maps the clicked item to a FuelType and
    ''' applies that type to the selected source rows.
    ''' </summary>
    Private Sub ALL_FuelTypeMenuItems_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles CoalToolStripMenuItem.Click,
            DualFuelAppliancesMineralWoodToolStripMenuItem.Click,
            AnthraciteToolStripMenuItem.Click, LPGToolStripMenuItem.Click,
            WasteHeatToolStripMenuItem.Click, CustomToolStripMenuItem.Click,
            BiomassToolStripMenuItem.Click,
            BiogasToolStripMenuItem.Click,
            FuelOilToolStripMenuItem.Click, NaturalGasToolStripMenuItem.Click, UnassignToolStripMenuItem.Click, ManufacturedSmokelessFuelincCokeToolStripMenuItem.Click, GridSuppliedElectricityToolStripMenuItem.Click, GridDisplacedElectricityToolStripMenuItem.Click,
            DH_Boilers_MainsGas_MenuItem.Click, DH_Boilers_LPG_MenuItem.Click, DH_Boilers_Oil_MenuItem.Click, DH_Boilers_MineralOilBiodiesel_MenuItem.Click, DH_Boilers_HVOCookingOil_MenuItem.Click, DH_Boilers_FAMEAnimalVegetableOils_MenuItem.Click, DH_Boilers_B30D_MenuItem.Click, DH_Boilers_Coal_MenuItem.Click, DH_SpecifyValues_MenuItem.Click, DH_ElectricHP_MenuItem.Click, DH_Recovered_WasteCombustion_MenuItem.Click, DH_Boilers_Biomass_MenuItem.Click, DH_Boilers_Biogas_MenuItem.Click, DH_Recovered_PowerStations_MenuItem.Click, DH_Recovered_HighGradeProcess_MenuItem.Click, DH_Recovered_LowGradeProcess_MenuItem.Click, DH_Recovered_Geothermal_MenuItem.Click, DH_Electricity_Pumping_MenuItem.Click, DH_Electricity_NewCHP_Export_MenuItem.Click, DH_Electricity_NewCHP_Flexible_MenuItem.Click, DH_Electricity_NewCHP_Standard_MenuItem.Click, DH_Electricity_2015plusCHP_Export_MenuItem.Click, DH_Electricity_2015plusCHP_Flexible_MenuItem.Click, DH_Electricity_2015plusCHP_Standard_MenuItem.Click, DH_Electricity_pre2015CHP_Export_MenuItem.Click, DH_Electricity_pre2015CHP_Flexible_MenuItem.Click, DH_Electricity_pre2015CHP_Standard_MenuItem.Click
        Dim selectedFuelType As FuelType = FuelType.Unassigned
        ' Select Case True takes the first case whose comparison holds. An unmatched sender falls
        ' to Case Else and yields Unassigned, the same result as the explicit Unassign entry.
        Select Case True
            Case sender Is WasteHeatToolStripMenuItem : selectedFuelType = FuelType.WasteHeat
            Case sender Is UnassignToolStripMenuItem : selectedFuelType = FuelType.Unassigned
            Case sender Is NaturalGasToolStripMenuItem : selectedFuelType = FuelType.NaturalGas
            Case sender Is ManufacturedSmokelessFuelincCokeToolStripMenuItem : selectedFuelType = FuelType.ManufacturedSmokelessFuel
            Case sender Is LPGToolStripMenuItem : selectedFuelType = FuelType.LPG
            Case sender Is GridSuppliedElectricityToolStripMenuItem : selectedFuelType = FuelType.GridSuppliedElectricity
            Case sender Is GridDisplacedElectricityToolStripMenuItem : selectedFuelType = FuelType.GridDisplacedElectricity
            Case sender Is FuelOilToolStripMenuItem : selectedFuelType = FuelType.FuelOil
            Case sender Is DualFuelAppliancesMineralWoodToolStripMenuItem : selectedFuelType = FuelType.DualFuel
            Case sender Is CustomToolStripMenuItem : selectedFuelType = FuelType.Custom
            Case sender Is CoalToolStripMenuItem : selectedFuelType = FuelType.Coal
            Case sender Is BiomassToolStripMenuItem : selectedFuelType = FuelType.Biomass
            Case sender Is BiogasToolStripMenuItem : selectedFuelType = FuelType.Biogas
            Case sender Is AnthraciteToolStripMenuItem : selectedFuelType = FuelType.Anthracite

            Case sender Is DH_Boilers_B30D_MenuItem : selectedFuelType = FuelType.DH21_Blr_B30D
            Case sender Is DH_Boilers_Biogas_MenuItem : selectedFuelType = FuelType.DH21_Blr_Biogas
            Case sender Is DH_Boilers_Biomass_MenuItem : selectedFuelType = FuelType.DH21_Blr_Biomass
            Case sender Is DH_Boilers_Coal_MenuItem : selectedFuelType = FuelType.DH21_Blr_Coal
            Case sender Is DH_Boilers_FAMEAnimalVegetableOils_MenuItem : selectedFuelType = FuelType.DH21_Blr_FAME
            Case sender Is DH_Boilers_HVOCookingOil_MenuItem : selectedFuelType = FuelType.DH21_Blr_HVO
            Case sender Is DH_Boilers_LPG_MenuItem : selectedFuelType = FuelType.DH21_Blr_LPG
            Case sender Is DH_Boilers_MainsGas_MenuItem : selectedFuelType = FuelType.DH21_Blr_Gas
            Case sender Is DH_Boilers_MineralOilBiodiesel_MenuItem : selectedFuelType = FuelType.DH21_Blr_MinOilBiodiesel
            Case sender Is DH_Boilers_Oil_MenuItem : selectedFuelType = FuelType.DH21_Blr_Oil
            Case sender Is DH_ElectricHP_MenuItem : selectedFuelType = FuelType.DH21_ElecHP
            Case sender Is DH_Electricity_2015plusCHP_Export_MenuItem : selectedFuelType = FuelType.DH21_ElecCHP2015plus_Export
            Case sender Is DH_Electricity_2015plusCHP_Flexible_MenuItem : selectedFuelType = FuelType.DH21_ElecCHP2015plus_Flex
            Case sender Is DH_Electricity_2015plusCHP_Standard_MenuItem : selectedFuelType = FuelType.DH21_ElecCHP2015plus_Standard
            Case sender Is DH_Electricity_NewCHP_Export_MenuItem : selectedFuelType = FuelType.DH21_ElecCHPNew_Export
            Case sender Is DH_Electricity_NewCHP_Flexible_MenuItem : selectedFuelType = FuelType.DH21_ElecCHPNew_Flex
            Case sender Is DH_Electricity_NewCHP_Standard_MenuItem : selectedFuelType = FuelType.DH21_ElecCHPNew_Standard
            Case sender Is DH_Electricity_pre2015CHP_Export_MenuItem : selectedFuelType = FuelType.DH21_ElecCHPpre2015_Export
            Case sender Is DH_Electricity_pre2015CHP_Flexible_MenuItem : selectedFuelType = FuelType.DH21_ElecCHPpre2015_Flex
            Case sender Is DH_Electricity_pre2015CHP_Standard_MenuItem : selectedFuelType = FuelType.DH21_ElecCHPpre2015_Standard
            Case sender Is DH_Electricity_Pumping_MenuItem : selectedFuelType = FuelType.DH21_ElecPumping
            Case sender Is DH_Recovered_Geothermal_MenuItem : selectedFuelType = FuelType.DH21_Recover_Geothermal
            Case sender Is DH_Recovered_HighGradeProcess_MenuItem : selectedFuelType = FuelType.DH21_Recover_HighGradeProcess
            Case sender Is DH_Recovered_LowGradeProcess_MenuItem : selectedFuelType = FuelType.DH21_Recover_LowGradeProcess
            Case sender Is DH_Recovered_PowerStations_MenuItem : selectedFuelType = FuelType.DH21_Recover_PowerStation
            Case sender Is DH_Recovered_WasteCombustion_MenuItem : selectedFuelType = FuelType.DH21_Recover_WasteCombust
            ' The specify-values entry maps to the general DistrictHeating type rather than to a
            ' DH21_ member.
            Case sender Is DH_SpecifyValues_MenuItem : selectedFuelType = FuelType.DistrictHeating
            Case Else : selectedFuelType = FuelType.Unassigned
        End Select

        ' Only selected fuel-source parent rows change, and selected item rows are ignored. The
        ' type is written both to the model through Tag.Type and to the row through SetFuelType,
        ' so the two agree without a rebuild.
        If tvwCircuits.SelectedNodes.Count > 0 Then
            For Each selNode As TreeNodeAdv In tvwCircuits.SelectedNodes
                Dim thisFS As FuelNode = CType(selNode.Tag, FuelNode)
                If thisFS.IsFuelSourceParentNode Then
                    thisFS.Tag.Type = selectedFuelType
                    thisFS.SetFuelType(selectedFuelType)
                End If
            Next
        End If

        ' A repaint is enough here because no item moved between sources, so InitTrees is not
        ' needed.
        tvwCircuits.Refresh()
    End Sub

    Private Sub tvwCircuits_KeyDown(sender As Object, e As KeyEventArgs) Handles tvwCircuits.KeyDown

        ' Delete removes the selected sources, the same as the remove button.
        If e.KeyCode = System.Windows.Forms.Keys.Delete Then
            RemoveSystems()
        End If

    End Sub

    ''' <summary>
    ''' Reorders the components model's top-level nodes by Text using NaturalStringComparer. Columns
    ''' 0 and 1 both sort on the same Text value.
    ''' </summary>
    Private Sub tvwComponents_ColumnClicked(ByVal sender As Object, ByVal e As TreeColumnEventArgs) Handles tvwComponents.ColumnClicked

        Try
            Dim treeView As TreeViewAdv = CType(sender, TreeViewAdv)
            Dim m As TreeModel = CType(treeView.Model, TreeModel)
            ' Stays Nothing for any column index other than 0 or 1. The loop below then throws,
            ' and the empty Catch leaves both the order and SortOrder unchanged.
            Dim sortedNodes As IOrderedEnumerable(Of Node) = Nothing

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0
                            sortedNodes = m.Nodes.OrderBy(Function(x) x.Text, New NaturalStringComparer())
                        Case 1
                            sortedNodes = m.Nodes.OrderBy(Function(x) x.Text, New NaturalStringComparer())
                    End Select
                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0
                            sortedNodes = m.Nodes.OrderByDescending(Function(x) x.Text, New NaturalStringComparer())
                        Case 1
                            sortedNodes = m.Nodes.OrderByDescending(Function(x) x.Text, New NaturalStringComparer())
                    End Select
            End Select

            ' OrderBy buffers its source before yielding its first item, so removing and re-adding
            ' nodes inside this loop does not disturb the iteration. Re-appending each node in
            ' sorted order leaves the collection in that order; for example, nodes C, A, B end as
            ' A, B, C.
            For Each fsn As Node In sortedNodes
                m.Nodes.Remove(fsn)
                m.Nodes.Add(fsn)
            Next
            ' The flag is flipped after sorting, so it records the order the next click will use.
            ' The first click (None) sorts ascending and sets Descending, the second sorts
            ' descending and sets Ascending, and the pattern repeats.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select
            treeView.Update()

        Catch ex As Exception
        End Try

    End Sub

End Class
