' Builds the zone-selection page of the design-day wizard: it reads the building, its zone groups
' and its zones from DesignDayGlobals.theTBD into one TBDItem/GroupItem/ZoneItem model and shows
' that model in two trees. The left tree lists zones not chosen for sizing (building > group >
' zone), and the right tree lists chosen zones (building > zone) with their temperature,
' infiltration, ventilation, size factor and radiant proportion. Dragging between the trees flips
' ZoneItem.Export, moves the tree nodes and stamps dropped zones with the current input-box
' values; btnSet reapplies the box values to selected right-tree zones. A filter box swaps in
' rebuilt flat filtered models, which must be rebuilt after each drop. ValidatePage hands the
' model list to DesignDayGlobals.HeatingDDZones, and Initialise must run first because it fills
' the model, the tree models and each item's node links.
Imports System.IO
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports TasConv
Imports TBD
Imports GALDAVIA

Public Class pnlHDDZoneSetup
    Inherits DesignDayWizard.pnlBase

    ''' <summary>
    ''' Full left-tree model: each building node holds group nodes, which hold zone nodes. Group
    ''' TreeItems are also held in GroupItem.node, so code that removes or re-adds a group node
    ''' edits this model directly.
    ''' </summary>
    Dim zonesModel As New TreeModel
    ''' <summary>
    ''' Right-tree model: its roots are building node2 items, each added only while it has at least
    ''' one exported zone, so ValidatePage can read an empty model as "no zones chosen".
    ''' </summary>
    Dim reportModel As New TreeModel
    ''' <summary>
    ''' Rebuilt from scratch by filterTreeView and shown in the left tree in place of zonesModel
    ''' while the filter text is not empty.
    ''' </summary>
    Dim filteredZonesModel As New TreeModel
    ''' <summary>
    ''' Rebuilt by filterTreeView alongside filteredZonesModel and shown in the right tree only
    ''' while reportModel has a node.
    ''' </summary>
    Dim filteredReportModel As New TreeModel
    ''' <summary>
    ''' List of building items; Initialise adds exactly one, and ValidatePage reads only
    ''' model.First.
    ''' </summary>
    Dim model As New List(Of TBDItem)
    ''' <summary>
    ''' Set by each tree's ItemDrag handler, so each DragOver handler offers a move only when the
    ''' drag started in the other tree.
    ''' </summary>
    Dim dragSource As TreeViewAdv
    ''' <summary>
    ''' Set only at the end of a successful Initialise; later calls then return at once and keep the
    ''' user's choices, while a failed call leaves it False so the next call rebuilds everything.
    ''' </summary>
    Public AlreadySetup As Boolean = False

    Private _m_panelArgs As frmMainPanelArgs

    ''' <summary>
    ''' Sets default inputs and labels, builds the model and both trees from the building data, then
    ''' restores earlier choices from saved XML if present. Returns False when the building has no
    ''' zones or when reading the building or the XML data throws.
    ''' </summary>
    Public Overrides Function Initialise(ByRef panelArgs As frmMainPanelArgs) As Boolean

        If AlreadySetup Then Return True

        _m_panelArgs = panelArgs
        ' The SI value 20 is converted by conv1 into the display unit for the starting zone
        ' temperature; conv1 also supplies the temperature unit text used in the labels and column
        ' header below.
        Dim tempSI As Double = 20
        Dim conv1 As New TasUnit()
        conv1.Init(Nothing, UnitTypes.Temparature)
        conv1.SetSIVal(tempSI)
        ntxtZoneTemperature.Text = conv1.GetDisplayVal()

        ' conv3 is used only for its unit string in the infiltration and ventilation labels and
        ' column headers.
        Dim conv3 As New TasUnit()
        conv3.Init(Nothing, 212)

        ' These defaults go into the boxes without unit conversion; the Leave handlers write the
        ' same literals back when a box is emptied.
        Dim infiltrationStringSI As Double = 0.15
        Dim ventilationStringSI As Double = 1.05

        ntxtInf.Text = infiltrationStringSI.ToString
        ntxtVent.Text = ventilationStringSI.ToString

        lblZoneTemp.Text = FmtStr("pnlHDDZoneSetup_lblZoneTemp", conv1.GetUnitString)
        lblInf.Text = FmtStr("pnlHDDZoneSetup_lblInfiltration", conv3.GetUnitString)
        lblVent.Text = FmtStr("pnlHDDZoneSetup_lblVent", conv3.GetUnitString)

        lblSizeMargin.Text = RM.GetString("pnlHDDZoneSetup_lblSizeMargin")
        lblFilter.Text = RM.GetString("pnlHDDZoneSetup_lblFilter")
        gbxAvailableZones.Text = RM.GetString("pnlHDDZoneSetup_gbxAvailableZones")
        gbxZones.Text = RM.GetString("pnlHDDZoneSetup_gbxZones")
        gbxZoneSelection.Text = RM.GetString("pnlHDDZoneSetup_gbxZoneSelection")
        btnSet.Text = RM.GetString("pnlHDDZoneSetup_btnSet")
        tvwAvailableZones.Columns.Item(0).Header = RM.GetString("pnlHDDZoneSetup_tvwAvailableZonesCol0")
        tvwSizedZones.Columns.Item(0).Header = RM.GetString("pnlHDDZoneSetup_tvwSizedZonesCol0")
        tvwSizedZones.Columns.Item(1).Header = FmtStr("pnlHDDZoneSetup_tvwSizedZonesCol1", conv1.GetUnitString)
        tvwSizedZones.Columns.Item(2).Header = FmtStr("pnlHDDZoneSetup_tvwSizedZonesCol2", conv3.GetUnitString)
        tvwSizedZones.Columns.Item(3).Header = FmtStr("pnlHDDZoneSetup_tvwSizedZonesCol3", conv3.GetUnitString)
        tvwSizedZones.Columns.Item(4).Header = RM.GetString("pnlHDDZoneSetup_tvwSizedZonesCol4")
        tvwSizedZones.Columns.Item(5).Header = RM.GetString("pnlHDDZoneSetup_tvwSizedZonesCol5")
        lblEmitterType.Text = RM.GetString("pnlHDDZoneSetup_lblEmitterType")
        lblRadiantProportion.Text = RM.GetString("pnlHDDZoneSetup_lblRadiantProportion")
        ' Item order fixes each emitter index: EmitterTypeStringFinder, EmitterTypeIndexFinder and
        ' CmbEmitterType_SelectedIndexChanged all rely on it, with index 8 as the user-defined
        ' entry.
        CmbEmitterType.Items.Clear()
        CmbEmitterType.Items.Add(RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0"))
        CmbEmitterType.Items.Add(RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p1"))
        CmbEmitterType.Items.Add(RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p2"))
        CmbEmitterType.Items.Add(RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p3"))
        CmbEmitterType.Items.Add(RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p5"))
        CmbEmitterType.Items.Add(RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p67"))
        CmbEmitterType.Items.Add(RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p9"))
        CmbEmitterType.Items.Add(RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p6"))
        CmbEmitterType.Items.Add(RM.GetString("pnlHDDZoneSetup_EmitterTypRadUser"))
        PopulateZoneSelectionToolStripMenuItem.Text = RM.GetString("pnlHDDZoneSetup_PopulateZoneSelectionToolStripMenuItem")

        ' The index change fires CmbEmitterType_SelectedIndexChanged, which locks the radiant
        ' proportion box and writes 0 into it.
        CmbEmitterType.SelectedIndex = 0

        ntxtInf.AllowDecimalSeperator = True
        ntxtRadiantProportion.AllowDecimalSeperator = True
        ntxtSizeMargin.AllowDecimalSeperator = True
        ntxtVent.AllowDecimalSeperator = True
        ntxtZoneTemperature.AllowDecimalSeperator = True
        ntxtZoneTemperature.AllowNegativeSign = True


        Try
            ' Cleared first so an earlier failed call does not leave duplicate buildings or nodes
            ' behind.
            model.Clear()
            zonesModel.Nodes.Clear()
            reportModel.Nodes.Clear()
            Dim buildingItem As New TBDItem
            buildingItem.name = DesignDayGlobals.theTBD.Building.name
            model.Add(buildingItem)
            Dim i As Integer = 0
            ' GetZoneGroup is walked from index 0 until it returns Nothing.
            While (Not DesignDayGlobals.theTBD.Building.GetZoneGroup(i) Is Nothing)
                Dim zG As ZoneGroup = DesignDayGlobals.theTBD.Building.GetZoneGroup(i)
                Dim zG2 As GroupItem
                ' Groups are keyed by name, so two zone groups with the same name are merged into
                ' one GroupItem.
                If buildingItem.groups.ContainsKey(zG.name) Then
                    zG2 = buildingItem.groups(zG.name)
                Else
                    zG2 = New GroupItem
                    zG2.name = zG.name
                    zG2.tbd = buildingItem
                    buildingItem.groups.Add(zG.name, zG2)
                End If

                Dim j As Integer = 0
                While Not zG.GetZone(j) Is Nothing
                    Dim z As TBD.zone = zG.GetZone(j)
                    ' Zones whose external value is -1 are skipped here and never reach the model
                    ' through a group.
                    If z.external = -1 Then
                        j = j + 1
                        Continue While
                    End If
                    Dim z2 As ZoneItem
                    ' Zones are keyed by GUID, so a zone in several groups becomes one shared
                    ' ZoneItem that lists every group in its groups dictionary and appears under
                    ' each group node.
                    If buildingItem.zones.ContainsKey(z.GUID) Then
                        z2 = buildingItem.zones(z.GUID)
                    Else
                        z2 = New ZoneItem
                        z2.name = z.name
                        z2.guid = z.GUID
                        z2.tbd = buildingItem
                        ' CBool turns any non-zero output value into True; ValidatePage warns
                        ' about exported zones where this is False.
                        z2.isExportedToTSD = CBool(z.output)
                        buildingItem.zones.Add(z2.guid, z2)
                    End If
                    If Not z2.groups.ContainsKey(zG2.name) Then z2.groups.Add(zG2.name, zG2)
                    If Not zG2.zones.ContainsKey(z2.guid) Then zG2.zones.Add(z2.guid, z2)
                    j = j + 1
                End While

                i += 1
            End While

            ' Catch-all group for zones that belong to no zone group; it is kept only if it gets
            ' at least one zone.
            Dim zG1 As New GroupItem
            zG1.name = "<No Zone Group>"
            zG1.tbd = buildingItem

            i = 0
            While Not DesignDayGlobals.theTBD.Building.GetZone(i) Is Nothing
                Dim z As TBD.zone = DesignDayGlobals.theTBD.Building.GetZone(i)

                Dim z1 As ZoneItem = Nothing
                ' Second pass over every building zone: only zones not yet added and with external
                ' equal to 0 go into the catch-all group. Both conditions are evaluated because
                ' And does not short-circuit.
                If Not buildingItem.zones.ContainsKey(z.GUID) And z.external = 0 Then
                    z1 = New ZoneItem
                    z1.name = z.name
                    z1.guid = z.GUID
                    z1.tbd = buildingItem
                    z1.isExportedToTSD = CBool(z.output)
                    buildingItem.zones.Add(z1.guid, z1)
                    z1.groups.Add(zG1.name, zG1)
                    zG1.zones.Add(z1.guid, z1)
                End If
                i = i + 1
            End While

            ' i now counts every building zone, including skipped ones; zero zones returns False
            ' without a message and without assigning either tree model.
            If i = 0 Then
                Return False
            End If

            If zG1.zones.Count > 0 Then
                buildingItem.groups.Add(zG1.name, zG1)
            End If

            ' Each building gets two TreeItems: node becomes the left-tree root holding groups,
            ' while node2 starts empty and joins reportModel only when a zone is moved into it.
            For Each tb As TBDItem In model
                Dim sourceItem As New TreeItem(tb.name, imgs.Images("tbddoc"), tb)
                Dim copyItem As New TreeItem(tb.name, imgs.Images("tbddoc"), tb)
                tb.node = sourceItem
                tb.node2 = copyItem
                zonesModel.Nodes.Add(sourceItem)

                For Each g As GroupItem In tb.groups.Values
                    Dim sourceItem2 As New TreeItem(g.name, imgs.Images("zonegroup"), g)
                    g.node = sourceItem2
                    sourceItem.Nodes.Add(sourceItem2)
                    ' A zone in two groups gets two separate TreeItems here, one under each group
                    ' node.
                    For Each z As ZoneItem In g.zones.Values
                        Dim sourceItem3 As New TreeItem(z.name, imgs.Images("zone"), z)
                        sourceItem2.Nodes.Add(sourceItem3)
                    Next
                Next
            Next

            tvwAvailableZones.Model = zonesModel
            tvwSizedZones.Model = reportModel
        Catch
            ' Any exception while reading the building data ends setup with this message.
            MessageBox.Show(RM.GetString("pnlHDDZoneSetup_ZoneImportError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        'Try to use the XML report information if two conditions are met.
        'One, XML exists i.e. user decided not to proceed with tasks from existing XML file.
        'Two, the data being used from the XML file was from a heating design day.
        Try
            ' Earlier per-zone values are restored only when saved XML data exists and it was
            ' saved with CreateHDD set.
            If DesignDayGlobals.XMLExists = True AndAlso DesignDayGlobals.savedDataFromXML.CreateHDD = True Then

                ' Keyed by GUID; a duplicate GUID in the saved data makes Add throw, which the
                ' Catch below turns into a False result.
                Dim xmlHDDZones As New Dictionary(Of String, ZoneItem)

                For Each thisObj As ZoneItem In DesignDayGlobals.savedDataFromXML.HDDData.xmlHDDZoneData
                    xmlHDDZones.Add(thisObj.guid, thisObj)
                Next

                Dim itemsAlreadyFound As New List(Of ZoneItem)

                ' A zone shown under several groups is met once per group node, so
                ' itemsAlreadyFound stops it from being restored and moved twice.
                For Each n As TreeNodeAdv In tvwAvailableZones.AllNodes
                    Dim thisM As ModelItem = CType(n.Tag, TreeItem).ModelItem
                    If thisM.Type = ModelItemType.Zone Then
                        Dim thisZ As ZoneItem = CType(thisM, ZoneItem)
                        If xmlHDDZones.ContainsKey(thisZ.guid) And Not itemsAlreadyFound.Contains(thisZ) Then
                            thisZ.Export = True
                            ' The saved temperature is converted from SI into display units
                            ' through conv1; the other saved values are copied as they are.
                            conv1.SetSIVal(xmlHDDZones(thisZ.guid).ZoneTemp)
                            thisZ.ZoneTemp = conv1.GetDisplayVal()
                            thisZ.Infiltration = xmlHDDZones(thisZ.guid).Infiltration
                            thisZ.Ventilation = xmlHDDZones(thisZ.guid).Ventilation
                            thisZ.SizeFactor = xmlHDDZones(thisZ.guid).SizeFactor
                            thisZ.RadiantProportion = xmlHDDZones(thisZ.guid).RadiantProportion
                            thisZ.EmitterType = xmlHDDZones(thisZ.guid).EmitterType
                            ' Saved data older than 1.1 leaves comboBoxInteger at -99, which makes
                            ' PopulateZoneSelectionToolStripMenuItem_Click look the emitter index
                            ' up from the EmitterType text.
                            If DesignDayGlobals.savedDataFromXML.VersionNumber >= 1.1 Then
                                thisZ.comboBoxInteger = xmlHDDZones(thisZ.guid).comboBoxInteger
                            End If
                            itemsAlreadyFound.Add(thisZ)
                        End If
                    End If
                Next

                'Take all the zones that are going to be sized and remove them from any groups they may already be in. The group in the left pane will
                'be deleted if a group is completely empty.
                For Each thisItem As ZoneItem In itemsAlreadyFound
                    Dim thisZ3 As ZoneItem = thisItem
                    For Each zoneGroup As GroupItem In thisZ3.groups.Values
                        Dim thisGroup As TreeItem = zoneGroup.node
                        ' Walks backwards and stops at the first match, since a group holds each
                        ' zone at most once because its zones are keyed by GUID.
                        For i As Integer = thisGroup.Nodes.Count - 1 To 0 Step -1
                            Dim thisNode As TreeItem = CType(thisGroup.Nodes(i), TreeItem)
                            If thisNode.ModelItem Is thisZ3 Then
                                thisGroup.Nodes.Remove(thisNode)
                                Exit For
                            End If
                        Next
                        ' An emptied group node is detached from its building node, but
                        ' GroupItem.node still holds it, so tvwAvailableZones_DragDrop can
                        ' re-attach it later.
                        If thisGroup.Nodes.Count = 0 Then
                            thisGroup.Parent.Nodes.Remove(thisGroup)
                        End If
                    Next
                    ' The right tree gets a fresh TreeItem under the building's node2, and node2
                    ' is added to reportModel only once.
                    Dim copyItem As New TreeItem(thisZ3.name, imgs.Images("zone"), thisZ3)
                    thisZ3.tbd.node2.Nodes.Add(copyItem)
                    If Not reportModel.Nodes.Contains(thisZ3.tbd.node2) Then
                        reportModel.Nodes.Add(thisZ3.tbd.node2)
                    End If

                Next
            End If
        Catch ex As Exception
            MessageBox.Show(RM.GetString("pnlHDDZoneSetup_XMLReadError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try


        ' Expands only the first node found at Level 1 and stops.
        For Each n As TreeNodeAdv In tvwAvailableZones.AllNodes
            If n.Level = 1 Then
                n.IsExpanded = True
                Exit For
            End If
        Next

        tvwSizedZones.ExpandAll()


        AlreadySetup = True
        Return True
    End Function
    ''' <summary>
    ''' Fails when no zone has been chosen for sizing, because a building node2 is removed from
    ''' reportModel when its last zone leaves. Then, if any chosen zone has isExportedToTSD False,
    ''' the user is asked to confirm, and answering No keeps the page. On success the whole model,
    ''' including zones with Export False, is stored in DesignDayGlobals.HeatingDDZones.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        If reportModel.Nodes.Count = 0 Then
            MessageBox.Show(RM.GetString("pnlHDDZoneSetup_NoZones"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        'Here, loop through the zones that are going to be exported and if then check if they are also going to be exported to the TSD file.
        'Since the default setting is uncheck the export box
        Dim allowExport As Boolean = True
        ' Only the first building is checked, which matches Initialise building exactly one.
        For Each z As KeyValuePair(Of String, ZoneItem) In model.First.zones
            If z.Value.Export = True Then
                If z.Value.isExportedToTSD = False Then
                    allowExport = False
                    Exit For
                End If
            End If
        Next

        If allowExport = False Then
            If MessageBox.Show(RM.GetString("Warning_ZoneOutputUnchecked"), RM.GetString("Warning"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                Return False
            End If
        End If


        DesignDayGlobals.HeatingDDZones = model
        Return True
    End Function

    ''' <summary>
    ''' Applies the current box values to every selected right-tree zone, skipping building nodes.
    ''' The text is parsed with CDbl and CSng using the current culture, and the emitter index is
    ''' stored both as its resource text and as the raw index.
    ''' </summary>
    Private Sub btnSet_Click(sender As Object, e As EventArgs) Handles btnSet.Click
        For Each n As TreeNodeAdv In tvwSizedZones.SelectedNodes
            Dim thisItem As TreeItem = CType(n.Tag, TreeItem)
            If thisItem.ModelItem.Type = ModelItemType.Zone Then
                Dim z As ZoneItem = CType(thisItem.ModelItem, ZoneItem)
                z.ZoneTemp = CDbl(ntxtZoneTemperature.Text)
                z.Ventilation = CDbl(ntxtVent.Text)
                z.Infiltration = CDbl(ntxtInf.Text)
                z.SizeFactor = CSng(ntxtSizeMargin.Text)
                z.RadiantProportion = CDbl(ntxtRadiantProportion.Text)
                z.EmitterType = EmitterTypeStringFinder(CmbEmitterType.SelectedIndex)
                z.comboBoxInteger = CmbEmitterType.SelectedIndex
            End If
        Next
        ' Redraws the right tree after the zone values change.
        tvwSizedZones.Refresh()
    End Sub

    ''' <summary>
    ''' Moves zones back from the right tree to the left. A selected building node with no filter
    ''' collects every zone of that building, and the Export check below then skips the ones not
    ''' being sized. With a filter, only the zones shown under that building node are collected. The
    ''' right tree has no group nodes, so no group case is needed.
    ''' </summary>
    Private Sub tvwAvailableZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvwAvailableZones.DragDrop
        'List of zones
        Dim itemsAlreadyFound As New List(Of ZoneItem)
        For Each n As TreeNodeAdv In tvwSizedZones.SelectedNodes
            Dim thisM As ModelItem = CType(n.Tag, TreeItem).ModelItem
            Select Case thisM.Type
                Case ModelItemType.TBD
                    If txtFilter.Text = "" Then
                        Dim thisTBD As TBDItem = CType(thisM, TBDItem)
                        For Each thisZone As ZoneItem In thisTBD.zones.Values
                            If Not itemsAlreadyFound.Contains(thisZone) Then
                                itemsAlreadyFound.Add(thisZone)
                            End If
                        Next
                    Else
                        For Each thisNode As TreeNodeAdv In n.Children
                            Dim thisZ As ZoneItem = CType(CType(thisNode.Tag, TreeItem).ModelItem, ZoneItem)
                            If Not itemsAlreadyFound.Contains(thisZ) Then
                                itemsAlreadyFound.Add(thisZ)
                            End If
                        Next
                    End If
                Case ModelItemType.Zone
                    Dim thisZone As ZoneItem = CType(thisM, ZoneItem)
                    If Not itemsAlreadyFound.Contains(thisZone) Then
                        itemsAlreadyFound.Add(thisZone)
                    End If
            End Select
        Next

        For Each thisItem As ZoneItem In itemsAlreadyFound
            Dim thisZ3 As ZoneItem = thisItem
            ' Only zones currently chosen for sizing are moved, so dropping an unchosen zone
            ' changes nothing.
            If thisZ3.Export = True Then
                ' Each of the zone's groups gets its group node re-attached to the building node
                ' if it had been emptied and detached, then a new zone node; a re-attached group
                ' is appended after the building's other group nodes.
                For Each zoneGroup As GroupItem In thisZ3.groups.Values
                    Dim thisGroup As TreeItem = zoneGroup.node
                    If Not thisZ3.tbd.node.Nodes.Contains(thisGroup) Then
                        thisZ3.tbd.node.Nodes.Add(thisGroup)
                    End If
                    Dim copyItem = New TreeItem(thisZ3.name, imgs.Images("zone"), thisZ3)
                    thisGroup.Nodes.Add(copyItem)
                Next

                Dim copyitem2 As TreeItem = Nothing
                ' Finds the zone's right-tree node by reference to the same ZoneItem.
                For Each m As TreeItem In thisZ3.tbd.node2.Nodes
                    If m.ModelItem Is thisZ3 Then
                        copyitem2 = m
                        Exit For
                    End If
                Next

                thisZ3.tbd.node2.Nodes.Remove(copyitem2)
                thisZ3.Export = False

                ' Removes the building from reportModel once its last zone leaves, which is what
                ' ValidatePage tests.
                If thisZ3.tbd.node2.Nodes.Count = 0 Then
                    reportModel.Nodes.Remove(thisZ3.tbd.node2)
                End If
            End If
        Next

        ' The edits above went to the main models, so while a filter is active the filtered models
        ' must be rebuilt to show them.
        If txtFilter.Text <> "" Then
            filterTreeView(filterUsingString(txtFilter.Text))
        End If

    End Sub

    ''' <summary>
    ''' Offers Move only for drags that started in the right tree.
    ''' </summary>
    Private Sub tvwAvailableZones_DragOver(sender As Object, e As DragEventArgs) Handles tvwAvailableZones.DragOver
        If dragSource Is tvwSizedZones Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' Records the source tree before starting the drag, so the DragOver handlers can tell which
    ''' tree the drag started from.
    ''' </summary>
    Private Sub tvwAvailableZones_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwAvailableZones.ItemDrag
        dragSource = tvwAvailableZones
        tvwAvailableZones.DoDragDropSelectedNodes(DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Moves zones into the right tree and stamps them with the current box values. A building node
    ''' collects all its zones (or its shown children while filtering), and a group node collects
    ''' all its zones, including any hidden by the filter.
    ''' </summary>
    Private Sub tvwSizedZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvwSizedZones.DragDrop
        'List of zones
        Dim itemsAlreadyFound As New List(Of ZoneItem)
        For Each n As TreeNodeAdv In tvwAvailableZones.SelectedNodes
            Dim thisM As ModelItem = CType(n.Tag, TreeItem).ModelItem
            Select Case thisM.Type
                Case ModelItemType.TBD
                    'If the filter text is blank
                    If txtFilter.Text = "" Then
                        Dim thisTBD As TBDItem = CType(thisM, TBDItem)
                        For Each thisZone As ZoneItem In thisTBD.zones.Values
                            If Not itemsAlreadyFound.Contains(thisZone) Then
                                itemsAlreadyFound.Add(thisZone)
                            End If
                        Next
                    Else
                        For Each thisNode As TreeNodeAdv In n.Children
                            Dim thisZ As ZoneItem = CType(CType(thisNode.Tag, TreeItem).ModelItem, ZoneItem)
                            If Not itemsAlreadyFound.Contains(thisZ) Then
                                itemsAlreadyFound.Add(thisZ)
                            End If
                        Next
                    End If


                Case ModelItemType.Group
                    Dim thisGroup As GroupItem = CType(thisM, GroupItem)
                    For Each thisZone As ZoneItem In thisGroup.zones.Values
                        If Not itemsAlreadyFound.Contains(thisZone) Then
                            itemsAlreadyFound.Add(thisZone)
                        End If
                    Next

                Case ModelItemType.Zone
                    Dim thisZone As ZoneItem = CType(thisM, ZoneItem)
                    If Not itemsAlreadyFound.Contains(thisZone) Then
                        itemsAlreadyFound.Add(thisZone)
                    End If
            End Select
        Next

        For Each thisItem As ZoneItem In itemsAlreadyFound
            Dim thisZ3 As ZoneItem = thisItem
            ' Zones already chosen are skipped, so dropping them again does not overwrite their
            ' values.
            If thisZ3.Export = False Then
                ' The zone's node is removed from every group it belongs to, and any group left
                ' empty is detached from the building node.
                For Each zoneGroup As GroupItem In thisZ3.groups.Values
                    Dim thisGroup As TreeItem = zoneGroup.node
                    For i = thisGroup.Nodes.Count - 1 To 0 Step -1
                        Dim thisNode As TreeItem = CType(thisGroup.Nodes(i), TreeItem)
                        If thisNode.ModelItem Is thisZ3 Then
                            thisGroup.Nodes.Remove(thisNode)
                            Exit For
                        End If
                    Next
                    If thisGroup.Nodes.Count = 0 Then
                        thisGroup.Parent.Nodes.Remove(thisGroup)
                    End If
                Next
                Dim copyItem = New TreeItem(thisZ3.name, imgs.Images("zone"), thisZ3)
                thisZ3.tbd.node2.Nodes.Add(copyItem)
                thisZ3.Export = True

                ' With the starting defaults this gives the converted 20 temperature, infiltration
                ' 0.15, ventilation 1.05, emitter index 0 and radiant proportion 0, the value
                ' written by the index-change handler.
                thisZ3.ZoneTemp = CDbl(ntxtZoneTemperature.Text)
                thisZ3.Infiltration = CDbl(ntxtInf.Text)
                thisZ3.Ventilation = CDbl(ntxtVent.Text)
                thisZ3.SizeFactor = CSng(ntxtSizeMargin.Text)
                thisZ3.RadiantProportion = CDbl(ntxtRadiantProportion.Text)
                thisZ3.EmitterType = EmitterTypeStringFinder(CmbEmitterType.SelectedIndex)
                thisZ3.comboBoxInteger = CmbEmitterType.SelectedIndex

                ' The building's node2 joins reportModel on the first zone added to it.
                If Not reportModel.Nodes.Contains(thisZ3.tbd.node2) Then
                    reportModel.Nodes.Add(thisZ3.tbd.node2)
                End If
            End If
        Next

        If txtFilter.Text <> "" Then
            filterTreeView(filterUsingString(txtFilter.Text))
        End If

        tvwSizedZones.ExpandAll()

    End Sub

    ''' <summary>
    ''' Offers Move only for drags that started in the left tree.
    ''' </summary>
    Private Sub tvwSizedZones_DragOver(sender As Object, e As DragEventArgs) Handles tvwSizedZones.DragOver
        If dragSource Is tvwAvailableZones Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' Records the right tree as the drag source before starting the drag.
    ''' </summary>
    Private Sub tvwSizedZones_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwSizedZones.ItemDrag
        dragSource = tvwSizedZones
        tvwSizedZones.DoDragDropSelectedNodes(DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Empty text puts the main models back and expands both trees; any other text rebuilds and
    ''' shows the filtered models.
    ''' </summary>
    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        If txtFilter.Text = "" Then
            tvwAvailableZones.Model = zonesModel
            tvwSizedZones.Model = reportModel
            tvwSizedZones.ExpandAll()
            For Each n As TreeNodeAdv In tvwAvailableZones.AllNodes
                If n.Level = 1 Then
                    n.IsExpanded = True
                End If
            Next
            Return
        End If
        filterTreeView(filterUsingString(txtFilter.Text))
    End Sub


    ''' <summary>
    ''' Matching is a case-insensitive substring search, because Regex.Escape makes every character
    ''' literal: "a.b" matches "Room A.B1" but not "axb". Each zone is tested once, since zones are
    ''' keyed by GUID.
    ''' </summary>
    Function filterUsingString(ByVal str As String) As Collection

        Dim filterString As String = str
        Dim foundZoneNodes As New Collection
        For Each thisTBD As TBDItem In model
            For Each zo As ZoneItem In thisTBD.zones.Values
                ' Incase of a special character
                Dim escapedFilterString As New System.Text.RegularExpressions.Regex(
System.Text.RegularExpressions.Regex.Escape(filterString), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                If escapedFilterString.IsMatch(zo.name) Then
                    foundZoneNodes.Add(zo)
                End If
            Next
        Next

        Return foundZoneNodes
    End Function

    ''' <summary>
    ''' Rebuilds both filtered models as flat building &gt; zone trees without group nodes. Chosen
    ''' zones go to the right model and the others to the left, and each building node is added even
    ''' when no zone matches. Nodes are new TreeItems that point at the same model items, so drops
    ''' made while filtering still change the real zones.
    ''' </summary>
    Sub filterTreeView(ByVal foundZoneNodes As Collection)

        filteredReportModel.Nodes.Clear()
        filteredZonesModel.Nodes.Clear()
        'For all the TBD's within the model
        For Each tb As TBDItem In model
            Dim importedNode As New TreeItem(tb.name, imgs.Images("TBDDoc"), tb)
            Dim filteredNode1 As New TreeItem(tb.name, imgs.Images("TBDDoc"), tb)

            For Each z As ZoneItem In foundZoneNodes
                Dim zoneName As New TreeItem(z.name, imgs.Images("Zone"), z)
                ' A zone is listed only under the building item it belongs to.
                If z.tbd Is tb Then
                    If z.Export = True Then
                        filteredNode1.Nodes.Add(zoneName)
                    Else
                        importedNode.Nodes.Add(zoneName)
                    End If
                End If
            Next

            filteredReportModel.Nodes.Add(filteredNode1)
            filteredZonesModel.Nodes.Add(importedNode)
        Next

        tvwAvailableZones.Model = filteredZonesModel
        ' The right tree is switched to the filtered model only when reportModel has a node;
        ' otherwise it keeps the model it already shows.
        If reportModel.Nodes.Count > 0 Then
            tvwSizedZones.Model = filteredReportModel
        End If
        tvwAvailableZones.ExpandAll()
        tvwSizedZones.ExpandAll()

    End Sub

    ''' <summary>
    ''' Maps a combo index to the emitter text, in the same order the items were added. Any other
    ''' index, such as -1 when nothing is selected, shows an error and returns an empty string.
    ''' </summary>
    Private Function EmitterTypeStringFinder(ByVal int As Integer) As String

        Select Case int
            Case 0
                Return RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0")
            Case 1
                Return RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p1")
            Case 2
                Return RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p2")
            Case 3
                Return RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p3")
            Case 4
                Return RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p5")
            Case 5
                Return RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p67")
            Case 6
                Return RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p9")
            Case 7
                Return RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p6")
            Case 8
                Return RM.GetString("pnlHDDZoneSetup_EmitterTypRadUser")
            Case Else
                MessageBox.Show(RM.GetString("pnlHDDZoneSetup_ErrorEmitterType"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Reverses EmitterTypeStringFinder by comparing against the current resource texts. Text that
    ''' matches none of them, including an empty string, gives 8, the user-defined entry.
    ''' </summary>
    Private Function EmitterTypeIndexFinder(ByVal _string As String) As Integer

        Select Case _string
            Case RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0")
                Return 0
            Case RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p1")
                Return 1
            Case RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p2")
                Return 2
            Case RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p3")
                Return 3
            Case RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p5")
                Return 4
            Case RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p67")
                Return 5
            Case RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p9")
                Return 6
            Case RM.GetString("pnlHDDZoneSetup_EmitterTypeRad0p6")
                Return 7
            Case RM.GetString("pnlHDDZoneSetup_EmitterTypRadUser")
                Return 8
            Case Else
                Return 8
        End Select

    End Function

    ''' <summary>
    ''' Index 8 unlocks the radiant proportion box and leaves its text alone; indices 0 to 7 lock it
    ''' and write a fixed proportion, for example index 5 writes 0.67 and index 7 writes 0.6. Any
    ''' other index shows an error and returns with the box locked and its text unchanged.
    ''' </summary>
    Private Sub CmbEmitterType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbEmitterType.SelectedIndexChanged
        If CmbEmitterType.SelectedIndex = 8 Then
            ntxtRadiantProportion.ReadOnly = False
        Else : ntxtRadiantProportion.ReadOnly = True

            Dim radProp As Double

            Select Case CmbEmitterType.SelectedIndex
                Case 0 : radProp = 0
                Case 1 : radProp = 0.1
                Case 2 : radProp = 0.2
                Case 3 : radProp = 0.3
                Case 4 : radProp = 0.5
                Case 5 : radProp = 0.67
                Case 6 : radProp = 0.9
                Case 7 : radProp = 0.6
                Case Else
                    MessageBox.Show(RM.GetString("ErrorEmitterType"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
            End Select
            ntxtRadiantProportion.Text = radProp.ToString
        End If

    End Sub


    ''' <summary>
    ''' Checks the zone temperature against limits of -50 and 150 in SI units, converted to display
    ''' units. Empty text, or a value outside the limits after a message naming them, is replaced by
    ''' the value tempZone shows right after Init. If the display unit is the SI one, entering 200
    ''' shows the message and resets the box.
    ''' </summary>
    Private Sub ntxtZoneTemperature_Leave(sender As Object, e As EventArgs) Handles ntxtZoneTemperature.Leave
        Dim minimum, maximum As Double
        Dim tempZone As TasUnit

        tempZone = New TasUnit()
        tempZone.Init(20, UnitTypes.Temparature)
        Dim tempZoneDefault As Double = tempZone.GetDisplayVal
        tempZone.SetSIVal(-50)
        minimum = tempZone.GetDisplayVal
        tempZone.SetSIVal(150)
        maximum = tempZone.GetDisplayVal

        If ntxtZoneTemperature.Text = "" Then
            ntxtZoneTemperature.Text = CStr(tempZoneDefault)
        End If

        Dim check As Double = CDbl(ntxtZoneTemperature.Text)

        If check > maximum Or check < minimum Then
            MessageBox.Show(RM.GetString("pnlHDDZoneSetup_ErrorZoneTempLimits") & " " & CStr(minimum) & tempZone.GetUnitString & " " & RM.GetString("pnlHDDZoneSetup_ErrorAnd") & " " & CStr(maximum) & tempZone.GetUnitString & ".", RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ntxtZoneTemperature.Text = CStr(tempZoneDefault)
        End If
    End Sub

    ''' <summary>
    ''' The proportion must lie from 0 to 1 inclusive; empty text, or 1.2 after an error message,
    ''' becomes 0.1.
    ''' </summary>
    Private Sub ntxtRadiantProportion_Leave(sender As Object, e As EventArgs) Handles ntxtRadiantProportion.Leave
        If ntxtRadiantProportion.Text = "" Then
            ntxtRadiantProportion.Text = "0.1"
        End If
        Dim check As Double = CDbl(ntxtRadiantProportion.Text)
        If check < 0 Or check > 1 Then
            MessageBox.Show(RM.GetString("pnlHDDZoneSetup_ErrorTxtRadPropBounds"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ntxtRadiantProportion.Text = "0.1"
        End If
    End Sub

    ''' <summary>
    ''' An emptied box gets the same 0.15 default that Initialise writes.
    ''' </summary>
    Private Sub ntxtInf_Leave(sender As Object, e As EventArgs) Handles ntxtInf.Leave
        If ntxtInf.Text = "" Then
            ntxtInf.Text = "0.15"
        End If
    End Sub


    ''' <summary>
    ''' An emptied box gets the same 1.05 default that Initialise writes.
    ''' </summary>
    Private Sub ntxtVent_Leave(sender As Object, e As EventArgs) Handles ntxtVent.Leave
        If ntxtVent.Text = "" Then
            ntxtVent.Text = "1.05"
        End If
    End Sub

    ''' <summary>
    ''' An emptied size margin becomes 1.
    ''' </summary>
    Private Sub ntxtSizeMargin_Leave(sender As Object, e As EventArgs) Handles ntxtSizeMargin.Leave
        If ntxtSizeMargin.Text = "" Then
            ntxtSizeMargin.Text = "1"
        End If
    End Sub

    ''' <summary>
    ''' The context menu opens only on a right-click and only when exactly one right-tree node is
    ''' selected.
    ''' </summary>
    Private Sub tvwSizedZones_MouseClick(sender As Object, e As MouseEventArgs) Handles tvwSizedZones.MouseClick
        If e.Button = MouseButtons.Right Then
            If tvwSizedZones.SelectedNodes.Count = 1 Then
                mnuSetZoneSelection.Show(tvwSizedZones, e.X, e.Y)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the selected right-tree zone's stored values back into the input boxes, so they can
    ''' be edited and reapplied with btnSet. A building node gets a warning instead.
    ''' </summary>
    Private Sub PopulateZoneSelectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PopulateZoneSelectionToolStripMenuItem.Click
        Dim thisItem As TreeItem = CType(tvwSizedZones.SelectedNode.Tag, TreeItem)

        Select Case thisItem.ModelItem.Type
            Case ModelItemType.TBD
                MessageBox.Show(RM.GetString("pnlHDDZoneSetup_SelectAZoneNode"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Case ModelItemType.Zone
                Dim z As ZoneItem = CType(thisItem.ModelItem, ZoneItem)

                ntxtInf.Text = z.Infiltration.ToString
                ntxtVent.Text = z.Ventilation.ToString
                ntxtZoneTemperature.Text = CStr(z.ZoneTemp)
                ntxtSizeMargin.Text = CStr(z.SizeFactor)

                Dim index As Integer
                ' -99 is ZoneItem's initial value, meaning no index was stored, so the index is
                ' looked up from the EmitterType text.
                If z.comboBoxInteger = -99 Then

                    index = EmitterTypeIndexFinder(z.EmitterType)

                Else : index = z.comboBoxInteger

                End If

                'The comboBoxEmitterType.SelectedIndex is not set when an XML File has been
                'imported, so now call this method after the Designer has been initialized.
                CmbEmitterType.SelectedIndex = index

                ' Setting the index fired the handler, which writes a fixed proportion for 0 to 7
                ' but leaves the text alone for 8, so only the user-defined case needs the stored
                ' value written here.
                If index = 8 Then ntxtRadiantProportion.Text = z.RadiantProportion.ToString

        End Select

    End Sub

    ''' <summary>
    ''' Tree node used in both trees; ModelItem links each node back to its building, group or zone,
    ''' and every handler reaches the data through it.
    ''' </summary>
    Public Class TreeItem
        Inherits Node

        Public ModelItem As ModelItem

        Sub New()
            MyBase.New()
        End Sub

        Sub New(name As String, img As Image, item As ModelItem)
            MyBase.New()
            Text = name
            Image = img
            ModelItem = item
        End Sub

        ''' <summary>
        ''' Each property returns the zone value as text via ToString, and an empty string for
        ''' building or group nodes or when no ModelItem is attached.
        ''' </summary>
        Public ReadOnly Property Temp As String
            Get
                If ModelItem Is Nothing Then Return ""
                If ModelItem.Type = ModelItemType.Zone Then
                    Return (CType(ModelItem, ZoneItem).ZoneTemp).ToString
                Else
                    Return ""
                End If
            End Get

        End Property

        Public ReadOnly Property Inf As String
            Get
                If ModelItem Is Nothing Then Return ""
                If ModelItem.Type = ModelItemType.Zone Then
                    Return (CType(ModelItem, ZoneItem).Infiltration).ToString
                Else
                    Return ""
                End If
            End Get

        End Property


        Public ReadOnly Property Vent As String
            Get
                If ModelItem Is Nothing Then Return ""
                If ModelItem.Type = ModelItemType.Zone Then
                    Return (CType(ModelItem, ZoneItem).Ventilation).ToString
                Else
                    Return ""
                End If
            End Get

        End Property


        Public ReadOnly Property SizeFactor As String
            Get
                If ModelItem Is Nothing Then Return ""
                If ModelItem.Type = ModelItemType.Zone Then
                    Return (CType(ModelItem, ZoneItem).SizeFactor).ToString
                Else
                    Return ""
                End If
            End Get

        End Property

        Public ReadOnly Property RadProp As String
            Get
                If ModelItem Is Nothing Then Return ""
                If ModelItem.Type = ModelItemType.Zone Then
                    Return (CType(ModelItem, ZoneItem).RadiantProportion).ToString
                Else
                    Return ""
                End If
            End Get

        End Property
    End Class

    ''' <summary>
    ''' Base of the three model kinds; code switches on Type and then casts to the matching
    ''' subclass, so each subclass must override Type.
    ''' </summary>
    Public Class ModelItem
        Public name As String
        Public Overridable ReadOnly Property Type() As ModelItemType
            Get
                Return ModelItemType.TBD
            End Get
        End Property

    End Class

    ''' <summary>
    ''' node is the left-tree root holding group nodes; node2 is the right-tree root holding chosen
    ''' zones. Groups are keyed by name and zones by GUID.
    ''' </summary>
    Public Class TBDItem
        Inherits ModelItem

        Public node As TreeItem
        Public node2 As TreeItem 'Copy of node
        Public groups As New Dictionary(Of String, GroupItem)
        Public zones As New Dictionary(Of String, ZoneItem)

        Public Overrides ReadOnly Property Type() As ModelItemType
            Get
                Return ModelItemType.TBD
            End Get
        End Property
    End Class

    ''' <summary>
    ''' node stays set even after the group node is detached from the tree, so it can be re-attached
    ''' when a zone returns.
    ''' </summary>
    Public Class GroupItem
        Inherits ModelItem
        Public node As TreeItem
        Public tbd As TBDItem
        Public zones As New Dictionary(Of String, ZoneItem)

        Public Overrides ReadOnly Property Type() As ModelItemType
            Get
                Return ModelItemType.Group
            End Get
        End Property
    End Class
    ''' <summary>
    ''' The XmlElement fields are serialized; the tbd and groups back-references and isExportedToTSD
    ''' carry XmlIgnore and are left out.
    ''' </summary>
    Public Class ZoneItem
        Inherits ModelItem
        <Xml.Serialization.XmlElement("guid")> _
        Public guid As String

        <Xml.Serialization.XmlIgnore()> _
        Public tbd As TBDItem

        <Xml.Serialization.XmlIgnore()> _
        Public groups As New Dictionary(Of String, GroupItem)

        <Xml.Serialization.XmlElement("ZoneTemp")> _
        Public ZoneTemp As Double

        <Xml.Serialization.XmlElement("Infiltration")> _
        Public Infiltration As Double

        <Xml.Serialization.XmlElement("Ventilation")> _
        Public Ventilation As Double

        <Xml.Serialization.XmlElement("SizeFactor")> _
        Public SizeFactor As Single

        <Xml.Serialization.XmlElement("RadiantProportion")> _
        Public RadiantProportion As Double

        <Xml.Serialization.XmlElement("EmitterType")> _
        Public EmitterType As String


        ''' <summary>
        ''' -99 means no stored combo index; the lookup then falls back to EmitterType.
        ''' </summary>
        <Xml.Serialization.XmlElement("ComboBoxNumber")> _
        Public comboBoxInteger As Integer = -99

        <Xml.Serialization.XmlElement("Export")> _
        Public Export As Boolean

        ''' <summary>
        ''' Starts True, and Initialise overwrites it from the zone's output value for every zone it
        ''' builds.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()> _
        Public isExportedToTSD As Boolean = True

        <Xml.Serialization.XmlIgnore()> _
        Public Overrides ReadOnly Property Type() As ModelItemType
            Get
                Return ModelItemType.Zone
            End Get
        End Property

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy, so the clone shares the tbd reference and the
        ''' groups dictionary with the original.
        ''' </summary>
        Public Function Clone() As ZoneItem
            Return CType(MemberwiseClone(), ZoneItem)
        End Function
    End Class

    ''' <summary>
    ''' Kinds of model item, returned by the Type property of each model class.
    ''' </summary>
    Public Enum ModelItemType
        TBD
        Group
        Zone
    End Enum

End Class
