' Lets the user assign zones to dwellings using two trees: an unassigned-zone tree
' (zoneModelField), where group nodes hold one zone node per group membership, and a dwellings
' tree (dwellingModelField), where dwelling nodes hold the zones assigned to them. Initialise must
' run first. It fills both models from the shared myZGData, myZoneData and myDwellingData, then
' moves each stored zone under its dwelling. Drag and drop, the toolbar buttons and the Delete key
' then move zone nodes between the trees. Each move also updates the clsTBDZone.Dwelling link and
' calls AddZone or RemoveZone on the clsSurveyDwelling objects. Group nodes are found by name
' through FindZoneGroupNode and dwelling nodes by their data object through FindDwellingNode, and
' ValidatePage checks the final assignment.
Imports SpreadsheetLight
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports System.Runtime.InteropServices

Public Class pnlCreateDwellings

    ''' <summary>
    ''' Model behind tvaUZones: top-level group nodes whose children are zone nodes tagged with
    ''' their clsTBDZone; a group node is dropped from the top level as soon as it has no children
    ''' left.
    ''' </summary>
    Private zoneModelField As New TreeModel
    ''' <summary>
    ''' Model behind tvaDwellings: top-level DwellingNode objects tagged with their
    ''' clsSurveyDwelling, each holding the ZoneNode objects assigned to it.
    ''' </summary>
    Private dwellingModelField As New TreeModel

    ''' <summary>
    ''' Rebuilds both trees from the global data and binds them to the views, returning True. Any
    ''' runtime error jumps to L3, which calls ErrorAndExit and returns False. The zone model is
    ''' cleared first, but the dwelling model is not, so nodes from an earlier call are reused.
    ''' </summary>
    Public Function Initialise() As Boolean
        ' Sets up the page
        On Error GoTo L3

        ' Set default dwelling type
        comboAddBy.SelectedIndex = 0

        ' Add all zones and zone groups
        zoneModelField.Nodes.Clear()
        ' Each zone gets its own node under every group that contains it, so a zone in two groups
        ' appears twice; the removal loops below visit all of a zone's groups to take out every
        ' copy.
        For Each z As clsTBDZG In myZGData
            Dim zgNode As New ZoneNode(z.Name, True)
            zgNode.Image = ImageList1.Images(0)
            For Each zone As clsTBDZone In myZoneData
                If zone.ZoneGroups.Contains(z) Then
                    Dim zoneNode As New ZoneNode(zone.Name, False)
                    zoneNode.Image = ImageList1.Images(1)
                    zoneNode.Tag = zone
                    zgNode.Nodes.Add(zoneNode)
                End If
            Next

            ' Groups with no member zones are left out, so the tree never starts with an empty
            ' group.
            If zgNode.Nodes.Count > 0 Then
                zoneModelField.Nodes.Add(zgNode)
            End If
        Next

        ' Add all existing dwellings directly from the stored dwelling data
        For Each dwel As clsSurveyDwelling In myDwellingData
            Dim dwelItem As New DwellingNode()

            Dim bFoundOne As Boolean = False
            ' Reuses a node already tagged with this same clsSurveyDwelling object, so a dwelling
            ' listed twice, or left over from an earlier call, keeps a single node.
            For Each node As DwellingNode In dwellingModelField.Nodes
                If node.Tag Is dwel Then
                    dwelItem = node
                    bFoundOne = True
                    Exit For
                End If
            Next
            If Not bFoundOne Then
                dwelItem.Tag = dwel
                dwelItem.IsDwelling = True
                dwelItem.Name = dwel.Name
                dwelItem.isCold = dwel.ColdArea
                ' Cold areas get image 3 and ordinary dwellings image 2, the same images the two
                ' add buttons use.
                If dwelItem.isCold Then
                    dwelItem.Image = ImageList1.Images(3)
                Else
                    dwelItem.Image = ImageList1.Images(2)
                End If
                dwellingModelField.Nodes.Add(dwelItem)
            End If

            ' Add contents - iterate in reverse since we're removing items
            For i As Integer = zoneModelField.Nodes.Count - 1 To 0 Step -1
                ' The bounds check is needed because one pass can remove several top-level groups
                ' (a zone in several groups may empty each of them), which can leave i past the
                ' end of the list.
                If i >= zoneModelField.Nodes.Count Then
                    Continue For
                End If
                Dim node As ZoneNode = zoneModelField.Nodes(i)

                ' If this is within a dwel zone, then just add the parent to the list
                If node.Parent IsNot Nothing Then
                    ' The swap happens only when the parent is a ZoneNode flagged Dwelling; the
                    ' whole flagged group is then scanned instead of this single node.
                    If node.Parent.GetType() Is GetType(ZoneNode) Then
                        Dim parentNode As ZoneNode = node.Parent
                        If parentNode.Dwelling Then
                            node = parentNode
                        End If
                    End If
                End If

                If node.IsGroup OrElse node.Dwelling Then
                    ' Zone group - loop and add all
                    For iNode As Integer = node.Nodes.Count - 1 To 0 Step -1
                        Dim z As ZoneNode = node.Nodes(iNode)
                        Dim zone As clsTBDZone = z.Tag

                        Dim bRemove As Boolean = False
                        ' A zone belongs to this dwelling when its GUID string equals one of the
                        ' GUIDs stored on the dwelling; the first match ends the scan.
                        For Each guid As String In dwel.GUIDs
                            If zone.GUID = guid Then
                                bRemove = True
                                Exit For
                            End If
                        Next

                        If bRemove Then
                            ' A zone still linked to a different dwelling object is detached from
                            ' it first, so that old dwelling no longer lists it.
                            If zone.Dwelling IsNot Nothing AndAlso zone.Dwelling IsNot dwelItem.Tag Then
                                zone.Dwelling.RemoveZone(zone)
                            End If
                            ' The Any check keeps the same zone from being added twice when the
                            ' dwelling node was reused for a repeated dwelling.
                            If Not dwelItem.Nodes.Any(Function(n) n.Tag Is zone) Then
                                dwelItem.Nodes.Add(z)
                            End If
                            ' Only the zone's Dwelling link is set and no AddZone call is made,
                            ' since the match came from GUIDs the dwelling already stores.
                            zone.Dwelling = dwelItem.Tag

                            ' Remove any parent zone groups if empty
                            For iZG As Integer = zone.ZoneGroups.Count - 1 To 0 Step -1
                                Dim zg As clsTBDZG = zone.ZoneGroups(iZG)
                                Dim zgNode As ZoneNode = FindZoneGroupNode(zg)
                                If zgNode IsNot Nothing Then
                                    For iRemove As Integer = zgNode.Nodes.Count - 1 To 0 Step -1
                                        Dim zNode As ZoneNode = zgNode.Nodes(iRemove)
                                        If zNode.Tag Is zone Then
                                            zgNode.Nodes.Remove(zNode)
                                            Exit For
                                        End If
                                    Next
                                    ' Removing an emptied group here is what can shrink the outer
                                    ' loop's range by more than one.
                                    If zgNode.Nodes.Count = 0 Then
                                        zoneModelField.Nodes.Remove(zgNode)
                                    End If
                                End If
                            Next
                        End If
                    Next
                Else
                    ' A zone node sitting directly at the top level is checked against every GUID
                    ' with no early exit; a match on a zone that is already linked to a dwelling
                    ' ends in ErrorAndExit.
                    Dim zone As clsTBDZone = node.Tag
                    Dim bRemove As Boolean = False
                    For Each guid As String In dwel.GUIDs
                        If zone.GUID = guid Then
                            DBGMSG("found one")
                            bRemove = True
                        End If
                    Next

                    If bRemove Then
                        ' Add to Dwelling
                        If zone.Dwelling Is Nothing Then
                            If dwelItem IsNot Nothing Then
                                dwelItem.Nodes.Add(node)
                                zone.Dwelling = dwelItem.Tag

                                ' Remove any parent zone groups (if empty)
                                For iZG As Integer = zone.ZoneGroups.Count - 1 To 0 Step -1
                                    Dim zg As clsTBDZG = zone.ZoneGroups(iZG)
                                    Dim zgNode As ZoneNode = FindZoneGroupNode(zg)

                                    For iRemove As Integer = zgNode.Nodes.Count - 1 To 0 Step -1
                                        Dim zNode As ZoneNode = zgNode.Nodes(iRemove)
                                        If zNode.Tag Is zone Then
                                            zgNode.Nodes.Remove(zNode)
                                            Exit For
                                        End If
                                    Next
                                    If zgNode.Nodes.Count = 0 Then
                                        zoneModelField.Nodes.Remove(zgNode)
                                    End If
                                Next
                            End If
                        Else
                            ErrorAndExit("Unexpected error. This should never occur!")

                        End If
                    End If
                End If
            Next
        Next


        ' Set models
        tvaUZones.Model = zoneModelField
        tvaDwellings.Model = dwellingModelField

        Return True
' Reached only through On Error; the Return True above keeps the success path out of it.
L3:
        ErrorAndExit("Failed to initialise dwellings page. Delete settings file and retry.")
        Return False
    End Function

    ''' <summary>
    ''' The payload holds the model node behind each selected view node, so group nodes and zone
    ''' nodes travel in one Collection(Of ZoneNode), the only type either tree's DragEnter accepts.
    ''' </summary>
    Private Sub tvaUZones_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvaUZones.ItemDrag
        ' Package the selected zones into a list and drag & drop
        Dim data As New System.Collections.ObjectModel.Collection(Of ZoneNode)
        For Each node As TreeNodeAdv In tvaUZones.SelectedNodes
            data.Add(node.Tag)
        Next
        tvaUZones.DoDragDrop(data, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' The Copy effect is offered only for the zone collection built by the ItemDrag handlers; any
    ''' other data gets DragDropEffects.None and cannot be dropped.
    ''' </summary>
    Private Sub tvaDwellings_DragEnter(sender As Object, e As DragEventArgs) Handles tvaDwellings.DragEnter
        ' Check if we can drop a list of zones
        If e.Data.GetDataPresent(GetType(System.Collections.ObjectModel.Collection(Of ZoneNode))) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Puts the dropped zones into a dwelling chosen from the drop position, or creates new
    ''' dwellings when there is none. Any runtime error jumps to L0 and is logged with DBGVITAL, and
    ''' changes already made before the error stay in place.
    ''' </summary>
    Private Sub tvaDwellings_DragDrop(sender As Object, e As DragEventArgs) Handles tvaDwellings.DragDrop
        ' Drop the zones into a dwelling
        On Error GoTo L0
        Dim data As System.Collections.ObjectModel.Collection(Of ZoneNode) = e.Data.GetData(GetType(System.Collections.ObjectModel.Collection(Of ZoneNode)))

        ' Find the dwel node
        Dim dwel As DwellingNode = Nothing

        Dim dwelType As Type = GetType(DwellingNode)
        Dim zoneType As Type = GetType(ZoneNode)
        ' currentDropType stays Nothing for a drop on empty space or on a view node with no model
        ' node, which selects the first case below.
        Dim currentDropType As Type = Nothing
        If tvaDwellings.DropPosition.Node IsNot Nothing Then
            If tvaDwellings.DropPosition.Node.Tag IsNot Nothing Then
                currentDropType = tvaDwellings.DropPosition.Node.Tag.GetType()
            End If
        End If

        ' Select Case True runs only the first case whose condition holds; because the Nothing
        ' test comes first, the Equals calls below are never made on Nothing.
        Select Case True
            Case currentDropType Is Nothing
                ' Anywhere in the page
                ' -> create a new dwelling node and set to the drop target
                If comboAddBy.SelectedIndex = 0 Then
                    Dim newDwel As New clsSurveyDwelling()
                    newDwel.Name = "New Dwelling"
                    myDwellingData.Add(newDwel)
                    dwel = New DwellingNode
                    dwel.Image = ImageList1.Images(2)
                    dwel.Tag = newDwel
                    dwel.IsDwelling = True
                    dwel.Name = newDwel.Name
                    ' Example: dragging only the group "Ground" names the new dwelling "Ground";
                    ' dragging two items keeps "New Dwelling". Tag was set before Name because
                    ' DwellingNode.Name also writes the data object's Name.
                    If data.Count = 1 Then
                        ' Copy dragged name to dwelling name
                        newDwel.Name = data.Item(0).Name
                        dwel.Name = data.Item(0).Name
                    End If
                    dwellingModelField.Nodes.Add(dwel)
                End If
            Case currentDropType.Equals(dwelType)
                ' Drop into a dwelling
                dwel = tvaDwellings.DropPosition.Node.Tag
            ' A drop onto a zone goes to the dwelling that owns that zone, read from the view
            ' node's parent.
            Case currentDropType.Equals(zoneType)
                ' Drop into a zone -> use the parent dwelling..?
                dwel = tvaDwellings.DropPosition.Node.Parent.Tag
        End Select

        If dwel IsNot Nothing Then
            For iZone As Integer = data.Count - 1 To 0 Step -1
                Dim zone As ZoneNode = data.Item(iZone)
                ' If this is within a dwel zone, then just add the parent to the list
                If zone.Parent IsNot Nothing Then
                    If zone.Parent.GetType() Is GetType(ZoneNode) Then
                        Dim parentNode As ZoneNode = zone.Parent
                        If parentNode.Dwelling Then
                            zone = parentNode
                        End If
                    End If
                End If

                ' A group, or a group flagged Dwelling, is expanded into its child zones. Each
                ' zone is detached from any previous dwelling, added to the target node and its
                ' data, and then removed from the unassigned tree under every group it belongs to.
                If zone.IsGroup OrElse zone.Dwelling Then
                    ' If we're adding zone groups, then add the underlying zones instead
                    For i = zone.Nodes.Count - 1 To 0 Step -1
                        Dim zoneChild As ZoneNode = zone.Nodes(i)
                        Dim ZoneInTree As clsTBDZone = zoneChild.Tag

                        ' Remove from any existing dwelling
                        If ZoneInTree.Dwelling IsNot Nothing Then
                            ZoneInTree.Dwelling.RemoveZone(ZoneInTree)
                        End If

                        dwel.Nodes.Add(zoneChild)
                        dwel.Tag.AddZone(ZoneInTree)

                        ' Remove any parent zone groups (if empty)
                        For iZG As Integer = ZoneInTree.ZoneGroups.Count - 1 To 0 Step -1
                            Dim zg As clsTBDZG = ZoneInTree.ZoneGroups(iZG)
                            ' The result is used without a Nothing check, so each group of the
                            ' zone must still have a node in the unassigned tree at this point.
                            Dim zgNode As ZoneNode = FindZoneGroupNode(zg)

                            For iNode As Integer = zgNode.Nodes.Count - 1 To 0 Step -1
                                Dim zNode As ZoneNode = zgNode.Nodes(iNode)
                                If zNode.Tag Is ZoneInTree Then
                                    zgNode.Nodes.Remove(zNode)
                                    Exit For
                                End If
                            Next
                            If zgNode.Nodes.Count = 0 Then
                                zoneModelField.Nodes.Remove(zgNode)
                            End If
                        Next
                    Next
                Else
                    Dim ZoneInTree As clsTBDZone = zone.Tag
                    ' An unassigned zone is simply added. A zone that already belongs to a
                    ' dwelling is moved out of its old dwelling's node and data into the target.
                    If ZoneInTree.Dwelling Is Nothing Then
                        ' Add to Dwelling
                        If dwel IsNot Nothing Then
                            dwel.Nodes.Add(zone)
                            dwel.Tag.AddZone(ZoneInTree)

                            ' Remove any parent zone groups (if empty)
                            For iZG As Integer = ZoneInTree.ZoneGroups.Count - 1 To 0 Step -1
                                Dim zg As clsTBDZG = ZoneInTree.ZoneGroups(iZG)
                                Dim zgNode As ZoneNode = FindZoneGroupNode(zg)

                                For iNode As Integer = zgNode.Nodes.Count - 1 To 0 Step -1
                                    Dim zNode As ZoneNode = zgNode.Nodes(iNode)
                                    If zNode.Tag Is ZoneInTree Then
                                        zgNode.Nodes.Remove(zNode)
                                        Exit For
                                    End If
                                Next
                                If zgNode.Nodes.Count = 0 Then
                                    zoneModelField.Nodes.Remove(zgNode)
                                End If
                            Next
                        End If
                    Else
                        ' The old dwelling node is found through the data object; if no node holds
                        ' it, the zone stays where it is.
                        Dim wasDwel As DwellingNode = FindDwellingNode(ZoneInTree.Dwelling)
                        Dim oldDwel As clsSurveyDwelling = Nothing
                        If wasDwel IsNot Nothing Then
                            oldDwel = wasDwel.Tag
                        End If
                        If oldDwel IsNot Nothing Then
                            oldDwel.RemoveZone(ZoneInTree)
                            dwel.Tag.AddZone(ZoneInTree)

                            ' Move the node
                            wasDwel.Nodes.Remove(zone)
                            dwel.Nodes.Add(zone)
                        End If
                    End If
                End If
            Next

        Else
            ' Create a new dwelling for each zone
            For idx As Integer = data.Count - 1 To 0 Step -1

                ' With no target dwelling, each dragged item gets its own new dwelling, named
                ' after its group in per-group mode or after each zone in per-zone mode.
                Dim zone As ZoneNode = data.Item(idx)

                ' Per-group mode acts only on group nodes, or on zones inside a Dwelling-flagged
                ' group through the swap below; a plain zone dragged on its own is ignored in this
                ' mode.
                If comboAddBy.SelectedIndex = 1 Then
                    ' One dwel per group
                    ' If we're adding zone groups, then add the underlying zones instead
                    ' If this is within a dwel zone, then just add the parent to the list
                    If zone.Parent IsNot Nothing Then
                        If zone.Parent.GetType() Is GetType(ZoneNode) Then
                            Dim parentNode As ZoneNode = zone.Parent
                            If parentNode.Dwelling Then
                                zone = parentNode
                            End If
                        End If
                    End If

                    If zone.IsGroup OrElse zone.Dwelling Then
                        ' create a new dwelling..
                        Dim newDwel As New clsSurveyDwelling()
                        ' Example: dropping groups "Flat A" and "Flat B" on empty space in this
                        ' mode creates two dwellings with those names, each holding its own
                        ' group's zones.
                        newDwel.Name = zone.Name
                        myDwellingData.Add(newDwel)
                        dwel = New DwellingNode
                        dwel.Image = ImageList1.Images(2)
                        dwel.Tag = newDwel
                        dwel.IsDwelling = True
                        dwel.Name = newDwel.Name
                        dwellingModelField.Nodes.Add(dwel)

                        ' Add all zones...
                        For i = zone.Nodes.Count - 1 To 0 Step -1
                            Dim zoneChild As ZoneNode = zone.Nodes(i)
                            Dim ZoneInTree As clsTBDZone = zoneChild.Tag

                            ' Remove from any existing dwelling
                            If ZoneInTree.Dwelling IsNot Nothing Then
                                ZoneInTree.Dwelling.RemoveZone(ZoneInTree)
                            End If

                            dwel.Nodes.Add(zoneChild)
                            dwel.Tag.AddZone(ZoneInTree)

                            ' Remove any parent zone groups (if empty)
                            For iZG As Integer = ZoneInTree.ZoneGroups.Count - 1 To 0 Step -1
                                Dim zg As clsTBDZG = ZoneInTree.ZoneGroups(iZG)
                                Dim zgNode As ZoneNode = FindZoneGroupNode(zg)

                                For iNode As Integer = zgNode.Nodes.Count - 1 To 0 Step -1
                                    Dim zNode As ZoneNode = zgNode.Nodes(iNode)
                                    If zNode.Tag Is ZoneInTree Then
                                        zgNode.Nodes.Remove(zNode)
                                        Exit For
                                    End If
                                Next
                                If zgNode.Nodes.Count = 0 Then
                                    zoneModelField.Nodes.Remove(zgNode)
                                End If
                            Next
                        Next
                    End If
                Else
                    ' One dwel per zone
                    ' If we're adding zone groups, then add the underlying zones instead
                    ' If this is within a dwel zone, then just add the parent to the list
                    If zone.Parent IsNot Nothing Then
                        If zone.Parent.GetType() Is GetType(ZoneNode) Then
                            Dim parentNode As ZoneNode = zone.Parent
                            If parentNode.Dwelling Then
                                zone = parentNode
                            End If
                        End If
                    End If

                    ' Per-zone mode turns a dragged group into one new dwelling per child zone,
                    ' each named after its zone.
                    If zone.IsGroup OrElse zone.Dwelling Then
                        For i = zone.Nodes.Count - 1 To 0 Step -1
                            Dim zoneChild As ZoneNode = zone.Nodes(i)
                            Dim ZoneInTree As clsTBDZone = zoneChild.Tag

                            If ZoneInTree.Dwelling IsNot Nothing Then
                                ZoneInTree.Dwelling.RemoveZone(ZoneInTree)
                            End If

                            ' create a new dwelling..
                            Dim newDwel As New clsSurveyDwelling()
                            newDwel.Name = ZoneInTree.Name
                            myDwellingData.Add(newDwel)
                            dwel = New DwellingNode
                            dwel.Image = ImageList1.Images(2)
                            dwel.Tag = newDwel
                            dwel.IsDwelling = True
                            dwel.Name = newDwel.Name
                            dwellingModelField.Nodes.Add(dwel)

                            ' Add zone node and data...
                            dwel.Nodes.Add(zoneChild)
                            dwel.Tag.AddZone(ZoneInTree)


                            ' Remove any parent zone groups (if empty)
                            For iZG As Integer = ZoneInTree.ZoneGroups.Count - 1 To 0 Step -1
                                Dim zg As clsTBDZG = ZoneInTree.ZoneGroups(iZG)
                                Dim zgNode As ZoneNode = FindZoneGroupNode(zg)

                                For iNode As Integer = zgNode.Nodes.Count - 1 To 0 Step -1
                                    Dim zNode As ZoneNode = zgNode.Nodes(iNode)
                                    If zNode.Tag Is ZoneInTree Then
                                        zgNode.Nodes.Remove(zNode)
                                        Exit For
                                    End If
                                Next
                                If zgNode.Nodes.Count = 0 Then
                                    zoneModelField.Nodes.Remove(zgNode)
                                End If
                            Next
                        Next
                    Else
                        Dim ZoneInTree As clsTBDZone = zone.Tag
                        ' A single unassigned zone becomes a new dwelling. One already in a
                        ' dwelling is removed from it and moved into a new dwelling, but only when
                        ' the old dwelling's node can be found.
                        If ZoneInTree.Dwelling Is Nothing Then
                            ' create a new dwelling..
                            Dim newDwel As New clsSurveyDwelling()
                            newDwel.Name = ZoneInTree.Name
                            myDwellingData.Add(newDwel)
                            dwel = New DwellingNode
                            dwel.Image = ImageList1.Images(2)
                            dwel.Tag = newDwel
                            dwel.IsDwelling = True
                            dwel.Name = newDwel.Name
                            dwellingModelField.Nodes.Add(dwel)

                            ' Add zone node and data...
                            dwel.Nodes.Add(zone)
                            dwel.Tag.AddZone(ZoneInTree)

                            ' Remove any parent zone groups (if empty)
                            For iZG As Integer = ZoneInTree.ZoneGroups.Count - 1 To 0 Step -1
                                Dim zg As clsTBDZG = ZoneInTree.ZoneGroups(iZG)
                                Dim zgNode As ZoneNode = FindZoneGroupNode(zg)

                                For iNode As Integer = zgNode.Nodes.Count - 1 To 0 Step -1
                                    Dim zNode As ZoneNode = zgNode.Nodes(iNode)
                                    If zNode.Tag Is ZoneInTree Then
                                        zgNode.Nodes.Remove(zNode)
                                        Exit For
                                    End If
                                Next
                                If zgNode.Nodes.Count = 0 Then
                                    zoneModelField.Nodes.Remove(zgNode)
                                End If
                            Next
                        Else
                            Dim wasDwel As DwellingNode = FindDwellingNode(ZoneInTree.Dwelling)
                            Dim oldDwel As clsSurveyDwelling = Nothing
                            If wasDwel IsNot Nothing Then
                                oldDwel = wasDwel.Tag
                            End If
                            If oldDwel IsNot Nothing Then
                                oldDwel.RemoveZone(ZoneInTree)

                                ' create a new dwelling..
                                Dim newDwel As New clsSurveyDwelling()
                                newDwel.Name = ZoneInTree.Name
                                myDwellingData.Add(newDwel)
                                dwel = New DwellingNode
                                dwel.Image = ImageList1.Images(2)
                                dwel.Tag = newDwel
                                dwel.IsDwelling = True
                                dwel.Name = newDwel.Name
                                dwellingModelField.Nodes.Add(dwel)

                                dwel.Tag.AddZone(ZoneInTree)

                                ' Move the node
                                wasDwel.Nodes.Remove(zone)
                                dwel.Nodes.Add(zone)
                            End If

                        End If
                    End If
                End If

            Next
        End If

        ' Keeps the normal path out of the error handler at L0.
        Return
L0:
        DBGVITAL("Houston, we have a problem")
    End Sub

    ''' <summary>
    ''' Returns the dwelling node whose Tag is the given data object, or Nothing. The dictionary is
    ''' rebuilt from all top-level nodes on every call using the key type's default equality, and
    ''' ToDictionary throws if two nodes share a Tag or a Tag is Nothing.
    ''' </summary>
    Private Function FindDwellingNode(dwelling As clsSurveyDwelling) As DwellingNode
        ' Lookup for nodes
        Dim lookup As Generic.Dictionary(Of Object, Node) = dwellingModelField.Nodes.ToDictionary(Function(x) x.Tag)

        If lookup.ContainsKey(dwelling) Then
            Return lookup.Item(dwelling)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses GetSelectedZones, so dragging a dwelling drags all its zones, and dragging one zone of
    ''' an isDwelling group also drags its group mates in that dwelling.
    ''' </summary>
    Private Sub tvaDwellings_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvaDwellings.ItemDrag
        ' Package the selected zones into a list and drag & drop
        Dim data = GetSelectedZones()
        tvaDwellings.DoDragDrop(data, DragDropEffects.All)

    End Sub

    ''' <summary>
    ''' Collects the zone nodes to act on from the dwellings tree selection without duplicates; both
    ''' dragging and removal use this list.
    ''' </summary>
    Private Function GetSelectedZones() As System.Collections.ObjectModel.Collection(Of ZoneNode)

        Dim data As New System.Collections.ObjectModel.Collection(Of ZoneNode)

        Dim dwelType As Type = GetType(DwellingNode)
        Dim zoneType As Type = GetType(ZoneNode)
        Dim nodeType As Type
        For Each node As TreeNodeAdv In tvaDwellings.SelectedNodes
            ' A selected view node with no model node makes Tag.GetType throw; the Catch turns
            ' that into Nothing, so the first Case skips the node.
            Try
                nodeType = node.Tag.GetType()
            Catch ex As Exception
                nodeType = Nothing
            End Try
            ' Check if dwelling or zone
            Select Case True
                Case nodeType Is Nothing
                Case nodeType Is zoneType
                    ' zone
                    ' We could have multiple zone selected -
                    ' Have to be able to remove multiple zones only if they belong to the same dwelling
                    ' Drag to the unassigned zones to undo

                    If Not data.Contains(node.Tag) Then
                        data.Add(node.Tag)
                    End If
                    Dim zNode As ZoneNode = node.Tag
                    Dim zone As clsTBDZone = zNode.Tag

                    ' When the zone's only group is flagged isDwelling, its siblings with that
                    ' same single group are added too. Example: zones K and L in one dwelling,
                    ' each only in an isDwelling group G; selecting K returns K and L.
                    Dim onlyGroup As clsTBDZG = zone.ZoneGroups.First
                    If zone.ZoneGroups.Count = 1 AndAlso onlyGroup.isDwelling Then
                        ' parent dwelling
                        Dim dwelNode As Node = zNode.Parent
                        ' Need to add all other zones from this dwel that have an identical
                        ' zone group ancestor
                        For Each grandChild As Node In dwelNode.Nodes
                            ' Check if grandchild shares dwelling with zone
                            Dim grandData As clsTBDZone = grandChild.Tag
                            If grandData.ZoneGroups.Count = 1 AndAlso grandData.ZoneGroups.First Is onlyGroup AndAlso
                                Not data.Contains(grandChild) Then
                                data.Add(grandChild)
                            End If
                        Next
                    End If
                Case nodeType Is dwelType
                    ' dwelling
                    For Each tn As TreeNodeAdv In node.Children
                        If Not data.Contains(tn.Tag) Then
                            data.Add(tn.Tag)
                        End If
                    Next
            End Select
        Next

        Return data
    End Function


    ''' <summary>
    ''' Returns each zone in data to the unassigned tree. It clears the zone's dwelling link, calls
    ''' RemoveZone on the old dwelling and drops the node from the dwelling node. It then adds a
    ''' fresh copy of the node under every group the zone belongs to. Errors go to L0 and are
    ''' logged.
    ''' </summary>
    Private Sub RemoveZoneNodes(data As System.Collections.ObjectModel.Collection(Of ZoneNode))
        ' Remove zone nodes from dwelling zone nodes to unassigned zone group nodes
        On Error GoTo L0
        For Each zNode As ZoneNode In data
            ' Processing ends at the first group node, so it and every later entry are left
            ' unchanged.
            If zNode.IsGroup Then
                Exit For
            End If

            Dim zone As clsTBDZone = zNode.Tag
            Dim dwelling As clsSurveyDwelling = zone.Dwelling

            ' Remove from the dwelling
            zone.Dwelling = Nothing
            dwelling.RemoveZone(zone)

            ' Remove from the tree
            Dim dwelNode As DwellingNode = FindDwellingNode(dwelling)

            If dwelNode IsNot Nothing Then
                dwelNode.Nodes.Remove(zNode)
            End If

            ' Add the zone to the 2nd page
            For Each zg As clsTBDZG In zone.ZoneGroups
                ' Find node by name - add if it doesn't exist
                Dim zgNode As ZoneNode = FindZoneGroupNode(zg)
                ' A missing group node is recreated, tagged with its clsTBDZG and carrying its
                ' isDwelling flag, so a group emptied earlier reappears when one of its zones
                ' comes back.
                If zgNode Is Nothing Then
                    zgNode = New ZoneNode(zg.Name, True, zg.isDwelling)
                    zgNode.Image = ImageList1.Images(0)
                    zoneModelField.Nodes.Add(zgNode)
                    zgNode.Tag = zg
                End If

                ' Add the zone to the ZG
                Dim zNewNode As New ZoneNode(zNode.Name, False)
                zNewNode.Image = ImageList1.Images(1)
                ' The second assignment wins, so the copy keeps the zone node's current image.
                zNewNode.Image = zNode.Image
                zNewNode.Tag = zNode.Tag
                zgNode.Nodes.Add(zNewNode)

                ' This check runs after the group node and the zone copy have been added, so the
                ' zone is already back in the tree when ErrorAndExit is called.
                If zg.isDwelling Then
                    ErrorAndExit("Unexpected tree view behaviour.")
                    Return
                End If
            Next
        Next
        Return
L0:
        DBGVITAL("Houston, we have a problem")
    End Sub

    Private Sub tvaUZones_DragEnter(sender As Object, e As DragEventArgs) Handles tvaUZones.DragEnter
        ' Check if we can drop a list of zones
        If e.Data.GetDataPresent(GetType(System.Collections.ObjectModel.Collection(Of ZoneNode))) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub tvaUZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvaUZones.DragDrop
        ' The zones are read from the payload. Only zones dragged out of the dwellings tree are
        ' returned; a drop from this tree itself changes nothing.
        Dim data As System.Collections.ObjectModel.Collection(Of ZoneNode) = e.Data.GetData(GetType(System.Collections.ObjectModel.Collection(Of ZoneNode)))

        ' Only the first node is tested and the result decides for the whole payload; a drag from
        ' tvaUZones has group parents and is ignored, and an empty payload does nothing.
        If data.Count > 0 AndAlso TypeOf data(0).Parent Is DwellingNode Then
            RemoveZoneNodes(data)
        End If
    End Sub

    ''' <summary>
    ''' Searches the top-level nodes by name only and returns the first match. Two groups sharing a
    ''' name therefore share a node, and Nothing is returned once a group's node has been removed
    ''' for being empty.
    ''' </summary>
    Private Function FindZoneGroupNode(zg As clsTBDZG) As ZoneNode
        ' Return the node or null If Not found
        Dim ret As ZoneNode = Nothing

        For Each node As ZoneNode In zoneModelField.Nodes
            If node.Name = zg.Name Then
                ret = node
                Exit For
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Model node for zones in both trees and for group nodes in the unassigned tree. Tag holds the
    ''' clsTBDZone for a zone node; group nodes built in Initialise have no Tag, while those
    ''' recreated by RemoveZoneNodes hold the clsTBDZG. Name and both flags are fixed at
    ''' construction.
    ''' </summary>
    <ComVisible(False)>
    Private Class ZoneNode
        Inherits Node

        Private nameField As String
        Private isGroupField As Boolean
        Private DwellingField As Boolean

        Sub New(_name As String, _isGroup As Boolean)
            Me.nameField = _name
            Me.isGroupField = _isGroup
        End Sub
        ''' <summary>
        ''' Only this constructor sets the Dwelling flag. RemoveZoneNodes passes the group's
        ''' isDwelling value, while Initialise uses the two-argument form, so group nodes built
        ''' there are never flagged.
        ''' </summary>
        Sub New(_name As String, _isGroup As Boolean, _isSys As Boolean)
            Me.nameField = _name
            Me.isGroupField = _isGroup
            Me.DwellingField = _isSys
        End Sub

        ReadOnly Property Name As String
            Get
                Return nameField
            End Get
        End Property

        ReadOnly Property IsGroup As Boolean
            Get
                Return isGroupField
            End Get
        End Property

        ReadOnly Property Dwelling As Boolean
            Get
                Return DwellingField
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Name editing through nodDwelName is switched on only when the selected view node holds a
    ''' DwellingNode; with nothing selected, the previous setting is kept.
    ''' </summary>
    Private Sub tvaDwellings_SelectionChanged(sender As Object, e As EventArgs) Handles tvaDwellings.SelectionChanged
        ' Only allow dwellings to be editable (not zones)
        If tvaDwellings.SelectedNode IsNot Nothing Then
            Dim dwelType As Type = GetType(DwellingNode)
            Dim currentType As Type = tvaDwellings.SelectedNode.Tag.GetType()

            If currentType Is dwelType Then
                nodDwelName.EditEnabled = True
            Else
                nodDwelName.EditEnabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Model node for a dwelling or cold area in the dwellings tree; Tag holds its
    ''' clsSurveyDwelling and Nodes holds its ZoneNode children.
    ''' </summary>
    <ComVisible(False)>
    Private Class DwellingNode
        Inherits Node

        Private nameField As String
        Private isDwellingField As Boolean
        Private isColdField As Boolean = False

        ''' <summary>
        ''' Held only on the node; the creating code sets the data object's ColdArea separately.
        ''' </summary>
        Property isCold As Boolean
            Get
                Return isColdField
            End Get
            Set(value As Boolean)
                isColdField = value
            End Set
        End Property

        ''' <summary>
        ''' The setter also writes Tag.Name through late binding, so Tag must be assigned before
        ''' Name; every creation path in this class sets Tag first.
        ''' </summary>
        Property Name As String
            Get
                Return nameField
            End Get
            Set(value As String)
                nameField = value
                Me.Tag.Name = value
            End Set
        End Property

        ''' <summary>
        ''' Counts direct children, which are the zones assigned to this dwelling.
        ''' </summary>
        ReadOnly Property ZoneCount As Integer
            Get
                Return Me.Nodes.Count
            End Get
        End Property

        Property IsDwelling As Boolean
            Get
                Return isDwellingField
            End Get
            Set(value As Boolean)
                isDwellingField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Adds an empty dwelling to both myDwellingData and the tree. ValidatePage rejects it until it
    ''' holds a zone, and a second one added without renaming fails the unique-name check.
    ''' </summary>
    Private Sub tsButtonAddDwelling_Click(sender As Object, e As EventArgs) Handles tsButtonAddDwelling.Click
        ' Add a dwelling
        Dim newDwel As New clsSurveyDwelling()
        newDwel.Name = "New Dwelling"
        myDwellingData.Add(newDwel)
        Dim newNode As New DwellingNode
        newNode.Image = ImageList1.Images(2)
        newNode.Tag = newDwel
        newNode.IsDwelling = True
        newNode.Name = newDwel.Name
        dwellingModelField.Nodes.Add(newNode)
        tvaDwellings.Refresh()
    End Sub

    ''' <summary>
    ''' The Delete key and the toolbar delete button share ButtonRemove.
    ''' </summary>
    Private Sub tvaDwellings_KeyDown(sender As Object, e As KeyEventArgs) Handles tvaDwellings.KeyDown
        If e.KeyCode = Keys.Delete Then
            ButtonRemove()
        End If
    End Sub

    Private Sub tsDeleteDwelling_Click(sender As Object, e As EventArgs) Handles tsDeleteDwelling.Click
        ButtonRemove()
    End Sub

    ''' <summary>
    ''' Zones go back to the unassigned tree before dwellings are dropped. For a selected dwelling,
    ''' GetSelectedZones already includes its zones, so they return rather than vanish with the
    ''' node; selecting only zones leaves their dwellings in place, possibly empty.
    ''' </summary>
    Private Sub ButtonRemove()
        Dim data = GetSelectedZones()
        RemoveZoneNodes(data)
        RemoveDwellings()
    End Sub

    ''' <summary>
    ''' Every selected dwelling node is removed from myDwellingData and from the tree, whether or
    ''' not it still has zones. The removal waits for a second loop so the tree does not change
    ''' while SelectedNodes is being read.
    ''' </summary>
    Private Sub RemoveDwellings()
        ' Remove any empty dwellings
        Dim toRemove As New System.Collections.ObjectModel.Collection(Of DwellingNode)

        For Each node As TreeNodeAdv In tvaDwellings.SelectedNodes
            If node.Tag IsNot Nothing Then
                If node.Tag.GetType() Is GetType(DwellingNode) Then
                    ' remove the dwelling and not the zone
                    Dim dwelNode As DwellingNode = node.Tag
                    Dim dwelling As clsSurveyDwelling = dwelNode.Tag
                    myDwellingData.Remove(dwelling)
                    toRemove.Add(dwelNode)
                End If
            End If
        Next
        For Each node In toRemove
            node.Parent.Nodes.Remove(node)
        Next
    End Sub

    Private Sub tsButtonDwelExpand_Click(sender As Object, e As EventArgs) Handles tsButtonDwelExpand.Click
        tvaDwellings.ExpandAll()
    End Sub

    Private Sub tsButtonDwelCollapse_Click(sender As Object, e As EventArgs) Handles tsButtonDwelCollapse.Click
        tvaDwellings.CollapseAll()
    End Sub

    ''' <summary>
    ''' Runs the checks in order and stops at the first failure, showing one MsgBox and returning
    ''' False.
    ''' </summary>
    Public Function ValidatePage() As Boolean
        ' Return true if all dwellings have valid names,
        ' contain at least 1 zone
        ' and have unique names

        ' Check if there are any dwellings
        If dwellingModelField.Nodes.Count = 0 Then
            MsgBox("No dwellings have been specified.", vbExclamation, "SAP Geometry Tool")
            Return False
        End If

        For Each node As DwellingNode In dwellingModelField.Nodes
            If node.Name.Contains("=") OrElse node.Name.Contains(";") Then
                MsgBox("Invalid dwelling name: " & Chr(34) & node.Name & Chr(34) & "." & vbCr & vbLf &
                       "The following characters cannot be used in a dwelling name:" & vbCr & vbLf &
                       "; =", vbExclamation, "SAP Geometry Tool")
                Return False
            End If

            ' A name of exactly 24 characters passes; one of 25 fails.
            If Len(node.Name) > 24 Then
                MsgBox("Invalid dwelling name: " & Chr(34) & node.Name & Chr(34) & "." & vbCr & vbLf &
                       "Maximum dwelling name length 24 characters.", vbExclamation, "SAP Geometry Tool")
                Return False
            End If
        Next

        ' Check for empty dwellings
        For Each node As DwellingNode In dwellingModelField.Nodes
            ' An empty dwelling is reported by name; those made by the add buttons stay empty
            ' until zones are dropped into them.
            If node.Nodes.Count = 0 Then
                MsgBox(Chr(34) & node.Name & Chr(34) & " contains no zones.", vbExclamation, "SAP Geometry Tool")
                Return False
            End If
        Next


        For Each node As DwellingNode In dwellingModelField.Nodes
            Dim name As String = node.Name
            For Each n2 As DwellingNode In dwellingModelField.Nodes
                ' Nodes are compared by reference so a dwelling is never matched with itself.
                ' Every pair is checked, so the cost grows with the square of the dwelling count;
                ' two dwellings both named "Flat 1" stop at the first pair found.
                If n2 IsNot node Then
                    If n2.Name = name Then
                        MsgBox("There are two dwellings called " & Chr(34) & name & Chr(34) & ".", vbExclamation, "SAP Geometry Tool")
                        Return False
                    End If
                End If
            Next
        Next

        Return True
    End Function

    Private Sub tsButtonZoneExpand_Click(sender As Object, e As EventArgs) Handles tsButtonZoneExpand.Click
        tvaUZones.ExpandAll()
    End Sub

    Private Sub tsButtonZoneCollapse_Click(sender As Object, e As EventArgs) Handles tsButtonZoneCollapse.Click
        tvaUZones.CollapseAll()
    End Sub

    ''' <summary>
    ''' Same steps as adding a dwelling, but marks both the data (ColdArea) and the node (isCold) as
    ''' cold and uses image 3, the image Initialise picks for stored cold areas.
    ''' </summary>
    Private Sub tsButtonAddColdArea_Click(sender As Object, e As EventArgs) Handles tsButtonAddColdArea.Click
        ' Add a cold area
        Dim newDwel As New clsSurveyDwelling()
        newDwel.Name = "New Cold Area"
        newDwel.ColdArea = True
        myDwellingData.Add(newDwel)
        Dim newNode As New DwellingNode
        newNode.Image = ImageList1.Images(3)
        newNode.Tag = newDwel
        newNode.IsDwelling = True
        newNode.Name = newDwel.Name
        newNode.isCold = True
        dwellingModelField.Nodes.Add(newNode)
        tvaDwellings.Refresh()
    End Sub
End Class
