' Moves heating coils and radiators by drag and drop between a components tree (tvwComponents,
' whose nodes live in componentModelField) and a heating-circuits tree (tvwCircuits, whose nodes
' live in circuitModelField), and checks the plantroom circuits before the page is left. ItemDrag
' on the circuits tree records dragSource and starts a drag carrying the selected TreeNodeAdv
' collection. Each DragDrop handler reads that collection back, flattens it to component nodes
' with GetNodesFromRight or GetNodesFromLeft, and stops if a locked circuit is involved. It then
' sets the component's group and moves the tree node. Dropping where no circuit node can be found
' creates a new group and circuit. ValidatePage calls Initialise, then returns False at the first
' blocking problem, while district-heating and over-100% efficiency findings only show a message.
Imports System.Collections.ObjectModel
Imports EDSL.Controls
Imports EDSL.Controls.Tree

Partial Public Class pnlStageHeatCircs
    Inherits pnlBase

    ''' <summary>
    ''' Handles drops onto the circuits tree, from either tree. It resolves the target group (or
    ''' decides to create one), rejects locked source or target circuits, then gives each dragged
    ''' coil or radiator the target group and moves its node under the target node.
    ''' </summary>
    Private Sub tvwSystems_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvwCircuits.DragDrop

        Dim hvacGroup As BaseGroup = Nothing
        Dim bNewGroup As Boolean = False
        Dim CircNode As CircuitNode = Nothing

        ' Any failure reading the drop target is swallowed, for example when there is no node
        ' under the pointer. CircNode then stays Nothing, and the drop is treated as a request for
        ' a new group.
        Try
            Dim dropPosition As DropPosition = tvwCircuits.DropPosition
            CircNode = dropPosition.Node.Tag
        Catch ex As Exception

        End Try

        If CircNode IsNot Nothing Then ' Candidate destination node in hierarchy found

            ' The target is normalised to a group node. A circuit node is replaced by its first
            ' child, and a component node by its parent, so hvacGroup below is read from a group
            ' node's Tag.
            If CircNode.IsCircuit Then
                CircNode = CircNode.Nodes.Item(0)
            End If
            If Not CircNode.IsCircuit AndAlso Not CircNode.IsGroup Then
                CircNode = CircNode.Parent
            End If

            hvacGroup = CircNode.Tag

            If hvacGroup IsNot Nothing Then
                If hvacGroup.Circuit.Locked Then
                    MsgBox(RM.GetString("LBL_CannotModifyContentsOfASHRAECircuits"))
                    Return
                End If
            End If

        Else
            ' No target node was found, so a group and circuit are built further down from the
            ' kind of the first dragged node.
            bNewGroup = True
            hvacGroup = Nothing
        End If

        Dim nodes As Collection(Of EDSL.Controls.Tree.Node) = Nothing

        ' dragSource tells which tree started the drag. The two helpers differ in which nodes they
        ' treat as movable components.
        If dragSource Is tvwCircuits Then
            nodes = GetNodesFromRight(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))))
        Else
            nodes = GetNodesFromLeft(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))))
        End If

        ' Refuses the whole drop if any dragged node currently sits under a locked circuit's
        ' group. Nodes whose parent has no BaseGroup tag pass unchecked, and errors here are
        ' ignored.
        For Each node As EDSL.Controls.Tree.Node In nodes

            Try
                Dim g As BaseGroup = TryCast(node.Parent.Tag, BaseGroup)
                If g IsNot Nothing Then
                    If g.Circuit.Locked Then
                        MsgBox(RM.GetString("LBL_CannotModifyContentsOfASHRAECircuits"))
                        Return
                    End If
                End If
            Catch ex As Exception

            End Try

        Next

        Dim hvacCircuit As BaseCircuit

        If bNewGroup Then

            ' Only the first dragged node decides between a refrigerant group with a heat-pump
            ' circuit and a heating group with a one-boiler circuit. Every other dragged node goes
            ' into that same group.
            Dim firstCircNode As CircuitNode = nodes.First
            If firstCircNode.IsRefrigerant Then
                hvacGroup = New RefGroup(TheProject.Plantroom)
                hvacCircuit = New hcHeatPump(TheProject.Plantroom, hvacGroup)
            Else
                hvacGroup = New HeatGroup(TheProject.Plantroom)
                hvacCircuit = New hcircOneBoiler(TheProject.Plantroom, hvacGroup)
            End If

            ' The circuit is registered in the plantroom before its root node is built, because
            ' the node's text and details are read from hvacGroup.Circuit.
            TheProject.Plantroom.Circuits.Add(hvacCircuit)

            'And finally add a root system node
            CircNode = New CircuitNode(hvacGroup.Circuit.Name, False, True, firstCircNode.IsRefrigerant)
            If firstCircNode.IsRefrigerant Then
                CircNode.Image = imgs.Images("refcirc")
            Else
                CircNode.Image = imgs.Images("heatcirc")
            End If

            ' The new root node is tagged with the group itself. The selection loop at the end of
            ' this method relies on this to find it.
            CircNode.Tag = hvacGroup
            CircNode.Details = hvacGroup.Circuit.TypeStr

            circuitModelField.Nodes.Add(CircNode)

        End If

        'Perform move
        tvwCircuits.SuspendLayout()
        ' Layout of both trees stays suspended while nodes are moved and is resumed after the
        ' loop. This way several node moves do not each force a relayout.
        tvwComponents.SuspendLayout()

        ' Each node is handled inside its own Try. A failing node (for example one whose Tag is
        ' not a compBase) is skipped without undoing the nodes already moved.
        For Each node As CircuitNode In nodes
            Try

                Dim thisComp As compBase = CType(node.Tag, compBase)
                Dim oldParent As EDSL.Controls.Tree.Node = node.Parent

                Select Case thisComp.ComponentType

                    Case tpdxEnums.ComponentType.HeatCoil

                        Dim hcoil As compHeatCoil = CType(thisComp, compHeatCoil)
                        ' A heat coil carries separate refrigerant and heating group links. Only
                        ' the one matching the node's kind is set, and the other is left as it
                        ' was.
                        If node.IsRefrigerant Then
                            hcoil.RefrigerantGroup = hvacGroup
                        Else
                            hcoil.HeatingGroup = hvacGroup
                        End If
                        CircNode.Nodes.Add(node)


                    Case tpdxEnums.ComponentType.Radiator

                        ' Radiators are only accepted into non-refrigerant targets. Otherwise
                        ' neither the component nor its node is changed.
                        If Not CircNode.IsRefrigerant Then
                            CType(node.Tag, compZoneHeating).Group = hvacGroup
                            CircNode.Nodes.Add(node)
                        End If

                End Select

                ' When the old parent has no children left and is a plain Node rather than a
                ' CircuitNode (a system heading from the components tree), it is removed from its
                ' own parent. This avoids leaving an empty heading behind.
                If oldParent.Nodes.Count = 0 AndAlso oldParent.GetType IsNot GetType(CircuitNode) Then
                    oldParent.Parent.Nodes.Remove(oldParent)
                End If

            Catch ex As Exception

            End Try
        Next

        tvwCircuits.ResumeLayout()
        tvwComponents.ResumeLayout()

        'select the new, empty group (but not if it already had a system)
        For Each hvacCircNode As TreeNodeAdv In tvwCircuits.Root.Children
            ' A root TreeNodeAdv's Tag is its model node, whose Tag is compared with the group. A
            ' match happens when a root node is tagged with the group itself, as the node created
            ' above is.
            If hvacCircNode.Tag.Tag Is hvacGroup Then
                ' bInit is raised only for the duration of the selection assignment and lowered
                ' straight after.
                bInit = True
                tvwCircuits.SelectedNode = hvacCircNode
                bInit = False
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Flattens dragged circuits-tree nodes to component nodes. For each dragged node it looks two
    ''' levels down and adds grandchildren, then children, then the node itself, keeping only nodes
    ''' that are neither circuits nor groups. Dragging a circuit whose group holds two coils yields
    ''' those two coils, while dragging one coil yields just that coil.
    ''' </summary>
    Private Function GetNodesFromRight(data As ReadOnlyCollection(Of TreeNodeAdv)) As Collection(Of EDSL.Controls.Tree.Node)

        GetNodesFromRight = New Collection(Of EDSL.Controls.Tree.Node)

        For Each treeNode As TreeNodeAdv In data
            Dim sysNode As CircuitNode = CType(treeNode.Tag, CircuitNode)
            For Each zoneNode As CircuitNode In sysNode.Nodes
                For Each childNode As CircuitNode In zoneNode.Nodes
                    ' Circuit and group nodes are never collected, so only component nodes get
                    ' moved.
                    If Not childNode.IsCircuit AndAlso Not childNode.IsGroup Then
                        GetNodesFromRight.Add(childNode)
                    End If
                Next
                If Not zoneNode.IsCircuit AndAlso Not zoneNode.IsGroup Then
                    GetNodesFromRight.Add(zoneNode)
                End If
            Next
            If Not sysNode.IsCircuit AndAlso Not sysNode.IsGroup Then
                GetNodesFromRight.Add(sysNode)
            End If

        Next

    End Function

    ''' <summary>
    ''' Flattens dragged components-tree nodes with the same two-level walk, grandchildren first. A
    ''' node is kept only if its runtime type is exactly CircuitNode and it has a Tag. Plain Node
    ''' system headings are therefore skipped, while the components beneath them are collected.
    ''' </summary>
    Private Function GetNodesFromLeft(data As ReadOnlyCollection(Of TreeNodeAdv)) As Collection(Of EDSL.Controls.Tree.Node)

        GetNodesFromLeft = New Collection(Of EDSL.Controls.Tree.Node)

        For Each treeNode As TreeNodeAdv In data
            Dim sysNode As EDSL.Controls.Tree.Node = CType(treeNode.Tag, EDSL.Controls.Tree.Node)
            For Each zoneNode As EDSL.Controls.Tree.Node In sysNode.Nodes
                For Each childNode As EDSL.Controls.Tree.Node In zoneNode.Nodes
                    If childNode.Tag IsNot Nothing AndAlso childNode.GetType Is GetType(CircuitNode) Then
                        GetNodesFromLeft.Add(childNode)
                    End If
                Next
                If zoneNode.Tag IsNot Nothing AndAlso zoneNode.GetType Is GetType(CircuitNode) Then
                    GetNodesFromLeft.Add(zoneNode)
                End If
            Next
            If sysNode.Tag IsNot Nothing AndAlso sysNode.GetType Is GetType(CircuitNode) Then
                GetNodesFromLeft.Add(sysNode)
            End If
        Next

    End Function

    ''' <summary>
    ''' Starts a drag from the circuits tree. dragSource is set before DoDragDrop, because the
    ''' DragEnter and DragDrop handlers read it while the drag is in progress.
    ''' </summary>
    Private Sub tvwSystems_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwCircuits.ItemDrag
        dragSource = tvwCircuits
        ' The payload is the selected-nodes collection, which the drop handlers read back as
        ' ReadOnlyCollection(Of TreeNodeAdv).
        tvwCircuits.DoDragDrop(tvwCircuits.SelectedNodes, DragDropEffects.All)
    End Sub

    Private Sub tvwZones_DragEnter(sender As Object, e As DragEventArgs) Handles tvwComponents.DragEnter
        ' The components tree accepts a move only when the payload is a node collection and the
        ' drag began in the circuits tree. Any other drag shows the no-drop effect.
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) AndAlso dragSource Is tvwCircuits Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Handles drops from the circuits tree back into the components tree. Each dragged component
    ''' is unlinked from its group and re-attached under the node of the HVAC system that owns it,
    ''' and that node is created if needed.
    ''' </summary>
    Private Sub tvwZones_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvwComponents.DragDrop


        Dim data As ReadOnlyCollection(Of TreeNodeAdv) = e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv)))
        Dim nodes As Collection(Of EDSL.Controls.Tree.Node) = GetNodesFromRight(data)

        For Each node As EDSL.Controls.Tree.Node In nodes
            ' Every dragged node's parent must be a CircuitNode tagged with a BaseGroup. The whole
            ' drop is refused if any of those groups belongs to a locked circuit.
            If CType(CType(CType(node, CircuitNode).Parent, CircuitNode).Tag, BaseGroup).Circuit.Locked Then
                MsgBox(RM.GetString("LBL_CannotModifyContentsOfASHRAECircuits"))
                Return
            End If
        Next

        For Each node As CircuitNode In nodes
            Try

                Dim thisComp As compBase = CType(node.Tag, compBase)
                Dim oldParent As EDSL.Controls.Tree.Node = node.Parent

                Select Case thisComp.ComponentType

                    Case tpdxEnums.ComponentType.HeatCoil

                        With CType(thisComp, compHeatCoil)
                            ' Both group links of a coil are cleared, since a coil in the
                            ' components tree belongs to no circuit.
                            .HeatingGroup = Nothing
                            .RefrigerantGroup = Nothing
                        End With

                    Case tpdxEnums.ComponentType.Radiator

                        DirectCast(node.Tag, compZoneHeating).Group = Nothing

                End Select

                ' The node is detached before its owning system is looked up. The emptied circuit
                ' or group node stays in the circuits tree, where ValidatePage's empty-circuit
                ' check can catch it.
                oldParent.Nodes.Remove(node)

                'Try to find new parent system
                Dim newParentSystem As HVACSystem = Nothing
                ' Searches each system's own components first, then each member's components. The
                ' first system found holding this exact component instance wins.
                For Each hvacSys As HVACSystem In TheProject.Systems
                    For Each item1 As compBase In hvacSys.Components
                        If item1 Is thisComp Then
                            newParentSystem = hvacSys
                            Exit For
                        End If
                    Next
                    If newParentSystem IsNot Nothing Then Exit For

                    For Each item As HVACSystemMember In hvacSys.Members
                        For Each item1 As compBase In item.Components
                            If item1 Is thisComp Then
                                newParentSystem = hvacSys
                                Exit For
                            End If
                        Next
                        If newParentSystem IsNot Nothing Then Exit For
                    Next
                    If newParentSystem IsNot Nothing Then Exit For
                Next

                Dim parentNode As EDSL.Controls.Tree.Node = Nothing
                ' Reuses an existing top-level heading tagged with that system if there is one, so
                ' components of one system share one heading.
                For Each item As EDSL.Controls.Tree.Node In componentModelField.Nodes
                    If item.Tag Is newParentSystem Then
                        parentNode = item
                        Exit For
                    End If
                Next

                'Create node for new parent system if none already exists
                If parentNode Is Nothing Then

                    parentNode = New EDSL.Controls.Tree.Node
                    ' The heading text is the system name followed by its type in brackets, for
                    ' example "AHU1 [VAV]".
                    parentNode.Text = newParentSystem.Name & " [" & newParentSystem.TypeStr & "]"
                    parentNode.Image = imgs.Images("system")
                    parentNode.Tag = newParentSystem

                    componentModelField.Nodes.Add(parentNode)

                End If

                parentNode.Nodes.Add(node)

            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Runs when the page is left. It returns False after showing a message for the first blocking
    ''' problem, and True when all checks pass.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean

        ' The trees' model fields are set up by Initialise from the project first, so the checks
        ' below read them as Initialise leaves them rather than as the last drags left them.
        Initialise(TheProject)

        ' Under LCUKBR, any remaining top-level node in the components model means a component has
        ' not been put on a heating circuit.
        If LCUKBR() Then 'All components should be allocated to circuits

            If componentModelField.Nodes.Count > 0 Then

                MsgBox(RM.GetString("STR_NotAllComponentsAppliedToAHeatingCircuit"))
                Return False

            End If

        End If

        'check circuits are not empty
        For Each node As CircuitNode In circuitModelField.Nodes
            ' Flags empty non-refrigerant root circuits. A refrigerant root may be empty.
            If node.Nodes.Count = 0 AndAlso Not node.IsRefrigerant Then
                Dim hvacCircuit As BaseCircuit
                ' A root node's Tag may be a circuit or a group. When the cast to BaseCircuit
                ' fails, the circuit is read through the Tag's Circuit member instead.
                Try
                    hvacCircuit = CType(node.Tag, BaseCircuit)
                Catch ex As Exception
                    hvacCircuit = node.Tag.Circuit
                End Try
                ' Circuits already exported skip this check. For a child circuit, its parent's
                ' type is the one tested.
                If Not hvacCircuit.AlreadyExported Then
                    If hvacCircuit.Parent IsNot Nothing Then
                        hvacCircuit = hvacCircuit.Parent
                    End If
                    ' The three boiler-tank circuit types may serve no components. Any other empty
                    ' circuit fails validation.
                    If Not hvacCircuit.Type = tpdxEnums.CircuitType.HD_BoilerTank AndAlso Not hvacCircuit.Type = tpdxEnums.CircuitType.HD_BoilerTankSHW AndAlso Not hvacCircuit.Type = tpdxEnums.CircuitType.HD_Boiler2TankSHW Then
                        MsgBox(FmtStr("FMT_NameDoesNotServeAnyComponents", node.Text))
                        Return False
                    End If
                End If
            End If
        Next

        'Check all components in plantroom have values set 

        For Each circ As BaseCircuit In TheProject.Plantroom.Circuits
            ' The component checks below skip circuits marked as already exported.
            If Not circ.AlreadyExported Then

                'Any UK or BRE-specific
                If LCUKBR() Then

                    'if a circuit has a boiler with a distric heating network then the
                    'efficiency for that boiler should be set to 100%
                    For Each comp As compBase In circ.Components
                        If comp.ComponentType = tpdxEnums.ComponentType.Boiler Then

                            Dim boiler As compBoiler = comp
                            For Each boilerProfile As compBoilerProfile In boiler.BoilerProfiles

                                ' For boiler profiles fuelled by a district-heating network, every
                                ' efficiency point should be 100 and the profile should not be a
                                ' heat pump. These only warn and never make the method return
                                ' False.
                                If boilerProfile.FuelSource IsNot Nothing AndAlso tpdxEnums.FuelIsDistrictHeating(boilerProfile.FuelSource.Type) Then

                                    For Each pt As EfficiencyPoint In boilerProfile.EfficiencyProfile
                                        If pt.Y <> 100 Then

                                            'UK guidance on CHP Quality Index tool (v 6.0) section 14.1.1 bullet 2
                                            'Or part L and CNC (V4) 6.4.1.1
                                            MsgBox($"{circ.Name}, boiler {boiler.Name} - {boilerProfile.Name}: Generation efficiency should be set to 100% for district heating networks; see online documentation.")
                                            ' Leaves the point loop after the first non-100 point,
                                            ' so each profile gives at most one such warning.
                                            Exit For

                                        End If
                                    Next

                                    If boilerProfile.IsHeatPump Then
                                        'Similarly for the above: CNC.E6.4.1.1
                                        MsgBox($"{circ.Name}, boiler {boiler.Name} - {boilerProfile.Name}: District heating networks should not be marked as a heat pump; see online documentation.")
                                        ' This Exit For leaves the profile loop, so the remaining
                                        ' profiles of this boiler are not checked in this block.
                                        Exit For
                                    End If

                                End If

                                ' A profile not marked as a heat pump gets one warning if any
                                ' point exceeds 100%. For example, a point at 105 warns, while 100
                                ' does not.
                                If Not boilerProfile.IsHeatPump Then

                                    'efficiency should be below 100% or it should be marked as heat pump
                                    For Each pt As EfficiencyPoint In boilerProfile.EfficiencyProfile
                                        If pt.Y > 100 Then

                                            MsgBox($"{circ.Name}, boiler {boiler.Name} - {boilerProfile.Name}: Heating efficiency greater than 100% but not marked as a heat pump.")
                                            Exit For

                                        End If
                                    Next


                                End If

                            Next

                        End If

                    Next

                End If

                ' These checks block: the first failure shows a message and returns False.
                For Each comp As compBase In circ.Components
                    Select Case comp.ComponentType

                        Case tpdxEnums.ComponentType.Boiler
                            With CType(comp, compBoiler)

                                For Each boilerProfile As compBoilerProfile In .BoilerProfiles

                                    ' Capacity must be positive. For example, a capacity of 0
                                    ' fails.
                                    If boilerProfile.Capacity <= 0 Then
                                        MsgBox(FmtStr("FMT_NameBoilerNameNameBoilerCapMustBeGreaterThan0", circ.Name, .Name, boilerProfile.Name))
                                        Return False
                                    End If

                                    ' Each efficiency point needs Y above 0 and part load X within
                                    ' 0 to 100 inclusive. For example, (X=0, Y=85) passes, while
                                    ' X=110 or Y=0 fails.
                                    For Each pt As EfficiencyPoint In boilerProfile.EfficiencyProfile
                                        If pt.Y <= 0 Then
                                            MsgBox(FmtStr("FMT_NameBoilerNameNameEfficiencyMustBeGreaterThan0", circ.Name, .Name, boilerProfile.Name))
                                            Return False
                                        End If
                                        If pt.X < 0 Then
                                            MsgBox(FmtStr("FMT_NameBoilerNameNamePartLoadMustBeNoLessThan0", circ.Name, .Name, boilerProfile.Name))
                                            Return False
                                        End If
                                        If pt.X > 100 Then
                                            MsgBox(FmtStr("FMT_NameBoilerNameNamePartLoadMustBeNoGreaterThan100", circ.Name, .Name, boilerProfile.Name))
                                            Return False
                                        End If
                                    Next

                                    'check no points at same part load
                                    Dim lastX As Double = -1
                                    ' lastX starts at -1, which no valid X can equal, so the first
                                    ' point never matches. Only neighbouring points are compared:
                                    ' X values 0, 50, 50 fail at the third point, while 50, 0, 50
                                    ' pass.
                                    For Each pt As EfficiencyPoint In boilerProfile.EfficiencyProfile
                                        If pt.X = lastX Then
                                            'two points specified at the same part load
                                            MsgBox(FmtStr("FMT_NameNameCannotHaveTwoPointsAtTheSamePartLoad", .Name, boilerProfile.Name))
                                            Return False
                                        Else
                                            lastX = pt.X
                                        End If
                                    Next

                                Next


                            End With

                        Case tpdxEnums.ComponentType.CHP
                            With CType(comp, compCHP)

                                ' The heat-to-power ratio and the size fraction must both be
                                ' positive.
                                If .HeatPowerRatio <= 0 Then
                                    MsgBox(FmtStr("FMT_HeatToPowerRatioForNameShouldBeGreaterThan0", circ.Name))
                                    Return False
                                End If

                                If .SizeFraction <= 0 Then
                                    MsgBox(FmtStr("FMT_SizedFractionForNameShouldBeGreaterThan0", circ.Name))
                                    Return False
                                End If

                                ' For the two boiler-CHP circuit types, sizing the CHP by cooling
                                ' is rejected.
                                If circ.Type = tpdxEnums.CircuitType.HD_BoilerCHP Then
                                    If .SizeMethod = tpdxEnums.CHPSizeMethod.Cooling Then
                                        MsgBox(FmtStr("FMT_SizeMethodForNameSetCoolingYetNoCooling", circ.Name))
                                        Return False
                                    End If
                                ElseIf circ.Type = tpdxEnums.CircuitType.HD_BoilerCHPTank Then
                                    If .SizeMethod = tpdxEnums.CHPSizeMethod.Cooling Then
                                        MsgBox(FmtStr("FMT_SizeMethodForNameSetCoolingYetNoCooling", circ.Name))
                                        Return False
                                    End If
                                End If

                            End With

                        Case tpdxEnums.ComponentType.PlantExchanger
                            With CType(comp, compPlantExchanger)
                                ' The setpoint only matters when a bypass is configured. With no
                                ' bypass, any setpoint passes.
                                If Not .Bypass = tpdxEnums.HeatExchangerBypassType.None Then
                                    If .Setpoint <= 0 Then
                                        MsgBox(FmtStr("FMT_HeatExchangerSetpointForNameShouldBeGreaterThan0", circ.Name))
                                        Return False
                                    End If
                                End If
                            End With

                        Case tpdxEnums.ComponentType.Pump
                            With CType(comp, compPump)
                                ' Pump efficiency is a fraction, accepted in the range above 0 up
                                ' to 1. For example, 0.75 passes, while 75 fails the upper bound.
                                If .Efficiency <= 0 Then
                                    MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                                    Return False
                                ElseIf .Efficiency > 1 Then
                                    MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                                    Return False
                                End If
                            End With

                        ' Chillers, radiators, tanks, dampers, direct electric and absorption
                        ' chillers have no checks here.
                        Case tpdxEnums.ComponentType.Chiller

                        Case tpdxEnums.ComponentType.Radiator

                        Case tpdxEnums.ComponentType.Tank

                        Case tpdxEnums.ComponentType.Damper

                        Case tpdxEnums.ComponentType.DirectElectric

                        Case tpdxEnums.ComponentType.AbsChiller

                    End Select
                Next
            End If
        Next

        ' Reached only when no blocking check failed. Warnings shown above do not affect the
        ' result.
        Return True

    End Function

End Class
