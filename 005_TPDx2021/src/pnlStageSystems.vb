' Lets the user see the project's HVAC systems as a tree, change the type of the selected systems,
' edit their members in a property grid, and view a description and schematic for the selected
' type. Initialise stores the project and, when the panel has a parent, PopulateTree builds two
' levels of SystemNode objects: systems, with their zones as children. Selecting nodes pushes
' member objects into pgComponents through SelectSystem, SelectSystems or SelectGroups.
' UpdateSystemImage then redraws the RTF description and picture for the selected node's system
' type. AssignSystem swaps each selected system for a new object of the chosen type. ValidatePage
' re-runs Initialise and then range-checks the systems, stopping at the first failure.
Imports System.Collections.ObjectModel
Imports System.Text
Imports EDSL.Controls.Tree

''' <summary>
''' Every handler and public method here reads TheProject, so Initialise must have run before the
''' tree is populated, a type is assigned or the page is validated.
''' </summary>
Public Class pnlStageSystems

    ''' <summary>
    ''' Set only in Initialise. AssignSystem passes it to every new system constructor and swaps
    ''' entries in its Systems collection; PopulateTree and ValidatePage iterate that same
    ''' collection.
    ''' </summary>
    Private TheProject As Model
    ''' <summary>
    ''' PopulateTree clears and refills this model and attaches it to tvwSystems. ColumnClicked
    ''' reorders its top-level Nodes in place, so the tree and this field always share the same node
    ''' objects.
    ''' </summary>
    Private WithEvents sysModel As New EDSL.Controls.Tree.TreeModel

    ''' <summary>
    ''' Always returns True. It only rebuilds the tree when the panel already sits in a parent
    ''' container, so a call made before the panel is placed leaves the tree as it was. The same
    ''' call also adjusts menu visibility and publishes the grid, and ValidatePage calls it again
    ''' before checking.
    ''' </summary>
    Public Overrides Function Initialise(proj As Model) As Boolean

        ' Stored before PopulateTree, which reads TheProject.Systems straight away.
        TheProject = proj

        ' Make sure there is SOMETHING on the Panels of the Wizard
        If Me.Parent IsNot Nothing Then PopulateTree()

        ' For the UKBRStudio client, the baseline submenu and the PFP VAV, grouped VRF, grouped
        ' chilled-beam and grouped fancoil items are hidden. Every other client loses only
        ' ToolStripMenuItem3. Items are only ever set invisible here, so an item hidden by one
        ' call stays hidden on later calls.
        Select Case tpdxGlobals.LaunchClient
            Case tpdxEnums.LaunchClientType.UKBRStudio
                Me.BaselineSystemsToolStripMenuItem.Visible = False
                Me.PFPVAVToolStripMenuItem.Visible = False
                Me.VRFWithGroupedMechanicalVentilationToolStripMenuItem.Visible = False
                Me.ChilledBeamWithGroupedMechVentToolStripMenuItem.Visible = False
                Me.FancoilWithGroupedMechVentToolStripMenuItem.Visible = False
            Case Else
                Me.ToolStripMenuItem3.Visible = False
        End Select

        ' Recorded on every call, including the one made from ValidatePage, so the shared globals
        ' point at this panel's grid.
        tpdxGlobals.ActiveGrid = pgComponents

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the tree from TheProject.Systems. Each system whose type is not unassigned becomes
    ''' a top-level node whose Tag is the HVACSystem itself. Each zone in its Zones becomes a child
    ''' node whose Tag is the zone's GUID. Example: one unassigned system with three zones plus one
    ''' VAV system with two zones gives one top node holding two children. The selection then moves
    ''' to the first top node, which raises SelectionChanged.
    ''' </summary>
    Public Sub PopulateTree()

        ' Cleared first because Initialise, and through it ValidatePage, can call this repeatedly;
        ' without the clear, each call would append a duplicate set of nodes.
        Me.sysModel.Nodes.Clear()

        For Each sys In TheProject.Systems
            ' Systems still of type sysUnassigned get no tree node. ValidatePage still checks them.
            If sys.Type <> tpdxEnums.SystemType.sysUnassigned Then

                ' The node's Tag is the system object. AssignSystem, UpdateSystemImage and the
                ' selection handler read it back as TreeNodeAdv.Tag.Tag. IsSystem True marks the
                ' node as a system row.
                Dim sysNode As New SystemNode(sys.Name, sys.TypeStr, True, sys, Me.imgs.Images("system"))
                Me.sysModel.Nodes.Add(sysNode)

                For Each group In sys.Zones
                    ' Group nodes carry the zone's GUID rather than an object, with IsSystem
                    ' False. The selection handler turns the GUID back into a member through
                    ' FindMemberByGUID on the parent node's system.
                    Dim grpNode As New SystemNode(group.Name, sys.TypeStr, False, group.GUID, Me.imgs.Images("group"))

                    sysNode.Nodes.Add(grpNode)
                Next
            End If
        Next

        ' The model is attached only after it is filled, so the view receives a complete set of
        ' nodes.
        Me.tvwSystems.Model = sysModel

        ' Resetting every column to None means the next header click in ColumnClicked sorts
        ' ascending, whatever order was shown before the rebuild.
        For Each c As EDSL.Controls.Tree.TreeColumn In Me.tvwSystems.Columns
            c.SortOrder = SortOrder.None
        Next

        ' Selects the first system node when there is at least one shown system.
        If Me.tvwSystems.Root.Children.Count > 0 Then Me.tvwSystems.SelectedNode = Me.tvwSystems.Root.Children(0)

    End Sub

    ''' <summary>
    ''' Decides what the grid edits from the first selected node. If several nodes are selected and
    ''' all are systems, the members of all of them are shown together. If the first node is a
    ''' system but the selection is single or mixed, only that system's members are shown. If the
    ''' first node is a group, every selected node's GUID is resolved as a member of that group's
    ''' parent system. The schematic and description are refreshed afterwards.
    ''' </summary>
    Private Sub tvwSystems_SelectionChanged(sender As Object, e As EventArgs) Handles tvwSystems.SelectionChanged

        If Me.tvwSystems.SelectedNode Is Nothing Then Exit Sub
        ' The TreeNodeAdv's Tag holds the SystemNode model node; a view node without one cannot be
        ' mapped to a system or a zone.
        If Me.tvwSystems.SelectedNode.Tag Is Nothing Then Exit Sub

        ' Only the first entry in this collection decides whether the system path or the group
        ' path is taken.
        Dim selNodes As ReadOnlyCollection(Of TreeNodeAdv) = Me.tvwSystems.SelectedNodes

        Dim sysNode As SystemNode = selNodes(0).Tag
        ' Guards against a model node that has no system object or GUID attached.
        If sysNode.Tag Is Nothing Then Exit Sub

        Dim hsys As HVACSystem

        Dim grps As New Collection(Of HVACSystemMember)

        ' Starts True and becomes False if the selection is a single node or the loop below meets
        ' any group node. SelectSystems is used only when it stays True.
        Dim justASys As Boolean = True
        Dim syss As New Collection(Of HVACSystem)

        ' Walks the selection and collects each system object. It stops at the first group node,
        ' because a mixed selection falls back to the single-system path, so a partially filled
        ' syss is never used.
        If selNodes.Count > 1 Then
            For Each g As TreeNodeAdv In selNodes
                Dim sn As SystemNode = g.Tag
                If sn.IsSystem = False Then
                    justASys = False
                    Exit For
                Else
                    syss.Add(sn.Tag)
                End If
            Next
        Else
            ' A single selected node always goes through SelectSystem or SelectGroups, even when
            ' it is a system.
            justASys = False
        End If

        If sysNode.IsSystem Then
            ' Example: selecting three system nodes fills syss with three systems, and the grid
            ' shows all of their members at once. Selecting one system plus one zone sets justASys
            ' False, so only the first system's members are shown.
            If justASys Then
                SelectSystems(syss)
            Else
                ' The system node's Tag holds the HVACSystem set in PopulateTree or by
                ' AssignSystem.
                hsys = sysNode.Tag
                SelectSystem(hsys)
            End If
        Else
            ' A group node's parent is its system node. That one system is used to resolve the
            ' GUID of every selected node, not just the first.
            hsys = sysNode.Parent.Tag
            For Each g As TreeNodeAdv In selNodes
                ' g.Tag.Tag is read late-bound: for a group row it is the zone GUID stored by
                ' PopulateTree.
                grps.Add(hsys.FindMemberByGUID(g.Tag.Tag))
            Next
            SelectGroups(grps)
        End If

        ' UpdateSystemImage works from SelectedNode and climbs to the parent when needed, so a
        ' zone selection shows its system's description and schematic.
        UpdateSystemImage()
        pgComponents.ExpandAllGridItems()

    End Sub

    ''' <summary>
    ''' A single Click handler for every system-type menu item; sender tells which type was picked.
    ''' For each selected node it builds a new system object of that type. A node already of that
    ''' type is skipped. Otherwise the old system's settings are captured and the old system is
    ''' cleared. Its name, description, multiplicity, zones and property store are then copied onto
    ''' the new object, which replaces the old one in TheProject.Systems and on the tree node.
    ''' </summary>
    Private Sub AssignSystem(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click,
                                                                        ToolStripMenuItem2.Click,
                                                                        ToolStripMenuItem3.Click,
                                                                        ToolStripMenuItem4.Click,
                                                                        ToolStripMenuItem5.Click,
                                                                        ToolStripMenuItem6.Click,
                                                                        ToolStripMenuItem7.Click,
                                                                        ToolStripMenuItem8.Click,
                                                                        ToolStripMenuItem9.Click,
                                                                        ToolStripMenuItem10.Click,
                                                                        ToolStripMenuItem11.Click,
                                                                        ToolStripMenuItem12.Click,
                                                                        ToolStripMenuItem13.Click,
                                                                        ToolStripMenuItem14.Click,
                                                                        ToolStripMenuItem15.Click,
                                                                        ToolStripMenuItem16.Click,
                                                                        ToolStripMenuItem18.Click,
                                                                        ToolStripMenuItem19.Click,
                                                                        ToolStripMenuItem20.Click,
                                                                        ToolStripMenuItem21.Click,
                                                                        FancoilHeatingOnlyToolStripMenuItem.Click,
                                                                        PFPVAVToolStripMenuItem.Click,
                                                                        PackagedVAVWithReheatToolStripMenuItem.Click,
                                                                        PackagedVAVWithPFPBoxesToolStripMenuItem.Click,
                                                                        VAVWithReheatToolStripMenuItem.Click,
                                                                        VAVWithToolStripMenuItem.Click,
                                                                        VRFWithGroupedMechanicalVentilationToolStripMenuItem.Click,
                                                                        ChilledBeamWithGroupedMechVentToolStripMenuItem.Click,
                                                                        NPOSys9MenuItem.Click,
                                                                        NPOSys9MultiMenuItem.Click,
                                                                        NPOSys10MenuItem.Click,
                                                                        NPOSys10MultiMenuItem.Click,
                                                                        FancoilWithGroupedMechVentToolStripMenuItem.Click,
                                                                        NPOSys11MenuItem.Click,
                                                                        NPOSys12MenuItem.Click,
                                                                        NPOSys13MenuItem.Click
        ' The replacement system, created afresh for each selected node so that no two systems
        ' share one object.
        Dim nhsys As HVACSystem
        ' The system currently attached to the node being processed.
        Dim cursys As HVACSystem

        ' Runs once per selected node. The context menu only opens when the focused node is a
        ' system, and each node's Tag.Tag is read as its HVACSystem.
        For Each snode As EDSL.Controls.Tree.TreeNodeAdv In Me.tvwSystems.SelectedNodes
            ' Reset each pass so a value from the previous node can never carry over.
            nhsys = Nothing

            ' Select Case True runs the first case whose sender.Equals test holds. Each item
            ' listed in the Handles clause has exactly one matching case, so nhsys is always set
            ' for those items.
            Select Case True
                Case sender.Equals(ToolStripMenuItem1)
                    nhsys = New sysCAVTerminal(TheProject)
                Case sender.Equals(ToolStripMenuItem2)
                    nhsys = New sysCAVRooftop(TheProject)
                Case sender.Equals(ToolStripMenuItem3)
                    nhsys = New sysChilledCeilingChilledBeam(TheProject)
                Case sender.Equals(ToolStripMenuItem4)
                    nhsys = New sysDisplacementVent(TheProject)
                Case sender.Equals(ToolStripMenuItem5)
                    nhsys = New sysFancoil(TheProject)
                Case sender.Equals(ToolStripMenuItem6)
                    nhsys = New sysFATVAV(TheProject)
                Case sender.Equals(ToolStripMenuItem7)
                    nhsys = New sysMechVent(TheProject)
                Case sender.Equals(ToolStripMenuItem8)
                    nhsys = New sysExtractOnly(TheProject)
                Case sender.Equals(ToolStripMenuItem9)
                    nhsys = New sysMechVentRecirc(TheProject)
                Case sender.Equals(ToolStripMenuItem10)
                    nhsys = New sysMixedMode(TheProject)
                Case sender.Equals(ToolStripMenuItem11)
                    nhsys = New sysNatVent(TheProject)
                Case sender.Equals(ToolStripMenuItem12)
                    nhsys = New sysVAV(TheProject)
                Case sender.Equals(ToolStripMenuItem13)
                    nhsys = New sysVRF(TheProject)
                Case sender.Equals(ToolStripMenuItem14)
                    nhsys = New sysOccupiedUnheated(TheProject)
                Case sender.Equals(ToolStripMenuItem15)
                    nhsys = New sysCAVReheat(TheProject)
                Case sender.Equals(ToolStripMenuItem16)
                    nhsys = New sysVRFMechVent(TheProject)
                Case sender.Equals(FancoilHeatingOnlyToolStripMenuItem)
                    nhsys = New sysFancoilHeatingOnly(TheProject)
                Case sender.Equals(PFPVAVToolStripMenuItem)
                    nhsys = New sysPFPVAV(TheProject)
                Case sender.Equals(ToolStripMenuItem18)
                    ' The npo types take the project plus an extra True argument; the sys types
                    ' take only the project.
                    nhsys = New npoPTAC(TheProject, True)
                Case sender.Equals(ToolStripMenuItem19)
                    nhsys = New npoPTHP(TheProject, True)
                Case sender.Equals(ToolStripMenuItem20)
                    nhsys = New npoPSZAC(TheProject, True)
                Case sender.Equals(ToolStripMenuItem21)
                    nhsys = New npoPSZHP(TheProject, True)
                Case sender.Equals(PackagedVAVWithReheatToolStripMenuItem)
                    nhsys = New npoPackVAVReheat(TheProject, True)
                Case sender.Equals(PackagedVAVWithPFPBoxesToolStripMenuItem)
                    nhsys = New npoPackVAVPFP(TheProject, True)
                Case sender.Equals(VAVWithReheatToolStripMenuItem)
                    nhsys = New npoVAVReheat(TheProject, True)
                Case sender.Equals(VAVWithToolStripMenuItem)
                    nhsys = New npoVAVPFP(TheProject, True)
                Case sender.Equals(VRFWithGroupedMechanicalVentilationToolStripMenuItem)
                    nhsys = New sysVRFGrpMechVent(TheProject)
                Case sender.Equals(ChilledBeamWithGroupedMechVentToolStripMenuItem)
                    nhsys = New sysChilledBeamGrp(TheProject)
                Case sender.Equals(NPOSys9MenuItem)
                    nhsys = New npoSystem9(TheProject, True)
                Case sender.Equals(NPOSys9MultiMenuItem)
                    nhsys = New npoSystem9Multi(TheProject, True)
                Case sender.Equals(NPOSys10MenuItem)
                    nhsys = New npoSystem10(TheProject, True)
                Case sender.Equals(NPOSys10MultiMenuItem)
                    nhsys = New npoSystem10Multi(TheProject, True)
                Case sender.Equals(FancoilWithGroupedMechVentToolStripMenuItem)
                    nhsys = New sysFancoilGrp(TheProject)
                Case sender.Equals(NPOSys11MenuItem)
                    nhsys = New npoSZVAV(TheProject, True)
                Case sender.Equals(NPOSys12MenuItem)
                    nhsys = New npoSZCVHW(TheProject, True)
                Case sender.Equals(NPOSys13MenuItem)
                    nhsys = New npoSZCVER(TheProject, True)
            End Select

            ' Tag.tag is read late-bound: the view node's Tag is the SystemNode, and that node's
            ' Tag is the current HVACSystem.
            cursys = snode.Tag.tag

            ' TypeStr strings are compared. Choosing the type a system already has leaves it, and
            ' its settings, untouched; the object built above is simply dropped.
            If cursys.TypeStr = nhsys.TypeStr Then Continue For

            ' The store is refreshed from the current system before ClearSystem runs and before
            ' the store is handed to the new object, so it reflects the settings as they stood
            ' before the change.
            cursys.UpdatePropertyTransferStore()

            ' Receives the new type's enum value before the old object is retired.
            cursys.ClearSystem(nhsys.Type)

            ' Name, description and multiplicity carry over, so the tree label and the counts stay
            ' as they were.
            nhsys.Name = cursys.Name
            nhsys.Description = cursys.Description
            nhsys.Multiplicity = cursys.Multiplicity
            ' The new system takes the old one's Zones collection, so the same zones stay attached
            ' across the type change.
            nhsys.Zones = cursys.Zones
            nhsys.PropertyTransferStore = cursys.PropertyTransferStore

            ' Runs only after Zones and the store are in place, so it can use both.
            nhsys.ApplyPropertyTransferStore()

            ' When LCUKBR() is true, InitBRUKL runs on the new system's first member only.
            If LCUKBR() Then nhsys.Members.First.InitBRUKL()

            ' Remove then Add puts the new system at the end of TheProject.Systems. The tree is
            ' not rebuilt, so the on-screen order stays the same while the project's order
            ' changes.
            TheProject.Systems.Remove(cursys)
            TheProject.Systems.Add(nhsys)

            ' The existing node is updated in place, so its children, position and selection
            ' survive the swap.
            Dim sn As SystemNode = snode.Tag

            ' Setting Type and Tag on the node changes the type column and the object behind it
            ' without a call to PopulateTree.
            sn.Type = nhsys.TypeStr
            sn.Tag = nhsys

        Next
        ' Redraws the view so the changed type text is shown.
        tvwSystems.Refresh()

        ' After a multi-node change, only the focused node's system is pushed to the grid, not all
        ' of the systems just changed.
        Dim hsys As HVACSystem = Me.tvwSystems.SelectedNode.Tag.Tag

        SelectSystem(hsys)

        UpdateSystemImage()
        pgComponents.ExpandAllGridItems()
        Return

    End Sub

    ''' <summary>
    ''' A right-click opens the type menu at the cursor's screen position, but only when the focused
    ''' node is a system row. Zone rows and empty selections get no menu. The handler checks
    ''' SelectedNode, not the clicked node.
    ''' </summary>
    Private Sub tvwSystems_NodeMouseClick(sender As Object, e As TreeNodeAdvMouseEventArgs) Handles tvwSystems.NodeMouseClick

        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Me.tvwSystems.SelectedNode Is Nothing Then Exit Sub

            Dim sysNode As SystemNode = Me.tvwSystems.SelectedNode.Tag
            If Not sysNode.IsSystem Then Exit Sub

            Me.mnuSystems.Show(Cursor.Position.X, Cursor.Position.Y)
        End If

    End Sub

    ''' <summary>
    ''' Climbs recursively to the highest collapsed ancestor, then expands on the way back down.
    ''' Example: an item whose parent and grandparent are both collapsed gets the grandparent
    ''' expanded first and then the parent. The climb stops at the first ancestor that is already
    ''' expanded.
    ''' </summary>
    Private Sub ExpandParents(gridItem As GridItem)
        If Not gridItem.Parent.Expanded = True Then
            ExpandParents(gridItem.Parent)
            gridItem.Parent.Expanded = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True unless a check fails. The first failure shows a message box, sets the result to
    ''' False and ends all checking, so at most one message appears per call. Limits enforced:
    ''' SensibleEfficiency from 0 to 1, Setpoint and SFP at least 0, coil DeltaT above 0,
    ''' Multiplicity at least 1, terminal-fan FlowRate above 0 and extract-fan FlowRate at least 0.
    ''' System types with no Case below, such as baselines, grouped, PFP VAV and unassigned systems,
    ''' pass without checks.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean

        ' The function's own name serves as the result variable; every check below sets it to
        ' False, and the function ends by falling off the bottom.
        ValidatePage = True

        ' Rebuilds the tree if the panel is parented, reapplies menu visibility and republishes
        ' the grid before any check runs.
        Initialise(TheProject)

        ' Exit For inside the Select Case leaves this outer loop directly, because Select Case is
        ' not a loop. An Exit For inside a member loop only leaves that member loop, which is why
        ' each member loop is followed by its own If Not ValidatePage Then Exit For.
        For Each s In TheProject.Systems
            ' Kick off the validation process
            Select Case s.Type
                ' Every check for this type is per member, and messages name the member's zone.
                ' The multiplicity message names the system instead.
                Case tpdxEnums.SystemType.sysChilledCeilingChilledBeam

                    Dim sys As sysChilledCeilingChilledBeam = s
                    For Each member As sysChilledCeilingChilledBeamMember In sys.Members
                        If member.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.SensibleEfficiency > 1 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.Setpoint < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.ExtractFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.FreshAirFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Multiplicity < 1 Then
                            MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If

                    Next

                    ' Carries an inner-loop failure out to the outer loop; without it, the
                    ' remaining systems would still be checked.
                    If Not ValidatePage Then Exit For

                ' Runs the same per-member exchanger and fan checks as chilled beams, plus heating
                ' and cooling coil DeltaT, both of which must be strictly positive, so 0 fails.
                Case tpdxEnums.SystemType.sysCAVRooftop

                    Dim sys As sysCAVRooftop = s

                    For Each member As sysCAVRooftopMember In sys.Members
                        If member.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.SensibleEfficiency > 1 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.Setpoint < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.ExtractFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.FreshAirFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.HeatingCoil.DeltaT <= 0 Then
                            MsgBox(FmtStr("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.CoolingCoil.DeltaT <= 0 Then
                            MsgBox(FmtStr("FMT_CoolingCoilDeltaTForNameMustBeGreaterThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Multiplicity < 1 Then
                            MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If

                    Next

                    If Not ValidatePage Then Exit For
                ' Checks sit on the system itself with no member loop, so the first failing Exit
                ' For ends validation of all systems at once.
                Case tpdxEnums.SystemType.sysCAVReheat
                    Dim sys As sysCAVReheat = s

                    If sys.Exchanger.SensibleEfficiency < 0 Then
                        MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Exchanger.SensibleEfficiency > 1 Then
                        MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Exchanger.Setpoint < 0 Then
                        MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.ExtractFan.SFP < 0 Then
                        MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.FreshAirFan.SFP < 0 Then
                        MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.HeatingCoil.DeltaT <= 0 Then
                        MsgBox(FmtStr("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.CoolingCoil.DeltaT <= 0 Then
                        MsgBox(FmtStr("FMT_CoolingCoilDeltaTForNameMustBeGreaterThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Multiplicity < 1 Then
                        MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                ' The system-level checks run first; the terminal fans are then checked for each
                ' member.
                Case tpdxEnums.SystemType.sysCAVTerminal
                    Dim sys As sysCAVTerminal = s

                    If sys.Exchanger.SensibleEfficiency < 0 Then
                        MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Exchanger.SensibleEfficiency > 1 Then
                        MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Exchanger.Setpoint < 0 Then
                        MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.ExtractFan.SFP < 0 Then
                        MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.FreshAirFan.SFP < 0 Then
                        MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.HeatingCoil.DeltaT <= 0 Then
                        MsgBox(FmtStr("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.CoolingCoil.DeltaT <= 0 Then
                        MsgBox(FmtStr("FMT_CoolingCoilDeltaTForNameMustBeGreaterThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Multiplicity < 1 Then
                        MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    For Each member As sysCAVTerminalMember In sys.Members
                        If member.TerminalFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_TerminalFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        ' Zero flow is rejected here, whereas the extract-only check further down
                        ' accepts a flow of 0.
                        If member.TerminalFan.FlowRate <= 0 Then
                            MsgBox(FmtStr("FMT_TerminalFanFlowRateForNameMustBeGreaterThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                    Next

                    If Not ValidatePage Then Exit For

                ' Same per-member exchanger, fan and multiplicity checks as the chilled-beam case.
                Case tpdxEnums.SystemType.sysDisplacementVent

                    Dim sys As sysDisplacementVent = s

                    For Each member As sysDisplacementVentMember In sys.Members
                        If member.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.SensibleEfficiency > 1 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.Setpoint < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.ExtractFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.FreshAirFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Multiplicity < 1 Then
                            MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If

                    Next

                    If Not ValidatePage Then Exit For

                ' Adds the terminal-fan SFP check to the per-member exchanger and fan checks.
                Case tpdxEnums.SystemType.sysFancoil
                    Dim sys As sysFancoil = s

                    For Each member As sysFancoilMember In sys.Members
                        If member.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.SensibleEfficiency > 1 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.Setpoint < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.ExtractFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.FreshAirFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.TerminalFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_TerminalFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Multiplicity < 1 Then
                            MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If

                    Next

                    If Not ValidatePage Then Exit For

                ' Follows the CAV terminal layout: system-level exchanger, fan and coil checks,
                ' then per-member terminal-fan SFP and flow rate.
                Case tpdxEnums.SystemType.sysFATVAV

                    Dim sys As sysFATVAV = s

                    If sys.Exchanger.SensibleEfficiency < 0 Then
                        MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Exchanger.SensibleEfficiency > 1 Then
                        MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Exchanger.Setpoint < 0 Then
                        MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.ExtractFan.SFP < 0 Then
                        MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.FreshAirFan.SFP < 0 Then
                        MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.HeatingCoil.DeltaT <= 0 Then
                        MsgBox(FmtStr("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.CoolingCoil.DeltaT <= 0 Then
                        MsgBox(FmtStr("FMT_CoolingCoilDeltaTForNameMustBeGreaterThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Multiplicity < 1 Then
                        MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    For Each member As sysFATVAVMember In sys.Members
                        If member.TerminalFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_TerminalFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.TerminalFan.FlowRate <= 0 Then
                            MsgBox(FmtStr("FMT_TerminalFanFlowRateForNameMustBeGreaterThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                    Next

                    If Not ValidatePage Then Exit For

                ' Same per-member checks as the fancoil case.
                Case tpdxEnums.SystemType.sysFancoilHeatingOnly

                    Dim sys As sysFancoilHeatingOnly = s

                    For Each member As sysFancoilHeatingOnlyMember In sys.Members
                        If member.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.SensibleEfficiency > 1 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.Setpoint < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.ExtractFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.FreshAirFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.TerminalFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_TerminalFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Multiplicity < 1 Then
                            MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If

                    Next

                    If Not ValidatePage Then Exit For

                ' Per-member exchanger, fan and multiplicity checks with no coil or terminal-fan
                ' checks.
                Case tpdxEnums.SystemType.sysMechVent

                    Dim sys As sysMechVent = s

                    For Each member As sysMechVentMember In sys.Members
                        If member.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.SensibleEfficiency > 1 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.Setpoint < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.ExtractFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.FreshAirFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Multiplicity < 1 Then
                            MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If

                    Next

                    If Not ValidatePage Then Exit For

                ' Only extract-fan SFP, flow rate and multiplicity are checked, and every message
                ' names the system rather than the zone.
                Case tpdxEnums.SystemType.sysExtractOnly

                    Dim sys As sysExtractOnly = s

                    For Each member As sysExtractOnlyMember In sys.Members
                        If member.ExtractFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.ExtractFan.FlowRate < 0 Then
                            MsgBox(FmtStr("FMT_ExtractFanFlowRateForNameMustBeNoLessThan0", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Multiplicity < 1 Then
                            MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If

                    Next

                    If Not ValidatePage Then Exit For

                ' System-level checks like VAV, but without the cooling coil check.
                Case tpdxEnums.SystemType.sysMechVentRecirc
                    Dim sys As sysMechVentRecirc = s

                    If sys.Exchanger.SensibleEfficiency < 0 Then
                        MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Exchanger.SensibleEfficiency > 1 Then
                        MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Exchanger.Setpoint < 0 Then
                        MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.ExtractFan.SFP < 0 Then
                        MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.FreshAirFan.SFP < 0 Then
                        MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.HeatingCoil.DeltaT <= 0 Then
                        MsgBox(FmtStr("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Multiplicity < 1 Then
                        MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                ' Same per-member checks as the fancoil case, including the terminal-fan SFP.
                Case tpdxEnums.SystemType.sysMixedMode

                    Dim sys As sysMixedMode = s

                    For Each member As sysMixedModeMember In sys.Members
                        If member.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.SensibleEfficiency > 1 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.Setpoint < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.ExtractFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.FreshAirFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.TerminalFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_TerminalFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Multiplicity < 1 Then
                            MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If

                    Next

                    If Not ValidatePage Then Exit For

                ' Only multiplicity is checked, for each member.
                Case tpdxEnums.SystemType.sysNatVent
                    Dim sys As sysNatVent = s

                    For Each member As sysNatVentMember In sys.Members
                        If member.Multiplicity < 1 Then
                            MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If
                    Next

                    If Not ValidatePage Then Exit For

                ' System-level exchanger, fan, coil and multiplicity checks with no member loop,
                ' so a failure exits the outer loop directly.
                Case tpdxEnums.SystemType.sysVAV
                    Dim sys As sysVAV = s

                    If sys.Exchanger.SensibleEfficiency < 0 Then
                        MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Exchanger.SensibleEfficiency > 1 Then
                        MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Exchanger.Setpoint < 0 Then
                        MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.ExtractFan.SFP < 0 Then
                        MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.FreshAirFan.SFP < 0 Then
                        MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.HeatingCoil.DeltaT <= 0 Then
                        MsgBox(FmtStr("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.CoolingCoil.DeltaT <= 0 Then
                        MsgBox(FmtStr("FMT_CoolingCoilDeltaTForNameMustBeGreaterThan0", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                    If sys.Multiplicity < 1 Then
                        MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                        ValidatePage = False
                        Exit For
                    End If

                ' Per member, only heating coil DeltaT and multiplicity are checked.
                Case tpdxEnums.SystemType.sysVRF
                    Dim sys As sysVRF = s

                    For Each member As sysVRFMember In sys.Members
                        If member.HeatingCoil.DeltaT <= 0 Then
                            MsgBox(FmtStr("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Multiplicity < 1 Then
                            MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If

                    Next

                    If Not ValidatePage Then Exit For

                ' Per-member exchanger, fan and multiplicity checks, like mechanical ventilation.
                Case tpdxEnums.SystemType.sysVRFMechVent
                    Dim sys As sysVRFMechVent = s

                    For Each member As sysVRFMechVentMember In sys.Members
                        If member.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.SensibleEfficiency > 1 Then
                            MsgBox(FmtStr("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Exchanger.Setpoint < 0 Then
                            MsgBox(FmtStr("FMT_ExchangerSetpointForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.ExtractFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_ExtractFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.FreshAirFan.SFP < 0 Then
                            MsgBox(FmtStr("FMT_FreshAirFanSFPForNameMustBeNoLessThan0", member.Zone.Name))
                            ValidatePage = False
                            Exit For
                        End If

                        If member.Multiplicity < 1 Then
                            MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If

                    Next

                    If Not ValidatePage Then Exit For

                ' Matches the enum value sysOccupiedAndUnheated, and its objects are cast to
                ' sysOccupiedUnheated. Only multiplicity is checked.
                Case tpdxEnums.SystemType.sysOccupiedAndUnheated

                    Dim sys As sysOccupiedUnheated = s

                    For Each member As sysOccupiedUnheatedMember In sys.Members
                        If member.Multiplicity < 1 Then
                            MsgBox(FmtStr("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1", sys.Name))
                            ValidatePage = False
                            Exit For
                        End If
                    Next

                    If Not ValidatePage Then Exit For

            End Select

        Next

    End Function

    ''' <summary>
    ''' Sorts only the top-level system nodes, by name in column 0 or by type in column 1; children
    ''' move with their parent. Each click alternates the direction: None or Ascending sorts
    ''' ascending and sets Descending, while Descending sorts descending and sets Ascending. After
    ''' PopulateTree resets the columns, the first click therefore sorts ascending. Any exception
    ''' ends the handler without a message.
    ''' </summary>
    Private Sub tvwSystems_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvwSystems.ColumnClicked
        Try
            Dim tree As TreeViewAdv = sender
            Dim model As TreeModel = tree.Model

            ' For a column index other than 0 or 1 this stays Nothing. The reorder loop then
            ' throws into the Catch, so nothing moves and the column's SortOrder is not toggled.
            Dim sortedNodes As IEnumerable(Of Node) = Nothing
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0
                            ' The keys are read from the SystemNode properties, so renamed or
                            ' retyped systems sort by their current values.
                            sortedNodes = model.Nodes.OrderBy(Function(x) DirectCast(x, SystemNode).Name, New NaturalStringComparer)

                        Case 1
                            sortedNodes = model.Nodes.OrderBy(Function(x) DirectCast(x, SystemNode).Type, New NaturalStringComparer)

                    End Select
                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0
                            sortedNodes = model.Nodes.OrderByDescending(Function(x) DirectCast(x, SystemNode).Name, New NaturalStringComparer)

                        Case 1
                            sortedNodes = model.Nodes.OrderByDescending(Function(x) DirectCast(x, SystemNode).Type, New NaturalStringComparer)

                    End Select
            End Select

            ' OrderBy buffers its source when enumeration starts, so changing model.Nodes inside
            ' the loop is allowed. Moving each node to the end in sorted order leaves them sorted.
            ' Example: B, A, C sorted ascending gives A, B, C; the moves produce B C A, then C A
            ' B, then A B C.
            For Each item As SystemNode In sortedNodes
                model.Nodes.Remove(item)
                model.Nodes.Add(item)
            Next

            ' The toggle is stored on the clicked column only; other columns keep whatever
            ' SortOrder they had.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select

            tree.Update()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Flattens the members of every given system into one object array, so the grid edits all of
    ''' them together. Example: systems with 3 and 2 members give an array of 5. An empty collection
    ''' gives itemCount 0 and an empty array.
    ''' </summary>
    Public Sub SelectSystems(ByVal syss As Collection(Of HVACSystem))
        Dim itemCount As Integer = 0
        For Each s As HVACSystem In syss
            itemCount += s.Members.Count
        Next

        ' VB array bounds are upper indexes, so itemCount - 1 gives exactly itemCount slots, and
        ' -1 gives an empty array.
        Dim SelNodes(itemCount - 1) As Object
        Dim i As Integer = 0
        For Each s As HVACSystem In syss
            ' Fills the slots in the order that syss lists the systems, keeping each system's
            ' member order.
            If s.Members IsNot Nothing Then
                For j As Integer = 0 To s.Members.Count - 1
                    Dim item = s.Members.Item(j)
                    SelNodes(i) = item
                    i += 1
                Next
            End If
        Next
        Me.pgComponents.SelectedObjects = SelNodes
    End Sub

    ''' <summary>
    ''' Shows all members of one system in the grid. When Members is Nothing, the grid keeps its
    ''' previous selection.
    ''' </summary>
    Public Sub SelectSystem(ByVal sys As HVACSystem)
        If sys.Members IsNot Nothing Then
            ' The array is sized to the member count, so the grid receives exactly one entry per
            ' member.
            Dim SelNodes(sys.Members.Count - 1) As Object
            For j As Integer = 0 To sys.Members.Count - 1
                Dim item = sys.Members.Item(j)
                SelNodes(j) = item
            Next
            Me.pgComponents.SelectedObjects = SelNodes
        End If
    End Sub

    ''' <summary>
    ''' Passes the given members to the grid in the order the selection produced them. An empty
    ''' collection gives an empty array.
    ''' </summary>
    Public Sub SelectGroups(ByVal grps As Collection(Of HVACSystemMember))
        Dim SelNodes(grps.Count - 1) As Object
        For j As Integer = 0 To grps.Count - 1
            Dim item = grps.Item(j)
            SelNodes(j) = item
        Next
        Me.pgComponents.SelectedObjects = SelNodes
    End Sub

    ''' <summary>
    ''' Climbs from the grid's selected item to the root and then searches the whole tree for a
    ''' label. It needs an item to be selected in the grid.
    ''' </summary>
    Private Function FindGridItem(strName As String) As GridItem
        Dim root As GridItem = Me.pgComponents.SelectedGridItem
        While Not root.Parent Is Nothing
            root = root.Parent
        End While

        Return FindGridItem(strName, root)
    End Function

    ''' <summary>
    ''' Depth-first search in pre-order: the node itself is tested before its children, and the
    ''' first matching label found is returned. Nothing is returned when no item in the subtree has
    ''' that label.
    ''' </summary>
    Private Function FindGridItem(strName As String, root As GridItem) As GridItem
        If root.Label = strName Then
            Return root
        Else
            For Each child As GridItem In root.GridItems
                Dim item As GridItem = FindGridItem(strName, child)
                If Not item Is Nothing Then Return (item)
            Next
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Keeps the schematic in step with the grid. The selected row's label is looked up as a
    ''' component name; if nothing matches and the row has a parent, the parent's label is tried
    ''' instead. Whatever is found, including Nothing, becomes the schematic's selected component.
    ''' </summary>
    Private Sub pgComponents_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles pgComponents.SelectedGridItemChanged
        Dim newItem As GridItem = e.NewSelection
        Dim objName As String = newItem.Label
        Dim comp As SystemPanel.Component = Me.imgSystem.GetComponentByName(objName)
        If comp Is Nothing AndAlso e.NewSelection.Parent IsNot Nothing Then
            objName = newItem.Parent.Label
            comp = Me.imgSystem.GetComponentByName(objName)
        End If
        Me.imgSystem.SelectedComponent = comp
    End Sub

    ''' <summary>
    ''' Redraws the description and schematic for the system behind the focused node. A zone node is
    ''' first replaced by its parent system node. It needs SelectedNode to be set, as it is after
    ''' selection changes and type changes.
    ''' </summary>
    Private Sub UpdateSystemImage()

        Dim sysNode As SystemNode = Me.tvwSystems.SelectedNode.Tag
        If sysNode.IsSystem = False Then sysNode = sysNode.Parent

        ' Tag.Type is read late-bound from the HVACSystem attached to the system node.
        Dim sys As tpdxEnums.SystemType = sysNode.Tag.Type

        ' The schematic receives a fresh, empty component collection before Init on every redraw.
        Dim comps As New Collection(Of SystemPanel.Component)

        Me.txtSystem.Rtf = GetSystemText(sys)
        Me.imgSystem.SetSystemImage(GetSystemImage(sys))
        Me.imgSystem.Components = comps
        Me.imgSystem.Init()
        ' Runs after the new image is set, so the size mode is judged against the new picture.
        FitImage()

    End Sub

    ''' <summary>
    ''' Looks up a title and body text for the type in the resource manager, escapes both, and wraps
    ''' them in an RTF document with a bold title, a blank line and a hanging-indented body.
    ''' Baseline 5 to 8, FAT VAV, PFP VAV and VAV add a second paragraph with the
    ''' STR_DontRemoveVAVFlowComponents text. Types with no Case, such as the grouped fancoil, leave
    ''' both strings empty, giving an RTF document with an empty title and body.
    ''' </summary>
    Public Function GetSystemText(_system As tpdxEnums.SystemType) As String

        Dim s As String = ""
        Dim t As String = ""

        Select Case _system
            Case tpdxEnums.SystemType.sysUnassigned
                t = RM.GetString("LBL_Unassigned")
                s = RM.GetString("LBL_Unassigned_Text")

            Case tpdxEnums.SystemType.sysOccupiedAndUnheated
                t = RM.GetString("LBL_OccupiedAndUnheated")
                s = RM.GetString("LBL_OccupiedAndUnheated_Text")

            Case tpdxEnums.SystemType.sysBaseline1
                t = RM.GetString("LBL_ASHRAESys1FullName")
                s = RM.GetString("LBL_BaselineSystem1_Text")

            Case tpdxEnums.SystemType.sysBaseline2
                t = RM.GetString("LBL_ASHRAESys2FullName")
                s = RM.GetString("LBL_BaselineSystem2_Text")

            Case tpdxEnums.SystemType.sysBaseline3
                t = RM.GetString("LBL_ASHRAESys3FullName")
                s = RM.GetString("LBL_BaselineSystem3_Text")

            Case tpdxEnums.SystemType.sysBaseline4
                t = RM.GetString("LBL_ASHRAESys4FullName")
                s = RM.GetString("LBL_BaselineSystem4_Text")

            Case tpdxEnums.SystemType.sysBaseline5
                t = RM.GetString("LBL_ASHRAESys5FullName")
                ' The RTF "\par " control word is joined in before escaping; the escape below
                ' passes ASCII through untouched, so it survives as a paragraph break.
                s = RM.GetString("LBL_BaselineSystem5_Text") & "\par " & RM.GetString("STR_DontRemoveVAVFlowComponents")

            Case tpdxEnums.SystemType.sysBaseline6
                t = RM.GetString("LBL_ASHRAESys6FullName")
                s = RM.GetString("LBL_BaselineSystem6_Text") & "\par " & RM.GetString("STR_DontRemoveVAVFlowComponents")

            Case tpdxEnums.SystemType.sysBaseline7
                t = RM.GetString("LBL_ASHRAESys7FullName")
                s = RM.GetString("LBL_BaselineSystem7_Text") & "\par " & RM.GetString("STR_DontRemoveVAVFlowComponents")

            Case tpdxEnums.SystemType.sysBaseline8
                t = RM.GetString("LBL_ASHRAESys8FullName")
                s = RM.GetString("LBL_BaselineSystem8_Text") & "\par " & RM.GetString("STR_DontRemoveVAVFlowComponents")

            Case tpdxEnums.SystemType.sysBaseline9
                t = RM.GetString("LBL_ASHRAESys9FullName")
                s = RM.GetString("LBL_BaselineSystem9_Text")

            Case tpdxEnums.SystemType.sysBaseline9Multi
                t = RM.GetString("LBL_ASHRAESys9MultiFullName")
                s = RM.GetString("LBL_BaselineSystem9Multi_Text")

            Case tpdxEnums.SystemType.sysBaseline10
                t = RM.GetString("LBL_ASHRAESys10FullName")
                s = RM.GetString("LBL_BaselineSystem10_Text")

            Case tpdxEnums.SystemType.sysBaseline10Multi
                t = RM.GetString("LBL_ASHRAESys10MultiFullName")
                s = RM.GetString("LBL_BaselineSystem10Multi_Text")

            Case tpdxEnums.SystemType.sysBaseline11
                t = RM.GetString("LBL_ASHRAESys11FullName")
                s = RM.GetString("LBL_BaselineSystem11_Text")

            Case tpdxEnums.SystemType.sysBaseline12
                t = RM.GetString("LBL_ASHRAESys12FullName")
                s = RM.GetString("LBL_BaselineSystem12_Text")

            Case tpdxEnums.SystemType.sysBaseline13
                t = RM.GetString("LBL_ASHRAESys13FullName")
                s = RM.GetString("LBL_BaselineSystem13_Text")

            Case tpdxEnums.SystemType.sysCAVTerminal
                t = RM.GetString("LBL_CAVTerminal")
                s = RM.GetString("LBL_CAVTerminal_Text")

            Case tpdxEnums.SystemType.sysCAVReheat
                t = RM.GetString("LBL_CAVWithReheat")
                s = RM.GetString("LBL_CAVWithReheat_Text")

            Case tpdxEnums.SystemType.sysCAVRooftop
                t = RM.GetString("LBL_CAV")
                s = RM.GetString("LBL_CAV_Text")

            Case tpdxEnums.SystemType.sysChilledBeamGrp
                t = RM.GetString("LBL_ChilledBeamWithGroupedMechVent")
                s = RM.GetString("LBL_ChilledBeamWithGroupedMechVent_Text")

            Case tpdxEnums.SystemType.sysChilledCeilingChilledBeam
                t = RM.GetString("LBL_ActiveChilledBeam")
                s = RM.GetString("LBL_ActiveChilledBeam_Text")

            Case tpdxEnums.SystemType.sysDisplacementVent
                t = RM.GetString("LBL_DisplacementVentilation")
                s = RM.GetString("LBL_DisplacementVentilation_Text")

            Case tpdxEnums.SystemType.sysFancoil
                t = RM.GetString("LBL_Fancoil")
                s = RM.GetString("LBL_Fancoil_Text")

            Case tpdxEnums.SystemType.sysFancoilGrp
                t = RM.GetString("LBL_FancoilWithGroupedMechVent")
                s = RM.GetString("LBL_FancoilWithGroupedMechVent_Text")

            Case tpdxEnums.SystemType.sysFancoilHeatingOnly
                t = RM.GetString("LBL_FancoilHeatingOnly")
                s = RM.GetString("LBL_FancoilHeatingOnly_Text")

            Case tpdxEnums.SystemType.sysFATVAV
                t = RM.GetString("LBL_FATVAV")
                s = RM.GetString("LBL_FATVAV_Text") & "\par " & RM.GetString("STR_DontRemoveVAVFlowComponents")

            Case tpdxEnums.SystemType.sysPFPVAV
                t = RM.GetString("LBL_PFPVAV")
                s = RM.GetString("LBL_PFPVAV_Text") & "\par " & RM.GetString("STR_DontRemoveVAVFlowComponents")

            Case tpdxEnums.SystemType.sysMechVent
                t = RM.GetString("LBL_MechanicalVentilation")
                s = RM.GetString("LBL_MechanicalVentilation_Text")

            Case tpdxEnums.SystemType.sysExtractOnly
                t = RM.GetString("LBL_ExtractOnly")
                s = RM.GetString("LBL_ExtractOnly_Text")

            Case tpdxEnums.SystemType.sysMechVentRecirc
                t = RM.GetString("LBL_MechanicalVentilationWithRecirc")
                s = RM.GetString("LBL_MechanicalVentilationWithRecirc_Text")

            Case tpdxEnums.SystemType.sysMixedMode
                t = RM.GetString("LBL_MixedMode")
                s = RM.GetString("LBL_MixedMode_Text")

            Case tpdxEnums.SystemType.sysNatVent
                t = RM.GetString("LBL_NaturalVentilation")
                s = RM.GetString("LBL_NaturalVentilation_Text")

            Case tpdxEnums.SystemType.sysVAV
                t = RM.GetString("LBL_VAV")
                s = RM.GetString("LBL_VAV_Text") & "\par " & RM.GetString("STR_DontRemoveVAVFlowComponents")

            Case tpdxEnums.SystemType.sysVRF
                t = RM.GetString("LBL_VRFWithNaturalVentilation")
                s = RM.GetString("LBL_VRFWithNaturalVentilation_Text")

            Case tpdxEnums.SystemType.sysVRFMechVent
                t = RM.GetString("LBL_VRFWithMechanicalVentilation")
                s = RM.GetString("LBL_VRFWithMechanicalVentilation_Text")

            Case tpdxEnums.SystemType.sysVRFGrpMechVent
                t = RM.GetString("LBL_VRFWithGroupedMechanicalVentilation")
                s = RM.GetString("LBL_VRFWithGroupedMechanicalVentilation_Text")

        End Select

        ' Both parts are escaped separately, before the RTF wrapper is added, so the wrapper's own
        ' control words are never altered.
        t = GetRtfUnicodeEscapedString(t)
        s = GetRtfUnicodeEscapedString(s)

        ' \b0 starts with bold off, the group in braces makes only the title bold, \li200 indents
        ' the body by 200 twips, and \fi-150 pulls its first line back by 150 twips to form a
        ' hanging indent.
        Return "{\rtf1\ansi\b0 {\b " & t & "}\par\par \li200\fi-150" & s & "}"

    End Function

    Private Function GetRtfUnicodeEscapedString(s As String) As String

        Dim sb As StringBuilder = New StringBuilder()
        For Each c As Char In s
            ' Values up to 127 are plain ASCII and can sit in an \ansi document as they are.
            If Convert.ToInt32(c) <= 127 Then
                sb.Append(c)
            Else
                sb.Append("\u" & Convert.ToUInt32(c).ToString() & "?")
            End If
        Next

        Return sb.ToString()

    End Function

    ''' <summary>
    ''' Picks an embedded PNG for the type and loads it as a Bitmap. Unlisted types, including
    ''' sysUnassigned and sysOccupiedAndUnheated, keep the occupied-unheated default. Several types
    ''' share a picture: baseline 1 and 3, baseline 2 and 4, baseline 7 and VAV, and baseline 8 with
    ''' FAT VAV and PFP VAV.
    ''' </summary>
    Public Function GetSystemImage(_system As tpdxEnums.SystemType) As Image
        Dim s As String = "sys_occupied_unheated.png"
        Select Case _system
            Case tpdxEnums.SystemType.sysBaseline1
                s = "sys_baseline_1_3.png"
            Case tpdxEnums.SystemType.sysBaseline2
                s = "sys_baseline_2_4.png"
            Case tpdxEnums.SystemType.sysBaseline3
                s = "sys_baseline_1_3.png"
            Case tpdxEnums.SystemType.sysBaseline4
                s = "sys_baseline_2_4.png"
            Case tpdxEnums.SystemType.sysBaseline5
                s = "sys_baseline5.png"
            Case tpdxEnums.SystemType.sysBaseline6
                s = "sys_baseline6.png"
            Case tpdxEnums.SystemType.sysBaseline7
                s = "sys_vav.png"
            Case tpdxEnums.SystemType.sysBaseline8
                s = "sys_fatvav.png"
            Case tpdxEnums.SystemType.sysBaseline9, tpdxEnums.SystemType.sysBaseline10
                s = "sys_baseline910.png"
            Case tpdxEnums.SystemType.sysBaseline9Multi, tpdxEnums.SystemType.sysBaseline10Multi
                s = "sys_baseline910_multi.png"
            Case tpdxEnums.SystemType.sysBaseline11, tpdxEnums.SystemType.sysBaseline12, tpdxEnums.SystemType.sysBaseline13
                s = "sys_baseline1213.png"
            Case tpdxEnums.SystemType.sysCAVTerminal
                s = "sys_cav_terminal.png"
            Case tpdxEnums.SystemType.sysCAVReheat
                s = "sys_cav_reheat.png"
            Case tpdxEnums.SystemType.sysCAVRooftop
                s = "sys_cav_rooftop.png"
            Case tpdxEnums.SystemType.sysChilledBeamGrp
                s = "sys_chilledbeamgrpmv.png"
            Case tpdxEnums.SystemType.sysChilledCeilingChilledBeam
                s = "sys_active_chilledbeam.png"
            Case tpdxEnums.SystemType.sysDisplacementVent
                s = "sys_dispvent.png"
            Case tpdxEnums.SystemType.sysFancoil
                s = "sys_fancoil.png"
            Case tpdxEnums.SystemType.sysFancoilGrp
                s = "sys_fancoil_group.png"
            Case tpdxEnums.SystemType.sysFancoilHeatingOnly
                s = "sys_fancoil_heatingonly.png"
            Case tpdxEnums.SystemType.sysFATVAV, tpdxEnums.SystemType.sysPFPVAV
                s = "sys_fatvav.png"
            Case tpdxEnums.SystemType.sysMechVent
                s = "sys_mechvent.png"
            Case tpdxEnums.SystemType.sysExtractOnly
                s = "sys_extractonly.png"
            Case tpdxEnums.SystemType.sysMechVentRecirc
                s = "sys_mechvent_recirc.png"
            Case tpdxEnums.SystemType.sysMixedMode
                s = "sys_mixedmode.png"
            Case tpdxEnums.SystemType.sysNatVent
                s = "sys_natvent.png"
            Case tpdxEnums.SystemType.sysVAV
                s = "sys_vav.png"
            Case tpdxEnums.SystemType.sysVRF
                s = "sys_vrf.png"
            Case tpdxEnums.SystemType.sysVRFMechVent
                s = "sys_vrf_mv.png"
            Case tpdxEnums.SystemType.sysVRFGrpMechVent
                s = "sys_vrf_mv_grp.png"
            Case tpdxEnums.SystemType.sysUnassigned
                'None
        End Select

        ' Manifest resource names are prefixed with the namespace; this uses the namespace of the
        ' panel's own type. Example: in namespace N, "sys_vav.png" becomes "N.sys_vav.png".
        s = Me.GetType.Namespace & "." & s

        ' GetManifestResourceStream returns Nothing for a name not in the assembly, and the Bitmap
        ' constructor then fails. The stream stays open, because a Bitmap built from a stream
        ' needs that stream for as long as the image lives.
        Dim stream As IO.Stream = Me.GetType.Assembly.GetManifestResourceStream(s)
        Return New Bitmap(stream)

    End Function

    ''' <summary>
    ''' Re-evaluates the size mode whenever the picture box is resized.
    ''' </summary>
    Private Sub imgSystem_SizeChanged(sender As Object, e As EventArgs) Handles imgSystem.SizeChanged
        FitImage()
    End Sub

    ''' <summary>
    ''' Zooms when the picture box is smaller than the image in either dimension; otherwise it
    ''' centres the image at its natural size. Example: a 400x300 box with a 500x200 image is too
    ''' narrow, so it zooms; a 600x400 box centres the same image. It does nothing when no image is
    ''' loaded.
    ''' </summary>
    Private Sub FitImage()

        If Me.imgSystem.Image Is Nothing Then Exit Sub
        If Me.imgSystem.Size.Width < Me.imgSystem.Image.Size.Width OrElse Me.imgSystem.Size.Height < Me.imgSystem.Image.Size.Height Then
            Me.imgSystem.SizeMode = PictureBoxSizeMode.Zoom
        Else
            Me.imgSystem.SizeMode = PictureBoxSizeMode.CenterImage
        End If
    End Sub

    ''' <summary>
    ''' Tree model node used for both rows: a system row holds its HVACSystem in Tag with IsSystem
    ''' True, and a zone row holds the zone GUID in Tag with IsSystem False. IsSystem decides
    ''' whether the Name and Type properties reach through to the system.
    ''' </summary>
    Private Class SystemNode
        Inherits EDSL.Controls.Tree.Node

        ''' <summary>
        ''' Builds an empty node with IsSystem False and no tag.
        ''' </summary>
        Public Sub New()
            Return
        End Sub

        ''' <summary>
        ''' The type, the system flag and Tag are set before Name on purpose: the Name setter reads
        ''' IsSystem and, for a system row, writes Tag.Name. Setting Name first would skip the
        ''' system or fail on an empty Tag.
        ''' </summary>
        Public Sub New(txt As String, type As String, isSys As Boolean, tagObj As Object, img As Image)
            Me.TypeField = type
            Me.IsSystemField = isSys
            Me.Tag = tagObj
            Me.Image = img
            Me.Name = txt
            Return
        End Sub

        ''' <summary>
        ''' Type text shown for system rows only.
        ''' </summary>
        Private TypeField As String
        ''' <summary>
        ''' Separates system rows from zone rows for the properties below and for the handlers.
        ''' </summary>
        Private IsSystemField As Boolean

        ''' <summary>
        ''' Backed by the node's Text. On a system row, setting it also renames the HVACSystem
        ''' through a late-bound Tag.Name, so an edited label changes the project too; on a zone row
        ''' only the node text changes.
        ''' </summary>
        Public Property Name() As Object
            Get
                Return Text
            End Get
            Set(ByVal value As Object)
                Text = value
                If IsSystem Then
                    Me.Tag.Name = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Returns Nothing for zone rows even though PopulateTree passes them the system's TypeStr,
        ''' so the type column is blank there. The setter is ignored on zone rows.
        ''' </summary>
        Public Property Type() As String
            Get
                Dim ret As String
                ret = Nothing
                If Me.IsSystem Then ret = Me.TypeField
                Return ret
            End Get
            Set(ByVal value As String)
                If Me.IsSystem Then Me.TypeField = value
            End Set
        End Property

        ''' <summary>
        ''' Plain flag. The constructor sets it before Name and Tag are used; changing it later
        ''' alters how Name and Type behave.
        ''' </summary>
        Public Property IsSystem() As Boolean
            Get
                Return Me.IsSystemField
            End Get
            Set(ByVal value As Boolean)
                Me.IsSystemField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Sets the current thread's UI culture from OurLanguage before InitializeComponent, so
    ''' designer resources and RM lookups use that language; the change applies to the whole thread,
    ''' not just this panel. It then overwrites the column headers, menu texts and tab captions with
    ''' localized strings.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.tcName.Header = RM.GetString("LBL_System")
        Me.tcType.Header = RM.GetString("LBL_Type")
        ' Menu item texts reuse the LBL_ keys that GetSystemText uses for titles where the names
        ' match, so a menu item and the description heading show the same wording.
        Me.ToolStripMenuItem1.Text = RM.GetString("LBL_CAVTerminal")
        Me.ToolStripMenuItem15.Text = RM.GetString("LBL_CAVWithReheat")
        Me.ToolStripMenuItem2.Text = RM.GetString("LBL_CAV")
        Me.ToolStripMenuItem3.Text = RM.GetString("LBL_ActiveChilledBeams")
        Me.ToolStripMenuItem4.Text = RM.GetString("LBL_DisplacementVentilation")
        Me.ToolStripMenuItem5.Text = RM.GetString("LBL_Fancoil")
        Me.FancoilHeatingOnlyToolStripMenuItem.Text = RM.GetString("LBL_FancoilHeatingOnly")
        Me.ToolStripMenuItem6.Text = RM.GetString("LBL_FATVAV")
        Me.PFPVAVToolStripMenuItem.Text = RM.GetString("LBL_PFPVAV")
        Me.ToolStripMenuItem7.Text = RM.GetString("LBL_MechanicalVentilation")
        Me.ToolStripMenuItem8.Text = RM.GetString("LBL_ExtractOnly")
        Me.ToolStripMenuItem9.Text = RM.GetString("LBL_MechanicalVentilationWithRecirc")
        Me.ToolStripMenuItem10.Text = RM.GetString("LBL_MixedMode")
        Me.ToolStripMenuItem11.Text = RM.GetString("LBL_NaturalVentilation")
        Me.ToolStripMenuItem12.Text = RM.GetString("LBL_VAV")
        Me.ToolStripMenuItem13.Text = RM.GetString("LBL_VRFWithNaturalVentilation")
        Me.ToolStripMenuItem16.Text = RM.GetString("LBL_VRFWithMechanicalVentilation")
        Me.ToolStripMenuItem14.Text = RM.GetString("LBL_OccupiedAndUnheated")
        Me.BaselineSystemsToolStripMenuItem.Text = RM.GetString("LBL_901BaselineSystems")
        ' The numbered LBL_ keys label the items that AssignSystem maps to the npo system types.
        Me.ToolStripMenuItem18.Text = RM.GetString("LBL_1PTAC")
        Me.ToolStripMenuItem19.Text = RM.GetString("LBL_2PTHP")
        Me.ToolStripMenuItem20.Text = RM.GetString("LBL_3PSZAC")
        Me.ToolStripMenuItem21.Text = RM.GetString("LBL_4PSZHP")
        Me.PackagedVAVWithReheatToolStripMenuItem.Text = RM.GetString("LBL_5PackagedVAVWithReheat")
        Me.PackagedVAVWithPFPBoxesToolStripMenuItem.Text = RM.GetString("LBL_6PackagedVAVWithPFPBoxes")
        Me.VAVWithReheatToolStripMenuItem.Text = RM.GetString("LBL_7VAVWithReheat")
        Me.VAVWithToolStripMenuItem.Text = RM.GetString("LBL_8VAVWithPFPBoxes")
        Me.VRFWithGroupedMechanicalVentilationToolStripMenuItem.Text = RM.GetString("LBL_VRFWithGroupedMechanicalVentilation")
        Me.ChilledBeamWithGroupedMechVentToolStripMenuItem.Text = RM.GetString("LBL_ChilledBeamWithGroupedMechVent")
        Me.NPOSys9MenuItem.Text = RM.GetString("LBL_9HeatingAndVentilation")
        Me.NPOSys9MultiMenuItem.Text = RM.GetString("LBL_9HeatingAndVentilationMulti")
        Me.NPOSys10MenuItem.Text = RM.GetString("LBL_10HeatingAndVentilation")
        Me.NPOSys10MultiMenuItem.Text = RM.GetString("LBL_10HeatingAndVentilationMulti")
        Me.FancoilWithGroupedMechVentToolStripMenuItem.Text = RM.GetString("LBL_FancoilWithGroupedMechVent")
        Me.NPOSys11MenuItem.Text = RM.GetString("LBL_11SZVAV")
        Me.NPOSys12MenuItem.Text = RM.GetString("LBL_12SZCVHW")
        Me.NPOSys13MenuItem.Text = RM.GetString("LBL_13SZCVER")

        ' Tab captions for the description text and the schematic image.
        Me.TabPage1.Text = RM.GetString("LBL_Description")
        Me.TabPage2.Text = RM.GetString("LBL_Schematic")

    End Sub

    ''' <summary>
    ''' Re-expands every grid item after each value edit, so the grid stays fully open as it is
    ''' after a selection change or type change.
    ''' </summary>
    Private Sub pgComponents_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles pgComponents.PropertyValueChanged
        pgComponents.ExpandAllGridItems()
    End Sub

End Class
