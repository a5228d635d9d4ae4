' Builds two linked zone trees for a loaded simulation file and shows background worker progress.
' findZones reads the simulation's zone groups and zones into a TSDItem, with groups keyed by name
' and zones keyed by GUID, and shows them in the available-zones tree. If a saved settings XML
' sits beside the file, it restores the form fields and moves the listed zones into the report
' tree. The two drag-drop handlers move zones between the trees and keep each ZoneItem.export flag
' in step with the tree that shows it. The ItemDrag and DragOver handlers share the dragSource
' field, so a drop is accepted only when it comes from the other tree.
Imports EDSL.Controls.Tree
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Class Level Declarations"

    'used to compare XML's StartDay & EndDay values vs. TSD records

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Every outcome, whether cancelled, failed or finished, ends with resetInterface. Only the
    ''' finished path clears lblProgress here, so after a cancel or an error this handler leaves the
    ''' stage caption as it was.
    ''' </summary>
    Private Sub bw1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bw1.RunWorkerCompleted

        If e.Cancelled Then
            MessageBox.Show(RM.GetString("Cal_Cancelled"), RM.GetString("Notification"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call resetInterface()
            Return
        End If

        If e.Error IsNot Nothing Then
            MessageBox.Show(RM.GetString("Error1") & ": " & e.Error.Message, RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Call resetInterface()

            Return
        End If

        lblProgress.Text = ""
        Call resetInterface()
        Return

    End Sub

    Private Sub bw1_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles bw1.ProgressChanged

        lblProgress.Visible = True
        ' A percentage of -1 is a stage signal, not a value: it moves the stage caption on by one
        ' step and sets the bar back to 0 for the next stage.
        If Not e.ProgressPercentage = -1 Then
            ProgressBar1.Value = e.ProgressPercentage
        Else
            ' The caption sequence depends on pbOutputHourly: five stages when hourly output is
            ' on, three otherwise. The next caption is found by matching the current text against
            ' the resource strings, so the label must be empty at the first signal. Once it shows
            ' the last stage, further signals match no case and leave it unchanged.
            If pbOutputHourly Then
                Select Case lblProgress.Text
                    Case ""
                        lblProgress.Text = RM.GetString("Ud_1_5")
                    Case RM.GetString("Ud_1_5")
                        lblProgress.Text = RM.GetString("Ud_2_5")
                    Case RM.GetString("Ud_2_5")
                        lblProgress.Text = RM.GetString("Ud_3_5")
                    Case RM.GetString("Ud_3_5")
                        lblProgress.Text = RM.GetString("Ud_4_5")
                    Case RM.GetString("Ud_4_5")
                        lblProgress.Text = RM.GetString("Ud_5_5")
                End Select
            Else
                Select Case lblProgress.Text
                    Case ""
                        lblProgress.Text = RM.GetString("Ud_1_3")
                    Case RM.GetString("Ud_1_3")
                        lblProgress.Text = RM.GetString("Ud_2_3")
                    Case RM.GetString("Ud_2_3")
                        lblProgress.Text = RM.GetString("Ud_3_3")
                End Select
            End If
            ProgressBar1.Value = 0
        End If
    End Sub

#End Region

#Region "Find Zones Function"

    ''' <summary>
    ''' Returns the building's zone count. If anything throws, the Catch only shows the message and
    ''' the function returns the default Integer, 0. A new TSDItem is added to model at the start of
    ''' each call, before any later step can fail.
    ''' </summary>
    Public Function findZones(simData As TSD.SimulationData) As Integer
        Try
            Dim zoneCount As Integer = simData.GetBuildingData.zoneCount
            ' Zone groups and zones are fetched by 1-based index until the getter returns Nothing;
            ' the loops rely on that end marker rather than on a count.
            Dim i As Integer = 1

            Dim tsdEntry As New TSDItem
            ' The display name is the last path segment, with forward slashes treated as
            ' backslashes, e.g. C:/data/office.tsd gives office.tsd.
            tsdEntry.name = txtFilePath.Text.Replace("/", "\").Split("\").Last
            model.Add(tsdEntry)

            Do Until simData.GetZoneDataGroup(i) Is Nothing
                Dim grp As TSD.ZoneDataGroup = simData.GetZoneDataGroup(i)

                Dim groupEntry As New GroupItem
                ' Groups are merged by name: a later group with the same name reuses the first
                ' GroupItem and adds its zones to it.
                If tsdEntry.groups.ContainsKey(grp.name) Then
                    groupEntry = tsdEntry.groups(grp.name)
                Else
                    groupEntry.name = grp.name
                    groupEntry.tsd = tsdEntry
                    tsdEntry.groups.Add(grp.name, groupEntry)
                End If

                Dim j As Integer = 1
                Do Until grp.GetZoneData(j) Is Nothing
                    Dim zone As TSD.ZoneData = grp.GetZoneData(j)

                    Dim zoneEntry As New ZoneItem

                    ' Zones are keyed by GUID, so a zone listed under several groups becomes one
                    ' ZoneItem linked to each of them.
                    If tsdEntry.zones.ContainsKey(zone.zoneGUID) Then
                        zoneEntry = tsdEntry.zones(zone.zoneGUID)
                    Else
                        zoneEntry.name = zone.name
                        zoneEntry.guid = zone.zoneGUID
                        zoneEntry.tsd = tsdEntry
                        tsdEntry.zones.Add(zoneEntry.guid, zoneEntry)
                    End If

                    ' Both sides of the zone-group link are filled, and each side is guarded so
                    ' the same pair is never added twice.
                    If Not zoneEntry.groups.ContainsKey(groupEntry.name) Then
                        zoneEntry.groups.Add(groupEntry.name, groupEntry)
                    End If

                    If Not groupEntry.zones.ContainsKey(zoneEntry.guid) Then
                        groupEntry.zones.Add(zoneEntry.guid, zoneEntry)
                    End If

                    j += 1
                Loop
                i += 1
            Loop

            'If there is at least one zone that is not in a zone group
            'Need to create an additional zone group named "<No Zone Group>"
            'and assign zones which are not in a zone group to "<No Zone Group>"

            i = 1
            ' If fewer zones were gathered than the building's zone count, some zones belong to no
            ' group. Those are collected from the building's own zone list into a synthetic group.
            ' E.g. 10 zones with 8 grouped gives a "<No Zone Group>" group holding the other 2.
            If tsdEntry.zones.Count < zoneCount Then
                Dim zoneGroupItem As New GroupItem
                zoneGroupItem.name = "<No Zone Group>"
                zoneGroupItem.tsd = tsdEntry
                Do Until simData.GetBuildingData.GetZoneData(i) Is Nothing

                    Dim zone As TSD.ZoneData = simData.GetBuildingData.GetZoneData(i)

                    Dim zoneEntry As ZoneItem
                    zoneEntry = Nothing
                    ' Only GUIDs not already seen through a group are added, so each GUID stays
                    ' unique in tsdEntry.zones.
                    If Not tsdEntry.zones.ContainsKey(zone.zoneGUID) Then
                        zoneEntry = New ZoneItem
                        zoneEntry.name = zone.name
                        zoneEntry.guid = zone.zoneGUID
                        zoneEntry.tsd = tsdEntry
                        tsdEntry.zones.Add(zoneEntry.guid, zoneEntry)

                        zoneEntry.groups.Add(zoneGroupItem.name, zoneGroupItem)
                        zoneGroupItem.zones.Add(zoneEntry.guid, zoneEntry)
                    End If
                    i += 1
                Loop

                ' The synthetic group is attached only if it received at least one zone; if no new
                ' GUID turned up, it is dropped.
                If zoneGroupItem.zones.Count > 0 Then
                    tsdEntry.groups.Add(zoneGroupItem.name, zoneGroupItem)
                End If
            End If

            ' Two tree nodes are made for the same TSDItem. node is the root of the available tree
            ' and is added now; node2 is the root of the report tree and joins reportModel only
            ' when a zone is moved there.
            Dim tsdNode As New TreeItem(tsdEntry.name, treeViewImages.Images("TSDDoc"), tsdEntry)
            Dim tsdNode2 As New TreeItem(tsdEntry.name, treeViewImages.Images("TSDDoc"), tsdEntry)
            tsdEntry.node = tsdNode
            tsdEntry.node2 = tsdNode2

            zonesModel.Nodes.Add(tsdNode)

            For Each group As GroupItem In tsdEntry.groups.Values

                Dim groupNode As New TreeItem(group.name, treeViewImages.Images("ZoneGroup"), group)
                group.node = groupNode
                tsdNode.Nodes.Add(groupNode)
                ' A zone in several groups gets a separate node under each group node, and all of
                ' those nodes point at the same ZoneItem.
                For Each zn As ZoneItem In group.zones.Values
                    Dim zoneNode As New TreeItem(zn.name, treeViewImages.Images("Zone"), zn)
                    groupNode.Nodes.Add(zoneNode)
                Next
            Next

            ' Both views are bound to their models here; reportModel stays empty unless saved
            ' zones are restored below.
            tvwAvailableZones.Model = zonesModel
            tvwReportZones.Model = reportModel

            'Check if XML output file exists

            Dim filePath As String = txtFilePath.Text
            Dim filePathLastIndex As Integer = filePath.LastIndexOf("\")
            Dim xmlPath As String = Path.Combine(Path.GetDirectoryName(filePath), "Report XMLs")
            ' The settings file is looked for in a Report XMLs folder beside the simulation file,
            ' named by replacing .tsd with PMVPPD.xml. E.g. C:\runs\office.tsd gives
            ' C:\runs\Report XMLs\officePMVPPD.xml.
            Dim fileName As String = filePath.Replace("\", "/").Split("/").Last.Replace(".tsd", "PMVPPD.xml")

            If File.Exists(Path.Combine(xmlPath, fileName)) Then

                Dim myXMLreader As New StreamReader(Path.Combine(xmlPath, fileName))
                Dim myXMLserializer As New XmlSerializer(GetType(PMVPPDXmlItem))

                ' If the file cannot be deserialized, Deserialize throws and control goes to the
                ' Catch before the reader is closed.
                Dim pmvxml As PMVPPDXmlItem = myXMLserializer.Deserialize(myXMLreader)
                myXMLreader.Close()

                Dim zoneItemDict As New Dictionary(Of String, ZoneItem)
                ' Only the GUIDs of the saved zones are used, to pick the matching zones in the
                ' current model. A GUID repeated in the file makes Add throw.
                For Each z As ZoneItem In pmvxml.PMVPPDZoneItemList
                    zoneItemDict.Add(z.guid, z)
                Next

                txtAirVelLower.Text = pmvxml.LowerAirSpeed.ToString
                txtAirVelUpper.Text = pmvxml.UpperAirSpeed.ToString
                txtCloLower.Text = pmvxml.LowerClo.ToString
                txtCloUpper.Text = pmvxml.UpperClo.ToString
                txtMetRate.Text = pmvxml.MetRate.ToString
                txtExtWork.Text = pmvxml.ExtWork.ToString

                cbxOutputGraphs.Checked = pmvxml.OutputGraphs
                cbxOutputHourly.Checked = pmvxml.OutputHourly

                ' A false PMVIntervalIsPoint5 flag selects radPoint25.
                If pmvxml.PMVIntervalIsPoint5 Then
                    radPoint5.Checked = True
                Else
                    radPoint25.Checked = True
                End If

                'Ensure the XML start day value (if it exists inside the XML file) is not before the TSD model StartDay, otherwise show a warning
                If pmvxml.StartDay >= TSDStartDay Then
                    txtStartDay.Text = pmvxml.StartDay.ToString
                Else
                    ' When the saved day is rejected, the text box keeps its current value and
                    ' only the warning is shown.
                    MessageBox.Show(RM.GetString("XMLStartDayError"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                'Ensure the XML end day value (if it exists inside the XML file) is not later than TSD model EndDay, otherwise show a warning
                If pmvxml.EndDay <= TSDEndDay Then
                    TxtEndDay.Text = pmvxml.EndDay.ToString
                Else
                    MessageBox.Show(RM.GetString("XMLEndDayError"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                Dim zoneItemList As New List(Of ZoneItem)
                ' Walks every node in the available tree and keeps each saved zone once, even
                ' though it may appear under several group nodes.
                For Each child As TreeNodeAdv In tvwAvailableZones.AllNodes
                    Dim nodeModel As ModelItem = CType(child.Tag, TreeItem).ModelItem
                    If nodeModel.Type = ModelItemType.Zone Then
                        Dim zn As ZoneItem = CType(nodeModel, ZoneItem)
                        If zoneItemDict.ContainsKey(zn.guid) And Not zoneItemList.Contains(zn) Then
                            zn.export = True
                            zoneItemList.Add(zn)
                        End If
                    End If
                Next

                ' Does what tvwReportZones_DragDrop does for each saved zone. Its node is taken
                ' out of every group it belongs to, group nodes left empty are removed from the
                ' TSD node, and one node is added under node2 in the report tree.
                For Each zn In zoneItemList
                    'remove nodes from drag source
                    For Each parent As GroupItem In zn.groups.Values
                        Dim parentGroupTreeItem As TreeItem = parent.node
                        ' Scans backwards and stops at the first node for this zone, so the
                        ' removal cannot shift an index that has not been visited yet.
                        For i = parentGroupTreeItem.Nodes.Count - 1 To 0 Step -1
                            Dim parentGroupChild = CType(parentGroupTreeItem.Nodes.Item(i), TreeItem)
                            If parentGroupChild.ModelItem Is zn Then
                                parentGroupTreeItem.Nodes.Remove(parentGroupChild)
                                Exit For
                            End If
                        Next
                        If parentGroupTreeItem.Nodes.Count = 0 Then parentGroupTreeItem.Parent.Nodes.Remove(parentGroupTreeItem)
                    Next
                    'add node to drop target
                    Dim dropTreeNode As New TreeItem(zn.name, treeViewImages.Images("zone"), zn)
                    zn.tsd.node2.Nodes.Add(dropTreeNode)
                    If Not reportModel.Nodes.Contains(zn.tsd.node2) Then reportModel.Nodes.Add(zn.tsd.node2)
                Next
            End If

            ' Expands only the first level-1 node, which is the first group under the TSD root.
            For Each node In tvwAvailableZones.AllNodes
                If node.Level = 1 Then
                    node.IsExpanded = True
                    Exit For
                End If
            Next

            tvwReportZones.ExpandAll()

            Return zoneCount
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function
#End Region

#Region "Available Zones TreeView"


    ''' <summary>
    ''' Handles zones dragged back from the report tree. The current selection in tvwReportZones,
    ''' not the drag data, decides what moves.
    ''' </summary>
    Private Sub tvwAvailableZones_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles tvwAvailableZones.DragDrop

        Dim dropped As New List(Of ZoneItem)
        For Each node As TreeNodeAdv In tvwReportZones.SelectedNodes
            Dim nodeModel As ModelItem = CType(node.Tag, TreeItem).ModelItem
            Select Case nodeModel.Type
                Case ModelItemType.TSD
                    ' With no filter text, a selected TSD root contributes all its zones; zones
                    ' that are not exported are skipped later by the export check. With a filter
                    ' text, the root's current children in the tree are taken instead.
                    If txtFilter.Text = "" Then
                        Dim tsdModel As TSDItem = CType(nodeModel, TSDItem)
                        For Each zone In tsdModel.zones.Values
                            If Not dropped.Contains(zone) Then dropped.Add(zone)
                        Next
                        Exit Select
                    End If
                    For Each item As TreeNodeAdv In node.Children
                        Dim zone As ZoneItem = CType(CType(item.Tag, TreeItem).ModelItem, ZoneItem)
                        If Not dropped.Contains(zone) Then dropped.Add(zone)
                    Next
                Case ModelItemType.Zone
                    Dim zone As ZoneItem = CType(nodeModel, ZoneItem)
                    If Not dropped.Contains(zone) Then dropped.Add(zone)
            End Select
        Next
        For Each zoneEntry In dropped
            ' The export flag stops a zone that is already in the available tree from being moved
            ' again, even if several selected nodes reached it.
            If zoneEntry.export Then

                Dim nodeInParentGroup As TreeItem
                ' The zone goes back under every group it belongs to. A group node removed when it
                ' became empty is re-attached to the TSD node, at the end of its list.
                For Each parentGroup As GroupItem In zoneEntry.groups.Values
                    Dim parentGroupTreeItem As TreeItem = parentGroup.node

                    'if Available Zones TreeView doesn't contain the parent group, add the node
                    If Not zoneEntry.tsd.node.Nodes.Contains(parentGroupTreeItem) Then zoneEntry.tsd.node.Nodes.Add(parentGroupTreeItem)

                    'add the new node to the parentGroupTreeItem
                    Dim zoneTreeItem As New TreeItem(zoneEntry.name, treeViewImages.Images("Zone"), zoneEntry)
                    parentGroupTreeItem.Nodes.Add(zoneTreeItem)
                Next

                'Remove the first instance of zoneEntry from tvwReportZones
                nodeInParentGroup = Nothing
                ' Only the first node under node2 whose model is this zone is taken for removal.
                For Each node As TreeItem In zoneEntry.tsd.node2.Nodes
                    If node.ModelItem Is zoneEntry Then
                        nodeInParentGroup = node
                        Exit For
                    End If
                Next

                zoneEntry.tsd.node2.Nodes.Remove(nodeInParentGroup)
                zoneEntry.export = False

                'Remove the child from tvwReportZones if no zones are reported
                If zoneEntry.tsd.node2.Nodes.Count = 0 Then reportModel.Nodes.Remove(zoneEntry.tsd.node2)

            End If
        Next

        ' After the move, filterTreeView is run again with the current filter text; this step is
        ' skipped when the filter is empty.
        If Not txtFilter.Text = "" Then
            filterTreeView(filterUsingString(txtFilter.Text))
        End If

    End Sub

    ''' <summary>
    ''' Move is granted only when the drag began in tvwReportZones. Otherwise Effect is left as it
    ''' was, so a drag within the same tree gets no Move effect.
    ''' </summary>
    Private Sub tvwAvailableZones_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles tvwAvailableZones.DragOver
        If dragSource Is tvwReportZones Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' Records which tree started the drag, because the DragOver handlers accept only drags from
    ''' the other tree.
    ''' </summary>
    Private Sub tvwAvailableZones_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles tvwAvailableZones.ItemDrag
        dragSource = tvwAvailableZones
        tvwAvailableZones.DoDragDropSelectedNodes(DragDropEffects.Move)
    End Sub

#End Region

#Region "Report Zones TreeView"

    ''' <summary>
    ''' Handles zones dragged in from the available tree. Unlike the reverse handler, it also
    ''' accepts a group node, which brings in all of that group's zones.
    ''' </summary>
    Private Sub tvwReportZones_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles tvwReportZones.DragDrop

        Dim dropped As New List(Of ZoneItem)

        For Each node As TreeNodeAdv In tvwAvailableZones.SelectedNodes
            Dim nodeModel As ModelItem = CType(node.Tag, TreeItem).ModelItem
            Select Case nodeModel.Type
                Case ModelItemType.TSD
                    If txtFilter.Text = "" Then
                        Dim tsdModel As TSDItem = CType(nodeModel, TSDItem)
                        For Each zone In tsdModel.zones.Values
                            If Not dropped.Contains(zone) Then dropped.Add(zone)
                        Next
                        Exit Select
                    End If
                    For Each item As TreeNodeAdv In node.Children
                        Dim zone As ZoneItem = CType(CType(item.Tag, TreeItem).ModelItem, ZoneItem)
                        If Not dropped.Contains(zone) Then dropped.Add(zone)
                    Next
                Case ModelItemType.Group
                    Dim group As GroupItem = CType(nodeModel, GroupItem)
                    For Each zone As ZoneItem In group.zones.Values
                        If Not dropped.Contains(zone) Then dropped.Add(zone)
                    Next

                Case ModelItemType.Zone
                    Dim zone As ZoneItem = CType(nodeModel, ZoneItem)
                    If Not dropped.Contains(zone) Then dropped.Add(zone)
            End Select
        Next

        For Each zoneEntry In dropped

            ' Zones already exported are skipped, so a zone reached through several selected nodes
            ' moves only once.
            If Not zoneEntry.export Then

                Dim parentGroupTreeItem As TreeItem
                ' The zone's node is removed from every group it belongs to, and group nodes left
                ' empty are dropped, so a zone shared by groups vanishes from all of them at once.
                For Each parentGroup As GroupItem In zoneEntry.groups.Values
                    parentGroupTreeItem = parentGroup.node

                    'Remove child node from parentGroup
                    For i As Integer = parentGroupTreeItem.Nodes.Count - 1 To 0 Step -1
                        Dim parentGroupChild As TreeItem = CType(parentGroupTreeItem.Nodes(i), TreeItem)
                        If parentGroupChild.ModelItem Is zoneEntry Then
                            parentGroupTreeItem.Nodes.Remove(parentGroupChild)
                            Exit For
                        End If
                    Next

                    'Remove parentGroup node from tvwAvailableZones if no children are found
                    If parentGroupTreeItem.Nodes.Count = 0 Then
                        parentGroupTreeItem.Parent.Nodes.Remove(parentGroupTreeItem)
                    End If
                Next

                'add the new node to the report tree
                Dim nwZoneNode As New TreeItem(zoneEntry.name, treeViewImages.Images("Zone"), zoneEntry)
                ' Each zone gets one node directly under node2, whatever its groups, so the report
                ' tree lists zones flat under the TSD root.
                zoneEntry.tsd.node2.Nodes.Add(nwZoneNode)
                zoneEntry.export = True

                'ensure the new node is added to the treeview
                If Not reportModel.Nodes.Contains(zoneEntry.tsd.node2) Then
                    ' node2 is attached to reportModel, and the tree expanded, only for the first
                    ' zone moved; later zones join the node that is already attached.
                    reportModel.Nodes.Add(zoneEntry.tsd.node2)
                    tvwReportZones.ExpandAll()
                End If


            End If
        Next

        ' As in the reverse handler, the filter is run again only when filter text is present.
        If Not txtFilter.Text = "" Then
            filterTreeView(filterUsingString(txtFilter.Text))
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the available tree's DragOver: Move is granted only for drags started in
    ''' tvwAvailableZones.
    ''' </summary>
    Private Sub tvwReportZones_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles tvwReportZones.DragOver
        If dragSource Is tvwAvailableZones Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' dragSource is set before the drag starts, so the DragOver handlers see the right source
    ''' during the drag.
    ''' </summary>
    Private Sub tvwReportZones_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles tvwReportZones.ItemDrag
        dragSource = tvwReportZones
        tvwReportZones.DoDragDropSelectedNodes(DragDropEffects.Move)

    End Sub

#End Region

End Class
