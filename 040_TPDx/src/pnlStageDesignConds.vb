' Lets the user assign sized plant and system components to design conditions by dragging them
' between two trees. InitTrees rebuilds both tree models from the project each time. Design
' condition nodes form the condition tree. Components whose DesignCondition is missing or no
' longer in the project fall back to the unassigned tree, under their group where they have one.
' Drag and drop, removal and the filter only change project objects and then call InitTrees again,
' so the project, not the trees, holds the state. SelectSource fills the edit fields for the
' chosen condition, and the TextChanged handler writes edits back only while selectedSource is
' set.
Imports System.Collections.ObjectModel
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls

<System.Runtime.InteropServices.ComVisible(False)>
Partial Public Class pnlStageDesignConds

    ''' <summary>
    ''' Initialises the design condition page
    ''' </summary>
    ''' <remarks>Resets the filter to show everything, clears the selected condition,
    ''' builds the trees and selects the first design condition if none is selected</remarks>
    Public Overrides Function Initialise() As Boolean
        ' Index 0 shows every kind of component. If the index actually changes,
        ' combFilter_SelectedIndexChanged rebuilds the trees once before the explicit InitTrees
        ' call below.
        combFilter.SelectedIndex = 0
        ' Clearing the selection first empties and disables the edit fields, so a condition from
        ' an earlier visit cannot be edited while the trees are rebuilt.
        SelectSource(Nothing)
        InitTrees()
        ' With no design conditions the root has no children and Children(0) throws. The empty
        ' catch then leaves the tree with no selection, and Initialise still returns True.
        Try
            If tvwCircuits.SelectedNode Is Nothing Then
                tvwCircuits.SelectedNode = tvwCircuits.Root.Children(0)
            End If
        Catch ex As Exception
        End Try

        ' Always True, so ValidatePage, which calls this, never blocks on it.
        Return True
    End Function

    ''' <summary>
    ''' Builds the unassigned components tree and the design conditions tree
    ''' </summary>
    ''' <remarks>Sized components that belong to a design condition go under that condition,
    ''' the others go under their group in the unassigned components tree.
    ''' The filter decides which kinds of components are shown.</remarks>
    Private Sub InitTrees()
        ' The filter index follows the order in which the constructor adds the combo items: 0 no
        ' filter, 1 heating only, 2 cooling only, 3 electrical only, 4 renewable only. Each block
        ' below is gated on the indexes that show it; for example, refrigerant groups appear for
        ' 0, 1 and 2.
        Dim filter As Integer = combFilter.SelectedIndex
        ' Both models are cleared and refilled on every build, so expansion and selection from the
        ' previous build are lost.
        componentModelField.Nodes.Clear()
        circuitModelField.Nodes.Clear()

        ' These map project objects to their tree nodes. Components are placed by indexing these
        ' maps with their DesignCondition or group, and a Nothing or unknown key throws, which the
        ' code below uses to detect unassigned or stale references.
        Dim dcNodes As New Dictionary(Of DesignCondition, DesNode)
        Dim grpNodes As New Dictionary(Of BaseGroup, DesNode)

        ' Design condition top level nodes
        For Each dc As DesignCondition In TheProject.Plantroom.DesignConditions
            ' Design condition nodes get the circuit flag and their condition type, which the Type
            ' column shows.
            Dim n As New DesNode(True, dc.Name, imgs.Images("dc"), dc, dc.TypeEnum)
            ' Every design condition is listed even with no components; groups, by contrast,
            ' appear only when they receive children.
            circuitModelField.Nodes.Add(n)
            dcNodes.Add(dc, n)
        Next

        ' Groups
        If filter = 0 Or filter = 1 Or filter = 3 Then
            For Each grp As ElecGroup In TheProject.Plantroom.ElectricGroups
                ' Group nodes also get the circuit flag True, so dropping a group on a condition
                ' assigns all its children. They are not added to the model here; only groups that
                ' end up with children are added after all components are placed.
                Dim n As New DesNode(True, grp.Name, imgs.Images("grp"), grp)
                grpNodes.Add(grp, n)
            Next
        End If
        If filter = 0 Or filter = 1 Then
            For Each grp As FuelGroup In TheProject.Plantroom.FuelGroups
                Dim n As New DesNode(True, grp.Name, imgs.Images("grp"), grp)
                grpNodes.Add(grp, n)
            Next
        End If
        If filter = 0 Or filter = 1 Then
            For Each grp As HeatGroup In TheProject.Plantroom.HeatGroups
                Dim n As New DesNode(True, grp.Name, imgs.Images("grp"), grp)
                grpNodes.Add(grp, n)
            Next
        End If
        If filter = 0 Or filter = 2 Then
            For Each grp As CoolGroup In TheProject.Plantroom.CoolGroups
                Dim n As New DesNode(True, grp.Name, imgs.Images("grp"), grp)
                grpNodes.Add(grp, n)
            Next
        End If
        If filter = 0 Or filter = 1 Or filter = 2 Then
            For Each grp As RefGroup In TheProject.Plantroom.RefrigerantGroups
                Dim n As New DesNode(True, grp.Name, imgs.Images("grp"), grp)
                grpNodes.Add(grp, n)
            Next
        End If

        ' Renewables
        If filter = 0 Or filter = 4 Then
            For Each renew As Renewable In TheProject.Plantroom.Renewables
                ' Only PV renewables whose AC inverter size text equals the localised Sized label
                ' can be assigned.
                If renew.Type = tpdxEnums.RenewableType.PV Then
                    Dim pv As PVPanel = renew
                    If pv.ACInverterSizeConv = rm.GetString("LBL_Sized") Then
                        Dim d As DesNode = New DesNode(False, pv.Name, imgs.Images("elec"), pv)

                        ' d.Tag is typed Object, so DesignCondition is resolved by late binding.
                        ' If the panel has no condition, or its condition is no longer in the
                        ' project, the lookup throws; the catch clears the reference and lists the
                        ' panel at the top level of the unassigned tree, not under a group.
                        Try
                            dcNodes(d.Tag.DesignCondition).Nodes.Add(d)
                        Catch ex As Exception
                            d.Tag.DesignCondition = Nothing
                            componentModelField.Nodes.Add(d)
                        End Try
                    End If
                End If
            Next
        End If

        ' Components
        ' Circuit Components go first
        For Each c As BaseCircuit In TheProject.Plantroom.Circuits()
            For Each comp As compBase In c.Components
                Dim n As DesNode = Nothing
                ' CHP and boilers show under filters 0 and 1, the three chiller types under 0 and
                ' 2, and heat pumps and dry coolers under 0, 1 and 2. CHP, boilers and chillers
                ' count as sized when their Duty text equals the Sized label, heat pumps use their
                ' Sized flag, and dry coolers use their flow rate text.
                Select Case comp.ComponentType
                    Case tpdxEnums.ComponentType.CHP
                        If filter = 0 Or filter = 1 Then
                            Dim chp As compCHP = comp
                            If chp.Duty = rm.GetString("LBL_Sized") Then
                                ' Node text joins circuit and component name, e.g. "Circuit 1: CHP
                                ' 1".
                                n = New DesNode(False, c.Name & ": " & chp.Name, imgs.Images("chp"), comp)
                            End If
                        End If
                    Case tpdxEnums.ComponentType.Boiler
                        If filter = 0 Or filter = 1 Then
                            Dim boiler As compBoiler = comp
                            If boiler.Duty = rm.GetString("LBL_Sized") Then
                                n = New DesNode(False, c.Name & ": " & boiler.Name, imgs.Images("blr"), comp)
                            End If
                        End If
                    Case tpdxEnums.ComponentType.Chiller
                        If filter = 0 Or filter = 2 Then
                            Dim chiller As compChiller = comp
                            If chiller.Duty = rm.GetString("LBL_Sized") Then
                                n = New DesNode(False, c.Name & ": " & chiller.Name, imgs.Images("chlr"), comp)
                            End If
                        End If
                    Case tpdxEnums.ComponentType.WSChiller
                        If filter = 0 Or filter = 2 Then
                            Dim chiller As compWSChiller = comp
                            If chiller.Duty = rm.GetString("LBL_Sized") Then
                                n = New DesNode(False, c.Name & ": " & chiller.Name, imgs.Images("chlr"), comp)
                            End If
                        End If
                    Case tpdxEnums.ComponentType.AbsChiller
                        If filter = 0 Or filter = 2 Then
                            Dim chiller As compAbsChiller = comp
                            If chiller.Duty = rm.GetString("LBL_Sized") Then
                                n = New DesNode(False, c.Name & ": " & chiller.Name, imgs.Images("chlr"), comp)
                            End If
                        End If
                    Case tpdxEnums.ComponentType.ASHP
                        If filter = 0 Or filter = 1 Or filter = 2 Then
                            Dim ASHP As compAirSourceHeatPump = comp
                            If ASHP.Sized Then
                                n = New DesNode(False, c.Name & ": " & ASHP.Name, imgs.Images("ashp"), comp)
                            End If
                        End If
                    Case tpdxEnums.ComponentType.WSHP
                        If filter = 0 Or filter = 1 Or filter = 2 Then
                            Dim WSHP As compWaterSourceHeatPump = comp
                            If WSHP.Sized Then
                                n = New DesNode(False, c.Name & ": " & WSHP.Name, imgs.Images("wshp"), comp)
                            End If
                        End If
                    Case tpdxEnums.ComponentType.DryCooler
                        If filter = 0 Or filter = 1 Or filter = 2 Then
                            Dim dcoo As compDryCooler = comp
                            If dcoo.MaxFlowRateConv = rm.GetString("LBL_Sized") Then
                                n = New DesNode(False, c.Name & ": " & dcoo.Name, imgs.Images("dryc"), comp)
                            End If
                        End If
                End Select
                ' n stays Nothing for component types not listed, filtered out or not sized, and
                ' those are skipped.
                If n IsNot Nothing Then
                    Try
                        ' Same fallback as for renewables: a missing or stale condition is cleared
                        ' and the node goes to the top level of the unassigned tree.
                        dcNodes(n.Tag.DesignCondition).Nodes.Add(n)
                    Catch ex As Exception
                        n.Tag.DesignCondition = Nothing
                        componentModelField.Nodes.Add(n)
                    End Try
                End If

            Next
        Next
        ' System components
        ' Main system ones first
        For Each s As HVACSystem In TheProject.Systems
            ' Count is an Integer, so Nothing compares as 0 here; only systems with at least one
            ' zone contribute components.
            If s.Zones.Count <> Nothing Then
                For Each comp As compBase In s.Components
                    ' Cooling coils and chilled beams show under filters 0 and 2, zone heating and
                    ' heating coils under 0 and 1.
                    Select Case comp.ComponentType
                        Case tpdxEnums.ComponentType.CoolCoil
                            If filter = 0 Or filter = 2 Then
                                Dim cc As compCoolCoil = comp
                                If cc.Duty = rm.GetString("LBL_Sized") Then
                                    Dim n As DesNode
                                    ' A cooling coil with a refrigerant group gets the dx icon,
                                    ' otherwise the chilled water icon.
                                    If cc.RefrigerantGroup IsNot Nothing Then
                                        n = New DesNode(False, s.Name & ": " & cc.Name, imgs.Images("dx"), cc)
                                    Else
                                        n = New DesNode(False, s.Name & ": " & cc.Name, imgs.Images("cc"), cc)
                                    End If
                                    ' Components of sysUnassigned systems are flagged Imported; on
                                    ' drop, a multi design condition accepts only such nodes.
                                    If s.Type = SystemType.sysUnassigned Then n.Imported = True
                                    ' Placement order is the assigned condition, then the cool
                                    ' group, then the refrigerant group for a coil with no
                                    ' condition. After a failed condition lookup the catch tries
                                    ' only the cool group, so a coil with no cool group is built
                                    ' but added to neither tree.
                                    If cc.DesignCondition IsNot Nothing Then
                                        Try
                                            dcNodes(cc.DesignCondition).Nodes.Add(n)
                                        Catch ex As Exception
                                            ' Clearing the stale reference changes the project
                                            ' object, not just the view, so the coil stays
                                            ' unassigned on later rebuilds.
                                            cc.DesignCondition = Nothing
                                            If cc.CoolGroup IsNot Nothing Then
                                                grpNodes(cc.CoolGroup).Nodes.Add(n)
                                            End If
                                        End Try
                                    ElseIf cc.CoolGroup IsNot Nothing Then
                                        grpNodes(cc.CoolGroup).Nodes.Add(n)
                                    ElseIf cc.RefrigerantGroup IsNot Nothing Then
                                        n.Image = imgs.Images("dx")
                                        ' Under a refrigerant group the name is wrapped in the
                                        ' cooling format, which sets it apart from heating coils
                                        ' in the same group that get the heating format.
                                        n.Name = String.Format(rm.GetString("FMT_NameCooling"), n.Name)
                                        grpNodes(cc.RefrigerantGroup).Nodes.Add(n)
                                    End If

                                End If
                            End If
                        ' Radiators and direct electric heaters are both read as compZoneHeating
                        ' and fall back only to their single Group.
                        Case tpdxEnums.ComponentType.Radiator, tpdxEnums.ComponentType.DirectElectric
                            If filter = 0 Or filter = 1 Then
                                Dim zh As compZoneHeating = comp
                                If zh.Duty = rm.GetString("LBL_Sized") Then
                                    Dim n As New DesNode(False, s.Name & ": " & zh.Name, imgs.Images("zh"), zh)
                                    If s.Type = SystemType.sysUnassigned Then n.Imported = True
                                    If zh.DesignCondition IsNot Nothing Then
                                        Try
                                            dcNodes(zh.DesignCondition).Nodes.Add(n)
                                        Catch ex As Exception
                                            zh.DesignCondition = Nothing
                                            If zh.Group IsNot Nothing Then
                                                grpNodes(zh.Group).Nodes.Add(n)
                                            End If
                                        End Try
                                    ElseIf zh.Group IsNot Nothing Then
                                        grpNodes(zh.Group).Nodes.Add(n)
                                    End If
                                End If
                            End If
                        Case tpdxEnums.ComponentType.HeatCoil
                            If filter = 0 Or filter = 1 Then
                                Dim hc As compHeatCoil = comp
                                ' The cast succeeds only for preheat coils, and a disabled one is
                                ' skipped by Continue For, which moves on to the next component.
                                ' For any other heating coil the cast throws and the empty catch
                                ' lets it through.
                                Try
                                    If CType(comp, compPreHeat).Enabled = False Then Continue For
                                Catch ex As Exception
                                End Try
                                If hc.Duty = rm.GetString("LBL_Sized") Then
                                    Dim n As New DesNode(False, s.Name & ": " & hc.Name, imgs.Images("hc"), hc)
                                    If s.Type = SystemType.sysUnassigned Then n.Imported = True
                                    ' Fallback order for a main system heating coil is condition,
                                    ' heating group, electric group, fuel group. After a failed
                                    ' condition lookup only the heating group is tried.
                                    If hc.DesignCondition IsNot Nothing Then
                                        Try
                                            dcNodes(hc.DesignCondition).Nodes.Add(n)
                                        Catch ex As Exception
                                            hc.DesignCondition = Nothing
                                            If hc.HeatingGroup IsNot Nothing Then
                                                grpNodes(hc.HeatingGroup).Nodes.Add(n)
                                            End If
                                        End Try
                                    ElseIf hc.HeatingGroup IsNot Nothing Then
                                        grpNodes(hc.HeatingGroup).Nodes.Add(n)
                                    ElseIf hc.ElecGroup IsNot Nothing Then
                                        grpNodes(hc.ElecGroup).Nodes.Add(n)
                                    ElseIf hc.FuelGroup IsNot Nothing Then
                                        grpNodes(hc.FuelGroup).Nodes.Add(n)
                                    End If
                                End If
                            End If
                        ' Chilled beams use the chilled water icon and fall back only to their
                        ' cool group.
                        Case tpdxEnums.ComponentType.ChilledBeam
                            If filter = 0 Or filter = 2 Then
                                Dim cb As compChilledBeam = comp
                                If cb.Duty = rm.GetString("LBL_Sized") Then
                                    Dim n As New DesNode(False, s.Name & ": " & cb.Name, imgs.Images("cc"), cb)
                                    If s.Type = SystemType.sysUnassigned Then n.Imported = True
                                    If cb.DesignCondition IsNot Nothing Then
                                        Try
                                            dcNodes(cb.DesignCondition).Nodes.Add(n)
                                        Catch ex As Exception
                                            cb.DesignCondition = Nothing
                                            If cb.CoolGroup IsNot Nothing Then
                                                grpNodes(cb.CoolGroup).Nodes.Add(n)
                                            End If
                                        End Try
                                    ElseIf cb.CoolGroup IsNot Nothing Then
                                        grpNodes(cb.CoolGroup).Nodes.Add(n)
                                    End If
                                End If
                            End If
                    End Select
                Next
                ' Mini systems in zones
                For Each mini As HVACSystemMember In s.Members
                    For Each comp As compBase In mini.Components
                        Select Case comp.ComponentType
                            Case tpdxEnums.ComponentType.CoolCoil
                                If filter = 0 Or filter = 2 Then
                                    Dim cc As compCoolCoil = comp
                                    If cc.Duty = rm.GetString("LBL_Sized") Then
                                        Dim n As DesNode
                                        If cc.RefrigerantGroup IsNot Nothing Then
                                            ' Node text here starts with mini.Zone.Name, so every
                                            ' member is read as having a zone.
                                            n = New DesNode(False, mini.Zone.Name & ": " & cc.Name, imgs.Images("dx"), cc)
                                        Else
                                            n = New DesNode(False, mini.Zone.Name & ": " & cc.Name, imgs.Images("cc"), cc)
                                        End If
                                        If s.Type = SystemType.sysUnassigned Then n.Imported = True
                                        If cc.DesignCondition IsNot Nothing Then
                                            Try
                                                dcNodes(cc.DesignCondition).Nodes.Add(n)
                                            Catch ex As Exception
                                                cc.DesignCondition = Nothing
                                                If cc.CoolGroup IsNot Nothing Then
                                                    grpNodes(cc.CoolGroup).Nodes.Add(n)
                                                End If
                                            End Try
                                        ElseIf cc.CoolGroup IsNot Nothing Then
                                            grpNodes(cc.CoolGroup).Nodes.Add(n)
                                        ElseIf cc.RefrigerantGroup IsNot Nothing Then
                                            n.Image = imgs.Images("dx")
                                            n.Name = String.Format(rm.GetString("FMT_NameCooling"), n.Name)
                                            grpNodes(cc.RefrigerantGroup).Nodes.Add(n)
                                        End If

                                    End If
                                End If
                            Case tpdxEnums.ComponentType.Radiator, tpdxEnums.ComponentType.DirectElectric
                                If filter = 0 Or filter = 1 Then
                                    Dim zh As compZoneHeating = comp
                                    If zh.Duty = rm.GetString("LBL_Sized") Then
                                        Dim n As New DesNode(False, mini.Zone.Name & ": " & zh.Name, imgs.Images("zh"), zh)
                                        If s.Type = SystemType.sysUnassigned Then n.Imported = True
                                        If zh.DesignCondition IsNot Nothing Then
                                            Try
                                                dcNodes(zh.DesignCondition).Nodes.Add(n)
                                            Catch ex As Exception
                                                zh.DesignCondition = Nothing
                                                If zh.Group IsNot Nothing Then
                                                    grpNodes(zh.Group).Nodes.Add(n)
                                                End If
                                            End Try
                                        ElseIf zh.Group IsNot Nothing Then
                                            grpNodes(zh.Group).Nodes.Add(n)
                                        End If
                                    End If
                                End If
                            Case tpdxEnums.ComponentType.HeatCoil
                                If filter = 0 Or filter = 1 Then
                                    Dim hc As compHeatCoil = comp
                                    Try
                                        If CType(comp, compPreHeat).Enabled = False Then Continue For
                                    Catch ex As Exception
                                    End Try
                                    If hc.Duty = rm.GetString("LBL_Sized") Then
                                        Dim n As DesNode
                                        ' Unlike main system heating coils, a zone heating coil
                                        ' with a refrigerant group gets the dx icon. Its fallback
                                        ' order is heating group, refrigerant group with the name
                                        ' wrapped in the heating format, fuel group, then electric
                                        ' group.
                                        If hc.RefrigerantGroup IsNot Nothing Then
                                            n = New DesNode(False, mini.Zone.Name & ": " & hc.Name, imgs.Images("dx"), hc)
                                        Else
                                            n = New DesNode(False, mini.Zone.Name & ": " & hc.Name, imgs.Images("hc"), hc)
                                        End If
                                        If s.Type = SystemType.sysUnassigned Then n.Imported = True
                                        If hc.DesignCondition IsNot Nothing Then
                                            Try
                                                dcNodes(hc.DesignCondition).Nodes.Add(n)
                                            Catch ex As Exception
                                                hc.DesignCondition = Nothing
                                                If hc.HeatingGroup IsNot Nothing Then
                                                    grpNodes(hc.HeatingGroup).Nodes.Add(n)
                                                End If
                                            End Try
                                        ElseIf hc.HeatingGroup IsNot Nothing Then
                                            grpNodes(hc.HeatingGroup).Nodes.Add(n)
                                        ElseIf hc.RefrigerantGroup IsNot Nothing Then
                                            n.Name = String.Format(rm.GetString("FMT_NameHeating"), n.Name)
                                            grpNodes(hc.RefrigerantGroup).Nodes.Add(n)
                                        ElseIf hc.FuelGroup IsNot Nothing Then
                                            grpNodes(hc.FuelGroup).Nodes.Add(n)
                                        ElseIf hc.ElecGroup IsNot Nothing Then
                                            grpNodes(hc.ElecGroup).Nodes.Add(n)
                                        End If
                                    End If
                                End If
                            Case tpdxEnums.ComponentType.ChilledBeam
                                If filter = 0 Or filter = 2 Then
                                    Dim cb As compChilledBeam = comp
                                    If cb.Duty = rm.GetString("LBL_Sized") Then
                                        Dim n As New DesNode(False, mini.Zone.Name & ": " & cb.Name, imgs.Images("cc"), cb)
                                        If s.Type = SystemType.sysUnassigned Then n.Imported = True
                                        If cb.DesignCondition IsNot Nothing Then
                                            Try
                                                dcNodes(cb.DesignCondition).Nodes.Add(n)
                                            Catch ex As Exception
                                                cb.DesignCondition = Nothing
                                                If cb.CoolGroup IsNot Nothing Then
                                                    grpNodes(cb.CoolGroup).Nodes.Add(n)
                                                End If
                                            End Try
                                        ElseIf cb.CoolGroup IsNot Nothing Then
                                            grpNodes(cb.CoolGroup).Nodes.Add(n)
                                        End If
                                    End If
                                End If
                        End Select
                    Next
                Next
            End If
        Next

        ' Add to model only those groups with items
        For Each ss As KeyValuePair(Of BaseGroup, DesNode) In grpNodes
            ' Groups were built for every group the filter allows, but only those that received a
            ' component are shown.
            If ss.Value.Nodes.Count > 0 Then componentModelField.Nodes.Add(ss.Value)
        Next

        ' Put to model
        tvwComponents.Model = componentModelField
        ' The models are attached only after they are fully filled.
        tvwCircuits.Model = circuitModelField

        ' Both trees are fully expanded after each rebuild, because the rebuild drops any earlier
        ' expansion.
        tvwComponents.ExpandAll()
        tvwCircuits.ExpandAll()
    End Sub

    ''' <summary>
    ''' Expand all unassigned components nodes in trees
    ''' </summary>
    Private Sub btnExpandZones_Click(sender As Object, e As EventArgs) Handles btnExpandComps.Click
        tvwComponents.ExpandAll()
    End Sub

    ''' <summary>
    ''' Collapse all unassigned components nodes in trees
    ''' </summary>
    Private Sub btnCollapseZones_Click(sender As Object, e As EventArgs) Handles btnCollapseComps.Click
        tvwComponents.CollapseAll()
    End Sub

    ''' <summary>
    ''' Rebuilds the unassigned components and design condition trees
    ''' </summary>
    Private Sub btnRefreshZones_Click(sender As Object, e As EventArgs) Handles btnRefreshComps.Click
        ' Rebuilding also clears any stale condition references found while placing components.
        InitTrees()
    End Sub

    ''' <summary>
    ''' Creates a new standard design condition and adds it to the design condition tree
    ''' </summary>
    Private Sub btnNewSys_Click(sender As Object, e As EventArgs) Handles btnNewCirc.Click
        ' New conditions are always Standard, so their name, description and days can be edited
        ' and they can be removed.
        Dim dc As New DesignCondition(tpdxEnums.DesignConditionType.Standard, rm.GetString("LBL_NewDesignCondition"), 1, 8760)
        TheProject.Plantroom.DesignConditions.Add(dc)
        Dim n As New DesNode(True, dc.Name, imgs.Images("dc"), dc, dc.TypeEnum)
        ' The node is appended directly instead of rebuilding, so it shows empty at the end of the
        ' tree.
        circuitModelField.Nodes.Add(n)
        tvwCircuits.Refresh()
    End Sub

    ''' <summary>
    ''' Removes the selected design conditions
    ''' </summary>
    Private Sub btnRemSys_Click(sender As Object, e As EventArgs) Handles btnRemCirc.Click
        RemoveSystems()
    End Sub

    ''' <summary>
    ''' Expand the all nodes in the design condition tree
    ''' </summary>
    Private Sub btnSysExpand_Click(sender As Object, e As EventArgs) Handles btnCircExpand.Click
        tvwCircuits.ExpandAll()
    End Sub

    ''' <summary>
    ''' Collapse the all nodes in the design condition tree
    ''' </summary>
    Private Sub btnSysCollapse_Click(sender As Object, e As EventArgs) Handles btnCircCollapse.Click
        tvwCircuits.CollapseAll()
    End Sub

    ''' <summary>
    ''' Rebuilds the design condition and unassigned components trees
    ''' </summary>
    Private Sub btnSysRefresh_Click(sender As Object, e As EventArgs) Handles btnCircRefresh.Click
        InitTrees()
    End Sub

    ''' <summary>
    ''' Starts dragging the selected nodes of the unassigned components tree
    ''' </summary>
    Private Sub tvwZones_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwComponents.ItemDrag
        ' dragSource records which tree started the drag; the unassigned tree's DragEnter uses it
        ' to accept only drags from the condition tree.
        dragSource = tvwComponents
        ' The payload is the selected node collection; both DragEnter handlers test for this
        ' ReadOnlyCollection(Of TreeNodeAdv) type.
        tvwComponents.DoDragDrop(tvwComponents.SelectedNodes, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Drag enter decide allowed or not
    ''' </summary>
    Private Sub tvwSystems_DragEnter(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragEnter
        ' Drags from either tree are accepted, so components can also be moved from one condition
        ' to another.
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Assigns the dropped components to the design condition they are dropped on
    ''' </summary>
    ''' <remarks>When a group is dropped all its components are assigned. A condition that
    ''' is multi only takes imported components. Dropping outside a condition creates a new one.</remarks>
    Private Sub tvwSystems_DragDrop(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragDrop
        ' Each TreeNodeAdv's Tag is its DesNode, and that DesNode's Tag is the project object.
        Dim tvsDragInfo As ReadOnlyCollection(Of TreeNodeAdv) = e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv)))
        Dim dc As DesignCondition = Nothing

        ' Find which design condition we are dropping into
        Try
            ' The code walks up from the node under the drop position until it reaches a circuit
            ' node, the design condition. Dropping on empty space gives no node and throws, and
            ' the empty catch leaves dc as Nothing.
            Dim dp As DropPosition = tvwCircuits.DropPosition
            Dim ddNode As DesNode = dp.Node.Tag
            Do Until ddNode.IsCircuit
                ddNode = ddNode.Parent
            Loop
            dc = ddNode.Tag
        Catch ex As Exception
        End Try
        ' if not in a design condition, make a new one
        If dc Is Nothing Then
            ' Same values as the new condition button. The new condition only shows once InitTrees
            ' runs at the end.
            dc = New DesignCondition(tpdxEnums.DesignConditionType.Standard, rm.GetString("LBL_NewDesignCondition"), 1, 8760)
            TheProject.Plantroom.DesignConditions.Add(dc)
        End If

        ' For a multi condition only nodes flagged Imported are assigned; the others stay where
        ' they were without notice.
        Dim multi As Boolean = dc.IsMulti()
        For Each nd As TreeNodeAdv In tvsDragInfo
            Dim tn As DesNode = nd.Tag
            ' A circuit node here is either a group from the unassigned tree or a whole condition
            ' from the condition tree. All its child components are assigned, so dropping one
            ' condition on another moves its components across, while the dropped node's own
            ' object is left unchanged.
            If tn.IsCircuit Then
                For Each n As DesNode In tn.Nodes
                    ' Tag is late bound. An object that cannot take a DesignCondition throws here,
                    ' the empty catch skips it, and the loop goes on.
                    Try
                        If multi Then
                            If n.Imported Then
                                n.Tag.DesignCondition = dc
                            End If
                        Else
                            n.Tag.DesignCondition = dc
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Else
                Try
                    If multi Then
                        If tn.Imported Then
                            tn.Tag.DesignCondition = dc
                        End If
                    Else
                        tn.Tag.DesignCondition = dc
                    End If
                Catch ex As Exception
                End Try
            End If
        Next

        ' The rebuild reads each component's DesignCondition again, so the moved nodes, and any
        ' newly created condition, appear in place.
        InitTrees()
    End Sub

    ''' <summary>
    ''' Starts dragging the selected nodes of the design condition tree
    ''' </summary>
    Private Sub tvwSystems_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwCircuits.ItemDrag
        dragSource = tvwCircuits
        ' Dragging from the condition tree supports both dropping on another condition and
        ' dropping back on the unassigned tree.
        tvwCircuits.DoDragDrop(tvwCircuits.SelectedNodes, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Drag enter decide allowed or not
    ''' </summary>
    Private Sub tvwZones_DragEnter(sender As Object, e As DragEventArgs) Handles tvwComponents.DragEnter
        ' The unassigned tree accepts only drags started in the condition tree, so its own nodes
        ' cannot be dropped back on it.
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) And dragSource Is tvwCircuits Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Removes the dropped components from their design condition
    ''' </summary>
    Private Sub tvwZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvwComponents.DragDrop
        Dim tvsDragInfo As ReadOnlyCollection(Of TreeNodeAdv) = e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv)))

        ' Each dropped node's object loses its condition; a failure for one node is swallowed and
        ' the rest continue. Unlike a drop on the condition tree, the children of a dropped
        ' condition node are not unassigned here.
        For Each nd As TreeNodeAdv In tvsDragInfo
            Dim n As DesNode = nd.Tag
            Try
                n.Tag.DesignCondition = Nothing
            Catch ex As Exception
            End Try
        Next

        ' After the rebuild each cleared component falls back to its group, or to the top level
        ' for circuit components and renewables.
        InitTrees()
    End Sub

    ''' <summary>
    ''' Reinitialises the page; the page is always valid
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        ' ret is never set to False, so the page always validates. Initialise resets the filter to
        ' no filter and clears the edit fields as a side effect.
        Dim ret As Boolean = True

        Initialise()

        Return ret
    End Function

    ''' <summary>
    ''' Call the removesystm sub
    ''' </summary>
    Private Sub btnRemoveSystem_Click(sender As Object, e As EventArgs)
        RemoveSystems()
    End Sub

    ''' <summary>
    ''' Shows the design condition of the selected node
    ''' </summary>
    Private Sub tvwCircuits_SelectionChanged(sender As Object, e As EventArgs) Handles tvwCircuits.SelectionChanged
        Try
            ' With several nodes selected, only the first decides the condition shown. A
            ' component's Parent is its condition, because components sit directly under
            ' conditions in this tree. With nothing selected, SelectedNodes(0) throws and the
            ' catch clears the fields.
            Dim ddNode As DesNode = tvwCircuits.SelectedNodes(0).Tag
            If Not ddNode.IsCircuit Then
                ddNode = ddNode.Parent
            End If
            Dim dc As DesignCondition = ddNode.Tag

            SelectSource(dc)
        Catch ex As Exception
            ' something failed above so just unselect and leave
            SelectSource(Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the selected condition fields and enables them depending on the condition type
    ''' </summary>
    Private Sub SelectSource(ByVal source As DesignCondition)
        ' Setting the Text boxes below raises TextChanged. With selectedSource Nothing the handler
        ' writes nothing back, so half-filled fields cannot overwrite the condition. It is set
        ' again only after all four boxes hold the new values.
        selectedSource = Nothing

        If source IsNot Nothing Then
            grpSelected.Enabled = True

            ' Different form fields and values enabled depending on type
            Select Case source.TypeEnum
                Case tpdxEnums.DesignConditionType.Standard
                    ' Everything
                    txtName.Enabled = True
                    txtStart.Enabled = True
                    txtEnd.Enabled = True
                    txtDesc.Enabled = True

                    txtName.Text = source.Name
                    txtDesc.Text = source.Description
                    ' Hours are shown as 1-based days. StartHour 1 gives Floor(1/24 + 1) = 1, and
                    ' EndHour 8760 gives Floor(8760/24) = 365.
                    txtStart.Text = Math.Floor(source.StartHour / 24 + 1)
                    txtEnd.Text = Math.Floor(source.EndHour / 24)

                Case tpdxEnums.DesignConditionType.CoolingDay, tpdxEnums.DesignConditionType.HeatingDay, tpdxEnums.DesignConditionType.Imported
                    ' Nothing editable
                    txtName.Enabled = False
                    txtStart.Enabled = False
                    txtEnd.Enabled = False
                    txtDesc.Enabled = False

                    txtName.Text = source.Name
                    txtDesc.Text = source.Description
                    ' Day and imported conditions show no start or end day.
                    txtStart.Text = ""
                    txtEnd.Text = ""
            End Select

            selectedSource = source
        Else
            txtName.Text = ""
            txtDesc.Text = ""
            txtStart.Text = ""
            txtEnd.Text = ""
            grpSelected.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected design conditions
    ''' </summary>
    ''' <remarks>For a selected component its design condition is taken. Only standard
    ''' design conditions are removed; their components become unassigned.</remarks>
    Private Sub RemoveSystems()
        ' The selection may mix conditions and components.
        Dim selnodes As ReadOnlyCollection(Of TreeNodeAdv) = tvwCircuits.SelectedNodes
        Dim sysList As New Collection(Of DesNode)

        ' Make list of unique design conditions.
        For Each n As TreeNodeAdv In selnodes
            Dim tn As DesNode = n.Tag
            ' A component is replaced by its parent condition, and Contains drops repeats, so
            ' selecting a condition and one of its components removes it once.
            If Not tn.IsCircuit Then tn = tn.Parent ' Get the design condition the component is in

            If Not sysList.Contains(tn) Then sysList.Add(tn)
        Next

        For Each n As DesNode In sysList
            Dim dc As DesignCondition = n.Tag
            ' Only standard ones can be deleted
            If dc.TypeEnum = tpdxEnums.DesignConditionType.Standard Then
                ' Components that still point at a removed condition are not changed here. During
                ' the rebuild their lookup fails, the catch clears their DesignCondition, and they
                ' move to the unassigned tree.
                TheProject.Plantroom.DesignConditions.Remove(dc)
            End If
        Next

        InitTrees()
    End Sub

    ''' <summary>
    ''' Removes the selected design conditions when Delete is pressed
    ''' </summary>
    Private Sub tvwCircuits_KeyDown(sender As Object, e As KeyEventArgs) Handles tvwCircuits.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' Delete removes the selected standard conditions at once, with no confirmation.
            RemoveSystems()
        End If
    End Sub

    ''' <summary>
    ''' Used to edit  the name description, start and end day of the editable design condtions
    ''' </summary>
    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged, txtDesc.TextChanged, txtStart.TextChanged, txtEnd.TextChanged
        ' All four boxes share this handler, and each change rewrites name, description and both
        ' days from the current box text, not just the box that changed.
        If selectedSource IsNot Nothing Then
            Select Case selectedSource.TypeEnum
                Case tpdxEnums.DesignConditionType.Standard
                    selectedSource.Name = txtName.Text
                    selectedSource.Description = txtDesc.Text

                    Try
                        Dim i As Integer = -1
                        ' TryParse sets i to 0 when the text is not a whole number. Empty or
                        ' invalid text therefore fails the 1 to 365 check, and the stored hour
                        ' stays as it was.
                        Integer.TryParse(txtStart.Text, i)
                        If i > 0 And i < 366 Then
                            ' Day to hour: start day 1 gives hour 1 and day 2 gives hour 25, the
                            ' first hour of that day. This is the inverse of the display
                            ' conversion in SelectSource.
                            selectedSource.StartHour = (i - 1) * 24 + 1
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        Dim i As Integer = -1
                        Integer.TryParse(txtEnd.Text, i)
                        If i > 0 And i < 366 Then
                            ' End day 365 gives 365 * 24 = 8760, the last hour of that day.
                            selectedSource.EndHour = i * 24
                        End If
                    Catch ex As Exception
                    End Try

                ' Design day conditions write back only their description. Imported conditions
                ' write nothing.
                Case tpdxEnums.DesignConditionType.CoolingDay, tpdxEnums.DesignConditionType.HeatingDay
                    selectedSource.Description = txtDesc.Text

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Filter the componets in the tree 
    ''' </summary>
    Private Sub combFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles combFilter.SelectedIndexChanged
        ' The condition tree is filtered too, because components the filter hides are left out of
        ' their conditions as well.
        InitTrees()
    End Sub

    ''' <summary>
    ''' Tree node for design conditions, groups and components,
    ''' with the icon, text and type shown in the trees
    ''' </summary>
    <System.Runtime.InteropServices.ComVisibleAttribute(False)>
    Private Class DesNode
        Inherits Node

        ''' <summary>
        ''' Nodes built without the flag have IsCircuit False.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Sub New(iscirc As Boolean)
            isCircuitField = iscirc
        End Sub
        ''' <summary>
        ''' Tag holds the project object: a condition, group or component. Drag and drop, selection
        ''' and removal read it back, often through late binding.
        ''' </summary>
        Public Sub New(iscirc As Boolean, nodeName As String, img As Image, obj As Object)
            isCircuitField = iscirc
            Text = nodeName
            Image = img
            Tag = obj
        End Sub
        ''' <summary>
        ''' Used only for design condition nodes. typ drives the Type property shown in the type
        ''' column.
        ''' </summary>
        Public Sub New(iscirc As Boolean, nodeName As String, img As Image, obj As Object, typ As tpdxEnums.DesignConditionType)
            isCircuitField = iscirc
            Text = nodeName
            Image = img
            Tag = obj

            typeField = typ
        End Sub

        ''' <summary>
        ''' True for design condition and group nodes. Drop, selection and removal use it to tell
        ''' containers from components.
        ''' </summary>
        Private isCircuitField As Boolean
        ''' <summary>
        ''' Resource manager used by Type to get the localised type labels.
        ''' </summary>
        Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

        ''' <summary>
        ''' Equals to true if this node came from a system
        ''' which is of type Imported.
        ''' </summary>
        Public Property Imported As Boolean

        ''' <summary>
        ''' Gets or sets the design condition name or component name.
        ''' </summary>
        Public Property Name As String
            Get
                ' Name wraps Text, so the placement code can reformat a node's label after
                ' construction, as it does under refrigerant groups.
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the user friendly term for the enumerated type
        ''' </summary>
        Public ReadOnly Property Type As String
            Get
                Dim s As String = ""
                ' Component nodes return an empty string, leaving their type cell blank.
                If IsCircuit Then
                    Select Case typeField
                        Case tpdxEnums.DesignConditionType.Standard
                            s = rm.GetString("LBL_Standard")
                        Case tpdxEnums.DesignConditionType.CoolingDay
                            s = rm.GetString("LBL_CoolingDesignDay")
                        Case tpdxEnums.DesignConditionType.HeatingDay
                            s = rm.GetString("LBL_HeatingDesignDay")
                        Case tpdxEnums.DesignConditionType.Imported
                            s = rm.GetString("LBL_Imported")
                    End Select
                End If
                Return s
            End Get
        End Property
        ''' <summary>
        ''' Set only by the five-argument constructor; other nodes keep the enum's default value.
        ''' </summary>
        Private typeField As tpdxEnums.DesignConditionType

        Public ReadOnly Property IsCircuit As Boolean
            Get
                Return isCircuitField
            End Get
        End Property
    End Class

    Public Sub New()
        ' set the current thread's UI culture so resources are loaded correctly
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(tpdxGlobals.OurLanguage)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        grpSelected.Text = rm.GetString("LBL_SelectedCondition")
        ' The edit field labels are localised through rm, like every caption set below.
        lblName.Text = rm.GetString("LBL_Name")
        lblDesc.Text = rm.GetString("LBL_Description")
        lblStart.Text = rm.GetString("LBL_StartDay")
        lblEnd.Text = rm.GetString("LBL_EndDay")
        grpComponents.Text = rm.GetString("LBL_UnassignedComponents")
        tvwComponents.Text = rm.GetString("LBL_UnassignedComponents")
        tcComps.Header = rm.GetString("LBL_Components")
        btnExpandComps.Text = rm.GetString("LBL_Expand")
        btnCollapseComps.Text = rm.GetString("LBL_Collapse")
        btnRefreshComps.Text = rm.GetString("LBL_Refresh")

        grpCircuits.Text = rm.GetString("LBL_DesignConditions")
        btnNewCirc.ToolTipText = rm.GetString("LBL_AddADesignCondition")
        btnRemCirc.ToolTipText = rm.GetString("LBL_RemoveDesignCondition")
        btnCircExpand.ToolTipText = rm.GetString("LBL_Expand")
        btnCircCollapse.ToolTipText = rm.GetString("LBL_Collapse")
        btnCircRefresh.ToolTipText = rm.GetString("LBL_Refresh")
        tvwCircuits.Text = rm.GetString("LBL_Systems")
        tcCircName.Header = rm.GetString("LBL_ConditionName")
        tcCircType.Header = rm.GetString("LBL_Type")

        ' Item order fixes the filter indexes that InitTrees tests, 0 no filter through 4
        ' renewable only. Reordering the items changes which components each choice shows.
        combFilter.Items.AddRange(New Object() {rm.GetString("LBL_NoFilter"), rm.GetString("LBL_HeatingOnly"), rm.GetString("LBL_CoolingOnly"), rm.GetString("LBL_ElectricalOnly"), rm.GetString("LBL_RenewableOnly")})
    End Sub
    ''' <summary>
    ''' Models behind the unassigned and condition trees. InitTrees clears and refills these same
    ''' instances.
    ''' </summary>
    Private componentModelField As New TreeModel
    Private circuitModelField As New TreeModel
    ''' <summary>
    ''' Set when a drag starts in either tree and read by the unassigned tree's DragEnter.
    ''' </summary>
    Private dragSource As TreeViewAdv
    ''' <summary>
    ''' The condition currently in the edit fields. It is Nothing while the fields are being filled
    ''' or when nothing is selected, and the TextChanged handler writes only to it.
    ''' </summary>
    Private selectedSource As DesignCondition
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager
End Class
