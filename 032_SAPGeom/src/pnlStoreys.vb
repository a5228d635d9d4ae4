' Builds and edits a tree that groups dwelling zones into storeys, keeping the tree model in step
' with the storey, zone and dwelling collections held outside this class. GuessLevels repeatedly
' takes the lowest dwelling zone that has no storey and attaches it to a storey whose level lies
' within 1.5 of that zone's lowest Z, or creates a new storey for it. UpdateStoreyInfo rebuilds
' the tree from stored storey data, re-links zones by GUID, then calls GuessLevels to place
' whatever is left. Toolbar, key and drag-and-drop handlers add, delete and regroup storeys, and
' ValidatePage checks the result before the page is accepted.
Imports System.Collections.ObjectModel

Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls

''' <summary>
''' Panel around tvaStoreys, whose top level holds storey nodes with zone nodes beneath. Each model
''' node's Tag holds its data object (a clsSurveyStorey or a clsTBDZone), while each TreeNodeAdv's
''' Tag holds the model node.
''' </summary>
Public Class pnlStoreys

    ''' <summary>
    ''' Top-level node for one storey. Tag must hold the clsSurveyStorey before Name is assigned,
    ''' because the setter writes the new name through to Tag.Name.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)>
    Private Class StoreyNode
        Inherits Node

        Private nameField As String
        Private isStoreyField As Boolean

        ''' <summary>
        ''' Leaves Tag untouched, so it can run before the storey object is attached. Every call in
        ''' this file passes True for the flag.
        ''' </summary>
        Public Sub New(ByVal _name As String, ByVal _isSys As Boolean)
            nameField = _name
            isStoreyField = _isSys
        End Sub

        Public Property Name As String
            Set(value As String)
                nameField = value
                ' Late-bound write that keeps the storey object's name equal to the node's name,
                ' so a rename in the tree reaches the data.
                Tag.Name = value
            End Set
            Get
                Return nameField
            End Get
        End Property

        Public ReadOnly Property ZoneCount As Integer
            Get
                ' Direct children only, which are the zone nodes placed under this storey.
                Return Nodes.Count
            End Get
        End Property

        Public Property IsStorey() As Boolean
            Get
                Return isStoreyField
            End Get
            Set(ByVal value As Boolean)
                isStoreyField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Node for one zone, with its clsTBDZone in Tag. The drag-drop code treats a True Storey flag
    ''' as a node that groups other zone nodes, but every node built in this file passes False.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)>
    Private Class StZoneNode
        Inherits Node

        Private nameField As String
        Private StoreyField As Boolean

        ''' <summary>
        ''' StoreyField keeps its default False here.
        ''' </summary>
        Public Sub New(ByVal _name As String)
            nameField = _name
        End Sub

        Public Sub New(ByVal _name As String, ByVal _isSys As Boolean)
            nameField = _name
            StoreyField = _isSys
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return nameField
            End Get
        End Property

        Public ReadOnly Property Storey() As Boolean
            Get
                Return StoreyField
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Model bound to tvaStoreys. Initialise and UpdateStoreyInfo clear it and refill it before
    ''' rebinding.
    ''' </summary>
    Private storeyModelField As TreeModel = New TreeModel

    Private isInitialisedField As Boolean = False

    ''' <summary>
    ''' Set by Initialise; nothing in this file reads it.
    ''' </summary>
    Public Property isInitialised() As Boolean
        Get
            Return isInitialisedField
        End Get
        Set(ByVal value As Boolean)
            isInitialisedField = value
        End Set
    End Property

    ''' <summary>
    ''' Starts from an empty model, lets GuessLevels create storey nodes for every dwelling zone
    ''' that has no storey, then binds the filled model to the view.
    ''' </summary>
    Public Function Initialise() As Boolean
        storeyModelField.Nodes.Clear()

        GuessLevels()
        tvaStoreys.Model = storeyModelField
        isInitialised = True
    End Function

    ' Finds the lowest Z of any zone which is part of a dwelling. If checkonlystoreyless=true, then
    ' only zones with a null .Storey are checked.
    Public Function FindLowestBuildingZ(ByVal checkonlystoreyless) As Single
        ' Upper sentinel: if no zone qualifies, the result stays 999999.
        Dim lowestsofar As Single = 999999

        For Each z As clsTBDZone In myZoneData
            If z.Dwelling IsNot Nothing Then
                ' The parameter is untyped, so it arrives as Object and is converted to Boolean
                ' here.
                If checkonlystoreyless Then
                    If z.Storey Is Nothing AndAlso (z.LowestZ < lowestsofar) Then lowestsofar = z.LowestZ
                Else
                    If (z.LowestZ < lowestsofar) Then lowestsofar = z.LowestZ
                End If
            End If
        Next

        FindLowestBuildingZ = lowestsofar
    End Function

    ''' <summary>
    ''' Example: dwelling zones with lowest Z 0.0, 0.2 and 2.8 and no storeys. The first pass takes
    ''' 0.0, finds no storey, and creates "Ground Floor" at level 0.0. The next pass takes 0.2,
    ''' which is within 1.5, so it joins. If CalculateLevel keeps that level near 0, 2.8 is too far
    ''' away and gets a new "First Floor".
    ''' </summary>
    Public Sub GuessLevels()
        Dim lowestsofar As Single = 99999
        Dim lowestzone As clsTBDZone = Nothing

        ' Each pass assigns a Storey to at most one zone, removing it from the candidates. The
        ' loop ends only when no dwelling zone is left without a storey.
        Do
            lowestsofar = 99999
            lowestzone = Nothing

            For Each z As clsTBDZone In myZoneData
                If z.Dwelling IsNot Nothing AndAlso z.Storey Is Nothing Then
                    ' Both statements after the colon belong to the single-line If. Strict < means
                    ' that on equal heights the zone found first in myZoneData wins.
                    If z.LowestZ < lowestsofar Then lowestsofar = z.LowestZ : lowestzone = z
                End If
            Next

            If lowestzone Is Nothing Then Exit Do

            Dim thisStorey As clsSurveyStorey = Nothing

            ' The storey's tree node is located by reference equality between each node's Tag and
            ' the storey object.
            If FindClosestStorey(lowestzone, thisStorey) Then
                For Each zn As StoreyNode In storeyModelField.Nodes
                    If zn.Tag Is thisStorey Then
                        Dim newnode As New StZoneNode(lowestzone.Name, False)
                        newnode.Tag = lowestzone

                        ' Icon choice: a living-area GUID gives image 2, a cold zone gives image
                        ' 3, and any other zone gives image 1. The same rule is repeated wherever
                        ' zone nodes are built.
                        If myLivingGUIDs.Contains(lowestzone.GUID) Then
                            newnode.Image = Me.ImageList1.Images(2)
                        Else
                            If ZoneIsCold(lowestzone) Then
                                newnode.Image = Me.ImageList1.Images(3)
                            Else
                                newnode.Image = Me.ImageList1.Images(1)
                            End If
                        End If

                        zn.Nodes.Add(newnode)

                        thisStorey.GUIDs.Add(lowestzone.GUID, lowestzone.GUID)    ' Bit pointless at the moment
                        ' Setting Storey takes this zone out of the next pass's candidates.
                        lowestzone.Storey = thisStorey
                        thisStorey.CalculateLevel()
                        ' Leaves the node search and starts the next pass of the Do loop, so the
                        ' zone is added to exactly one storey node.
                        GoTo NEXTLEVEL
                    End If
                Next
            Else
                ' The name index starts at the current storey count, so the first storey of an
                ' empty list is "Ground Floor". Names already in use are skipped: with two storeys
                ' where "Second Floor" is taken, the next tried is "Third Floor".
                Dim sn = myStoreyData.Count
                While (StoreyNameInUse(InitialStoreyName(sn)))
                    sn = sn + 1
                End While

                Dim newstorey As clsSurveyStorey = New clsSurveyStorey
                newstorey.Name = InitialStoreyName(sn)
                ' FindLowestBuildingZ(True) applies the same filter as the search above, so this
                ' equals the chosen zone's own LowestZ.
                newstorey.Level = FindLowestBuildingZ(True)
                myStoreyData.Add(newstorey)

                Dim newstoreynode As New StoreyNode(newstorey.Name, True)
                newstoreynode.Image = Me.ImageList1.Images(0)
                newstoreynode.Tag = newstorey
                storeyModelField.Nodes.Add(newstoreynode)

                Dim newnode As New StZoneNode(lowestzone.Name, False)
                newnode.Tag = lowestzone

                If myLivingGUIDs.Contains(lowestzone.GUID) Then
                    newnode.Image = Me.ImageList1.Images(2)
                Else
                    If ZoneIsCold(lowestzone) Then
                        newnode.Image = Me.ImageList1.Images(3)
                    Else
                        newnode.Image = Me.ImageList1.Images(1)
                    End If
                End If

                newstoreynode.Nodes.Add(newnode)

                newstorey.GUIDs.Add(lowestzone.GUID, lowestzone.GUID)    ' Bit pointless at the moment
                lowestzone.Storey = newstorey
                newstorey.CalculateLevel()

            End If
NEXTLEVEL:
        Loop

    End Sub

    ''' <summary>
    ''' Linear scan of myStoreyData using an exact comparison of the Name values.
    ''' </summary>
    Public Function StoreyNameInUse(ByVal storeyname As String) As Boolean
        For Each sty As clsSurveyStorey In myStoreyData
            If sty.Name = storeyname Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Picks the storey whose Level is nearest the zone's LowestZ, provided the distance is
    ''' strictly below 1.5. Example: a zone at 2.6 with storeys at 0.0 and 2.7 gives distances 2.6
    ''' and 0.1, so the 2.7 storey is chosen. thisStorey is written only on a match, and on ties the
    ''' earlier storey is kept.
    ''' </summary>
    Public Function FindClosestStorey(ByVal myzone As clsTBDZone, ByRef thisStorey As clsSurveyStorey) As Boolean
        Dim lowestsofar As Single = 99999
        Dim gotit As Boolean = False

        For Each aSty As clsSurveyStorey In myStoreyData
            ' The absolute distance is formed by hand on the next line, so storeys above and below
            ' the zone count equally.
            Dim zDist As Single = aSty.Level - myzone.LowestZ

            If zDist < 0 Then zDist = -zDist

            If zDist < 1.5 AndAlso zDist < lowestsofar Then
                lowestsofar = zDist
                thisStorey = aSty
                gotit = True
            End If
        Next

        Return gotit

    End Function

    ''' <summary>
    ''' Indexes 0 to 10 map to named floors; any other value, including negatives, gives "Level "
    ''' followed by the number, e.g. 11 gives "Level 11".
    ''' </summary>
    Public Function InitialStoreyName(ByVal index As Integer) As String
        Select Case index
            Case 0
                Return "Ground Floor"
            Case 1
                Return "First Floor"
            Case 2
                Return "Second Floor"
            Case 3
                Return "Third Floor"
            Case 4
                Return "Fourth Floor"
            Case 5
                Return "Fifth Floor"
            Case 6
                Return "Sixth Floor"
            Case 7
                Return "Seventh Floor"
            Case 8
                Return "Eighth Floor"
            Case 9
                Return "Ninth Floor"
            Case 10
                Return "Tenth Floor"
            Case Else
                Return "Level " & index
        End Select

    End Function

    ''' <summary>
    ''' Rebuilds the tree from myStoreyData. The first pass creates a node per storey and, after a
    ''' setup file has been read, sets Storey on zones whose GUID is listed in that storey. The
    ''' second pass hangs each dwelling zone that has a storey under its storey node and refills the
    ''' GUID lists. GuessLevels then places zones still without a storey.
    ''' </summary>
    Public Sub UpdateStoreyInfo()
        storeyModelField.Nodes.Clear()

        For Each aSty As clsSurveyStorey In myStoreyData
            aSty.CalculateLevel()

            Dim stNode As New StoreyNode(aSty.Name, True)
            stNode.Image = Me.ImageList1.Images(0)
            stNode.Tag = aSty
            storeyModelField.Nodes.Add(stNode)

            If HaveReadSetupFile Then
                For Each aZone As clsTBDZone In myZoneData
                    For Each zguid As String In aSty.GUIDs
                        If aZone.GUID = zguid Then aZone.Storey = aSty
                    Next
                Next
            End If

            ' The list is emptied here and refilled in the second pass from the zones actually
            ' placed below this storey.
            aSty.GUIDs.Clear()
        Next

        For Each aZone As clsTBDZone In myZoneData
            If aZone.Dwelling IsNot Nothing AndAlso aZone.Storey IsNot Nothing Then
                Dim newNode As New StZoneNode(aZone.Name, False)
                newNode.Tag = aZone

                If myLivingGUIDs.Contains(aZone.GUID) Then
                    newNode.Image = Me.ImageList1.Images(2)
                Else
                    If ZoneIsCold(aZone) Then
                        newNode.Image = Me.ImageList1.Images(3)
                    Else
                        newNode.Image = Me.ImageList1.Images(1)
                    End If
                End If

                For Each storeyn As StoreyNode In storeyModelField.Nodes
                    ' Matching is by name, not by object, so when two storeys share a name every
                    ' such zone goes under the first node with that name.
                    If storeyn.Name = aZone.Storey.Name Then
                        storeyn.Nodes.Add(newNode)
                        storeyn.Tag.GUIDs.Add(aZone.GUID, aZone.GUID)
                        GoTo GotIt
                    End If
                Next
GotIt:
                ' Adding to a storey node sets Parent, so Nothing here means no storey node
                ' carried the zone's storey name.
                If newNode.Parent Is Nothing Then ErrorAndExit("Unexpected failure while updating storey info.") : Exit Sub
            End If
        Next

        ' Runs after the stored assignments are restored, so only zones the stored data left
        ' unassigned are guessed.
        GuessLevels()
        tvaStoreys.Model = storeyModelField
    End Sub

    Private Sub tsStoreyExpand_Click(sender As Object, e As EventArgs) Handles tsStoreyExpand.Click
        tvaStoreys.ExpandAll()
    End Sub

    Private Sub tsStoreyCollapse_Click(sender As Object, e As EventArgs) Handles tsStoreyCollapse.Click
        tvaStoreys.CollapseAll()
    End Sub

    ''' <summary>
    ''' Adds an empty storey with no uniqueness check. ValidatePage later rejects duplicate names
    ''' and storeys with no zones.
    ''' </summary>
    Private Sub tsButtonStoreyAdd_Click(sender As Object, e As EventArgs) Handles tsButtonStoreyAdd.Click
        Dim newstorey As clsSurveyStorey = New clsSurveyStorey
        newstorey.Name = "New Storey"
        myStoreyData.Add(newstorey)
        Dim newstoreynode As New StoreyNode(newstorey.Name, True)
        newstoreynode.Image = Me.ImageList1.Images(0)
        newstoreynode.Tag = newstorey
        storeyModelField.Nodes.Add(newstoreynode)
        tvaStoreys.Refresh()
    End Sub

    Private Sub tsButtonStoreyDelete_Click(sender As Object, e As EventArgs) Handles tsButtonStoreyDelete.Click
        ButtonRemove()
    End Sub

    Private Sub ButtonRemove()
        RemoveDwellings()
    End Sub

    ''' <summary>
    ''' Deletes the selected storeys that have no zones and ignores selected zone nodes. The first
    ''' storey found with zones stops the loop, but storeys already handled before it are still
    ''' deleted.
    ''' </summary>
    Private Sub RemoveDwellings()
        Dim torem As Collection(Of StoreyNode) = New Collection(Of StoreyNode)

        For Each nde As TreeNodeAdv In tvaStoreys.SelectedNodes
            ' OrElse skips the type check when Tag is Nothing. The check requires exactly
            ' StoreyNode.
            If nde.Tag Is Nothing OrElse nde.Tag.GetType IsNot GetType(StoreyNode) Then Continue For
            Dim aStoreyNode As StoreyNode = nde.Tag

            If aStoreyNode.Nodes.Count > 0 Then
                MsgBox("Cannot delete storeys which have assigned zones.")
                Exit For
            End If

            Dim aStorey As clsSurveyStorey = aStoreyNode.Tag
            myStoreyData.Remove(aStorey)

            ' Removal from the tree waits until after the loop, so the selection being enumerated
            ' is not changed mid-loop.
            torem.Add(aStoreyNode)
        Next

        For Each stN As StoreyNode In torem
            stN.Parent.Nodes.Remove(stN)
        Next
    End Sub


    ''' <summary>
    ''' Checks run in order: at least one storey exists, names avoid '=' and ';', every storey has a
    ''' zone, and names are unique. The first failure shows a message and returns False.
    ''' </summary>
    Public Function ValidatePage() As Boolean
        If storeyModelField.Nodes.Count = 0 Then ErrorAndExit("This error should never appear!") : Return False

        For Each nde As StoreyNode In storeyModelField.Nodes
            If nde.Name.Contains("=") OrElse nde.Name.Contains(";") Then
                MsgBox("Invalid storey name: """ & nde.Name & """." & vbCrLf & "The following characters cannot be used in a storey name:" & vbCrLf & "; =", MsgBoxStyle.Exclamation, "SAP Geometry Tool")
                Return False
            End If
        Next

        ' The following is also enforced in the TBD, but not a bad idea to get out of the way now, and
        ' allows a nicer interface.
        For Each nde As StoreyNode In storeyModelField.Nodes
            If nde.Nodes.Count = 0 Then
                MsgBox("""" & nde.Name & """ contains no zones.", MsgBoxStyle.Exclamation, "SAP Geometry Tool")
                Return False
            End If
        Next


        ' Every pair is compared; the identity test stops a node from matching itself.
        For Each nde As StoreyNode In storeyModelField.Nodes
            Dim str As String = nde.Name

            For Each node2 As StoreyNode In storeyModelField.Nodes
                If (nde Is node2) Then Continue For
                If node2.Name = str Then
                    MsgBox("There are two storeys called """ & str & """.", MsgBoxStyle.Exclamation, "SAP Geometry Tool")
                    Return False
                End If
            Next
        Next

        Return True
    End Function


#Region "Drag drop"


    ''' <summary>
    ''' Works out the target storey from the drop position: empty space creates a new storey, a
    ''' storey node is used directly, and a zone node gives its parent storey. Any other Tag type
    ''' leaves no target, which sends each dropped zone to a new storey of its own. Any runtime
    ''' error jumps to BadException.
    ''' </summary>
    Private Sub tvaStoreys_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles tvaStoreys.DragDrop
        On Error GoTo BadException
        ' The payload is the collection built by GetSelectedZones in ItemDrag; DragEnter only
        ' accepts drags carrying that type.
        Dim listOfDroppedTags As Collection(Of StZoneNode) = e.Data.GetData(GetType(Collection(Of StZoneNode)))
        Dim targetStorey As StoreyNode = Nothing

        Dim storeyType As Type = GetType(StoreyNode)
        Dim zoneType As Type = GetType(StZoneNode)
        Dim targetType As Type = Nothing

        If tvaStoreys.DropPosition.Node IsNot Nothing AndAlso tvaStoreys.DropPosition.Node.Tag IsNot Nothing Then
            targetType = tvaStoreys.DropPosition.Node.Tag.GetType
        End If

        ' Cases are tested in order and the first True one wins. Testing for Nothing first keeps
        ' the later Equals calls off a null targetType.
        Select Case True
            Case targetType Is Nothing
                Dim newstorey As clsSurveyStorey = New clsSurveyStorey
                newstorey.Name = "New Storey"
                myStoreyData.Add(newstorey)
                targetStorey = New StoreyNode(newstorey.Name, True)
                targetStorey.Image = Me.ImageList1.Images(0)
                targetStorey.Tag = newstorey

                ' With a single dropped zone, both the storey object and its node take the zone's
                ' name. Tag is already set, so the node's setter renames the object too.
                If listOfDroppedTags.Count = 1 Then newstorey.Name = listOfDroppedTags(0).Name : targetStorey.Name = listOfDroppedTags(0).Name

                storeyModelField.Nodes.Add(targetStorey)
            Case targetType.Equals(storeyType)
                targetStorey = tvaStoreys.DropPosition.Node.Tag
            Case targetType.Equals(zoneType)
                targetStorey = tvaStoreys.DropPosition.Node.Parent.Tag
            Case Else
        End Select

        If targetStorey IsNot Nothing Then
            ' Runs backwards by index; the dropped list itself is not changed in the loop.
            For i As Integer = listOfDroppedTags.Count - 1 To 0 Step -1
                Dim selectedTag As StZoneNode = listOfDroppedTags(i)

                ' If it is two levels down, then get the zone instead.
                If selectedTag.Parent IsNot Nothing AndAlso selectedTag.Parent.GetType Is GetType(StZoneNode) Then
                    Dim pnd As StZoneNode = selectedTag.Parent
                    If pnd.Storey Then selectedTag = pnd
                End If

                If selectedTag.Storey Then
                    ' Runs backwards so that, if adding a node to the target takes it out of
                    ' selectedTag.Nodes, the remaining indices stay valid.
                    For j As Integer = selectedTag.Nodes.Count - 1 To 0 Step -1
                        Dim anode As StZoneNode = selectedTag.Nodes(j)
                        Dim aZone As clsTBDZone = anode.Tag

                        ' Detaches the zone from its old storey object before adding it to the
                        ' target storey object.
                        If aZone.Storey IsNot Nothing Then aZone.Storey.RemoveZone(aZone)

                        targetStorey.Nodes.Add(anode)
                        targetStorey.Tag.AddZone(aZone)
                    Next
                Else
                    Dim toadd As clsTBDZone = selectedTag.Tag
                    ' An unassigned zone only needs adding. An assigned zone moves only if its old
                    ' storey's tree node is found; otherwise nothing changes.
                    If toadd.Storey Is Nothing Then
                        If Not targetStorey Is Nothing Then
                            targetStorey.Nodes.Add(selectedTag)
                            targetStorey.Tag.AddZone(toadd)
                        End If
                    Else
                        Dim storeyTreeNode As StoreyNode = FindStoreyNode(toadd.Storey)
                        Dim storey As clsSurveyStorey = Nothing

                        If storeyTreeNode IsNot Nothing Then storey = storeyTreeNode.Tag

                        If Not storey Is Nothing Then
                            storey.RemoveZone(toadd)
                            targetStorey.Tag.AddZone(toadd)
                            ' The node leaves its old storey node before joining the target.
                            storeyTreeNode.Nodes.Remove(selectedTag)
                            targetStorey.Nodes.Add(selectedTag)
                        End If
                    End If
                End If
            Next
        Else
            ' No target storey: each dropped zone gets a new storey named after that zone.
            For i As Integer = listOfDroppedTags.Count - 1 To 0 Step -1
                Dim selectedTag As StZoneNode = listOfDroppedTags(i)

                ' If it is two levels down, then get the zone instead.
                If selectedTag.Parent IsNot Nothing AndAlso selectedTag.Parent.GetType Is GetType(StZoneNode) Then
                    Dim pnd As StZoneNode = selectedTag.Parent
                    If pnd.Storey Then selectedTag = pnd
                End If

                If selectedTag.Storey Then
                    For j As Integer = selectedTag.Nodes.Count - 1 To 0 Step -1
                        Dim anode As StZoneNode = selectedTag.Nodes(j)
                        Dim aZone As clsTBDZone = anode.Tag

                        If aZone.Storey IsNot Nothing Then aZone.Storey.RemoveZone(aZone)

                        Dim newstorey As clsSurveyStorey = New clsSurveyStorey
                        newstorey.Name = aZone.Name
                        myStoreyData.Add(newstorey)
                        targetStorey = New StoreyNode(newstorey.Name, True)
                        targetStorey.Image = Me.ImageList1.Images(0)
                        storeyModelField.Nodes.Add(targetStorey)

                        targetStorey.Nodes.Add(anode)
                        targetStorey.Tag.AddZone(aZone)

                    Next
                Else
                    Dim toadd As clsTBDZone = selectedTag.Tag
                    If toadd.Storey Is Nothing Then
                        Dim newstorey As clsSurveyStorey = New clsSurveyStorey
                        newstorey.Name = toadd.Name
                        myStoreyData.Add(newstorey)
                        targetStorey = New StoreyNode(newstorey.Name, True)
                        targetStorey.Image = Me.ImageList1.Images(0)
                        storeyModelField.Nodes.Add(targetStorey)

                        targetStorey.Nodes.Add(selectedTag)
                        targetStorey.Tag.AddZone(toadd)
                    Else
                        Dim storeyTreeNode As StoreyNode = FindStoreyNode(toadd.Storey)
                        Dim storey As clsSurveyStorey = Nothing

                        If storeyTreeNode IsNot Nothing Then storey = storeyTreeNode.Tag

                        If Not storey Is Nothing Then
                            storey.RemoveZone(toadd)

                            Dim newstorey As clsSurveyStorey = New clsSurveyStorey
                            newstorey.Name = toadd.Name
                            myStoreyData.Add(newstorey)
                            targetStorey = New StoreyNode(newstorey.Name, True)
                            targetStorey.Image = Me.ImageList1.Images(0)
                            storeyModelField.Nodes.Add(targetStorey)

                            targetStorey.Tag.AddZone(toadd)

                            storeyTreeNode.Nodes.Remove(selectedTag)
                            targetStorey.Nodes.Add(selectedTag)
                        End If
                    End If
                End If
            Next
        End If
        Exit Sub

BadException:
        DBGVITAL("Houston, we have a problem")
    End Sub

    ''' <summary>
    ''' Only the zone-collection payload is accepted, shown as a copy; anything else is refused.
    ''' </summary>
    Private Sub tvaStoreys_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles tvaStoreys.DragEnter
        If e.Data.GetDataPresent(GetType(Collection(Of StZoneNode))) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Packages the current selection as a collection of zone nodes and starts the drag with it.
    ''' </summary>
    Private Sub tvaStoreys_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles tvaStoreys.ItemDrag
        Dim aNodeCollection As Collection(Of StZoneNode) = GetSelectedZones()
        tvaStoreys.DoDragDrop(aNodeCollection, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' A selected zone node is added directly, and a selected storey node adds all its children.
    ''' Contains stops duplicates when a storey and one of its zones are both selected. A Tag that
    ''' is Nothing makes GetType throw, which the Try turns into a skipped entry.
    ''' </summary>
    Private Function GetSelectedZones() As Collection(Of StZoneNode)
        Dim toreturn As Collection(Of StZoneNode) = New Collection(Of StZoneNode)
        Dim storeyType As Type = GetType(StoreyNode)
        Dim zoneType As Type = GetType(StZoneNode)


        For Each nde As TreeNodeAdv In tvaStoreys.SelectedNodes
            Dim aDropType As Type

            Try
                aDropType = nde.Tag.GetType
            Catch ex As Exception
                aDropType = Nothing
            End Try

            Select Case True
                Case aDropType Is Nothing
                Case aDropType Is zoneType
                    If Not toreturn.Contains(nde.Tag) Then toreturn.Add(nde.Tag)
                Case aDropType Is storeyType
                    For Each znde As TreeNodeAdv In nde.Children
                        If Not toreturn.Contains(znde.Tag) Then toreturn.Add(znde.Tag)
                    Next
                Case Else
            End Select
        Next

        Return toreturn
    End Function

    ''' <summary>
    ''' Builds a dictionary each call from the top-level nodes, keyed by each node's Tag. It returns
    ''' Nothing when no node's Tag is the given storey.
    ''' </summary>
    Private Function FindStoreyNode(ByVal storey As clsSurveyStorey) As StoreyNode
        Dim aDict = storeyModelField.Nodes.ToDictionary(
            Function(x) x.Tag)

        If aDict.ContainsKey(storey) Then
            FindStoreyNode = aDict(storey)
        Else
            FindStoreyNode = Nothing
        End If
    End Function


#End Region

    Private Sub tvaStoreys_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tvaStoreys.KeyDown
        ' Delete follows the same path as the toolbar delete button.
        If e.KeyCode = Keys.Delete Then ButtonRemove()
    End Sub


    ''' <summary>
    ''' The first dwelling whose GUID list contains the zone's GUID decides, returning that
    ''' dwelling's ColdArea. A zone listed in no dwelling counts as not cold.
    ''' </summary>
    Private Function ZoneIsCold(ByVal z As clsTBDZone) As Boolean
        For Each dwg As clsSurveyDwelling In myDwellingData
            For Each aGUID As String In dwg.GUIDs
                If aGUID = z.GUID Then Return dwg.ColdArea
            Next
        Next

        Return False

    End Function


End Class
