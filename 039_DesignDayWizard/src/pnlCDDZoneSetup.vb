' Lets the user choose which zones of the loaded building are sized for the cooling design day,
' and gives each chosen zone a size factor and an internal condition (IC). Initialise reads ICs,
' day types, zone groups and zones from theTBD into a TBDItem/GroupItem/ZoneItemCDD model and
' builds the available-zones tree. It then moves zones found in saved XML data into the report
' tree. Dragging between the two trees flips each zone's Export flag and moves its nodes, and
' filter text swaps both trees onto rebuilt flat models until it is cleared. Tree nodes reach
' their model items through TreeItem.ModelItem, and model items point back to their group and root
' nodes, so every node move must keep both sides consistent before ValidatePage hands the model to
' CoolingDDZones.
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Public Class pnlCDDZoneSetup
    Inherits pnlBase

    ''' <summary>
    ''' zonesModel backs the available tree and reportModel backs the report tree; the two filtered
    ''' models replace them only while filter text is present, and they are rebuilt on each filter
    ''' change.
    ''' </summary>
    Private zonesModel As New TreeModel
    Private reportModel As New TreeModel
    Private filteredZonesModel As New TreeModel
    Private filteredReportModel As New TreeModel
    ''' <summary>
    ''' Initialise adds one TBDItem for the current building, and ValidatePage reads only
    ''' model.First.
    ''' </summary>
    Private model As New List(Of TBDItem)
    ''' <summary>
    ''' Records which tree started the current drag, so each DragOver accepts a Move only when the
    ''' drag comes from the other tree.
    ''' </summary>
    Private dragSource As EDSL.Controls.Tree.TreeViewAdv
    ''' <summary>
    ''' Maps each non-deleted IC name to the names of its non-deleted day types; it also acts as the
    ''' set of IC names that zones and saved XML data may refer to.
    ''' </summary>
    Private ICDict As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Set only when Initialise completes, so later calls return at once and keep the user's
    ''' selections.
    ''' </summary>
    Public AlreadySetup As Boolean = False
    ''' <summary>
    ''' Set when saved XML names an IC that is not in ICDict; it triggers a warning and a
    ''' recolouring at the end of Initialise.
    ''' </summary>
    Public ICNoLongerExists As Boolean = False
    Private _m_panelArgs As frmMainPanelArgs

    ''' <summary>
    ''' Values returned by ModelItemCCD.Type; Select Case blocks use them to decide how to cast a
    ''' node's model item.
    ''' </summary>
    Public Enum ModelItemType
        TBD
        Group
        Zone
    End Enum

    ''' <summary>
    ''' Tree node that carries its model item; SizeFactor and AssignedIC expose zone values as
    ''' strings for the report tree's columns and return empty text for building roots, groups or a
    ''' missing item.
    ''' </summary>
    Public Class TreeItem
        Inherits Node

        Public ModelItem As ModelItemCCD

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(name As String, img As Image, item As ModelItemCCD)
            Me.Text = name
            MyBase.Image = img
            Me.ModelItem = item
        End Sub

        Public Overloads ReadOnly Property SizeFactor As String
            Get
                If Me.ModelItem Is Nothing Then
                    Return ""
                ElseIf Me.ModelItem.Type = ModelItemType.Zone Then
                    ' ToString formats the Single with the current culture, so 1.1 may show as
                    ' "1,1" on some systems.
                    Return TryCast(Me.ModelItem, ZoneItemCDD).SizeFactor.ToString
                Else
                    Return ""
                End If
            End Get
        End Property

        Public Overloads ReadOnly Property AssignedIC As String
            Get
                If Me.ModelItem Is Nothing Then
                    Return ""
                ElseIf Me.ModelItem.Type = ModelItemType.Zone Then
                    Return TryCast(Me.ModelItem, ZoneItemCDD).AssignedIC
                Else
                    Return ""
                End If
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Base for all model items: it holds the shared name, and subclasses override Type so callers
    ''' can branch without type tests.
    ''' </summary>
    Public Class ModelItemCCD
        Public name As String
        Public Sub New()
            MyBase.New()
        End Sub

        Public Overridable ReadOnly Property Type As ModelItemType
            Get
                Return ModelItemType.TBD
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Root of one building. node is its root in the available tree and node2 its root in the
    ''' report tree. groups is keyed by group name and zones by zone GUID, so a zone that belongs to
    ''' several groups appears here once.
    ''' </summary>
    Public Class TBDItem
        Inherits ModelItemCCD
        Public node As TreeItem
        Public node2 As TreeItem
        Public groups As Dictionary(Of String, GroupItem)
        Public zones As Dictionary(Of String, ZoneItemCDD)

        Public Sub New()
            MyBase.New()
            Me.groups = New Dictionary(Of String, GroupItem)
            Me.zones = New Dictionary(Of String, ZoneItemCDD)
        End Sub

        Public Overrides ReadOnly Property Type As ModelItemType
            Get
                Return ModelItemType.TBD
            End Get
        End Property
    End Class

    ''' <summary>
    ''' node is this group's node in the available tree; the node is detached when its last zone is
    ''' exported and re-attached by tvwAvailableZones_DragDrop.
    ''' </summary>
    Public Class GroupItem
        Inherits ModelItemCCD
        Public node As TreeItem
        Public tbd As TBDItem
        Public zones As Dictionary(Of String, ZoneItemCDD)

        Public Sub New()
            MyBase.New()
            Me.zones = New Dictionary(Of String, ZoneItemCDD)
        End Sub

        Public Overrides ReadOnly Property Type As ModelItemType
            Get
                Return ModelItemType.Group
            End Get
        End Property
    End Class

    ''' <summary>
    ''' guid, SizeFactor, AssignedIC and Export are the fields read back from saved XML; the
    ''' XmlIgnore fields are rebuilt from the building on each Initialise. groups lists every group
    ''' that holds the zone, and DaytypeICDict maps a day type name to the IC that uses it in this
    ''' zone.
    ''' </summary>
    Public Class ZoneItemCDD
        Inherits ModelItemCCD

        <XmlElement("guid")> Public guid As String
        <XmlIgnore> Public tbd As TBDItem
        <XmlIgnore> Public groups As Dictionary(Of String, GroupItem)
        <XmlIgnore> Public DaytypeICDict As Dictionary(Of String, String)
        <XmlElement("SizeFactor")> Public SizeFactor As Single
        <XmlElement("AssignedIC")> Public AssignedIC As String
        <XmlElement("Export")> Public Export As Boolean
        ''' <summary>
        ''' Copies the zone's output flag; ValidatePage warns when an exported zone has it False.
        ''' </summary>
        <XmlIgnore> Public isExportedToTSD As Boolean = True

        <XmlIgnore>
        Public Overrides ReadOnly Property Type As ModelItemType
            Get
                Return ModelItemType.Zone
            End Get
        End Property

        Public Sub New()
            MyBase.New
            groups = New Dictionary(Of String, GroupItem)
            DaytypeICDict = New Dictionary(Of String, String)
        End Sub

    End Class

    ''' <summary>
    ''' Loads the building into the model and trees, then applies saved XML data. Any failure shows
    ''' a message and returns False before AlreadySetup is set, so the next call rebuilds everything
    ''' from scratch.
    ''' </summary>
    Public Overrides Function Initialise(ByRef panelArgs As frmMainPanelArgs) As Boolean

#Region "Set Up"
        If AlreadySetup Then
            Return True
        End If
        _m_panelArgs = panelArgs
        ' Clearing every collection first keeps a repeated run after an earlier failure from
        ' adding duplicates.
        model.Clear()
        zonesModel.Nodes.Clear()
        reportModel.Nodes.Clear()
        ICDict.Clear()
        cbxICs.Items.Clear()
        cbxDaytypes.Items.Clear()

        'Setting up UI Elements
        lblZoneFilter.Text = RM.GetString("pnlCDDZoneSetup_lblZoneFilter")
        grpAvailableZones.Text = RM.GetString("pnlCDDZoneSetup_grpAvailableZones")
        grpReportZones.Text = RM.GetString("pnlCDDZoneSetup_grpReportZones")
        tvwAvailableZones.Columns(0).Header = RM.GetString("pnlCDDZoneSetup_tvwAvailableZones_ColumnZones")
        tvwSizedZones.Columns(0).Header = RM.GetString("pnlCDDZoneSetup_tvwAvailableZones_ColumnZones")
        tvwSizedZones.Columns(1).Header = RM.GetString("pnlCDDZoneSetup_tvwAvailableZones_ColumnAssignedIc")
        tvwSizedZones.Columns(2).Header = RM.GetString("pnlCDDZoneSetup_tvwAvailableZones_SizeFactor")
        radIcByDaytype.Text = RM.GetString("pnlCDDZoneSetup_radIcByDaytype")
        lblDaytype.Text = RM.GetString("pnlCDDZoneSetup_lblDaylight")
        radIcUserAssigned.Text = RM.GetString("pnlCDDZoneSetup_radIcUserAssigned")
        lblICs.Text = RM.GetString("pnlCDDZoneSetup_lblICs")
        ntxtSizeMargin.AllowDecimalSeperator = True
        lblSizeFactor.Text = RM.GetString("pnlCDDZoneSetup_lblSizeFactor")
        grpIcAssignment.Text = RM.GetString("pnlCDDZoneSetup_grpIcAssignment")
        ' Setting Checked raises radIcByDaytype_CheckedChanged, which enables the day type combo
        ' and disables the IC combo.
        radIcByDaytype.Checked = True
        btnSet.Text = RM.GetString("pnlCDDZoneSetup_btnSet")

        'Populate data onto UI elements
        Try
            'Populate all Daytype and Internalcondition information
            'Populate into both the Available Zones tree and the zones to be sized combobox for daytype and internalcondition information
            'Populate ICs into combobox
            With theTBD.Building
                Dim i As Integer = 0
                ' ICs are read by index until GetIC returns Nothing; an IC named "_Delete_" is
                ' skipped but does not end the scan.
                While .GetIC(i) IsNot Nothing
                    'Skip ICs marked for deletion
                    Dim ic As TBD.InternalCondition = .GetIC(i)
                    If ic.name = "_Delete_" Then
                        i += 1
                        Continue While
                    End If
                    Dim dtList As New List(Of String)
                    'Populate daytypes associated with the ICs into dictionary
                    Dim j As Integer = 0
                    While ic.GetDayType(j) IsNot Nothing
                        'Skip daytypes marked for deletion
                        If ic.GetDayType(j).name <> "_Delete_" Then
                            dtList.Add(ic.GetDayType(j).name)
                        End If
                        j += 1
                    End While
                    ' Dictionary.Add throws on a duplicate key, so two ICs with the same name stop
                    ' the setup with an error.
                    Try
                        ICDict.Add(ic.name, dtList)
                    Catch ex As Exception
                        MessageBox.Show(FmtStr("pnlCDDZoneSetup_2ICs1Name", ic.name), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End Try
                    'Add optional ICs into combobox
                    i += 1
                    cbxICs.Items.Add(ic.name)
                End While
                ' Setting SelectedIndex to 0 throws when the combo is empty, so the catch is what
                ' reports that the building has no usable IC.
                Try
                    cbxICs.SelectedIndex = 0
                Catch ex As Exception
                    MessageBox.Show(RM.GetString("pnlCDDZoneSetup_NoICs"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End Try

                'Populate Daytypes into combobox
                i = 1
                While .GetCalendar.dayTypes(i) IsNot Nothing
                    If .GetCalendar.dayTypes(i).name = "_Delete_" Then
                        i += 1
                        Continue While
                    End If
                    cbxDaytypes.Items.Add(.GetCalendar.dayTypes(i).name)
                    i += 1
                End While
                ' An empty day type combo makes this throw, which the outer catch reports as a
                ' zone import error.
                cbxDaytypes.SelectedIndex = 0

                'Populate Zones model
                Dim t As New TBDItem
                t.name = theTBD.Building.name
                model.Add(t)

                Dim g As Integer = 0
                While theTBD.Building.GetZoneGroup(g) IsNot Nothing
                    Dim zg As TBD.ZoneGroup = .GetZoneGroup(g)
                    Dim gi As GroupItem
                    ' Groups are keyed by name, so two zone groups with the same name are merged
                    ' into one GroupItem.
                    If (t.groups.ContainsKey(zg.name)) Then
                        gi = t.groups(zg.name)
                    Else
                        gi = New GroupItem()
                        gi.name = zg.name
                        gi.tbd = t
                        t.groups.Add(zg.name, gi)
                    End If

                    Dim z As Integer = 0
                    While zg.GetZone(z) IsNot Nothing
                        Dim zn As TBD.zone = zg.GetZone(z)
                        ' Zones whose external value is -1 are left out of the model.
                        If zn.external = -1 Then
                            z += 1
                            Continue While
                        End If
                        Dim zi As ZoneItemCDD
                        ' A zone reached through a second group already exists under its GUID, so
                        ' it is only linked to the new group below.
                        If (t.zones.ContainsKey(zn.GUID)) Then
                            zi = t.zones(zn.GUID)
                        Else
                            zi = New ZoneItemCDD()
                            zi.name = zn.name
                            zi.guid = zn.GUID
                            zi.isExportedToTSD = zn.output
                            zi.tbd = t
                            'Populate Dictionary with ICs and Daytypes
                            Dim DaytypeICDict As New Dictionary(Of String, String)
                            Dim k As Integer = 0
                            ' Every day type of each zone IC known to ICDict maps to that IC. For
                            ' example, Office on Weekday and Saturday plus Closed on Sunday gives
                            ' {Weekday: Office, Saturday: Office, Sunday: Closed}. If two ICs
                            ' share a day type, Add throws and setup stops.
                            While zn.GetIC(k) IsNot Nothing
                                'Skip IC if its not in the current TBD Import
                                If Not ICDict.ContainsKey(zn.GetIC(k).name) Then
                                    k += 1
                                    Continue While
                                End If
                                Dim daylist As List(Of String) = ICDict(zn.GetIC(k).name)
                                For Each str As String In daylist
                                    Try
                                        DaytypeICDict.Add(str, zn.GetIC(k).name)
                                    Catch ex As Exception
                                        MessageBox.Show(FmtStr("pnlCDDZoneSetup_TwoICsOnTheSameDaytypeError", zi.name), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Return False
                                    End Try
                                Next
                                zi.DaytypeICDict = DaytypeICDict
                                k += 1
                            End While

                            t.zones.Add(zi.guid, zi)
                        End If
                        ' Both directions of the zone–group link are kept, because the drag
                        ' handlers walk zn.groups and the tree builder walks gi.zones.
                        If Not zi.groups.ContainsKey(gi.name) Then
                            zi.groups.Add(gi.name, gi)
                        End If
                        If Not gi.zones.ContainsKey(zi.guid) Then
                            gi.zones.Add(zi.guid, zi)
                        End If
                        z += 1
                    End While
                    g += 1
                End While

                'Check if it is 'No Zone Group' case
                Dim m = New GroupItem
                m.name = "<No Zone Group>"
                m.tbd = t
                Dim x As Integer = 0
                While theTBD.Building.GetZone(x) IsNot Nothing
                    Dim zn As TBD.zone = theTBD.Building.GetZone(x)
                    Dim zi As ZoneItemCDD = Nothing
                    ' Zones already placed through a real group are skipped, so each GUID enters
                    ' t.zones once.
                    If Not (t.zones.ContainsKey(zn.GUID)) And zn.external = 0 Then
                        zi = New ZoneItemCDD
                        zi.name = zn.name
                        zi.guid = zn.GUID
                        zi.isExportedToTSD = zn.output
                        zi.tbd = t
                        'Populate Dictionary with ICs and Daytypes
                        Dim DaytypeICDict As New Dictionary(Of String, String)
                        Dim k As Integer = 0
                        While zn.GetIC(k) IsNot Nothing
                            'Skip IC if its not in the current TBD Import
                            If Not ICDict.ContainsKey(zn.GetIC(k).name) Then
                                k += 1
                                Continue While
                            End If
                            Dim daylist As List(Of String) = ICDict(zn.GetIC(k).name)
                            For Each str As String In daylist
                                Try
                                    DaytypeICDict.Add(str, zn.GetIC(k).name)
                                Catch ex As Exception
                                    MessageBox.Show(FmtStr("pnlCDDZoneSetup_TwoICsOnTheSameDaytypeError", zi.name), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Return False
                                End Try
                            Next
                            zi.DaytypeICDict = DaytypeICDict
                            k += 1
                        End While
                        t.zones.Add(zi.guid, zi)
                        zi.groups.Add(m.name, m)
                        m.zones.Add(zi.guid, zi)
                    End If
                    x += 1
                End While

                'Zone deleted in setup phase.
                If x = 0 Then
                    Return False
                End If
                If m.zones.Count > 0 Then t.groups.Add(m.name, m)

                ' Builds the available tree as building root, then group nodes, then zone nodes,
                ' with one zone node under each group that holds the zone. node2 is created now
                ' but joins reportModel only when a zone is exported.
                For Each te As TBDItem In model
                    Dim n1 As New TreeItem(te.name, imgs.Images("tbddoc"), te)
                    Dim n2 As New TreeItem(te.name, imgs.Images("tbddoc"), te)
                    te.node = n1
                    te.node2 = n2
                    zonesModel.Nodes.Add(n1)
                    For Each ge As GroupItem In te.groups.Values
                        Dim n As New TreeItem(ge.name, imgs.Images("zonegroup"), ge)
                        ge.node = n
                        n1.Nodes.Add(n)
                        For Each zone As ZoneItemCDD In ge.zones.Values
                            ' Zone nodes are not stored on the zone; later code finds them by
                            ' scanning a group node's children for a matching ModelItem.
                            Dim n3 As New TreeItem(zone.name, imgs.Images("zone"), zone)
                            n.Nodes.Add(n3)
                        Next
                    Next
                Next
                tvwAvailableZones.Model = zonesModel
                tvwSizedZones.Model = reportModel
            End With
        Catch ex As Exception
            MessageBox.Show(RM.GetString("pnlCDDZoneSetup_ZoneImportError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        'Check for saved XML file. If there is data there, import it to the Report part.
        Try
            ' Zones in the saved data are matched by GUID and moved straight into the report tree
            ' with their saved size factor and IC.
            If XMLExists AndAlso savedDataFromXML.CreateCDD Then 'Has XML data and we want to create CDD.
                'Populate a dictionary with possible import candidates
                'Key - GUID of zone, Value - zone class data
                Dim possibleImports As New Dictionary(Of String, ZoneItemCDD)
                For Each zn In savedDataFromXML.CDDData.xmlCDDZoneData
                    ' A duplicate GUID in the saved data makes Add throw, and the catch below then
                    ' shows the XML read error.
                    possibleImports.Add(zn.guid, zn)
                Next
                'Used to populate imports using dictionary items
                Dim importZones As New List(Of ZoneItemCDD)
                ' AllNodes visits a zone once for each group it sits in; the importZones.Contains
                ' test keeps it from being processed twice.
                For Each xNode In tvwAvailableZones.AllNodes
                    Dim xZoneItem As ModelItemCCD = TryCast(xNode.Tag, TreeItem).ModelItem
                    If xZoneItem.Type = ModelItemType.Zone Then
                        Dim xNodeZone As ZoneItemCDD = TryCast(xZoneItem, ZoneItemCDD)
                        If possibleImports.ContainsKey(xNodeZone.guid) And Not importZones.Contains(xNodeZone) Then 'This zone is contained in the dictionary and it has not yet been added to importZones list
                            xNodeZone.Export = True
                            xNodeZone.SizeFactor = possibleImports(xNodeZone.guid).SizeFactor

                            'Check if IC still exists in this model (It could've been removed after it was exported)
                            If ICDict.ContainsKey(possibleImports(xNodeZone.guid).AssignedIC) Then
                                xNodeZone.AssignedIC = possibleImports(xNodeZone.guid).AssignedIC
                            Else
                                xNodeZone.AssignedIC = ""
                                ICNoLongerExists = True
                            End If

                            importZones.Add(xNodeZone)
                        End If
                    End If
                Next
                ' Each imported zone loses its node under every group, emptied group nodes are
                ' detached, and one node is added under the building's report root.
                For Each xNodeZone In importZones
                    'Find which node the zone exist under
                    Dim xNodeToBeDeleted As TreeItem
                    For Each xNodeGroup In xNodeZone.groups.Values
                        xNodeToBeDeleted = xNodeGroup.node
                        ' The loop runs backwards so a removal does not shift the indices still to
                        ' be visited, and Exit For stops after the single match.
                        For i As Integer = xNodeToBeDeleted.Nodes.Count - 1 To 0 Step -1
                            Dim subItem As TreeItem = TryCast(xNodeToBeDeleted.Nodes(i), TreeItem)
                            If subItem.ModelItem Is xNodeZone Then
                                xNodeToBeDeleted.Nodes.Remove(subItem)
                                Exit For
                            End If
                        Next
                        If xNodeToBeDeleted.Nodes.Count = 0 Then
                            ' The emptied group node is removed from the building root, while
                            ' gi.node keeps the reference so it can be re-attached later.
                            xNodeToBeDeleted.Parent.Nodes.Remove(xNodeToBeDeleted)
                        End If
                    Next
                    'Add it under 2nd treeview's TBD node
                    Dim xNodeReportToBeAdded As TreeItem = New TreeItem(xNodeZone.name, imgs.Images("zone"), xNodeZone)
                    xNodeZone.tbd.node2.Nodes.Add(xNodeReportToBeAdded)
                    ' The report root is added to reportModel once, on the first zone exported for
                    ' that building.
                    If Not reportModel.Nodes.Contains(xNodeZone.tbd.node2) Then
                        reportModel.Nodes.Add(xNodeZone.tbd.node2)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(RM.GetString("pnlHDDZoneSetup_XMLReadError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        'Expand first-layer node automatically
        For Each nodeXX In tvwAvailableZones.AllNodes()
            If nodeXX.Level = 1 Then
                nodeXX.IsExpanded = True
                Exit For
            End If
        Next
        ' Colours the zones whose saved IC was cleared, so the user can see which ones need an IC.
        If ICNoLongerExists Then
            MessageBox.Show(RM.GetString("pnlCDDZoneSetup_XMLICMissing"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            tvwSizedZones_CheckIcAssinged()
        End If
        tvwSizedZones.ExpandAll()
        AlreadySetup = True
        Return True
#End Region
    End Function

#Region "Mouse Events"

    ''' <summary>
    ''' Moves zones selected in the report tree back to the available tree. Each zone's node is
    ''' re-added under every group, re-attaching emptied group nodes, and then its report node is
    ''' removed and Export cleared.
    ''' </summary>
    Private Sub tvwAvailableZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvwAvailableZones.DragDrop
        'Anything being dropped onto tvwAvailableZones from tvwSizedZones should be marked to not be exported to the report.
        Dim zoneList As New List(Of ZoneItemCDD)
        ' Reads the report tree's selection rather than the drag data; DragOver lets a drop happen
        ' here only when the drag started in that tree.
        For Each node As TreeNodeAdv In tvwSizedZones.SelectedNodes
            Dim item As ModelItemCCD = TryCast(node.Tag, TreeItem).ModelItem
            Select Case item.Type
                Case ModelItemType.TBD
                    'If filter's text box has no input, every selected TBD node indicates everything can be removed
                    If txtFilter.Text = "" Then
                        Dim tbdItem As TBDItem = TryCast(item, TBDItem)
                        For Each zn As ZoneItemCDD In tbdItem.zones.Values
                            If Not zoneList.Contains(zn) Then
                                zoneList.Add(zn)
                            End If
                        Next
                    Else
                        For Each subNode As TreeNodeAdv In node.Children
                            Dim subZone As ZoneItemCDD = TryCast(TryCast(subNode.Tag, TreeItem).ModelItem, ZoneItemCDD)
                            If Not zoneList.Contains(subZone) Then
                                zoneList.Add(subZone)
                            End If
                        Next
                    End If
                ' There is no Group case because the report tree never holds group nodes.
                Case ModelItemType.Zone
                    Dim zn As ZoneItemCDD = TryCast(item, ZoneItemCDD)
                    If Not zoneList.Contains(zn) Then
                        zoneList.Add(zn)
                    End If
            End Select
        Next

        For Each zn In zoneList
            If zn.Export Then
                For Each gi As GroupItem In zn.groups.Values
                    Dim n1 As TreeItem = gi.node
                    ' A group node detached when it emptied is appended again to the building
                    ' root.
                    If Not zn.tbd.node.Nodes.Contains(n1) Then
                        zn.tbd.node.Nodes.Add(n1)
                    End If
                    Dim n2 As New TreeItem(zn.name, imgs.Images("zone"), zn)
                    n1.Nodes.Add(n2)
                Next
                Dim tmpNode As TreeItem = Nothing
                For Each tItem As Node In zn.tbd.node2.Nodes
                    Dim foundNode As TreeItem = tItem
                    If foundNode.ModelItem Is zn Then
                        tmpNode = foundNode
                        Exit For
                    End If
                Next
                zn.tbd.node2.Nodes.Remove(tmpNode)
                zn.Export = False
                ' The report root is dropped when its last zone leaves, so ValidatePage's empty
                ' check sees zero nodes.
                If zn.tbd.node2.Nodes.Count = 0 Then
                    reportModel.Nodes.Remove(zn.tbd.node2)
                End If
            End If
        Next
        ' The full models were updated above; the filtered view is rebuilt so it shows the new
        ' Export flags.
        If txtFilter.Text <> "" Then filterTreeView(filterUsingString(txtFilter.Text))
    End Sub

    Private Sub tvwAvailableZones_DragOver(sender As Object, e As DragEventArgs) Handles tvwAvailableZones.DragOver
        ' Effect stays None otherwise, so a drop from the same tree is refused.
        If dragSource Is tvwSizedZones Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub tvwAvailableZones_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwAvailableZones.ItemDrag
        ' The source must be recorded before the drag starts, because the target's DragOver checks
        ' it.
        dragSource = tvwAvailableZones
        tvwAvailableZones.DoDragDropSelectedNodes(DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Moves zones selected in the available tree into the report tree and gives each one the
    ''' current size factor and IC choice. Zones missing an IC for the chosen day type produce one
    ''' warning after the loop.
    ''' </summary>
    Private Sub tvwSizedZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvwSizedZones.DragDrop
        'Anything being dropped onto tvwSizedZones from tvwAvailableZones should be marked to export and brought to the report side.
        Dim zoneList As New List(Of ZoneItemCDD)
        Dim ICNotAssignedToSizeFactor As Boolean = False
        For Each node As TreeNodeAdv In tvwAvailableZones.SelectedNodes
            Dim item As ModelItemCCD = TryCast(node.Tag, TreeItem).ModelItem
            Select Case item.Type
                Case ModelItemType.TBD
                    'If filter's text box has no input, every selected TBD node indicates everything can be added to report
                    If txtFilter.Text = "" Then
                        Dim tbdItem As TBDItem = TryCast(item, TBDItem)
                        For Each zn As ZoneItemCDD In tbdItem.zones.Values
                            If Not zoneList.Contains(zn) Then
                                zoneList.Add(zn)
                            End If
                        Next
                    Else
                        For Each subNode As TreeNodeAdv In node.Children
                            Dim subZone As ZoneItemCDD = TryCast(TryCast(subNode.Tag, TreeItem).ModelItem, ZoneItemCDD)
                            If Not zoneList.Contains(subZone) Then
                                zoneList.Add(subZone)
                            End If
                        Next
                    End If
                ' A group stands for all its zones, including ones already exported, which the
                ' Export test below skips.
                Case ModelItemType.Group
                    Dim groupItem As GroupItem = TryCast(item, GroupItem)
                    For Each zn As ZoneItemCDD In groupItem.zones.Values
                        If Not zoneList.Contains(zn) Then
                            zoneList.Add(zn)
                        End If
                    Next
                Case ModelItemType.Zone
                    Dim zn As ZoneItemCDD = TryCast(item, ZoneItemCDD)
                    If Not zoneList.Contains(zn) Then
                        zoneList.Add(zn)
                    End If
            End Select
        Next
        For Each zn In zoneList
            ' Only zones not yet exported move, so a zone selected twice, or through both its
            ' group and itself, gets a single report node.
            If Not zn.Export Then
                For Each gi As GroupItem In zn.groups.Values
                    Dim n1 As TreeItem = gi.node
                    'remove tree node from Available zones tree.
                    For i As Integer = n1.Nodes.Count - 1 To 0 Step -1
                        Dim subItem As TreeItem = TryCast(n1.Nodes(i), TreeItem)
                        If subItem.ModelItem Is zn Then
                            n1.Nodes.Remove(subItem)
                            Exit For
                        End If
                    Next
                    If n1.Nodes.Count = 0 Then
                        n1.Parent.Nodes.Remove(n1)
                    End If
                Next
                'create new node in report tree
                Dim n2 As New TreeItem(zn.name, imgs.Images("zone"), zn)
                'add node into report tree
                zn.tbd.node2.Nodes.Add(n2)
                zn.Export = True
                ' The text is converted implicitly to Single, so "1.15" becomes a factor of 1.15.
                zn.SizeFactor = ntxtSizeMargin.Text
                ' In day type mode, Weekday with {Weekday: Office} gives "Office", and a zone
                ' without Weekday gets "". User-assigned mode gives the chosen IC to every zone
                ' whether or not the zone uses it.
                If radIcByDaytype.Checked Then
                    Dim selectedDaytype As String = TryCast(cbxDaytypes.SelectedItem, String)
                    If zn.DaytypeICDict.ContainsKey(selectedDaytype) Then
                        zn.AssignedIC = zn.DaytypeICDict(selectedDaytype)
                    Else
                        ICNotAssignedToSizeFactor = True
                        zn.AssignedIC = ""
                    End If
                Else
                    Dim selectedIC As String = TryCast(cbxICs.SelectedItem, String)
                    zn.AssignedIC = selectedIC
                End If

                If Not reportModel.Nodes.Contains(zn.tbd.node2) Then
                    reportModel.Nodes.Add(zn.tbd.node2)
                End If
            End If
        Next
        ' The filtered view is rebuilt before recolouring, so the colours apply to the nodes
        ' actually shown.
        If txtFilter.Text <> "" Then filterTreeView(filterUsingString(txtFilter.Text))
        tvwSizedZones.ExpandAll()
        tvwSizedZones_CheckIcAssinged()
        If ICNotAssignedToSizeFactor Then MessageBox.Show(RM.GetString("pnlCDDZoneSetup_NoICError"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Private Sub tvwSizedZones_DragOver(sender As Object, e As DragEventArgs) Handles tvwSizedZones.DragOver
        If dragSource Is tvwAvailableZones Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub tvwSizedZones_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwSizedZones.ItemDrag
        dragSource = tvwSizedZones
        tvwSizedZones.DoDragDropSelectedNodes(DragDropEffects.Move)
    End Sub
#End Region

#Region "Text Changed Evens - Filter textbox"
    ''' <summary>
    ''' Drag moves made while filtered were also applied to the full models, so clearing the filter
    ''' can simply switch back to them and restore colours and expansion.
    ''' </summary>
    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        If txtFilter.Text = "" Then
            tvwAvailableZones.Model = zonesModel
            tvwSizedZones.Model = reportModel
            tvwSizedZones.ExpandAll()
            tvwSizedZones_CheckIcAssinged()
            For Each subNode In tvwAvailableZones.AllNodes()
                If subNode.Level = 1 Then
                    subNode.IsExpanded = True
                End If
            Next
        Else
            Dim zoneCollection = filterUsingString(txtFilter.Text)
            filterTreeView(zoneCollection)
        End If
    End Sub

    ''' <summary>
    ''' Does a case-insensitive substring match of the text against every zone name, escaped so
    ''' characters such as "(" or "." match literally; "off" matches both "Office 1" and "Back
    ''' OFFICE". Zones come from tbd.zones, so each zone appears once.
    ''' </summary>
    Function filterUsingString(str As String) As Collection
        Dim testStr As String = str
        Dim col As New Collection
        For Each tbd As TBDItem In model
            For Each zone As ZoneItemCDD In tbd.zones.Values
                Dim pat As Regex = New Regex(Regex.Escape(testStr), RegexOptions.IgnoreCase)
                If (pat.IsMatch(zone.name)) Then
                    col.Add(zone)
                End If
            Next
        Next
        Return col
    End Function

    ''' <summary>
    ''' Builds flat trees without group levels: under each building root, exported matches go to the
    ''' report model and the rest to the available model. Roots are added even when no zone matches.
    ''' </summary>
    Sub filterTreeView(foundZoneNodes As Collection)
        filteredReportModel.Nodes.Clear()
        filteredZonesModel.Nodes.Clear()
        For Each tbd As TBDItem In model
            Dim tbdNode As New TreeItem(tbd.name, imgs.Images("TBDDoc"), tbd)
            Dim tbdNode2 As New TreeItem(tbd.name, imgs.Images("TBDDoc"), tbd)

            For Each zne As ZoneItemCDD In foundZoneNodes
                Dim zoneNode As New TreeItem(zne.name, imgs.Images("Zone"), zne)

                ' Zones are listed only under the TBD they belong to.
                If zne.tbd Is tbd Then
                    If zne.Export Then
                        tbdNode2.Nodes.Add(zoneNode)
                    Else
                        tbdNode.Nodes.Add(zoneNode)
                    End If
                End If
            Next

            filteredReportModel.Nodes.Add(tbdNode2)
            filteredZonesModel.Nodes.Add(tbdNode)
        Next
        tvwAvailableZones.Model = filteredZonesModel
        ' The report tree switches only when the unfiltered report has nodes; otherwise it keeps
        ' showing the empty reportModel.
        If Not reportModel.Nodes.Count = 0 Then
            tvwSizedZones.Model = filteredReportModel
        End If
        tvwAvailableZones.ExpandAll()
        tvwSizedZones.ExpandAll()
        tvwSizedZones_CheckIcAssinged()
    End Sub
#End Region

#Region "Charge GB visibility and button enable/disable"
    ''' <summary>
    ''' Only one combo is live at a time; btnSet and the report drop read radIcByDaytype.Checked to
    ''' decide which one supplies the IC.
    ''' </summary>
    Private Sub radIcByDaytype_CheckedChanged(sender As Object, e As EventArgs) Handles radIcByDaytype.CheckedChanged
        If radIcByDaytype.Checked = True Then
            lblDaytype.Enabled = True
            cbxDaytypes.Enabled = True
            lblICs.Enabled = False
            cbxICs.Enabled = False
        Else
            lblDaytype.Enabled = False
            cbxDaytypes.Enabled = False
            lblICs.Enabled = True
            cbxICs.Enabled = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Applies the current size factor and IC choice to the selected report zones, using the same
    ''' rules as a drop; selected building roots are ignored.
    ''' </summary>
    Private Sub btnSet_Click(sender As Object, e As EventArgs) Handles btnSet.Click
        Dim ICNotAssignedToSizeFactor As Boolean = False
        For Each item As TreeNodeAdv In tvwSizedZones.SelectedNodes
            Dim sItem As TreeItem = TryCast(item.Tag, TreeItem)
            If sItem.ModelItem.Type = ModelItemType.Zone Then
                Dim zone As ZoneItemCDD = TryCast(sItem.ModelItem, ZoneItemCDD)
                zone.SizeFactor = ntxtSizeMargin.Text
                If radIcByDaytype.Checked Then
                    Dim selectedDaytype As String = TryCast(cbxDaytypes.SelectedItem, String)
                    If zone.DaytypeICDict.ContainsKey(selectedDaytype) Then
                        zone.AssignedIC = zone.DaytypeICDict(selectedDaytype)
                    Else
                        ICNotAssignedToSizeFactor = True
                        zone.AssignedIC = ""
                    End If
                Else
                    Dim selectedIC As String = TryCast(cbxICs.SelectedItem, String)
                    zone.AssignedIC = selectedIC
                End If
            End If
        Next
        ' Refresh redraws the columns, which read SizeFactor and AssignedIC through TreeItem.
        tvwSizedZones.Refresh()
        tvwSizedZones_CheckIcAssinged()
        If ICNotAssignedToSizeFactor Then MessageBox.Show(RM.GetString("pnlCDDZoneSetup_NoICError"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ''' <summary>
    ''' Colours each zone node red when its IC is empty and black otherwise, and returns False if
    ''' any zone is red. It works on whichever model the report tree currently shows, filtered or
    ''' not.
    ''' </summary>
    Private Function tvwSizedZones_CheckIcAssinged() As Boolean
        Dim isOK = True
        For Each treeNode As TreeNodeAdv In tvwSizedZones.AllNodes()
            Dim curr As ModelItemCCD = TryCast(treeNode.Tag, TreeItem).ModelItem
            Select Case curr.Type
                Case ModelItemType.Zone
                    If TryCast(curr, ZoneItemCDD).AssignedIC = "" Then
                        treeNode.TextColor = Color.Red
                        isOK = False
                    Else
                        treeNode.TextColor = Color.Black
                    End If
                Case ModelItemType.TBD
                Case ModelItemType.Group
            End Select
        Next
        Return isOK
    End Function

    Private Sub ntxtSizeMargin_Leave(sender As Object, e As EventArgs) Handles ntxtSizeMargin.Leave
        Dim str As String = ntxtSizeMargin.Text
        ' The raw text is compared, so only an empty box or the exact text "0" is reset to 1.
        If str = "" Then
            MessageBox.Show(RM.GetString("pnlCDDZoneSetup_SizeFractionEmpty"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ntxtSizeMargin.Text = 1
        ElseIf str = "0" Then
            MessageBox.Show(RM.GetString("pnlCDDZoneSetup_SizeFractionZero"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ntxtSizeMargin.Text = 1
        End If
    End Sub

    ''' <summary>
    ''' Checks in order that the report holds a zone, that every shown report zone has an IC, and
    ''' that the user accepts exported zones with output turned off. It then hands the model list
    ''' itself to CoolingDDZones.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        If reportModel.Nodes.Count = 0 Then
            MessageBox.Show(RM.GetString("pnlCDDZoneSetup_NoZones"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        If Not tvwSizedZones_CheckIcAssinged() Then
            MessageBox.Show(RM.GetString("pnlCDDZoneSetup_NoICError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Dim noIssuesWithOutput As Boolean = True
        ' Only the first building is scanned, since Initialise adds just one to model.
        For Each tbdItem In model.First.zones
            If tbdItem.Value.Export = True AndAlso tbdItem.Value.isExportedToTSD = False Then
                noIssuesWithOutput = False
                Exit For
            End If
        Next
        If Not noIssuesWithOutput Then
            If MessageBox.Show(RM.GetString("Warning_ZoneOutputUnchecked"), RM.GetString("Warning"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                Return False
            End If
        End If

        CoolingDDZones = model
        Return True
    End Function

End Class
