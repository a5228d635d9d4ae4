' Lets the user link building surfaces to renewable energy sources (PV panels, solar hot water
' panels and turbines), edit those sources, and check the result before leaving the page.
' InitTrees builds two tree models from the project: tvwCircuits lists each source with its linked
' surfaces beneath it, and tvwComponents lists unlinked surfaces that are PV- or solar-eligible,
' grouped by zone. Dragging from the surface tree onto a PV or SHW source sets Surface.Renewable,
' and dragging back clears it and rebuilds. Selecting a node in the source tree fills the property
' grid (SelectSource) and the diagram (UpdateImage). The shared bInit flag stops the grid handler
' from opening profile editors while a selection is being set by code.
Imports EDSL.Controls
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports System.Globalization
Imports System.ComponentModel
Imports System.Threading
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices

<ComVisibleAttribute(False)>
Partial Public Class pnlStageRenewables
    Inherits pnlBase

    ''' <summary>
    ''' Model behind tvwComponents: zone group nodes whose children are eligible surfaces not yet
    ''' linked to a source. InitTrees clears and refills it on every rebuild.
    ''' </summary>
    Private surfaceModelField As New TreeModel()
    ''' <summary>
    ''' Model behind tvwCircuits: one top-level node per renewable, with its linked surfaces as
    ''' children. UpdateImage climbs up to this model's Root to find the source that owns a selected
    ''' surface.
    ''' </summary>
    Private renewableModelField As New TreeModel()
    Private pvModelField As New TreeModel()
    Private turbModelField As New TreeModel()
    ''' <summary>
    ''' Records which tree started the current drag. The drop handlers compare against it so that
    ''' each tree only accepts nodes dragged from the other tree, never from itself.
    ''' </summary>
    Private dragSource As TreeViewAdv
    Private selectedSource As Renewable
    ''' <summary>
    ''' True while the selection is changed by code (in Initialise and
    ''' tvwCircuits_SelectionChanged). pgCircuit_SelectedGridItemChanged returns at once while it is
    ''' set, so the profile editors don't open as the grid fills.
    ''' </summary>
    Private bInit As Boolean = False

    ''' <summary>
    ''' Surface nodes are leaves. Zone nodes only group unlinked surfaces in the left tree. PV, SHW
    ''' and Turbine nodes are the top-level source nodes in the right tree.
    ''' </summary>
    Private Enum RenewNodeType As Integer
        Surface
        Zone
        Turbine
        PV
        SHW
    End Enum

    <ComVisibleAttribute(False)>
    Private Class RenewableNode
        Inherits Node

        Private typeField As RenewNodeType
        Private pvField As Boolean
        Private shwField As Boolean
        Private zoneNameField As String
        Private areaField As Double
        Private benameField As String
        Private imgList As ImageList

        ''' <summary>
        ''' Constructor for non-surface nodes. imgList stays Nothing, which is harmless because
        ''' PVImg and SHWImg test the type before using it.
        ''' </summary>
        Public Sub New(type As RenewNodeType)
            Me.typeField = type
        End Sub

        Public ReadOnly Property Type() As RenewNodeType
            Get
                Return Me.typeField
            End Get
        End Property

        ''' <summary>
        ''' Constructor for surface rows. The type is fixed to Surface, and imgs must contain images
        ''' keyed "tick" and "cross" for the eligibility columns.
        ''' </summary>
        Public Sub New(pv As Boolean, shw As Boolean, imgs As ImageList)
            Me.typeField = RenewNodeType.Surface
            Me.pvField = pv
            Me.shwField = shw
            imgList = imgs
        End Sub

        ''' <summary>
        ''' Area is held as text for display. Non-surface rows show it blank. The setter parses in
        ''' the current culture, and unparseable text stores 0 because TryParse sets r to 0 on
        ''' failure. For example, "12.5" is stored as 12.5 and shown as "12.50", since "F" gives two
        ''' decimals by default.
        ''' </summary>
        Public Property Area As String
            Get
                If typeField <> RenewNodeType.Surface Then Return ""
                Return areaField.ToString("F")
            End Get
            Set(value As String)
                Dim r As Double = 0.0
                Double.TryParse(value, r)
                Me.areaField = r
            End Set
        End Property

        Public Property BEName As String
            Get
                ' Only surface rows show a building element name. Any other row returns blank even
                ' if a value was set.
                If typeField <> RenewNodeType.Surface Then Return ""
                Return benameField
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
        ''' Tick when the surface is PV-eligible, cross when it is not. Nothing for every other row,
        ''' so the column cell stays empty.
        ''' </summary>
        Public ReadOnly Property PVImg As Image
            Get
                Dim i As Image = Nothing
                If Me.typeField = RenewNodeType.Surface Then
                    If Me.pvField Then
                        i = Me.imgList.Images("tick")
                    Else
                        i = Me.imgList.Images("cross")
                    End If
                End If
                Return i
            End Get
        End Property

        ''' <summary>
        ''' Same as PVImg, but driven by solar hot water eligibility.
        ''' </summary>
        Public ReadOnly Property SHWImg As Image
            Get
                Dim i As Image = Nothing
                If Me.typeField = RenewNodeType.Surface Then
                    If Me.shwField Then
                        i = Me.imgList.Images("tick")
                    Else
                        i = Me.imgList.Images("cross")
                    End If
                End If
                Return i
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Prepares the page: runs the project purge, clears the grid, rebuilds both trees, and selects
    ''' the first source if nothing is selected. The empty Catch absorbs the exception that
    ''' Children(0) throws when the project has no renewables. Always returns True.
    ''' </summary>
    Public Overrides Function Initialise() As Boolean
        ' Runs before the trees are built, so the trees reflect the project as left by this call.
        TheProject.PurgeBadData()

        SelectSource(Nothing)
        InitTrees()
        Try
            If Me.tvwCircuits.SelectedNode Is Nothing Then
                bInit = True
                ' Assigning SelectedNode raises SelectionChanged, which fills the grid and the
                ' diagram for that first source.
                Me.tvwCircuits.SelectedNode = Me.tvwCircuits.Root.Children(0)
                bInit = False
            End If
        Catch ex As Exception

        End Try

        ActiveGrid = pgCircuit

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds both models from the project in two passes. The first pass makes one node per
    ''' renewable and records it by object. The second pass places each surface under its linked
    ''' source, or, if it is unlinked and eligible for PV or solar, under a zone group in the left
    ''' tree. A surface that is neither linked nor eligible appears in neither tree.
    ''' </summary>
    Private Sub InitTrees()
        surfaceModelField.Nodes.Clear()
        renewableModelField.Nodes.Clear()

        ' Maps each renewable to its node so surfaces can be hung under their source. Every
        ' Surface.Renewable reaching the lookup below must be in Plantroom.Renewables; otherwise
        ' the indexer throws KeyNotFoundException.
        Dim backent_pvs As New Generic.Dictionary(Of Renewable, RenewableNode)
        ' One group node per zone, created when the first eligible surface of that zone is met.
        Dim zones As New Generic.Dictionary(Of Zone, RenewableNode)

        For Each r As Renewable In TheProject.Plantroom.Renewables
            Dim n As RenewableNode = Nothing
            Select Case r.Type
                Case RenewableType.PV
                    n = New RenewableNode(RenewNodeType.PV)
                    n.Image = Me.imgs.Images("pv")
                    n.Text = r.Name
                    n.Tag = r
                Case RenewableType.SHW
                    Dim shw As SHWPanel = DirectCast(r, SHWPanel)
                    n = New RenewableNode(RenewNodeType.SHW)
                    n.Image = Me.imgs.Images("shw")
                    ' SHW rows are prefixed with their circuit's name. For example, circuit "C1"
                    ' with panel "Roof" shows "C1: Roof".
                    n.Text = shw.Circuit.Name & ": " & shw.Name
                    n.Tag = r
                Case RenewableType.Turbine
                    n = New RenewableNode(RenewNodeType.Turbine)
                    n.Image = Me.imgs.Images("turbine")
                    n.Text = r.Name
                    n.Tag = r
            End Select
            backent_pvs.Add(r, n)
            renewableModelField.Nodes.Add(n)
        Next

        For Each s As Surface In TheProject.Surfaces
            If s.Renewable IsNot Nothing Then
                Dim logReadyToAdd As Boolean = True
                ' An SHW link is kept only if the panel still has a circuit and that circuit's
                ' parent is still in Plantroom.Circuits. Otherwise the surface is unlinked in the
                ' project itself, so rebuilding the trees can change data. The surface then falls
                ' through to the eligible-surface branch.
                If s.Renewable.Type = RenewableType.SHW Then
                    Dim shw As SHWPanel = DirectCast(s.Renewable, SHWPanel)
                    If shw.Circuit Is Nothing Then
                        s.Renewable = Nothing
                        logReadyToAdd = False
                    ElseIf TheProject.Plantroom.Circuits.Contains(shw.Circuit.Parent) = False Then
                        s.Renewable = Nothing
                        logReadyToAdd = False
                    End If
                End If

                ' A linked surface appears only under its source. Continue For keeps it out of the
                ' zone tree.
                If logReadyToAdd Then
                    Dim sn As New RenewableNode(s.PVEligible, s.SolarEligible, Me.imgs)
                    sn.Text = String.Format(rm.GetString("FMT_SurfaceNum"), s.Number.ToString)
                    sn.ZoneName = s.Zone.Name
                    sn.Image = Me.imgs.Images("surface")
                    sn.Tag = s
                    sn.Area = CStr(s.Area)
                    sn.BEName = s.BEName

                    backent_pvs(s.Renewable).Nodes.Add(sn)

                    Continue For
                End If

            End If
            ' Reached by unlinked surfaces, including those whose SHW link was just dropped.
            ' Surfaces eligible for neither PV nor solar are skipped.
            If s.PVEligible = False And s.SolarEligible = False Then Continue For

            Dim z As Zone = s.Zone
            Dim zn As RenewableNode = Nothing
            ' The failed dictionary lookup is what creates a zone's node on first use. The new
            ' node goes into both the model and the dictionary, so later surfaces of the same zone
            ' reuse it.
            Try
                zn = zones(z)
            Catch ex As Exception
                zn = New RenewableNode(RenewNodeType.Zone)
                zn.Text = z.Name
                zn.Image = Me.imgs.Images("zone")
                zn.Tag = z
                surfaceModelField.Nodes.Add(zn)
                zones.Add(z, zn)
            End Try
            Dim sn2 As New RenewableNode(s.PVEligible, s.SolarEligible, Me.imgs)
            sn2.Text = String.Format(rm.GetString("FMT_SurfaceNum"), s.Number.ToString)
            sn2.ZoneName = s.Zone.Name
            sn2.Image = Me.imgs.Images("surface")
            sn2.Tag = s
            sn2.Area = CStr(s.Area)
            sn2.BEName = s.BEName
            zn.Nodes.Add(sn2)
        Next

        ' The models are attached only after they are filled. ExpandAll makes every surface
        ' visible.
        Me.tvwComponents.Model = surfaceModelField
        Me.tvwComponents.ExpandAll()

        Me.tvwCircuits.Model = renewableModelField
        Me.tvwCircuits.ExpandAll()
    End Sub

    Private Sub btnExpandZones_Click(sender As Object, e As EventArgs) Handles btnExpandComps.Click
        Me.tvwComponents.ExpandAll()
    End Sub

    Private Sub btnCollapseZones_Click(sender As Object, e As EventArgs) Handles btnCollapseComps.Click
        Me.tvwComponents.CollapseAll()
    End Sub

    ''' <summary>
    ''' Refresh on either tree calls InitTrees, which rebuilds both models, not just this one.
    ''' </summary>
    Private Sub btnRefreshZones_Click(sender As Object, e As EventArgs) Handles btnRefreshComps.Click
        InitTrees()
    End Sub

    ''' <summary>
    ''' Deletes the sources or unlinks the surfaces selected in the source tree, as does
    ''' btnRemoveSystem and the Delete key.
    ''' </summary>
    Private Sub btnRemSys_Click(sender As Object, e As EventArgs) Handles btnRemCirc.Click
        RemoveItems()
    End Sub

    Private Sub btnSysExpand_Click(sender As Object, e As EventArgs) Handles btnCircExpand.Click
        Me.tvwCircuits.ExpandAll()
    End Sub

    Private Sub btnSysCollapse_Click(sender As Object, e As EventArgs) Handles btnCircCollapse.Click
        Me.tvwCircuits.CollapseAll()
    End Sub

    Private Sub btnSysRefresh_Click(sender As Object, e As EventArgs) Handles btnCircRefresh.Click
        InitTrees()
    End Sub

    ''' <summary>
    ''' The drag data is the tree's SelectedNodes collection (a ReadOnlyCollection of TreeNodeAdv).
    ''' Both drop handlers test for that type.
    ''' </summary>
    Private Sub tvwZones_ItemDrag(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles tvwComponents.ItemDrag
        dragSource = Me.tvwComponents
        Me.tvwComponents.DoDragDrop(Me.tvwComponents.SelectedNodes, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Wired to DragOver, so the effect is recomputed as the pointer moves. Move is allowed only
    ''' when the data came from tvwComponents and the node under the pointer is a PV or SHW source.
    ''' Turbines, surface rows and empty space (where DropPosition.Node is Nothing and the cast
    ''' fails) give None.
    ''' </summary>
    Private Sub tvwSystems_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvwCircuits.DragOver
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) And dragSource Is Me.tvwComponents Then
            Dim dn As RenewableNode = Nothing
            Try
                dn = DirectCast(tvwCircuits.DropPosition.Node.Tag, RenewableNode)
            Catch ex As Exception

            End Try
            If dn IsNot Nothing Then
                Select Case dn.Type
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

    ''' <summary>
    ''' DragDrop receives the effect last set in DragOver, so anything but Move is ignored.
    ''' </summary>
    Private Sub tvwSystems_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvwCircuits.DragDrop
        If e.Effect <> DragDropEffects.Move Then Exit Sub

        Dim selected As ReadOnlyCollection(Of TreeNodeAdv) = DirectCast(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))

        Dim dn As RenewableNode = Nothing
        Try
            dn = DirectCast(tvwCircuits.DropPosition.Node.Tag, RenewableNode)
        Catch ex As Exception

        End Try
        If dn Is Nothing Then Exit Sub
        ' Only the first dragged node is used, and any other selected nodes are left where they
        ' are. Its Tag is the model node, whose own Tag is the domain object.
        Dim src As RenewableNode = DirectCast(selected(0).Tag, RenewableNode)

        ' Dropping onto a surface row counts as dropping onto the source that row belongs to.
        If dn.Type = RenewNodeType.Surface Then
            dn = DirectCast(dn.Parent, RenewableNode)
        End If

        ' Only PV and SHW sources take surfaces. Anything else ends the drop with no change.
        Select Case dn.Type
            Case RenewNodeType.PV, RenewNodeType.SHW
            Case Else

                Exit Sub
        End Select

        Select Case src.Type
            Case RenewNodeType.Surface
                ' A single surface moves only if it suits the target: solar-eligible for SHW,
                ' PV-eligible for PV. An unsuitable surface stays put, though the target's
                ' calculation type below is still set.
                Dim p As Surface = DirectCast(src.Tag, Surface)
                ' PV targets test PVEligible and SHW targets SolarEligible.
                If If(dn.Type = RenewNodeType.SHW, p.SolarEligible, p.PVEligible) Then
                    'ok to reparent
                    'Remove parent if empty after unlink
                    If src.Parent.Nodes.Count = 1 Then
                        ' When this surface is its zone's last child, the zone node is removed
                        ' from the model root first, so no empty group is left behind.
                        src.Parent.Parent.Nodes.Remove(src.Parent)
                    End If

                    dn.Nodes.Add(src)
                    p.Renewable = DirectCast(dn.Tag, Renewable)
                End If

            Case RenewNodeType.Zone
                'check src children
                Dim idx As Integer = 0
                ' Moves every suitable child of a dragged zone. idx only advances when a child
                ' stays, because removing a child shifts the later ones down. For example, with [A
                ' ok, B not, C ok]: A moves at 0, B stays so idx becomes 1, then C moves. The zone
                ' keeps only B, and it is removed once it is emptied.
                Do While idx < src.Nodes.Count
                    Dim srcSurfNode As RenewableNode = DirectCast(src.Nodes(idx), RenewableNode)
                    Dim srcSurf As Surface = DirectCast(srcSurfNode.Tag, Surface)
                    If If(dn.Type = RenewNodeType.SHW, srcSurf.SolarEligible, srcSurf.PVEligible) Then

                        src.Nodes.Remove(srcSurfNode)
                        If src.Nodes.Count = 0 Then
                            src.Parent.Nodes.Remove(src)
                        End If
                        dn.Nodes.Add(srcSurfNode)
                        srcSurf.Renewable = DirectCast(dn.Tag, Renewable)
                    Else
                        idx += 1
                    End If
                Loop
        End Select

        ' The target source is switched to use linked zone surfaces, so ValidatePage then requires
        ' at least one linked surface instead of checking the source's own orientation,
        ' inclination, area and reflectance.
        If dn.Type = RenewNodeType.PV Then
            DirectCast(dn.Tag, PVPanel).PanelCalcType = PanelCalcType.UseZoneSurface
        ElseIf dn.Type = RenewNodeType.SHW Then
            DirectCast(dn.Tag, SHWPanel).PanelCalcType = PanelCalcType.UseZoneSurface
        End If


    End Sub

    ''' <summary>
    ''' A drag from the source tree. Only the surface tree accepts it.
    ''' </summary>
    Private Sub tvwSystems_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwCircuits.ItemDrag
        dragSource = Me.tvwCircuits
        Me.tvwCircuits.DoDragDrop(Me.tvwCircuits.SelectedNodes, DragDropEffects.All)
    End Sub

    Private Sub tvwZones_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvwComponents.DragEnter
        ' Any node collection from the source tree is accepted here. DragDrop decides what each
        ' dragged node means.
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) And dragSource Is Me.tvwCircuits Then

            e.Effect = DragDropEffects.Move
        Else

            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Dragging back only unlinks surfaces. A surface row clears its own link, and a PV or SHW
    ''' source clears all its child surfaces while the source itself stays. Other node kinds are
    ''' ignored. Initialise then rebuilds both trees instead of the nodes being moved by hand.
    ''' </summary>
    Private Sub tvwZones_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvwComponents.DragDrop
        Dim selected As ReadOnlyCollection(Of TreeNodeAdv) = DirectCast(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))
        For Each t In selected
            Dim n As RenewableNode = DirectCast(t.Tag, RenewableNode)
            Select Case n.Type
                Case RenewNodeType.Surface
                    Dim s As Surface = DirectCast(n.Tag, Surface)
                    s.Renewable = Nothing
                Case RenewNodeType.PV, RenewNodeType.SHW
                    For Each rnode As RenewableNode In n.Nodes
                        Dim s As Surface = DirectCast(rnode.Tag, Surface)
                        s.Renewable = Nothing
                    Next
            End Select
        Next
        Initialise()
    End Sub

    ''' <summary>
    ''' Rebuilds first, which can drop stale SHW links, then checks each source. It shows a message
    ''' and returns False at the first failure. It returns True only when every source passes and no
    ''' zone has two sources of one type.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        Initialise()
        For Each r As Renewable In TheProject.Plantroom.Renewables
            Select Case r.Type
                Case RenewableType.PV
                    'test surface(s) configured
                    Dim surfaceFound As Boolean = False
                    Dim pv As PVPanel = DirectCast(r, PVPanel)
                    ' Sources that use zone surfaces need at least one surface linked to this
                    ' exact object. Other sources must carry valid position data of their own.
                    If pv.PanelCalcType = PanelCalcType.UseZoneSurface Then
                        For Each s As Surface In TheProject.Surfaces
                            If s.Renewable Is r Then
                                surfaceFound = True
                                Exit For
                            End If
                        Next

                        If surfaceFound = False Then
                            MsgBox(String.Format(rm.GetString("FMT_NoSurfaceSpecifiedForName"), r.Name))
                            Return False
                        End If

                    Else
                        'check position data
                        If (pv.Orientation < -360 Or pv.Orientation > 360) And (LaunchClient = LaunchClientType.UKBRStudio Or pv.Orientation <> -1000) Then
                            MsgBox(String.Format(rm.GetString("FMT_NameHasABadValueForOrientation"), r.Name))
                            Return False
                        End If

                        ' Inclination must lie in 0..90, with the same -1000 exception as
                        ' orientation.
                        If (pv.Inclination > 90 Or pv.Inclination < 0) And (LaunchClient = LaunchClientType.UKBRStudio Or pv.Inclination <> -1000) Then
                            MsgBox(String.Format(rm.GetString("FMT_NameHasABadValueForInclination"), r.Name))
                            Return False
                        End If

                        If pv.SurfaceArea <= 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_NameHasABadValueForSurfaceArea"), r.Name))
                            Return False
                        End If
                        ' Reflectance is allowed from 0 up to but not including 1, so exactly 1
                        ' fails.
                        If pv.SolarReflectance < 0 Or pv.SolarReflectance >= 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_NameHasABadValueForSolarReflectance"), r.Name))
                            Return False
                        End If

                    End If

                    'test system size
                    If pv.ACInverterSize <= 0 Then
                        If pv.ACInverterSizeConv <> "Sized" Then
                            MsgBox(String.Format(rm.GetString("FMT_ACInverterSizeForNameShouldBeGreaterThan0"), pv.Name))
                            Return False
                        End If
                    End If

                    ' Together with the next check, efficiency must be in (0, 1]. For example,
                    ' 0.15 passes, but 15 fails as a ratio above 1.
                    If pv.SolarConversionEfficiency <= 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_SolarConversionFactorForNameShouldBeGreaterThan0"), pv.Name))
                        Return False
                    End If

                    If pv.SolarConversionEfficiency > 1 Then
                        MsgBox(String.Format(rm.GetString("FMT_SolarConversionFactorForNameShouldBeNoGreaterThan1"), pv.Name))
                        Return False
                    End If

                    If pv.Multiplicity <= 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameShouldBeRealNumGreaterThan0"), pv.Name))
                        Return False
                    End If

                Case RenewableType.SHW
                    Dim surfaceFound As Boolean = False
                    Dim shw As SHWPanel = DirectCast(r, SHWPanel)
                    ' SHW placement rules match those of PV: linked surfaces when using zone
                    ' surfaces, or else the same orientation, inclination, area and reflectance
                    ' ranges.
                    If shw.PanelCalcType = PanelCalcType.UseZoneSurface Then
                        For Each s As Surface In TheProject.Surfaces
                            If s.Renewable Is r Then
                                surfaceFound = True
                                Exit For
                            End If
                        Next

                        If surfaceFound = False Then
                            MsgBox(String.Format(rm.GetString("FMT_NoSurfaceSpecifiedForName"), r.Name))
                            Return False
                        End If

                    Else
                        If (shw.Orientation < -360 Or shw.Orientation > 360) And (LaunchClient = LaunchClientType.UKBRStudio Or shw.Orientation <> -1000) Then
                            MsgBox(String.Format(rm.GetString("FMT_NameHasABadValueForOrientation"), r.Name))
                            Return False
                        End If

                        If (shw.Inclination > 90 Or shw.Inclination < 0) And (LaunchClient = LaunchClientType.UKBRStudio Or shw.Inclination <> -1000) Then
                            MsgBox(String.Format(rm.GetString("FMT_NameHasABadValueForInclination"), r.Name))
                            Return False
                        End If

                        If shw.SurfaceArea <= 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_NameHasABadValueForSurfaceArea"), r.Name))
                            Return False
                        End If

                        If shw.SolarReflectance < 0 Or shw.SolarReflectance >= 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_NameHasABadValueForSolarReflectance"), r.Name))
                            Return False
                        End If

                    End If

                    ' Both alpha coefficients and the maximum efficiency must be positive, and the
                    ' maximum efficiency may not exceed 1.
                    If shw.AlphaOne <= 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_AlphaOneForNameShouldBeGreaterThan0"), shw.Name))
                        Return False
                    End If
                    If shw.AlphaTwo <= 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_AlphaTwoForNameShouldBeGreaterThan0"), shw.Name))
                        Return False
                    End If
                    If shw.MaximumEfficiency <= 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_MaximumEfficiencyForNameShouldBeGreaterThan0"), shw.Name))
                        Return False
                    End If
                    If shw.Multiplicity <= 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameShouldBeRealNumGreaterThan0"), shw.Name))
                        Return False
                    End If
                    If shw.MaximumEfficiency > 1 Then
                        MsgBox(String.Format(rm.GetString("FMT_MaximumEfficiencyForNameShouldBeNoGreaterThan1"), shw.Name))
                        Return False
                    End If
                    ' SHW settings live partly on its circuit. Circuit length may be 0, but pump
                    ' efficiency must be in (0, 1].
                    Dim sc As shwcircPort = DirectCast(shw.Circuit, shwcircPort)
                    If sc.CircuitLength < 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_CircuitLengthForNameShouldBeNoLessThan0"), sc.Name))
                        Return False
                    End If
                    If sc.Pump.Efficiency <= 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeGreaterThan0"), sc.Name))
                        Return False
                    End If
                    If sc.Pump.Efficiency > 1 Then
                        MsgBox(String.Format(rm.GetString("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1"), sc.Name))
                        Return False
                    End If
                Case RenewableType.Turbine
                    Dim turb As Turbine = DirectCast(r, Turbine)
                    ' Turbines have no surface checks. The cut-off speed must be strictly above
                    ' the minimum, so a minimum of 3 with a cut-off of 3 fails. Multiplicity must
                    ' be at least 1.
                    If turb.MinWindSpeed <= 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_MinimumWindSpeedForNameShouldBeGreaterThan0"), turb.Name))
                        Return False
                    End If
                    If turb.CutoffWindSpeed <= turb.MinWindSpeed Then
                        MsgBox(String.Format(rm.GetString("FMT_CutOffWindSpeedNameShouldGreaterThanMinimum"), turb.Name))
                        Return False
                    End If
                    If turb.SweptArea <= 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_SweptAreaForNameShouldBeGreaterThan0"), turb.Name))
                        Return False
                    End If
                    If turb.HubHeight <= 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_HubHeightForNameShouldBeGreaterThan0"), turb.Name))
                        Return False
                    End If
                    If turb.Multiplicity < 1 Then
                        MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameShouldBeAWholeNumberNoLessThan1"), turb.Name))
                        Return False
                    End If
            End Select
        Next

        'test that each zone has no more than one renewable of each type
        For Each srf As Surface In TheProject.Surfaces
            ' Compares every pair of surfaces. It fails when two surfaces in the same zone
            ' (matched by GUID) point to different sources of the same type. For example, surface
            ' 1 on PV A and surface 2 on PV B fails, while 1 on PV A and 2 on SHW C passes, as do
            ' both on PV A.
            Dim ren As Renewable = srf.Renewable
            Dim z As Zone = srf.Zone
            If ren IsNot Nothing Then
                For Each srf2 As Surface In TheProject.Surfaces
                    If srf2 IsNot srf Then
                        If srf2.Renewable IsNot Nothing Then
                            If srf2.Zone.GUID = z.GUID And srf2.Renewable IsNot ren And srf2.Renewable.Type = ren.Type Then
                                MsgBox(String.Format(rm.GetString("FMT_NameSurfacesAppliedMoreThanOneRenewableSameType"), z.Name))
                                Return False
                            End If
                        End If
                    End If
                Next
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Nothing clears the grid. PV and turbine objects are shown directly, but for SHW the grid
    ''' shows the panel's Circuit, so SHW settings are edited through that circuit object.
    ''' </summary>
    Public Sub SelectSource(src As Renewable)
        If src Is Nothing Then
            Me.pgCircuit.SelectedObject = Nothing
            Exit Sub
        End If

        Select Case src.Type
            Case RenewableType.PV, RenewableType.Turbine
                Me.pgCircuit.SelectedObject = src
            Case RenewableType.SHW
                Dim shw As SHWPanel = DirectCast(src, SHWPanel)
                Me.pgCircuit.SelectedObject = shw.Circuit
        End Select
        Me.pgCircuit.ExpandAllGridItems()
    End Sub

    ''' <summary>
    ''' Splits the selected nodes into surfaces to unlink and sources to delete, skipping
    ''' duplicates. Selected surfaces are unlinked first. A PV source has every surface pointing at
    ''' it unlinked before removal, because InitTrees needs each linked renewable to still be in
    ''' Plantroom.Renewables. The trees are rebuilt at the end.
    ''' </summary>
    Public Sub RemoveItems()
        Dim toremove As New Collection(Of Renewable)
        Dim surfs As New Collection(Of Surface)
        For Each n As TreeNodeAdv In Me.tvwCircuits.SelectedNodes
            Dim rn As RenewableNode = DirectCast(n.Tag, RenewableNode)
            If rn.Type = RenewNodeType.Surface Then
                If Not surfs.Contains(DirectCast(rn.Tag, Surface)) Then surfs.Add(DirectCast(rn.Tag, Surface))
            Else
                If Not toremove.Contains(DirectCast(rn.Tag, Renewable)) Then toremove.Add(DirectCast(rn.Tag, Renewable))
            End If
        Next

        For Each s As Surface In surfs
            s.Renewable = Nothing
        Next

        For Each r As Renewable In toremove

            Select Case r.Type
                Case RenewableType.PV
                    Dim pv As PVPanel = DirectCast(r, PVPanel)
                    For Each s As Surface In TheProject.Surfaces
                        If s.Renewable Is pv Then
                            s.Renewable = Nothing
                        End If
                    Next
                    TheProject.Plantroom.Renewables.Remove(pv)
                Case RenewableType.Turbine
                    Dim turb As Turbine = DirectCast(r, Turbine)
                    TheProject.Plantroom.Renewables.Remove(turb)
            End Select
        Next
        InitTrees()
    End Sub

    ''' <summary>
    ''' Adds a PV panel to the project and appends its node straight to the model without a rebuild.
    ''' The new node has no children.
    ''' </summary>
    Private Sub tsPVAdd_Click(sender As Object, e As EventArgs) Handles tsPVAdd.Click
        Dim p As New PVPanel()
        p.Name = rm.GetString("LBL_NewPVPanel")
        TheProject.Plantroom.Renewables.Add(p)
        Dim n As New RenewableNode(RenewNodeType.PV)
        n.Text = p.Name
        n.Image = Me.imgs.Images("pv")
        n.Tag = p
        Me.renewableModelField.Nodes.Add(n)
    End Sub

    ''' <summary>
    ''' Same as tsPVAdd_Click, but for a turbine.
    ''' </summary>
    Private Sub btnNewTurbine_Click(sender As Object, e As EventArgs) Handles btnNewTurbine.Click
        Dim newTurbine As New Turbine()
        newTurbine.Name = rm.GetString("LBL_NewTurbine")
        TheProject.Plantroom.Renewables.Add(newTurbine)
        Dim n As New RenewableNode(RenewNodeType.Turbine)
        n.Text = newTurbine.Name
        n.Image = Me.imgs.Images("turbine")
        n.Tag = newTurbine
        Me.renewableModelField.Nodes.Add(n)
    End Sub

    ''' <summary>
    ''' One handler serves both menu items. Select Case True runs the branch whose item raised the
    ''' click, and each branch repeats the matching toolbar handler.
    ''' </summary>
    Private Sub PVPanelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PVPanelToolStripMenuItem.Click, TurbineToolStripMenuItem.Click
        Select Case True
            Case sender Is PVPanelToolStripMenuItem
                Dim p As New PVPanel()
                p.Name = rm.GetString("LBL_NewPVPanel")
                TheProject.Plantroom.Renewables.Add(p)
                Dim n As New RenewableNode(RenewNodeType.PV)
                n.Text = p.Name
                n.Image = Me.imgs.Images("pv")
                n.Tag = p
                Me.renewableModelField.Nodes.Add(n)
            Case sender Is TurbineToolStripMenuItem
                Dim newTurbine As New Turbine()
                newTurbine.Name = rm.GetString("LBL_NewTurbine")
                TheProject.Plantroom.Renewables.Add(newTurbine)
                Dim n As New RenewableNode(RenewNodeType.Turbine)
                n.Text = newTurbine.Name
                n.Image = Me.imgs.Images("turbine")
                n.Tag = newTurbine
                Me.renewableModelField.Nodes.Add(n)
        End Select
    End Sub
   
    ''' <summary>
    ''' A surface row shows its parent source in the grid. Any failure, such as SelectedNode being
    ''' Nothing when the selection is cleared, empties the grid instead. bInit is held True
    ''' throughout.
    ''' </summary>
    Private Sub tvwCircuits_SelectionChanged(sender As Object, e As EventArgs) Handles tvwCircuits.SelectionChanged
        bInit = True
        Try
            Dim rn As RenewableNode = DirectCast(Me.tvwCircuits.SelectedNode.Tag, RenewableNode)
            Select Case rn.Type
                Case RenewNodeType.PV
                    SelectSource(DirectCast(rn.Tag, Renewable))
                Case RenewNodeType.SHW
                    SelectSource(DirectCast(rn.Tag, Renewable))
                Case RenewNodeType.Turbine
                    SelectSource(DirectCast(rn.Tag, Renewable))
                Case RenewNodeType.Surface
                    SelectSource(DirectCast(rn.Parent.Tag, Renewable))
                Case Else
                    SelectSource(Nothing)
            End Select
            UpdateImage()
        Catch ex As Exception
            SelectSource(Nothing)
        End Try

        bInit = False
    End Sub

    Private Sub btnRemoveSystem_Click(sender As Object, e As EventArgs) Handles btnRemoveSystem.Click
        RemoveItems()
    End Sub

    Private Sub tvwCircuits_KeyDown(sender As Object, e As KeyEventArgs) Handles tvwCircuits.KeyDown
        If e.KeyCode = Keys.Delete Then RemoveItems()
    End Sub

    ''' <summary>
    ''' Shows a diagram for the source that owns the selection. The image is an embedded PNG named
    ''' "&lt;namespace&gt;.&lt;name&gt;.png", so a PV source in namespace N loads "N.pv.png". SHW
    ''' picks its image from its circuit's parent type. A missing resource returns a Nothing stream,
    ''' which clears the image.
    ''' </summary>
    Private Sub UpdateImage()
        Dim n As RenewableNode
        Try
            n = DirectCast(Me.tvwCircuits.SelectedNode.Tag, RenewableNode)
        Catch ex As Exception
            Me.circPanel.Image = Nothing
            Me.circPanel.Refresh()
            Me.pgCircuit.SelectedObject = Nothing
            Exit Sub
        End Try

        ' Top-level nodes have the model Root as their parent, so this stops at the source node
        ' even when a surface row is selected.
        Do While n.Parent IsNot Me.renewableModelField.Root
            n = DirectCast(n.Parent, RenewableNode)
        Loop

        Dim r As Renewable = DirectCast(n.Tag, Renewable)

        Dim bmp As System.Drawing.Bitmap = Nothing
        Dim name As String = ""

        If r IsNot Nothing Then
            Select Case r.Type
                Case RenewableType.PV
                    name = "pv"
                Case RenewableType.Turbine
                    name = "turbine"
                Case RenewableType.SHW
                    Dim shw As SHWPanel = DirectCast(r, SHWPanel)
                    Select Case shw.Circuit.Parent.Type
                        Case CircuitType.HD_Boiler2TankSHW
                            name = "hdcirc_boiler2tankshw_s"
                        Case CircuitType.HD_BoilerTankSHW
                            name = "hdcirc_boilertankshw_s"
                    End Select
            End Select
        End If

        Try
            name = Me.GetType().Namespace & "." & name & ".png"
            Dim st As System.IO.Stream = Me.GetType().Assembly.GetManifestResourceStream(name)
            If st IsNot Nothing Then
                bmp = New System.Drawing.Bitmap(st)
            End If
        Catch ex As Exception

        End Try

        If bmp IsNot Nothing Then
            Me.circPanel.SetSystemImage(bmp)
            Me.circPanel.Init()

        Else
            Me.circPanel.Image = Nothing
            Me.circPanel.Refresh()
        End If

        FitImage()
    End Sub

    Private Sub circPanel_SizeChanged(sender As Object, e As EventArgs) Handles circPanel.SizeChanged
        FitImage()
    End Sub

    ''' <summary>
    ''' Zooms when the image is larger than the panel in either dimension, and otherwise centres it
    ''' at full size. For example, a 300x200 panel with a 400x150 image zooms. This also runs on
    ''' every resize of the panel.
    ''' </summary>
    Private Sub FitImage()
        If Me.circPanel.Image IsNot Nothing Then
            If Me.circPanel.Size.Width < Me.circPanel.Image.Size.Width Or Me.circPanel.Size.Height < Me.circPanel.Image.Size.Height Then
                Me.circPanel.SizeMode = PictureBoxSizeMode.Zoom
            Else
                Me.circPanel.SizeMode = PictureBoxSizeMode.CenterImage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the matching profile editor when the grid selection lands on a PV or turbine profile
    ''' object. The profiles member is reached by late binding on the item's Value.
    ''' </summary>
    Private Sub pgCircuit_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles pgCircuit.SelectedGridItemChanged
        If bInit = True Then Exit Sub
        If Me.pgCircuit.SelectedGridItem Is Nothing OrElse Me.pgCircuit.SelectedGridItem.Value Is Nothing Then Exit Sub

        If Me.pgCircuit.SelectedGridItem.Value.GetType Is GetType(PVPanel.PVProfileObject) Then
            Using frm As New frmPVEditor(Me.pgCircuit.SelectedGridItem.Value.profiles)
                frm.ShowDialog()
            End Using
        End If

        If Me.pgCircuit.SelectedGridItem.Value.GetType Is GetType(Turbine.TurbineProfileObject) Then
            Dim frm As New frmTurbineEditor(Me.pgCircuit.SelectedGridItem.Value.profiles)
            frm.ShowDialog()
        End If

    End Sub
    ''' <summary>
    ''' Resource manager for the page's localised captions, messages and default names.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager
    ''' <summary>
    ''' Sets the UI culture of the current thread before InitializeComponent, so designer resources
    ''' load in OurLanguage. Captions are then overwritten from rm. The culture change stays on the
    ''' thread after the constructor returns.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        'GUI language changes
        Me.grpComponents.Text = rm.GetString("LBL_EligibleSurfaces")
        Me.tcComps.Header = rm.GetString("LBL_Surfaces")
        Me.tcArea.Header = rm.GetString("LBL_AreaM2")
        Me.tcBEName.Header = rm.GetString("LBL_BuildingElement")
        Me.btnExpandComps.Text = rm.GetString("LBL_Expand")
        Me.btnCollapseComps.Text = rm.GetString("LBL_Collapse")
        Me.btnRefreshComps.Text = rm.GetString("LBL_Refresh")
        Me.grpCircuits.Text = rm.GetString("LBL_RenewableEnergySources")
        Me.tsPVAdd.Text = rm.GetString("LBL_AddAPVPanel")
        Me.btnNewTurbine.ToolTipText = rm.GetString("LBL_AddATurbine")
        Me.btnRemCirc.ToolTipText = rm.GetString("LBL_RemoveRenewable")
        Me.btnCircExpand.ToolTipText = rm.GetString("LBL_Expand")
        Me.btnCircCollapse.ToolTipText = rm.GetString("LBL_Collapse")
        Me.btnCircRefresh.ToolTipText = rm.GetString("LBL_Refresh")
        Me.tcCircName.Header = rm.GetString("LBL_SourceName")
        ' The source tree's second and third columns show the area and building element of the
        ' surface rows beneath each source, hence these headings.
        Me.tcCircType.Header = rm.GetString("LBL_AreaM2")
        Me.TreeColumn1.Header = rm.GetString("LBL_BuildingElement")
        Me.ElectricalToolStripMenuItem.Text = rm.GetString("LBL_New")
        Me.PVPanelToolStripMenuItem.Text = rm.GetString("LBL_PVPanel")
        Me.TurbineToolStripMenuItem.Text = rm.GetString("LBL_Turbine")
        Me.btnRemoveSystem.Text = rm.GetString("LBL_Remove")
        Me.tcPVIrr.Header = rm.GetString("LBL_IrradianceWm2")
        Me.tcPVEff.Header = rm.GetString("LBL_EfficiencyPC")
        Me.tcTurbSpeed.Header = rm.GetString("LBL_WindSpeedMS")
        Me.tcTurbEff.Header = rm.GetString("LBL_EfficiencyPC")

    End Sub

End Class
