' Manages the heating and refrigerant circuit tree on this stage panel. The menu handlers build a
' new group, and any extra groups, plus a circuit object, then pass the circuit and its main group
' to NewCircuit. NewCircuit gives the circuit a unique name, registers it with the plantroom, adds
' a tree node and selects it. The selection handler then drives the property grid, the context
' menu and UpdateImage, which loads an embedded PNG diagram for the circuit type. RemoveSystems
' walks the selected nodes in three passes and then rebuilds the trees with InitTrees, and column
' clicks reorder the top-level nodes and flip the column's sort order.
Option Explicit On 
Imports EDSL.Controls.Tree

Partial Public Class pnlStageHeatCircs
    Inherits pnlBase

    ''' <summary>
    ''' Shows the diagram for the selected node's group, or blanks the image panel; the two early
    ''' exits skip FitImage, while every other path ends with it.
    ''' </summary>
    Private Sub UpdateImage()
        If tvwCircuits.SelectedNode Is Nothing Then
            circPanel.Image = Nothing
            circPanel.Refresh()
            pgCircuit.SelectedObject = Nothing
            Exit Sub
        End If

        'Try to get a base circuit
        Dim aNode As CircuitNode
        Dim bc As BaseCircuit
        Dim bm As System.Drawing.Bitmap
        Dim sResource As String
        Dim ns As System.IO.Stream

        ' A Tag of another type makes the cast throw, and the panel and grid are then cleared just
        ' as when nothing is selected.
        Try
            aNode = CType(tvwCircuits.SelectedNode.Tag, CircuitNode)
        Catch ex As Exception
            circPanel.Image = Nothing
            circPanel.Refresh()
            pgCircuit.SelectedObject = Nothing
            Exit Sub
        End Try
        ' Climbs the Parent chain from a component node until it reaches its group node, so
        ' selecting a coil or radiator shows its group's diagram.
        Do Until aNode.IsGroup
            aNode = CType(aNode.Parent, CircuitNode)
        Loop
        ' aNode.Tag is the group object, accessed late bound here, and its Circuit supplies the
        ' type used for the picture.
        bc = aNode.Tag.Circuit
        bm = Nothing
        sResource = ""
        If bc IsNot Nothing Then
            Dim pc As BaseCircuit = bc
            ' A circuit that has a Parent is drawn with its parent's diagram, so a sub-circuit
            ' shares the picture of the circuit that contains it.
            If bc.Parent IsNot Nothing Then pc = bc.Parent
            ' Several types share one picture; for example, H_OneBoiler and H_NPOBoiler both map
            ' to heatcirc_oneboiler, and HC_NPOASHP and HC_HP both map to circ_ashp.
            Select Case pc.Type
                Case tpdxEnums.CircuitType.H_OneBoiler, tpdxEnums.CircuitType.H_NPOBoiler : sResource = "heatcirc_oneboiler"
                Case tpdxEnums.CircuitType.HD_Boiler2TankSHW : sResource = "hdcirc_boiler2tankshw_h"
                Case tpdxEnums.CircuitType.HD_BoilerCHP : sResource = "hdcirc_chp_h"
                Case tpdxEnums.CircuitType.HD_BoilerCHPTank : sResource = "hdcirc_chptank_h"
                Case tpdxEnums.CircuitType.HD_BoilerTank : sResource = "hdcirc_boilertank_h"
                Case tpdxEnums.CircuitType.HD_BoilerTankSHW : sResource = "hdcirc_boilertankshw_h"
                Case tpdxEnums.CircuitType.HDC_CHP : sResource = "trigen_h"
                Case tpdxEnums.CircuitType.HC_NPOASHP, tpdxEnums.CircuitType.HC_HP : sResource = "circ_ashp"
                Case tpdxEnums.CircuitType.HC_GSHP : sResource = "circ_gshp"
                Case tpdxEnums.CircuitType.HC_HPCoolTower : sResource = "circ_hpct"
                Case tpdxEnums.CircuitType.HC_HPDryCooler : sResource = "circ_hpdc"
                Case tpdxEnums.CircuitType.HC_HPSlinky : sResource = "circ_hpslinky"
            End Select
        Else
            ' With no circuit only the grid is cleared here; the resource lookup below still runs.
            pgCircuit.SelectedObject = Nothing
        End If

        Try
            ' The resource name is built from this class's namespace; for example, HC_GSHP in
            ' namespace N gives "N.circ_gshp.png".
            sResource = Me.GetType.Namespace & "." & sResource & ".png"

            'Get the stream from the assembly
            ns = Me.GetType.Assembly.GetManifestResourceStream(sResource)
            ' GetManifestResourceStream returns Nothing when no resource matches, leaving bm
            ' Nothing; a stream that is not a valid image makes the Bitmap constructor throw,
            ' which the empty Catch swallows, so bm also stays Nothing.
            If ns IsNot Nothing Then bm = New Bitmap(ns)
        Catch ex As Exception

        End Try
        If bm IsNot Nothing Then
            spltCirc.Refresh()
            spltStg3.Refresh()
            circPanel.SetSystemImage(bm)
            circPanel.Init()
        Else
            circPanel.Image = Nothing
            circPanel.Refresh()
        End If

        ' Runs for both outcomes, including the blanked panel.
        FitImage()
    End Sub
    Private Sub btnRemoveSystem_Click( ByVal sender As Object,  ByVal e As System.EventArgs) Handles btnRemoveSystem.Click
        RemoveSystems()
    End Sub
    ''' <summary>
    ''' bInit stays True from here to the end of the handler, covering UpdateImage and the grid
    ''' expansion.
    ''' </summary>
    Private Sub tvwCircuits_SelectionChanged( ByVal sender As Object,  ByVal e As System.EventArgs) Handles tvwCircuits.SelectionChanged
        bInit = True
        ' The context menu is enabled only while at least one node is selected.
        If tvwCircuits.SelectedNodes.Count = 0 Then
            mnuCircuits.Enabled = False
        Else
            mnuCircuits.Enabled = True
        End If
        Try
            If tvwCircuits.SelectedNodes.Count > 0 Then
                ' Only the first selected node drives the grid and context menu, even when several
                ' are selected. Unlike UpdateImage, this steps up a single Parent rather than
                ' looping.
                Dim aNode = CType(tvwCircuits.SelectedNodes(0).Tag, CircuitNode)
                If aNode.IsGroup = False Then aNode = CType(aNode.Parent, CircuitNode)
                Dim bc As BaseCircuit = aNode.Tag.Circuit
                ' With no circuit, the comparison is Nothing, which If treats as False, and the
                ' property grid is left empty (as on the cooling page).
                If bc?.GroupTypes <> 0 Then
                    pgCircuit.SelectedObject = bc
                Else
                    pgCircuit.SelectedObject = Nothing
                End If
                ' Refrigerant groups get context item set 2, and all others get set 1.
                If aNode.IsRefrigerant = True Then
                    SetContextItems(2)
                Else
                    SetContextItems(1)
                End If
            End If
        Catch ex As Exception

        End Try
        ' Runs even when the block above failed and was swallowed by the empty Catch.
        UpdateImage()
        pgCircuit.ExpandAllGridItems()

        bInit = False
    End Sub
    ''' <summary>
    ''' Deletes the selected groups with their circuits and detaches selected components from their
    ''' groups; a single locked circuit anywhere in the selection cancels the whole operation.
    ''' </summary>
    Private Sub RemoveSystems()
        Dim alNodes = tvwCircuits.SelectedNodes
        Dim aNode As CircuitNode

        ' First pass only checks: because it finishes before any change, a locked circuit shows
        ' the message and leaves everything untouched.
        For Each tn As EDSL.Controls.Tree.TreeNodeAdv In alNodes
            aNode = CType(tn.Tag, CircuitNode)
            If aNode.IsGroup = False Then aNode = CType(aNode.Parent, CircuitNode)
            If CType(aNode.Tag, BaseGroup).Circuit.Locked = True Then
                MsgBox(RM.GetString("STR_CannotDeleteCircuitsAssociatedWithASHRAESystems"))
                Exit Sub
            End If
        Next
        ' Only the Systems client holds systems. VRF heating and pre-heat coils linked to a group
        ' being deleted are unlinked by reference.
        If LaunchClient = tpdxEnums.LaunchClientType.Systems Then
            For Each tn As EDSL.Controls.Tree.TreeNodeAdv In alNodes
                aNode = CType(tn.Tag, CircuitNode)
                If aNode.IsGroup = False Then aNode = CType(aNode.Parent, CircuitNode)
                With CType(aNode.Tag, BaseGroup)
                    ' Only VRF and VRF mechanical ventilation systems are examined; other system
                    ' types fall through the Select unchanged.
                    For i As Integer = TheProject.Systems.Count - 1 To 0 Step -1
                        Dim ts = TheProject.Systems.Item(i)
                        Select Case ts.Type
                            Case tpdxEnums.SystemType.sysVRF
                                With CType(ts, sysVRF)
                                    For Each sm As sysVRFMember In .Members
                                        If sm.HeatingCoil.HeatingGroup Is aNode.Tag Then sm.HeatingCoil.HeatingGroup = Nothing
                                    Next
                                End With
                            Case tpdxEnums.SystemType.sysVRFMechVent
                                With CType(ts, sysVRFMechVent)
                                    For Each sm As sysVRFMechVentMember In .Members
                                        If sm.HeatingCoil.HeatingGroup Is aNode.Tag Then sm.HeatingCoil.HeatingGroup = Nothing
                                        If sm.PreHeatCoil.HeatingGroup Is aNode.Tag Then sm.PreHeatCoil.HeatingGroup = Nothing
                                    Next
                                End With
                        End Select
                    Next
                End With
            Next
        End If
        ' Third pass: group nodes lose their circuit and registration, while component nodes are
        ' only detached and stay in the project.
        For Each tn As EDSL.Controls.Tree.TreeNodeAdv In alNodes
            aNode = CType(tn.Tag, CircuitNode)
            If aNode.IsGroup = True Then
                With CType(aNode.Tag, BaseGroup)
                    Dim bc As BaseCircuit = .Circuit
                    ' Each child component is detached: heat coils lose both their heating and
                    ' refrigerant links, and radiators lose their zone heating group. A child
                    ' whose Tag is not a compBase throws and is skipped by the empty Catch.
                    For Each ln As EDSL.Controls.Tree.Node In aNode.Nodes
                        Try
                            With CType(ln.Tag, compBase)
                                Select Case .ComponentType
                                    Case tpdxEnums.ComponentType.HeatCoil
                                        With CType(ln.Tag, compHeatCoil)
                                            .HeatingGroup = Nothing
                                            .RefrigerantGroup = Nothing
                                        End With
                                    Case tpdxEnums.ComponentType.Radiator
                                        CType(ln.Tag, compZoneHeating).Group = Nothing
                                End Select
                            End With
                        Catch ex As Exception

                        End Try
                    Next
                    ' Clear runs on the group's own circuit before bc steps up to its Parent, so
                    ' for a sub-circuit it is the parent that is removed from Circuits.
                    bc.Clear()
                    If bc.Parent IsNot Nothing Then bc = bc.Parent
                    ' A circuit flagged AlreadyExported is cleared but kept, and its group stays
                    ' in the plantroom lists too.
                    If bc.AlreadyExported = False Then
                        ' This is an exact type test: a HeatGroup is removed from HeatGroups, and
                        ' any other group type is removed from RefrigerantGroups.
                        If .GetType Is GetType(HeatGroup) Then
                            TheProject.Plantroom.HeatGroups.Remove(CType(aNode.Tag, HeatGroup))
                        Else
                            TheProject.Plantroom.RefrigerantGroups.Remove(CType(aNode.Tag, RefGroup))
                        End If
                        TheProject.Plantroom.Circuits.Remove(bc)
                    End If
                End With
            Else
                Try
                    With CType(aNode.Tag, compBase)
                        Select Case .ComponentType
                            Case tpdxEnums.ComponentType.HeatCoil
                                With CType(aNode.Tag, compHeatCoil)
                                    .HeatingGroup = Nothing
                                    .RefrigerantGroup = Nothing
                                End With
                            Case tpdxEnums.ComponentType.Radiator
                                CType(aNode.Tag, compZoneHeating).Group = Nothing
                        End Select
                    End With
                Catch ex As Exception

                End Try
            End If
        Next
        ' Rebuilds the trees from the project so the removed items disappear from the view.
        InitTrees()
    End Sub
    Private Sub tvwCircuits_KeyDown(sender As Object, e As KeyEventArgs) Handles tvwCircuits.KeyDown
        ' Delete does the same as the remove button, including the lock check.
        If e.KeyCode = Keys.Delete Then
            RemoveSystems()
        End If
    End Sub
    ''' <summary>
    ''' Reorders the top-level nodes of the component tree; both columns sort by node Text using
    ''' NaturalStringComparer.
    ''' </summary>
    Private Sub tvwComponents_ColumnClicked( ByVal sender As Object,  ByVal e As TreeColumnEventArgs) Handles tvwComponents.ColumnClicked
        Try
            Dim tvw = CType(sender, TreeViewAdv)
            Dim tm = CType(tvw.Model, TreeModel)
            Dim sorted As IOrderedEnumerable(Of Node) = Nothing
            ' A SortOrder other than Ascending or Descending, or a column other than 0 or 1,
            ' leaves sorted as Nothing. The loop then throws into the empty Catch, so the order
            ' and the SortOrder stay as they were.
            Select Case e.Column.SortOrder
                Case SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0 : sorted = tm.Nodes.OrderBy(Function(x) x.Text, New NaturalStringComparer)
                        Case 1 : sorted = tm.Nodes.OrderBy(Function(x) x.Text, New NaturalStringComparer)
                    End Select
                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0 : sorted = tm.Nodes.OrderByDescending(Function(x) x.Text, New NaturalStringComparer)
                        Case 1 : sorted = tm.Nodes.OrderByDescending(Function(x) x.Text, New NaturalStringComparer)
                    End Select
            End Select
            ' OrderBy buffers its source when enumeration starts, so moving nodes inside the loop
            ' does not disturb the sort. Each node is removed and appended in turn; for example,
            ' B, A, C ascending becomes B, C, A, then C, A, B, then A, B, C.
            For Each nd In sorted
                tm.Nodes.Remove(nd)
                tm.Nodes.Add(nd)
            Next
            ' The toggle happens after sorting, so the current SortOrder applies to this click and
            ' the opposite order applies to the next one.
            Select Case e.Column.SortOrder
                Case SortOrder.Ascending : e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending : e.Column.SortOrder = SortOrder.Ascending
            End Select

            CType(sender, TreeViewAdv).Update()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same scheme for the circuit tree, sorting by CircuitNode Name in column 0 and Details in
    ''' column 1; a top-level node that is not a CircuitNode makes the cast throw, and the Catch
    ''' abandons the sort.
    ''' </summary>
    Private Sub tvwCircuits_ColumnClicked( ByVal sender As Object,  ByVal e As TreeColumnEventArgs) Handles tvwCircuits.ColumnClicked
        Try
            Dim tvw = CType(sender, TreeViewAdv)
            Dim tm = CType(tvw.Model, TreeModel)
            Dim sorted As IOrderedEnumerable(Of Node) = Nothing
            Select Case e.Column.SortOrder
                Case SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0 : sorted = tm.Nodes.OrderBy(Function(x) CType(x, CircuitNode).Name, New NaturalStringComparer)
                        Case 1 : sorted = tm.Nodes.OrderBy(Function(x) CType(x, CircuitNode).Details, New NaturalStringComparer)
                    End Select
                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0 : sorted = tm.Nodes.OrderByDescending(Function(x) CType(x, CircuitNode).Name, New NaturalStringComparer)
                        Case 1 : sorted = tm.Nodes.OrderByDescending(Function(x) CType(x, CircuitNode).Details, New NaturalStringComparer)
                    End Select
            End Select
            For Each nd As CircuitNode In sorted
                tm.Nodes.Remove(nd)
                tm.Nodes.Add(nd)
            Next
            Select Case e.Column.SortOrder
                Case SortOrder.Ascending : e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending : e.Column.SortOrder = SortOrder.Ascending
            End Select

            CType(sender, TreeViewAdv).Update()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub NewCircuit(newCirc As BaseCircuit, hg As BaseGroup)
        Dim bIsRef As Boolean = False
        ' bIsRef is True only when the group's exact type is RefGroup, which selects the
        ' refrigerant icon below.
        If hg.GetType Is GetType(RefGroup) Then bIsRef = True

        Dim sName As String = newCirc.Name
        Dim nCount As Integer = 0

' Each clash bumps nCount, appends it to the original name and restarts the scan. For example,
' "Boiler" with "Boiler" and "Boiler 1" present becomes "Boiler 1", then "Boiler 2", and the next
' scan finds no match.
again:
        For Each bc1 As BaseCircuit In TheProject.Plantroom.Circuits
            ' The new circuit is skipped so that it never clashes with its own name.
            If bc1 IsNot newCirc Then
                If bc1.Name = newCirc.Name Then
                    nCount += 1
                    newCirc.Name = sName & " " & nCount
                    GoTo again
                End If
            End If
        Next
        TheProject.Plantroom.Circuits.Add(newCirc)
        ' The node text and Details are read from hg.Circuit rather than from newCirc.
        Dim cn As New CircuitNode(hg.Circuit.Name, False, True, bIsRef)
        If bIsRef = False Then
            cn.Image = imgs.Images("heatcirc")
        Else
            cn.Image = imgs.Images("refcirc")
        End If
        ' The Tag holds the group, which the other handlers read back through aNode.Tag.Circuit.
        cn.Tag = hg
        cn.Details = hg.Circuit.TypeStr
        circuitModelField.Nodes.Add(cn)

        ' Selecting the new node fires the selection handler, which fills the grid and diagram.
        SetGroupSelected(hg)

    End Sub
    ''' <summary>
    ''' Clears the selection first, so nothing stays selected when no top-level node's model node
    ''' has hg as its Tag; the match is by reference.
    ''' </summary>
    Public Sub SetGroupSelected(hg As BaseGroup)
        tvwCircuits.SelectedNode = Nothing
        For Each tn As EDSL.Controls.Tree.TreeNodeAdv In tvwCircuits.Root.Children
            If tn.Tag.Tag Is hg Then
                tvwCircuits.SelectedNode = tn
                Exit Sub
            End If
        Next
    End Sub

    Private Sub SingleBoilerToolStripMenuItem1_Click( ByVal sender As Object,  ByVal e As System.EventArgs) Handles SingleBoilerToolStripMenuItem1.Click
        ' Each menu handler creates its groups on the plantroom and hands them to the circuit
        ' constructor; only the main group goes to NewCircuit, and the DHW, SHW or cooling groups
        ' reach only the circuit.
        Dim hg As New HeatGroup(TheProject.Plantroom)
        NewCircuit(New hcircOneBoiler(TheProject.Plantroom, hg), hg)
    End Sub
    Private Sub CombinationCircuitsGoHereToolStripMenuItem_Click( ByVal sender As Object,  ByVal e As System.EventArgs) Handles CombinationCircuitsGoHereToolStripMenuItem.Click
        Dim hg As New HeatGroup(TheProject.Plantroom)
        Dim dh As New DHWGroup(TheProject.Plantroom)
        NewCircuit(New hdcircBoilerTank(TheProject.Plantroom, hg, dh), hg)
    End Sub
    Private Sub BoilerHeatingDHWSHWWithTwoTanksToolStripMenuItem_Click( ByVal sender As Object,  ByVal e As System.EventArgs) Handles BoilerHeatingDHWSHWWithTwoTanksToolStripMenuItem.Click
        Dim hg As New HeatGroup(TheProject.Plantroom)
        Dim dh As New DHWGroup(TheProject.Plantroom)
        Dim sh As New SHWPanel(TheProject.Plantroom)
        NewCircuit(New hdcircBoiler2TankSHW(TheProject.Plantroom, hg, dh, sh), hg)
    End Sub
    Private Sub BoilerHeatingDHWSHWWithTankToolStripMenuItem_Click( ByVal sender As Object,  ByVal e As System.EventArgs) Handles BoilerHeatingDHWSHWWithTankToolStripMenuItem.Click
        Dim hg As New HeatGroup(TheProject.Plantroom)
        Dim dh As New DHWGroup(TheProject.Plantroom)
        Dim sh As New SHWPanel(TheProject.Plantroom)
        NewCircuit(New hdcircBoiler1TankSHW(TheProject.Plantroom, hg, dh, sh), hg)
    End Sub
    Private Sub CHPHeatingDHWBackupBoilersToolStripMenuItem_Click( ByVal sender As Object,  ByVal e As System.EventArgs) Handles CHPHeatingDHWBackupBoilersToolStripMenuItem.Click
        Dim hg As New HeatGroup(TheProject.Plantroom)
        Dim dh As New DHWGroup(TheProject.Plantroom)
        NewCircuit(New hdcircBoilerCHP(TheProject.Plantroom, hg, dh), hg)

    End Sub
    Private Sub CHPHeatingDHWTankToolStripMenuItem_Click( ByVal sender As Object,  ByVal e As System.EventArgs) Handles CHPHeatingDHWTankToolStripMenuItem.Click
        Dim hg As New HeatGroup(TheProject.Plantroom)
        Dim dh As New DHWGroup(TheProject.Plantroom)
        NewCircuit(New hdcircBoilerCHPTank(TheProject.Plantroom, hg, dh), hg)
    End Sub
    Private Sub TriGenerationToolStripMenuItem1_Click( ByVal sender As Object,  ByVal e As System.EventArgs) Handles TriGenerationToolStripMenuItem.Click
        Dim hg As New HeatGroup(TheProject.Plantroom)
        Dim dh As New DHWGroup(TheProject.Plantroom)
        ' The variable named sh holds a CoolGroup here, which is passed as the fourth constructor
        ' argument.
        Dim sh As New CoolGroup(TheProject.Plantroom)
        NewCircuit(New trigenCHPAbs(TheProject.Plantroom, hg, dh, sh), hg)
    End Sub
    Private Sub BasicRefrigerantCircuitToolStripMenuItem_Click( ByVal sender As Object,  ByVal e As System.EventArgs) Handles BasicRefrigerantCircuitToolStripMenuItem.Click
        ' The heat pump handlers pass a RefGroup, so NewCircuit treats the circuit as refrigerant
        ' and uses the refcirc icon.
        Dim hg As New RefGroup(TheProject.Plantroom)
        NewCircuit(New hcHeatPump(TheProject.Plantroom, hg), hg)
    End Sub
    Private Sub HeatPumpCoolingTowersToolStripMenuItem_Click( ByVal sender As Object,  ByVal e As System.EventArgs) Handles HeatPumpCoolingTowersToolStripMenuItem.Click
        Dim hg As New RefGroup(TheProject.Plantroom)
        NewCircuit(New hcHeatPumpCT(TheProject.Plantroom, hg), hg)
    End Sub
    Private Sub HeatPumpDryCoolersToolStripMenuItem_Click( ByVal sender As Object,  ByVal e As System.EventArgs) Handles HeatPumpDryCoolersToolStripMenuItem.Click
        Dim hg As New RefGroup(TheProject.Plantroom)
        NewCircuit(New hcHeatPumpDC(TheProject.Plantroom, hg), hg)
    End Sub
    Private Sub GroundSourceHeatPumpToolStripMenuItem_Click( ByVal sender As Object,  ByVal e As System.EventArgs) Handles GroundSourceHeatPumpToolStripMenuItem.Click
        Dim hg As New RefGroup(TheProject.Plantroom)
        NewCircuit(New hcGSHeatPump(TheProject.Plantroom, hg), hg)
    End Sub

End Class
