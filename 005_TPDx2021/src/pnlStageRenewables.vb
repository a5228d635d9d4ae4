' Lays out the renewables stage as two linked trees: eligible surfaces with no renewable, grouped
' by zone, and PV, solar hot water and turbine sources with their assigned surfaces as children.
' InitTrees rebuilds both from TheProject, which Initialise must set first. Drag and drop between
' the trees, removal and the add buttons change Surface.Renewable and Plantroom.Renewables, then
' either move nodes in place or rebuild. Selecting a source shows it in the property grid and as a
' diagram in circPanel, with bInit keeping profile editors shut while the selection changes.
' ValidatePage rebuilds, then checks every source and that no zone carries two different
' renewables of the same type.
Imports System.Globalization
Imports System.Text
Imports System.ComponentModel
Imports System.IO
Imports System.Collections.ObjectModel
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class pnlStageRenewables
    Inherits pnlBase

    ''' <summary>
    ''' Project being edited; it is set by Initialise and used by the handlers that read or change
    ''' the model, so Initialise has to run before any of them.
    ''' </summary>
    Private TheProject As Model

    ''' <summary>
    ''' Backing model for tvwComponents: zone nodes at the root, each holding the unassigned
    ''' eligible surface nodes of that zone.
    ''' </summary>
    Private surfaceModelField As New TreeModel
    ''' <summary>
    ''' Backing model for tvwCircuits: one root node per renewable source, with its assigned surface
    ''' nodes as children.
    ''' </summary>
    Private renewableModelField As New TreeModel
    ''' <summary>
    ''' Tree that started the current drag; both trees drag the same collection type, so the drop
    ''' handlers check this to tell a surface drag from a source drag.
    ''' </summary>
    Private dragSource As TreeViewAdv

    Public Sub New()
        ' The UI culture is set on this thread before InitializeComponent so designer resources
        ' and RM lookups come out in the chosen language.
        System.Threading.Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(tpdxGlobals.OurLanguage())
        InitializeComponent()
        ' Captions and column headers are then replaced one by one from the resource manager;
        ' tcCircType gets the area label and TreeColumn1 the building element label, matching the
        ' surface tree's columns.
        grpComponents.Text = RM.GetString("LBL_EligibleSurfaces")
        tcComps.Header = RM.GetString("LBL_Surfaces")
        tcArea.Header = RM.GetString("LBL_AreaM2")
        tcBEName.Header = RM.GetString("LBL_BuildingElement")
        btnExpandComps.Text = RM.GetString("LBL_Expand")
        btnCollapseComps.Text = RM.GetString("LBL_Collapse")
        btnRefreshComps.Text = RM.GetString("LBL_Refresh")
        grpCircuits.Text = RM.GetString("LBL_RenewableEnergySources")
        tsPVAdd.Text = RM.GetString("LBL_AddAPVPanel")
        btnNewTurbine.ToolTipText = RM.GetString("LBL_AddATurbine")
        btnRemCirc.ToolTipText = RM.GetString("LBL_RemoveRenewable")
        btnCircExpand.ToolTipText = RM.GetString("LBL_Expand")
        btnCircCollapse.ToolTipText = RM.GetString("LBL_Collapse")
        btnCircRefresh.ToolTipText = RM.GetString("LBL_Refresh")
        tcCircName.Header = RM.GetString("LBL_SourceName")
        tcCircType.Header = RM.GetString("LBL_AreaM2")
        TreeColumn1.Header = RM.GetString("LBL_BuildingElement")
        ElectricalToolStripMenuItem.Text = RM.GetString("LBL_New")
        PVPanelToolStripMenuItem.Text = RM.GetString("LBL_PVPanel")
        TurbineToolStripMenuItem.Text = RM.GetString("LBL_Turbine")
        btnRemoveSystem.Text = RM.GetString("LBL_Remove")
        tcPVIrr.Header = RM.GetString("LBL_IrradianceWm2")
        tcPVEff.Header = RM.GetString("LBL_EfficiencyPC")
        tcTurbSpeed.Header = RM.GetString("LBL_WindSpeedMS")
        tcTurbEff.Header = RM.GetString("LBL_EfficiencyPC")
    End Sub

    Public Overrides Function Initialise(proj As Model) As Boolean

        ' PurgeBadData runs before the trees are built, and the grid is emptied so no object from
        ' an earlier project stays shown.
        TheProject = proj
        TheProject.PurgeBadData()
        Me.SelectSource(Nothing)

        InitTrees()

        ' Select the first item in the circuits list, if there is one
        Try
            ' bInit is raised around this programmatic selection so the grid-item change it
            ' triggers does not open a profile editor; any exception while selecting is swallowed
            ' and the page still initialises.
            If Me.tvwCircuits.SelectedNode Is Nothing AndAlso Me.tvwCircuits.Root.Children.Count > 0 Then
                bInit = True
                Me.tvwCircuits.SelectedNode = Me.tvwCircuits.Root.Children(0)
                bInit = False
            End If
        Catch ex As Exception

        End Try

        ' The property grid is published globally as the active grid; the function returns True on
        ' every path.
        tpdxGlobals.ActiveGrid = pgCircuit
        Return True

    End Function

    ''' <summary>
    ''' Rebuilds both tree models from scratch, so expansion state is lost and both trees end
    ''' collapsed with sorting reset. Source nodes are created first and kept in newNodes, keyed by
    ''' the Renewable, so the surface pass can hang each assigned surface under its source without
    ''' searching the tree.
    ''' </summary>
    Private Sub InitTrees()
        Me.surfaceModelField.Nodes.Clear()
        Me.renewableModelField.Nodes.Clear()

        Dim newNodes As New Dictionary(Of Renewable, RenewableNode)
        Dim newZoneNodes As New Dictionary(Of Zone, RenewableNode)

        Dim node As RenewableNode
        For Each rble In TheProject.Plantroom.Renewables

            node = Nothing
            ' Each source type gets its own node type and image; SHW nodes are titled with the
            ' circuit name before the panel name, e.g. circuit "Loop A" and panel "P1" give "Loop
            ' A: P1".
            Select Case rble.Type
                Case tpdxEnums.RenewableType.PV
                    node = New RenewableNode(RenewNodeType.PV)
                    node.Image = imgs.Images("pv")
                    node.Text = rble.Name
                    node.Tag = rble

                Case tpdxEnums.RenewableType.SHW
                    ' Ugly - expect bad data when copy legacy files
                    Dim shwRenew = CType(rble, SHWPanel)
                    node = New RenewableNode(RenewNodeType.SHW)
                    node.Image = imgs.Images("shw")
                    node.Text = shwRenew.Circuit.Name & ": " & shwRenew.Name
                    node.Tag = rble

                Case tpdxEnums.RenewableType.Turbine
                    node = New RenewableNode(RenewNodeType.Turbine)
                    node.Image = imgs.Images("turbine")
                    node.Text = rble.Name
                    node.Tag = rble

            End Select

            newNodes.Add(rble, node)
            ' Every renewable gets a root row in the circuits tree, in Plantroom.Renewables order.
            Me.renewableModelField.Nodes.Add(node)

        Next

        Dim zoneNode As RenewableNode
        ' Each surface lands in at most one tree: under its renewable if it has a valid link,
        ' under its zone if it is PV or solar eligible, and nowhere otherwise.
        For Each srf In TheProject.Surfaces

            ' Ugly - expect bad data when copy legacy files
            If srf.Renewable IsNot Nothing Then
                Dim bOK = True
                ' An SHW link is cleared in the model, not just hidden, when the panel has no
                ' circuit or the circuit's parent is no longer in Plantroom.Circuits; the surface
                ' then falls through to the zone pass below.
                If srf.Renewable.Type = tpdxEnums.RenewableType.SHW Then
                    Dim shwRenew = CType(srf.Renewable, SHWPanel)
                    If shwRenew.Circuit Is Nothing Then
                        srf.Renewable = Nothing
                        bOK = False
                    ElseIf Not TheProject.Plantroom.Circuits.Contains(shwRenew.Circuit.Parent) Then
                        srf.Renewable = Nothing
                        bOK = False
                    End If
                End If
                If bOK Then
                    ' Surface nodes take the eligibility flags and the image list so the tick and
                    ' cross columns can draw; Area is passed as text from CStr and parsed back
                    ' inside the node.
                    Dim srfNode = New RenewableNode(srf.PVEligible, srf.SolarEligible, imgs)
                    srfNode.Text = FmtStr("FMT_SurfaceNum", srf.Number.ToString())
                    srfNode.ZoneName = srf.Zone.Name
                    srfNode.Image = imgs.Images("surface")
                    srfNode.Tag = srf
                    srfNode.Area = CStr(srf.Area)
                    srfNode.BEName = srf.BEName
                    ' The lookup expects the surface's renewable to be one of
                    ' Plantroom.Renewables, since only those were put in newNodes; Continue For
                    ' keeps an assigned surface out of the zone tree.
                    newNodes(srf.Renewable).Nodes.Add(srfNode)
                    Continue For
                End If
            End If

            ' OK - now we DO NOT TRUST the srf.Renewable 
            ' This should not be necessary though
            If srf.PVEligible OrElse srf.SolarEligible Then
                ' A zone node is created on the first eligible surface seen for that zone and
                ' reused through newZoneNodes, so zones with no unassigned eligible surface never
                ' appear.
                Dim zone = srf.Zone
                Dim zNode As RenewableNode = Nothing
                If newZoneNodes.ContainsKey(zone) Then
                    zNode = newZoneNodes(zone)
                Else
                    zNode = New RenewableNode(RenewNodeType.Zone)
                    zNode.Text = zone.Name
                    zNode.Image = imgs.Images("zone")
                    zNode.Tag = zone
                    surfaceModelField.Nodes.Add(zNode)
                    newZoneNodes.Add(zone, zNode)
                End If

                zoneNode = New RenewableNode(srf.PVEligible, srf.SolarEligible, imgs)
                zoneNode.Text = FmtStr("FMT_SurfaceNum", srf.Number.ToString())
                zoneNode.ZoneName = srf.Zone.Name
                zoneNode.Image = imgs.Images("surface")
                zoneNode.Tag = srf
                zoneNode.Area = CStr(srf.Area)
                zoneNode.BEName = srf.BEName
                zNode.Nodes.Add(zoneNode)
            End If
        Next

        ' Models are attached after they are filled; sort markers are reset to None so the next
        ' column click sorts ascending.
        Me.tvwComponents.Model = Me.surfaceModelField
        For Each col In Me.tvwComponents.Columns
            col.SortOrder = SortOrder.None
        Next
        Me.tvwComponents.CollapseAll()

        Me.tvwCircuits.Model = Me.renewableModelField
        For Each col In Me.tvwCircuits.Columns
            col.SortOrder = SortOrder.None
        Next
        Me.tvwCircuits.CollapseAll()

    End Sub

    ''' <summary>
    ''' Expand, collapse and refresh each act on one tree, but refresh rebuilds both trees through
    ''' InitTrees.
    ''' </summary>
    Private Sub btnExpandZones_Click(sender As Object, e As System.EventArgs) Handles btnExpandComps.Click
        Me.tvwComponents.ExpandAll()
    End Sub

    Private Sub btnCollapseZones_Click(sender As Object, e As System.EventArgs) Handles btnCollapseComps.Click
        Me.tvwComponents.CollapseAll()
    End Sub

    Private Sub btnRefreshZones_Click(sender As Object, e As System.EventArgs) Handles btnRefreshComps.Click
        InitTrees()
    End Sub

    ''' <summary>
    ''' The circuits toolbar remove button, the remove-system button and the Delete key all route to
    ''' RemoveItems.
    ''' </summary>
    Private Sub btnRemSys_Click(sender As Object, e As System.EventArgs) Handles btnRemCirc.Click
        RemoveItems()
    End Sub

    Private Sub btnSysExpand_Click(sender As Object, e As System.EventArgs) Handles btnCircExpand.Click
        Me.tvwCircuits.ExpandAll()
    End Sub

    Private Sub btnSysCollapse_Click(sender As Object, e As System.EventArgs) Handles btnCircCollapse.Click
        Me.tvwCircuits.CollapseAll()
    End Sub

    Private Sub btnSysRefresh_Click(sender As Object, e As System.EventArgs) Handles btnCircRefresh.Click
        InitTrees()
    End Sub

    ''' <summary>
    ''' Starts a drag of all selected surface or zone rows; the data object is the tree's
    ''' SelectedNodes collection.
    ''' </summary>
    Private Sub tvwZones_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwComponents.ItemDrag
        dragSource = Me.tvwComponents
        Me.tvwComponents.DoDragDrop(Me.tvwComponents.SelectedNodes, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Handles DragOver on the circuits tree, so the effect is recomputed as the pointer moves. A
    ''' move is offered only for drags from the surface tree over a PV or SHW row; a turbine,
    ''' surface or empty row, or a failed cast of the drop position, gives None.
    ''' </summary>
    Private Sub tvwSystems_DragEnter(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragOver
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) AndAlso dragSource Is Me.tvwComponents Then

            Dim rble As RenewableNode = Nothing
            Try
                rble = CType(tvwCircuits.DropPosition.Node.Tag, RenewableNode)
            Catch ex As Exception

            End Try
            If Not rble Is Nothing Then
                Select Case rble.Type
                    Case RenewNodeType.PV, RenewNodeType.SHW
                        e.Effect = DragDropEffects.Move
                    Case Else
                        e.Effect = DragDropEffects.None
                End Select
            Else
                e.Effect = DragDropEffects.None
            End If

        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub tvwSystems_DragDrop(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragDrop

        ' Only a drop that the last DragOver marked as Move is processed.
        If e.Effect = DragDropEffects.Move Then

            Dim fromNodes = CType(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))
            Dim rble As RenewableNode = Nothing
            Try
                rble = CType(tvwCircuits.DropPosition.Node.Tag, RenewableNode)
            Catch ex As Exception

            End Try
            If Not rble Is Nothing Then

                ' Only the first dragged node is used; any other selected nodes stay where they
                ' are.
                Dim ourNode = CType(fromNodes(0).Tag, RenewableNode)

                ' A drop on a surface row is redirected to the renewable that owns it.
                If rble.Type = RenewNodeType.Surface Then
                    rble = CType(rble.Parent, RenewableNode)
                End If

                Select Case rble.Type
                    Case RenewNodeType.PV, RenewNodeType.SHW

                        Select Case ourNode.Type

                            Case RenewNodeType.Surface
                                Dim srf = CType(ourNode.Tag, Surface)
                                ' PV targets test PVEligible and SHW targets SolarEligible;
                                ' surfaces that fail stay where they are.
                                If If(rble.Type = RenewNodeType.SHW, srf.SolarEligible, srf.PVEligible) Then
                                    ' If this surface is its zone's only child, the zone node is
                                    ' removed from the surface model root first so no empty zone
                                    ' is left, then the surface node goes under the target and the
                                    ' surface's Renewable is set to the target's source.
                                    If ourNode.Parent.Nodes.Count = 1 Then
                                        ' Last one to be moved
                                        ourNode.Parent.Parent.Nodes.Remove(ourNode.Parent)
                                    End If
                                    rble.Nodes.Add(ourNode)
                                    srf.Renewable = CType(rble.Tag, Renewable)
                                End If

                            Case RenewNodeType.Zone
                                ' Surfaces are moved one at a time, and idx only advances past a
                                ' surface that stays, because removing one shifts the rest down.
                                ' E.g. with A eligible, B not and C eligible: A moves at idx 0, B
                                ' then sits at 0 and idx becomes 1, C moves from 1, and the loop
                                ' ends with only B left in the zone.
                                Dim idx = 0
                                While idx < ourNode.Nodes.Count
                                    Dim srfNode = CType(ourNode.Nodes(idx), RenewableNode)
                                    Dim srf = CType(srfNode.Tag, Surface)
                                    If If(rble.Type = RenewNodeType.SHW, srf.SolarEligible, srf.PVEligible) Then
                                        ourNode.Nodes.Remove(srfNode)
                                        ' The zone node is removed from its parent as soon as its
                                        ' last surface leaves.
                                        If ourNode.Nodes.Count = 0 Then
                                            ourNode.Parent.Nodes.Remove(ourNode)
                                        End If
                                        rble.Nodes.Add(srfNode)
                                        srf.Renewable = CType(rble.Tag, Renewable)
                                    Else
                                        idx += 1
                                    End If
                                End While

                        End Select

                        ' Once a PV or SHW target has received a drop, its calculation type is
                        ' switched to use zone surfaces, whether or not any dragged surface passed
                        ' the eligibility test.
                        If rble.Type = RenewNodeType.PV Then
                            CType(rble.Tag, PVPanel).PanelCalcType = tpdxEnums.PanelCalcType.UseZoneSurface
                        ElseIf rble.Type = RenewNodeType.SHW Then
                            CType(rble.Tag, SHWPanel).PanelCalcType = tpdxEnums.PanelCalcType.UseZoneSurface
                        End If


                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a drag of the selected source or surface rows so they can be dropped on the surface
    ''' tree to unassign them.
    ''' </summary>
    Private Sub tvwSystems_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwCircuits.ItemDrag
        dragSource = Me.tvwCircuits
        Me.tvwCircuits.DoDragDrop(Me.tvwCircuits.SelectedNodes, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' The surface tree accepts a move only for drags that started in the circuits tree.
    ''' </summary>
    Private Sub tvwZones_DragEnter(sender As Object, e As DragEventArgs) Handles tvwComponents.DragEnter
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) AndAlso dragSource Is Me.tvwCircuits Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Unassigns whatever was dropped: a surface row clears that surface's link, a PV or SHW row
    ''' clears every surface listed under it, and a turbine row changes nothing. Initialise then
    ''' rebuilds both trees from the model instead of moving nodes.
    ''' </summary>
    Private Sub tvwZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvwComponents.DragDrop
        Dim fromNodes = CType(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))
        For Each fromNode In fromNodes
            Dim rble = CType(fromNode.Tag, RenewableNode)
            Select Case rble.Type
                Case RenewNodeType.Surface
                    CType(rble.Tag, Surface).Renewable = Nothing
                Case RenewNodeType.PV, RenewNodeType.SHW
                    For Each srfNode In rble.Nodes
                        CType(CType(srfNode, RenewableNode).Tag, Surface).Renewable = Nothing
                    Next
            End Select
        Next

        Initialise(TheProject)
    End Sub

    ''' <summary>
    ''' Rebuilds the trees first, which also clears stale SHW links, then checks each renewable in
    ''' list order and stops at the first failure with a message box and False.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean

        Me.Initialise(TheProject)

        For Each rble In TheProject.Plantroom.Renewables

            Select Case rble.Type

                Case tpdxEnums.RenewableType.PV

                    Dim haveEligible = False
                    Dim pv = CType(rble, PVPanel)
                    ' A PV panel that uses zone surfaces needs at least one surface pointing at
                    ' it; otherwise its own geometry is checked instead.
                    If pv.PanelCalcType = tpdxEnums.PanelCalcType.UseZoneSurface Then

                        For Each srf In TheProject.Surfaces
                            If srf.Renewable Is rble Then
                                haveEligible = True
                                Exit For
                            End If
                        Next
                        If haveEligible = False Then
                            MsgBox(FmtStr("FMT_NoSurfaceSpecifiedForName", rble.Name))
                            Return False
                        End If

                    Else
                        ' Orientation must be within -360 to 360 inclusive, and the exact value
                        ' -1000 is also accepted when LCUKBR() is False. E.g. 400 fails, while
                        ' -1000 fails only when LCUKBR() is True. Inclination follows the same
                        ' pattern over 0 to 90.
                        If (pv.Orientation < -360 OrElse pv.Orientation > 360) AndAlso (LCUKBR() OrElse pv.Orientation <> -1000) Then
                            MsgBox(FmtStr("FMT_NameHasABadValueForOrientation", rble.Name))
                            Return False
                        End If
                        If (pv.Inclination > 90.0 OrElse pv.Inclination < 0) AndAlso (LCUKBR() OrElse pv.Inclination <> -1000) Then
                            MsgBox(FmtStr("FMT_NameHasABadValueForInclination", rble.Name))
                            Return False
                        End If
                        If pv.SurfaceArea <= 0 Then
                            MsgBox(FmtStr("FMT_NameHasABadValueForSurfaceArea", rble.Name))
                            Return False
                        End If
                        ' Reflectance must be at least 0 and below 1, so 1.0 itself fails.
                        If pv.SolarReflectance < 0 OrElse pv.SolarReflectance >= 1 Then
                            MsgBox(FmtStr("FMT_NameHasABadValueForSolarReflectance", rble.Name))
                            Return False
                        End If
                    End If
                    ' These checks apply whichever calculation type is set. A zero or negative
                    ' inverter size passes only when its conversion text equals the localised
                    ' LBL_Sized string; then efficiency must be above 0 and at most 1, and
                    ' multiplicity above 0, checked in that order.
                    If pv.ACInverterSize <= 0 _
                AndAlso pv.ACInverterSizeConv <> RM.GetString("LBL_Sized") Then
                        MsgBox(FmtStr("FMT_ACInverterSizeForNameShouldBeGreaterThan0", pv.Name))
                        Return False
                    ElseIf pv.SolarConversionEfficiency <= 0 Then
                        MsgBox(FmtStr("FMT_SolarConversionFactorForNameShouldBeGreaterThan0", pv.Name))
                        Return False
                    ElseIf pv.SolarConversionEfficiency > 1 Then
                        MsgBox(FmtStr("FMT_SolarConversionFactorForNameShouldBeNoGreaterThan1", pv.Name))
                        Return False
                    ElseIf pv.Multiplicity <= 0 Then
                        MsgBox(FmtStr("FMT_MultiplicityForNameShouldBeRealNumGreaterThan0", pv.Name))
                        Return False
                    End If

                Case tpdxEnums.RenewableType.SHW

                    Dim haveEligible = False
                    Dim shw = CType(rble, SHWPanel)
                    ' SHW panels follow the same split as PV panels: linked surfaces when using
                    ' zone surfaces, otherwise their own geometry.
                    If shw.PanelCalcType = tpdxEnums.PanelCalcType.UseZoneSurface Then
                        For Each srf In TheProject.Surfaces
                            If srf.Renewable Is rble Then
                                haveEligible = True
                                Exit For
                            End If
                        Next
                        If haveEligible = False Then
                            MsgBox(FmtStr("FMT_NoSurfaceSpecifiedForName", rble.Name))
                            Return False
                        End If

                    Else
                        If (shw.Orientation < -360 OrElse shw.Orientation > 360) AndAlso (LCUKBR() OrElse shw.Orientation <> -1000) Then
                            MsgBox(FmtStr("FMT_NameHasABadValueForOrientation", rble.Name))
                            Return False
                        End If
                        If (shw.Inclination > 90.0 OrElse shw.Inclination < 0) AndAlso (LCUKBR() OrElse shw.Inclination <> -1000) Then
                            MsgBox(FmtStr("FMT_NameHasABadValueForInclination", rble.Name))
                            Return False
                        End If
                        If shw.SurfaceArea <= 0 Then
                            MsgBox(FmtStr("FMT_NameHasABadValueForSurfaceArea", rble.Name))
                            Return False
                        End If
                        If shw.SolarReflectance < 0 OrElse shw.SolarReflectance >= 1 Then
                            MsgBox(FmtStr("FMT_NameHasABadValueForSolarReflectance", rble.Name))
                            Return False
                        End If
                    End If
                    ' Panel coefficients are checked in order, and only when all pass does the
                    ' Else branch check the circuit, cast to shwcircPort: its length must be at
                    ' least 0 and its pump efficiency above 0 and at most 1.
                    If shw.AlphaOne <= 0 Then
                        MsgBox(FmtStr("FMT_AlphaOneForNameShouldBeGreaterThan0", shw.Name))
                        Return False
                    ElseIf shw.AlphaTwo <= 0 Then
                        MsgBox(FmtStr("FMT_AlphaTwoForNameShouldBeGreaterThan0", shw.Name))
                        Return False
                    ElseIf shw.MaximumEfficiency <= 0 Then
                        MsgBox(FmtStr("FMT_MaximumEfficiencyForNameShouldBeGreaterThan0", shw.Name))
                        Return False
                    ElseIf shw.Multiplicity <= 0 Then
                        MsgBox(FmtStr("FMT_MultiplicityForNameShouldBeRealNumGreaterThan0", shw.Name))
                        Return False
                    ElseIf shw.MaximumEfficiency > 1 Then
                        MsgBox(FmtStr("FMT_MaximumEfficiencyForNameShouldBeNoGreaterThan1", shw.Name))
                        Return False
                    Else
                        Dim cctport = CType(shw.Circuit, shwcircPort)
                        If cctport.CircuitLength < 0 Then
                            MsgBox(FmtStr("FMT_CircuitLengthForNameShouldBeNoLessThan0", cctport.Name))
                            Return False
                        End If
                        If cctport.Pump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", cctport.Name))
                            Return False
                        End If
                        If cctport.Pump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", cctport.Name))
                            Return False
                        End If
                    End If

                Case tpdxEnums.RenewableType.Turbine
                    Dim tbne = CType(rble, Turbine)
                    ' Turbine checks: minimum wind speed above 0, cut-off strictly above the
                    ' minimum (minimum 3 with cut-off 3 fails), positive swept area and hub
                    ' height, and a multiplicity of at least 1.
                    If tbne.MinWindSpeed <= 0 Then
                        MsgBox(FmtStr("FMT_MinimumWindSpeedForNameShouldBeGreaterThan0", tbne.Name))
                        Return False
                    ElseIf tbne.CutoffWindSpeed <= tbne.MinWindSpeed Then
                        MsgBox(FmtStr("FMT_CutOffWindSpeedNameShouldGreaterThanMinimum", tbne.Name))
                        Return False
                    ElseIf tbne.SweptArea <= 0 Then
                        MsgBox(FmtStr("FMT_SweptAreaForNameShouldBeGreaterThan0", tbne.Name))
                        Return False
                    ElseIf tbne.HubHeight <= 0 Then
                        MsgBox(FmtStr("FMT_HubHeightForNameShouldBeGreaterThan0", tbne.Name))
                        Return False
                    ElseIf tbne.Multiplicity < 1 Then
                        MsgBox(FmtStr("FMT_MultiplicityForNameShouldBeAWholeNumberNoLessThan1", tbne.Name))
                        Return False
                    End If
            End Select

        Next

        ' Only one PV panel / SHW panel can be applied to each Surface
        Dim haveParents As New List(Of BaseCircuit)
        ' Every pair of distinct surfaces is compared. Two surfaces in the same zone, matched by
        ' GUID, that carry different renewables of the same type fail. E.g. surfaces 1 and 2 in
        ' one zone both on PV panel A pass, but 1 on panel A and 2 on panel B fail. The message
        ' names the zone and adds a PV or SHW note.
        For Each srf In TheProject.Surfaces
            Dim renew = srf.Renewable
            Dim zone = srf.Zone
            If Not renew Is Nothing Then

                For Each srf2 In TheProject.Surfaces
                    If Not srf2 Is srf Then
                        If Not srf2.Renewable Is Nothing Then
                            If srf2.Zone.GUID = zone.GUID Then
                                If Not srf2.Renewable Is renew Then
                                    If srf2.Renewable.Type = renew.Type Then
                                        Dim msg = FmtStr("FMT_NameSurfacesAppliedMoreThanOneRenewableSameType", zone.Name)
                                        If renew.Type = tpdxEnums.RenewableType.PV Then
                                            msg = msg & vbCrLf & vbCrLf & RM.GetString("STR_MultipleSurfacesPV")
                                        ElseIf renew.Type = tpdxEnums.RenewableType.SHW Then
                                            msg = msg & vbCrLf & vbCrLf & RM.GetString("STR_MultipleSurfacesSHW")
                                        Else
                                            DBGMSG("IMPOSSIBLE RENEWABLE TYPE!")
                                        End If
                                        MsgBox(msg)
                                        Return False
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Shows a source in the property grid; an SHW panel is shown through its circuit rather than
    ''' itself, and Nothing empties the grid without expanding it.
    ''' </summary>
    Public Sub SelectSource(src As Renewable)

        If src Is Nothing Then
            Me.pgCircuit.SelectedObject = Nothing
        Else
            Select Case src.Type
                Case tpdxEnums.RenewableType.PV, tpdxEnums.RenewableType.Turbine
                    Me.pgCircuit.SelectedObject = src
                Case tpdxEnums.RenewableType.SHW
                    Dim shw = CType(src, SHWPanel)
                    Me.pgCircuit.SelectedObject = shw.Circuit
            End Select
            Me.pgCircuit.ExpandAllGridItems()
        End If

    End Sub

    ''' <summary>
    ''' Collects the distinct surfaces and sources among the selected circuit-tree rows, unassigns
    ''' the surfaces, deletes the sources, then rebuilds both trees. The Contains checks keep each
    ''' item once.
    ''' </summary>
    Public Sub RemoveItems()
        Dim delRenews = New Collection(Of Renewable)
        Dim delSrfs = New Collection(Of Surface)

        For Each node As TreeNodeAdv In tvwCircuits.SelectedNodes

            Dim rble = CType(node.Tag, RenewableNode)
            If rble.Type = RenewNodeType.Surface Then
                If Not delSrfs.Contains(CType(rble.Tag, Surface)) Then
                    delSrfs.Add(CType(rble.Tag, Surface))
                End If
            Else
                Dim renew = CType(rble.Tag, Renewable)
                If Not delRenews.Contains(renew) Then
                    delRenews.Add(renew)
                End If
            End If

        Next

        For Each srf In delSrfs

            srf.Renewable = Nothing

        Next

        ' A PV panel's surfaces are unassigned before it leaves Plantroom.Renewables so no surface
        ' keeps a link to a removed panel; turbines have no surfaces and are simply removed. The
        ' Select Case handles only these two types.
        For Each renew In delRenews
            Select Case renew.Type
                Case tpdxEnums.RenewableType.PV
                    Dim pv = CType(renew, PVPanel)
                    For Each srf In TheProject.Surfaces
                        If srf.Renewable Is pv Then
                            srf.Renewable = Nothing
                        End If
                    Next
                    TheProject.Plantroom.Renewables.Remove(pv)

                Case tpdxEnums.RenewableType.Turbine
                    Dim tbine = CType(renew, Turbine)
                    TheProject.Plantroom.Renewables.Remove(tbine)

            End Select
        Next

        InitTrees()

    End Sub

    ''' <summary>
    ''' Adds a PV panel to the plantroom and appends its node directly to the circuits model,
    ''' without a rebuild, so the rest of the tree keeps its expansion.
    ''' </summary>
    Private Sub tsPVAdd_Click(sender As Object, e As System.EventArgs) Handles tsPVAdd.Click
        Dim pv = New PVPanel(TheProject.Plantroom)
        pv.Name = RM.GetString("LBL_NewPVPanel")
        TheProject.Plantroom.Renewables.Add(pv)
        Dim node = New RenewableNode(RenewNodeType.PV)
        node.Text = pv.Name
        node.Image = imgs.Images("pv")
        node.Tag = pv
        Me.renewableModelField.Nodes.Add(node)
    End Sub

    ''' <summary>
    ''' Turbine counterpart of the PV add button, with the same append-only update of the circuits
    ''' model.
    ''' </summary>
    Private Sub btnNewTurbine_Click(sender As Object, e As System.EventArgs) Handles btnNewTurbine.Click
        Dim tbe = New Turbine(TheProject.Plantroom)
        tbe.Name = RM.GetString("LBL_NewTurbine")
        Me.TheProject.Plantroom.Renewables.Add(tbe)
        Dim node = New RenewableNode(RenewNodeType.Turbine)
        node.Text = tbe.Name
        node.Image = imgs.Images("turbine")
        node.Tag = tbe
        Me.renewableModelField.Nodes.Add(node)
    End Sub

    ''' <summary>
    ''' Menu counterpart of the two add buttons; the sender decides which kind of source is created.
    ''' </summary>
    Private Sub PVPanelToolStripMenuItem_Click(sender As Object, e As System.EventArgs) _
    Handles PVPanelToolStripMenuItem.Click, TurbineToolStripMenuItem.Click

        Select Case True
            Case sender Is PVPanelToolStripMenuItem

                Dim pv = New PVPanel(TheProject.Plantroom)
                pv.Name = RM.GetString("LBL_NewPVPanel")
                TheProject.Plantroom.Renewables.Add(pv)
                Dim node = New RenewableNode(RenewNodeType.PV)
                node.Text = pv.Name
                node.Image = imgs.Images("pv")
                node.Tag = pv
                Me.renewableModelField.Nodes.Add(node)

            Case sender Is TurbineToolStripMenuItem

                Dim tbe = New Turbine(TheProject.Plantroom)
                tbe.Name = RM.GetString("LBL_NewTurbine")
                Me.TheProject.Plantroom.Renewables.Add(tbe)
                Dim node = New RenewableNode(RenewNodeType.Turbine)
                node.Text = tbe.Name
                node.Image = imgs.Images("turbine")
                node.Tag = tbe
                Me.renewableModelField.Nodes.Add(node)


        End Select

    End Sub

    ''' <summary>
    ''' True while the page itself changes the tree selection, which in turn swaps the grid's
    ''' object; pgCircuit_SelectedGridItemChanged returns early while it is set, so profile editors
    ''' open only on user clicks in the grid.
    ''' </summary>
    Private bInit As Boolean = False
    ''' <summary>
    ''' Maps the selected circuit-tree row to the object shown in the grid: a source shows itself, a
    ''' surface shows its parent source, and anything else or any exception clears the grid.
    ''' UpdateImage then redraws the diagram for the same selection.
    ''' </summary>
    Private Sub tvwCircuits_SelectionChanged(sender As Object, e As System.EventArgs) Handles tvwCircuits.SelectionChanged
        bInit = True
        If Me.tvwCircuits.SelectedNode Is Nothing Then
            SelectSource(Nothing)

        Else
            Try
                Dim node = CType(Me.tvwCircuits.SelectedNode.Tag, RenewableNode)
                Select Case node.Type
                    Case RenewNodeType.PV
                        SelectSource(CType(node.Tag, Renewable))
                    Case RenewNodeType.SHW
                        SelectSource(CType(node.Tag, Renewable))
                    Case RenewNodeType.Turbine
                        SelectSource(CType(node.Tag, Renewable))
                    Case RenewNodeType.Surface
                        SelectSource(CType(node.Parent.Tag, Renewable))

                    Case Else
                        SelectSource(Nothing)
                End Select

                UpdateImage()
            Catch ex As Exception
                SelectSource(Nothing)
            End Try
        End If
        bInit = False

    End Sub

    Private Sub btnRemoveSystem_Click(sender As Object, e As System.EventArgs) Handles btnRemoveSystem.Click
        RemoveItems()

    End Sub

    Private Sub tvwCircuits_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tvwCircuits.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveItems()
        End If
    End Sub

    ''' <summary>
    ''' Sorts only the root zone nodes by their Text with a natural string comparer, for either
    ''' column; surfaces within a zone keep their order. The column's SortOrder holds the direction
    ''' the next click uses: None or Ascending sorts ascending and flips to Descending, and
    ''' Descending sorts descending and flips back.
    ''' </summary>
    Private Sub tvwComponents_ColumnClicked(sender As Object, e As EDSL.Controls.Tree.TreeColumnEventArgs) Handles tvwComponents.ColumnClicked
        ' http://www.codeproject.com/Articles/8797/NET-File-Explorer-Like-Natural-String-Sort

        Try
            Dim ctrl = CType(sender, TreeViewAdv)
            Dim model = CType(ctrl.Model, TreeModel)

            Dim newNodes As IOrderedEnumerable(Of Node) = Nothing

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending

                    Select Case e.Column.Index
                        Case 0
                            newNodes = model.Nodes.OrderBy(Function(x) (x.Text), New NaturalStringComparer)
                        Case 1
                            newNodes = model.Nodes.OrderBy(Function(x) (x.Text), New NaturalStringComparer)
                    End Select

                Case SortOrder.Descending

                    Select Case e.Column.Index
                        Case 0
                            newNodes = model.Nodes.OrderByDescending(Function(x) (x.Text), New NaturalStringComparer)
                        Case 1
                            newNodes = model.Nodes.OrderByDescending(Function(x) (x.Text), New NaturalStringComparer)
                    End Select
            End Select

            ' Apply ordering
            For Each tn In newNodes
                ' OrderBy buffers its source before yielding, so removing and re-adding each root
                ' node in sorted order is safe during enumeration and leaves the root list in that
                ' order.
                model.Nodes.Remove(tn)
                model.Nodes.Add(tn)
            Next

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select

            ctrl.Update()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same natural sort for the circuits tree over columns 0 to 2, always keyed on the source
    ''' node's Text, so assigned surfaces move with their source.
    ''' </summary>
    Private Sub tvwCircuits_ColumnClicked(sender As Object, e As EDSL.Controls.Tree.TreeColumnEventArgs) Handles tvwCircuits.ColumnClicked
        ' http://www.codeproject.com/Articles/8797/NET-File-Explorer-Like-Natural-String-Sort

        Try
            Dim ctrl = CType(sender, TreeViewAdv)
            Dim model = CType(ctrl.Model, TreeModel)

            Dim newNodes As IOrderedEnumerable(Of Node) = Nothing

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending

                    Select Case e.Column.Index
                        Case 0
                            newNodes = model.Nodes.OrderBy(Function(x) (x.Text), New NaturalStringComparer)
                        Case 1
                            newNodes = model.Nodes.OrderBy(Function(x) (x.Text), New NaturalStringComparer)
                        Case 2
                            newNodes = model.Nodes.OrderBy(Function(x) (x.Text), New NaturalStringComparer)
                    End Select

                Case SortOrder.Descending

                    Select Case e.Column.Index
                        Case 0
                            newNodes = model.Nodes.OrderByDescending(Function(x) (x.Text), New NaturalStringComparer)
                        Case 1
                            newNodes = model.Nodes.OrderByDescending(Function(x) (x.Text), New NaturalStringComparer)
                        Case 2
                            newNodes = model.Nodes.OrderByDescending(Function(x) (x.Text), New NaturalStringComparer)
                    End Select
            End Select

            ' Apply ordering
            For Each tn In newNodes
                model.Nodes.Remove(tn)
                model.Nodes.Add(tn)
            Next

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select

            ctrl.Update()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Finds the source for the selected row, climbing from a surface up to the root-level node,
    ''' and loads a PNG embedded in this assembly as the diagram. With no selected row, the diagram
    ''' and the grid are both cleared.
    ''' </summary>
    Private Sub UpdateImage()

        Dim rble As RenewableNode
        Try
            rble = CType(Me.tvwCircuits.SelectedNode.Tag, RenewableNode)
        Catch ex As Exception
            Me.circPanel.Image = Nothing
            Me.circPanel.Refresh()
            Me.pgCircuit.SelectedObject = Nothing
            Return

        End Try

        ' If surface selected, use the renewable it belongs to
        While Not rble.Parent Is renewableModelField.Root
            rble = CType(rble.Parent, RenewableNode)
        End While

        Dim r = CType(rble.Tag, Renewable)

        Dim img As Bitmap = Nothing
        Dim resourceName As String = ""
        If Not r Is Nothing Then
            Select Case r.Type
                Case tpdxEnums.RenewableType.PV
                    resourceName = "pv"
                Case tpdxEnums.RenewableType.Turbine
                    resourceName = "turbine"
                Case tpdxEnums.RenewableType.SHW
                    ' SHW diagrams depend on the type of the circuit that owns the panel's
                    ' circuit; for any circuit type not listed here the name is left empty.
                    Select Case CType(r, SHWPanel).Circuit.Parent.Type
                        Case tpdxEnums.CircuitType.HD_BoilerTankSHW
                            resourceName = "hdcirc_boilertankshw_s"
                        Case tpdxEnums.CircuitType.HD_Boiler2TankSHW
                            resourceName = "hdcirc_boiler2tankshw_s"
                        Case tpdxEnums.CircuitType.D_BoilerTankSHW
                            resourceName = "dhwcirc_shw1tank_shw"
                        Case tpdxEnums.CircuitType.D_Boiler2TankSHW
                            resourceName = "dhwcirc_shw2tank_shw"
                    End Select
            End Select
        End If

        Try
            ' Resource names follow the pattern namespace.name.png, e.g. "pv" becomes the
            ' namespace plus ".pv.png"; a missing stream or a load failure leaves img Nothing and
            ' the panel is cleared.
            resourceName = Me.GetType().Namespace & "." & resourceName & ".png"
            Dim s = Me.GetType().Assembly.GetManifestResourceStream(resourceName)
            If Not s Is Nothing Then
                img = New Bitmap(s)
            End If
        Catch ex As Exception

        End Try

        If img Is Nothing Then
            Me.circPanel.Image = Nothing
            Me.circPanel.Refresh()
        Else
            circPanel.SetSystemImage(img)
            Me.circPanel.Init()
        End If
        Me.FitImage()

    End Sub

    Private Sub circPanel_SizeChanged(sender As Object, e As System.EventArgs) Handles circPanel.SizeChanged
        FitImage()
    End Sub

    ''' <summary>
    ''' Zooms when the image exceeds the panel in either dimension, otherwise centres it at full
    ''' size. E.g. a 400x150 image in a 300x200 panel is zoomed because its width is too large.
    ''' </summary>
    Private Sub FitImage()

        If Not circPanel.Image Is Nothing Then
            If circPanel.Size.Width < circPanel.Image.Size.Width OrElse circPanel.Size.Height < circPanel.Image.Size.Height Then
                circPanel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
            Else
                circPanel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens a modal profile editor when the user selects a PV or turbine profile property. Value
    ''' is typed as Object, so profiles is resolved at run time, and the null-conditional keeps an
    ''' empty value from matching either type.
    ''' </summary>
    Private Sub pgCircuit_SelectedGridItemChanged(sender As Object, e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgCircuit.SelectedGridItemChanged
        If bInit Then Return


        If pgCircuit.SelectedGridItem.Value?.GetType() Is GetType(PVPanel.PVProfileObject) Then

            Using frm = New frmPVEditor(pgCircuit.SelectedGridItem.Value.profiles)
                frm.ShowDialog()
            End Using

        End If

        If pgCircuit.SelectedGridItem.Value?.GetType() Is GetType(Turbine.TurbineProfileObject) Then

            Dim frm = New frmTurbineEditor(pgCircuit.SelectedGridItem.Value.profiles)
            frm.ShowDialog()

        End If

    End Sub


    ''' <summary>
    ''' Tree node used by both models, with Type saying which kind of row it is. Area, BEName, PVImg
    ''' and SHWImg return content only for surface nodes, so zone and source rows show blank cells
    ''' in those columns.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Private Class RenewableNode
        Inherits Node

        Private typeField As RenewNodeType
        Private pvField As Boolean
        Private shwField As Boolean
        Private zoneNameField As String
        Private areaField As Double
        Private benameField As String

        Private imgList As ImageList

        Public Sub New(type As RenewNodeType)
            Me.typeField = type
        End Sub

        Public ReadOnly Property Type As RenewNodeType
            Get
                Return Me.typeField
            End Get
        End Property

        ''' <summary>
        ''' Surface constructor; it is the only one that stores the image list, which PVImg and
        ''' SHWImg read only for surface nodes.
        ''' </summary>
        Public Sub New(pv As Boolean, shw As Boolean, imgs As ImageList)
            Me.typeField = RenewNodeType.Surface
            Me.pvField = pv
            Me.shwField = shw
            Me.imgList = imgs
        End Sub

        ''' <summary>
        ''' Area is kept as a Double parsed from text in the current culture, with unparsable text
        ''' giving 0, and is returned in the "F" format. E.g. "12.5" comes back as "12.50" where the
        ''' culture uses two decimal digits.
        ''' </summary>
        Public Property Area As String
            Get
                If Me.Type <> RenewNodeType.Surface Then
                    Return ""
                Else
                    Return areaField.ToString("F")
                End If
            End Get
            Set(value As String)
                Dim a As Double = 0.0
                Double.TryParse(value, a)
                areaField = a
            End Set
        End Property

        Public Property BEName As String
            Get
                If Me.Type <> RenewNodeType.Surface Then
                    Return ""
                Else
                    Return benameField
                End If
            End Get
            Set(value As String)
                benameField = value
            End Set
        End Property

        Public Property PV As Boolean
            Get
                Return Me.pvField
            End Get
            Set(value As Boolean)
                Me.pvField = value
            End Set
        End Property

        Public Property SHW As Boolean
            Get
                Return Me.shwField
            End Get
            Set(value As Boolean)
                Me.shwField = value
            End Set
        End Property

        Public Property ZoneName As String
            Get
                Return Me.zoneNameField
            End Get
            Set(value As String)
                Me.zoneNameField = value
            End Set
        End Property

        ''' <summary>
        ''' Tick when the surface is PV eligible, cross when not, and Nothing for any other row.
        ''' </summary>
        Public ReadOnly Property PVImg As System.Drawing.Image
            Get
                Dim img As Image = Nothing
                If Me.typeField = RenewNodeType.Surface Then
                    If Me.pvField Then
                        img = Me.imgList.Images("tick")
                    Else
                        img = Me.imgList.Images("cross")
                    End If

                End If
                Return img
            End Get
        End Property

        ''' <summary>
        ''' Same tick or cross rule as PVImg, driven by solar hot water eligibility.
        ''' </summary>
        Public ReadOnly Property SHWImg As System.Drawing.Image
            Get
                Dim img As Image = Nothing

                If Me.typeField = RenewNodeType.Surface Then
                    If Me.shwField Then
                        img = Me.imgList.Images("tick")
                    Else
                        img = Me.imgList.Images("cross")
                    End If
                End If
                Return img
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Row kinds shared by both trees; the drag and drop rules key off PV, SHW, Zone and Surface.
    ''' </summary>
    Private Enum RenewNodeType As Integer
        Surface = 0
        Zone = 1
        Turbine = 2
        PV = 3
        SHW = 4
    End Enum

End Class
