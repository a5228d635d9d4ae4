' Keeps the explorer form's shared state in public fields and fills its tree view and list views
' from two sources: the building elements of the loaded TBD building and the PCM records held in
' myTDEDoc.PCMCollection. Dragging an element in calls MakeAssociation, which records it in
' PCMBECollection, creates and saves a tdePCM record if none exists, and then calls Refresh.
' Refresh rebuilds both tree branches and shows one list. Selecting an element calls
' DisplayPCMControl, which lists its construction layers and re-checks any saved split layers.
' StartBuild runs the build steps only once every record has splitLayer1 set. Quit, ShutDown and
' the file checks close the form and offer to reopen the TBD file.
Imports libTDE
Imports TBD

Module modMain


    ''' <summary>
    ''' Every display routine here dereferences this form directly, so it must be assigned before
    ''' Refresh, MakeAssociation or any Display routine is called.
    ''' </summary>
    Public theExplorerForm As frmExplorer
    Public myTBDDoc As TBDDocument
    Public myBuilding As Building
    Public myTDEData As tdeData
    Public myTDEDoc As tdeDoc
    ''' <summary>
    ''' MakeAssociation reads this collection by key with the GUID string, so its items must be
    ''' keyed by GUID for that lookup to succeed.
    ''' </summary>
    Public myBECollection As New Collection
    ''' <summary>
    ''' Building elements the user has associated, keyed by GUID in MakeAssociation;
    ''' AddpcmBEToTreeview adds a node for each of them and clears the collection when the document
    ''' has no PCM records.
    ''' </summary>
    Public PCMBECollection As New Collection
    Public UtilityName As String
    ''' <summary>
    ''' ClosePCMUtility builds the error report only while this is True.
    ''' </summary>
    Public runErrors As Boolean = True
    Public myErrorCol As New Collection
    Public PCMSplitLayer1, PCMSplitLayer2 As Long
    ''' <summary>
    ''' Set by DisplayPCMControl to the element whose layers are on screen, and Nothing if no
    ''' element matched the GUID.
    ''' </summary>
    Public currentPCMelement As buildingElement
    Public myPCMPage As PCMInfo
    Public numErrors As Long
    Public mySScreen As SplashScreen
    Public RunCheckdeleteTDEFile As Boolean = True
    ''' <summary>
    ''' While True, DisplayTBDBEListView returns without touching the list or the selection;
    ''' MakeAssociation puts it back to False on both of its paths.
    ''' </summary>
    Public dragdropInAction As Boolean = False
    ''' <summary>
    ''' This flag and the next are set True after the matching list has been shown; MakeAssociation
    ''' and DisplayPCMControl reset them before they redraw.
    ''' </summary>
    Public myTBDBElistview As Boolean = False
    Public myPCMBElistview As Boolean = False
    Public TBDBE_ListView_Check As Boolean = False
    ''' <summary>
    ''' DisplayPCMControl treats any GUID found here as already built and shows the PCM list rather
    ''' than the layer editor.
    ''' </summary>
    Public builtPCMCollection As New System.Collections.ObjectModel.Collection(Of tdePCM)
    ''' <summary>
    ''' AddpcmBEToTreeview runs its construction-change check only while this is True and then sets
    ''' it False, so the warnings appear at most once until it is set True again.
    ''' </summary>
    Public checkConName As Boolean = True
    ''' <summary>
    ''' When True, StartBuild saves myTBDDoc after the build steps and then releases it.
    ''' </summary>
    Public itsacopy As Boolean = False

    ''' <summary>
    ''' Read by Quit and IsFileAlreadyOpen; checkFileOpenable sets it False when the user cancels.
    ''' </summary>
    Private openModifiedTBD As Boolean

    '************************************************************************
    '* building elements only to tree
    '************************************************************************
    Private Sub AddtbdBEToTreeview()

        'declare references to treeview nodes
        Dim RootNode As TreeNode
        ' Looked up by node key, so the form's tree must already hold a root node keyed
        ' "RootTBDbe".
        RootNode = theExplorerForm.TreeView.Nodes("RootTBDbe")
        If Not myBuilding Is Nothing Then

            'Declare variables
            Dim theBuildingElement As buildingElement
            Dim x As Long
            Dim tbdBECollection As New Collection
            Dim addNode As Boolean
            'Loop through all building elements and adding them to collection
            x = 0
            ' Indexes start at 0 and run until the building returns Nothing; each pass asks for
            ' the same index three times.
            While Not myBuilding.GetBuildingElement(x) Is Nothing
                ' Keys are GUIDs, so a second element with the same GUID raises an exception from
                ' Collection.Add.
                tbdBECollection.Add(myBuilding.GetBuildingElement(x), myBuilding.GetBuildingElement(x).GUID)
                x = x + 1
            End While

            'loop through buildingElemnt collection and add to treeview
            Dim myNode As TreeNode
            myNode = RootNode

            ' Elements named "Null" never get a node.
            For Each theBuildingElement In tbdBECollection
                ' Despite its name, addNode becomes True when a node for this GUID is already
                ' present, and in that case nothing is added.
                addNode = False
                If Not theBuildingElement.name = "Null" Then
                    Dim tbdBElist As New TreeNode
                    'Check duplicates not added to tree
                    If myNode.Nodes.Count <> 0 Then
                        For Each sNode As TreeNode In myNode.Nodes
                            If sNode.Tag = theBuildingElement.GUID Then
                                addNode = True
                                Exit For
                            End If
                        Next
                    End If

                    If Not addNode Then
                        Dim addtbdBENode As TreeNode = New TreeNode
                        addtbdBENode.Tag = theBuildingElement.GUID
                        addtbdBENode.Name = theBuildingElement.name

                        addtbdBENode.Text = theBuildingElement.name

                        ' The image key set below replaces this index, because a TreeNode uses
                        ' either an index or a key, whichever was set last.
                        addtbdBENode.ImageIndex = 2
                        addtbdBENode.SelectedImageKey = "tbdBE"
                        addtbdBENode.ImageKey = "tbdBE"

                        myNode.Nodes.Add(addtbdBENode)
                    End If
                End If
            Next
            myNode = Nothing
        End If
    End Sub
    '****************************************************************************************
    '* produces list of PCM Elements
    '****************************************************************************************
    Private Sub AddpcmBEToTreeview()
        ' declare a treeview node
        Dim RootNode As TreeNode
        ' Add a root treeview node for each key in the SortedList
        RootNode = theExplorerForm.TreeView.Nodes("RootPCMbe")
        ' The PCM branch is emptied on every call and rebuilt from the current records and
        ' PCMBECollection.
        RootNode.Nodes.Clear()
        If Not myTDEDoc Is Nothing Then

            If Not myTDEDoc.PCMCollection.Count = 0 Then
                Dim thisPcmBE As tdePCM
                For Each thisPcmBE In myTDEDoc.PCMCollection
                    ' A record gets a node in this first pass only when its GUID is in
                    ' myBECollection and not in PCMBECollection. Records in PCMBECollection get
                    ' their node from the second loop instead, which shows the element name rather
                    ' than displayName and uses image index 6. Records with no matching building
                    ' element get no node.
                    Dim theBECopy As Boolean = False
                    For Each bE As Object In myBECollection
                        If thisPcmBE.guid = bE.guid Then
                            theBECopy = True
                            Exit For
                        End If
                    Next
                    For Each bCBE As Object In PCMBECollection
                        If bCBE.guid = thisPcmBE.guid Then
                            theBECopy = False
                            Exit For
                        End If
                    Next
                    If theBECopy Then
                        Dim addpcmBENode As TreeNode = New TreeNode
                        addpcmBENode.Tag = thisPcmBE.guid
                        addpcmBENode.Name = thisPcmBE.name

                        ' displayName is used as the visible text here, while Name keeps the
                        ' record name.
                        addpcmBENode.Text = thisPcmBE.displayName

                        addpcmBENode.ImageIndex = 3
                        addpcmBENode.SelectedImageKey = "pcmBE"
                        addpcmBENode.ImageKey = "pcmBE"

                        RootNode.Nodes.Add(addpcmBENode)

                    End If
                Next
            End If
        End If
        'loop through buildingElemnt collection and add to treeview
        Dim theBuildingElement As buildingElement
        Dim myNode As TreeNode
        myNode = RootNode
        ' Every associated element is added unless a node with its GUID already exists; the inner
        ' scan has no early exit, so it always checks every node.
        For Each theBuildingElement In PCMBECollection
            Dim addNode As Boolean = False

            Dim pcmBElist As New TreeNode
            If myNode.Nodes.Count <> 0 Then
                For Each sNode As TreeNode In myNode.Nodes
                    If sNode.Tag = theBuildingElement.GUID Then
                        addNode = True
                    End If
                Next
            End If

            If addNode = False Then

                Dim addpcmBENode As TreeNode = New TreeNode
                addpcmBENode.Tag = theBuildingElement.GUID
                addpcmBENode.Name = theBuildingElement.name

                addpcmBENode.Text = theBuildingElement.name

                addpcmBENode.ImageIndex = 6
                addpcmBENode.SelectedImageKey = "pcmBE"
                addpcmBENode.ImageKey = "pcmBE"

                myNode.Nodes.Add(addpcmBENode)

            End If

        Next
        myNode = Nothing
        Dim removeTreeNode As New Collection

        ' For each unbuilt record whose element exists and already has a node, there are two
        ' cases. An opaque construction whose name differs from the splitConName saved by
        ' MakeAssociation gives a warning, and the node stays. A transparent construction gives a
        ' warning, and the node is queued for removal.
        If checkConName Then
            If Not myTDEDoc Is Nothing Then
                If Not myTDEDoc.PCMCollection.Count = 0 Then
                    For Each thisPcmBE In myTDEDoc.PCMCollection
                        If thisPcmBE.built = False Then
                            For Each thisBuildEleemtn As buildingElement In myBECollection
                                If thisPcmBE.guid = thisBuildEleemtn.GUID Then
                                    For Each tbdMyNode As TreeNode In RootNode.Nodes
                                        If tbdMyNode.Tag = thisPcmBE.guid Then
                                            If Not thisBuildEleemtn.GetConstruction.type = ConstructionTypes.tbdConstructionTransparent Then
                                                If Not thisPcmBE.splitConName = thisBuildEleemtn.GetConstruction.name Then
                                                    MsgBox("WARNING: Construction changed for " & tbdMyNode.Text & " building element." & vbCrLf & vbCrLf & "Please review set up in PCM Element list.", MsgBoxStyle.Exclamation, UtilityName)
                                                    Exit For
                                                End If
                                            Else
                                                MsgBox("WARNING: Transparent construction used for " & tbdMyNode.Text & " building element." & vbCrLf & vbCrLf & "Building element removed from PCM Element list.", MsgBoxStyle.Exclamation, UtilityName)
                                                ' The queue is keyed by GUID, so only one node per
                                                ' element can be queued.
                                                removeTreeNode.Add(tbdMyNode, tbdMyNode.Tag)
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' Only the first building element with a matching GUID is
                                    ' checked.
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        End If


        ' Cleared after the first pass so later refreshes skip the warnings.
        checkConName = False
        ' Removal waits until the node loops above have finished, since deleting from
        ' RootNode.Nodes while enumerating it would change the collection being walked.
        For Each node In removeTreeNode
            theExplorerForm.deleteTreeNode(node)

        Next
        If Not myTDEDoc Is Nothing Then
            ' With no PCM records left, both the branch and PCMBECollection are emptied, which
            ' discards the nodes the second loop just added.
            If myTDEDoc.PCMCollection.Count = 0 Then
                RootNode.Nodes.Clear()
                PCMBECollection.Clear()
            End If
        End If

    End Sub

    ''' <summary>
    ''' displayTBDBE picks which list is shown after both trees are rebuilt; SkipRefreshTBDBE_lv is
    ''' passed on as skipClear and has no effect when the PCM list is chosen.
    ''' </summary>
    Public Sub Refresh(ByVal displayTBDBE As Boolean, ByVal SkipRefreshTBDBE_lv As Boolean)

        ' The PCM branch is rebuilt first and only when a document is loaded; the TBD branch is
        ' always rebuilt.
        theExplorerForm.EnableButtons()
        If Not myTDEDoc Is Nothing Then

            AddpcmBEToTreeview()
        End If
        AddtbdBEToTreeview()
        If displayTBDBE Then

            DisplayTBDBEListView(SkipRefreshTBDBE_lv)
            myTBDBElistview = True
        Else
            DisplayPCMBEListView()
            myPCMBElistview = True
        End If
    End Sub
    ''' <summary>
    ''' Reads myBECollection by GUID key, so a GUID that is not in it raises an exception. myTDEDoc
    ''' must be loaded before the opaque path runs.
    ''' </summary>
    Public Sub MakeAssociation(ByVal _BEGuid As String)
        Dim MyBE As buildingElement = myBECollection(_BEGuid)
        ' Elements with transparent constructions are rejected with a warning and change nothing.
        If Not MyBE.GetConstruction.type = ConstructionTypes.tbdConstructionTransparent Then
            Dim Unique As Boolean = True
            ' Checked first because adding a GUID key that is already present would throw.
            For Each thisPCMBE In PCMBECollection
                If thisPCMBE.guid = MyBE.GUID Then
                    Unique = False
                    Exit For
                End If
            Next
            If Unique Then
                PCMBECollection.Add(MyBE, MyBE.GUID)
            End If
            Dim notPCM As Boolean = False
            ' notPCM becomes True when a record for this GUID already exists, and then no new
            ' record is made.
            If Not myTDEDoc.PCMCollection.Count = 0 Then
                For Each thisPCM In myTDEDoc.PCMCollection
                    If thisPCM.guid = MyBE.GUID Then
                        notPCM = True
                        Exit For
                    End If
                Next
            End If
            If Not notPCM Then
                ' New records start unbuilt, with fixed starting values, and use the element's own
                ' GUID for both guid and innerBEGuid.
                Dim newPCM As New tdePCM
                newPCM.name = MyBE.name
                newPCM.guid = MyBE.GUID
                newPCM.spaceHeight1 = 0.00526
                newPCM.convectionCoefficient = -4.0
                newPCM.built = False
                newPCM.displayName = MyBE.name
                newPCM.innerBEGuid = MyBE.GUID
                ' Saving the current construction name lets AddpcmBEToTreeview warn later if the
                ' element's construction changes.
                newPCM.splitConName = MyBE.GetConstruction.name
                myTDEDoc.PCMCollection.Add(newPCM)
                ' The document data is saved right after each new record, before the views are
                ' redrawn.
                myTDEData.Save()
            End If
            dragdropInAction = False
            myTBDBElistview = False
            myPCMBElistview = False
            ' Both list flags are cleared above, then both trees are redrawn and the PCM list is
            ' shown.
            Refresh(False, False)
        Else
            MsgBox("WARNING: Transparent construction applied to " & MyBE.name & " building element." & vbCrLf & vbCrLf & "Building elements with transparent constructions not added to PCM Elements.", MsgBoxStyle.Exclamation, UtilityName)
            dragdropInAction = False
        End If

    End Sub
    '************************************************************************
    '* listview for list of tbd Building Elements
    '************************************************************************
    Public Sub DisplayTBDBEListView(ByVal skipClear As Boolean)

        ' Shows the TBD list control with its construction button and hides the layer editor.
        theExplorerForm.CtlPCMBE1.Visible = False
        theExplorerForm.CtlTBDBE1.buttonConSel.Visible = True
        theExplorerForm.CtlTBDBE1.Visible = True
        If dragdropInAction = False Then

            ' When skipClear is True the items are left as they are, and only the selection and
            ' status text below are applied again.
            If skipClear = False Then
                With theExplorerForm.CtlTBDBE1.ListView1

                    'clear the listview
                    .Items.Clear()
                    .Visible = True
                    Dim i As System.Windows.Forms.ListViewItem
                    i = New System.Windows.Forms.ListViewItem
                    Dim newName As String
                    Dim newGuid As String
                    Dim newWidth As Single
                    Dim red, green, blue As Integer
                    Dim thisBuildingEl As buildingElement

                    Dim myconName As String = ""
                    'Add all ListViewItems to the control
                    theExplorerForm.CtlTBDBE1.ListView1.View = View.Details

                    ' One row per element in myBECollection, skipping elements named "Null"; ghost
                    ' elements show "Null" as the construction.
                    For Each thisBuildingEl In myBECollection
                        If Not thisBuildingEl.name = "Null" Then
                            newName = thisBuildingEl.name
                            newGuid = thisBuildingEl.GUID
                            newWidth = thisBuildingEl.width
                            If Not thisBuildingEl.ghost Then
                                Try
                                    Dim tbdcon As Construction
                                    tbdcon = thisBuildingEl.GetConstruction()
                                    If Not tbdcon Is Nothing Then
                                        myconName = thisBuildingEl.GetConstruction.name
                                    End If
                                Catch ex As Exception
                                    Trace.WriteLine("conName failed to load")
                                    ' A failed construction lookup ends the session through Quit.
                                    MsgBox("Failed to retrieve construction name", MsgBoxStyle.Critical, UtilityName)
                                    Call Quit()
                                End Try
                            Else
                                myconName = "Null"
                            End If

                            'collects identical building elements and their widths
                            Dim bectr As Long = 0
                            Dim bewidth As Single = 0.0
                            ' Finds a width for names joined by a slash by adding up the widths of
                            ' elements whose names exactly match the parts before and after the
                            ' first slash. For "Wall A/Wall B", the slash is at 7 and the length
                            ' is 13, so the parts are Left 6 = "Wall A" and Right 6 = "Wall B".
                            ' With widths 0.2 and 0.3 this gives bectr 2 and bewidth 0.5.
                            Dim beEndPos As Long = InStr(newName, "/")
                            Dim beLength As Long = Len(newName)
                            If beEndPos <> 0 Then
                                Dim beleft As String
                                Dim beright As String
                                beleft = Left(newName, beEndPos - 1)
                                beright = Right(newName, beLength - beEndPos)
                                For Each beOBJ In myBECollection
                                    If beOBJ.name = beleft Then
                                        bewidth = bewidth + beOBJ.width
                                        bectr = bectr + 1
                                    End If
                                    If beOBJ.name = beright Then
                                        bewidth = bewidth + beOBJ.width
                                        bectr = bectr + 1
                                    End If
                                Next
                            End If

                            'creates subitems for listview
                            Dim addSubitem As System.Windows.Forms.ListViewItem.ListViewSubItem
                            addSubitem = New System.Windows.Forms.ListViewItem.ListViewSubItem
                            addSubitem.Name = newName
                            addSubitem.Text = ""

                            Dim addSubitem2 As System.Windows.Forms.ListViewItem.ListViewSubItem
                            addSubitem2 = New System.Windows.Forms.ListViewItem.ListViewSubItem
                            addSubitem2.Name = newName
                            addSubitem2.Text = myconName

                            Dim addSubitemGuid As System.Windows.Forms.ListViewItem.ListViewSubItem
                            addSubitemGuid = New System.Windows.Forms.ListViewItem.ListViewSubItem
                            addSubitemGuid.Name = newName
                            addSubitemGuid.Text = newGuid

                            Dim addSubitemColour As System.Windows.Forms.ListViewItem.ListViewSubItem
                            addSubitemColour = New System.Windows.Forms.ListViewItem.ListViewSubItem
                            ' The colour value is split into bytes: the lowest is red, the next is
                            ' green, the third is blue. For example 197121 = 3*65536 + 2*256 + 1
                            ' gives red 1, green 2 and blue 3.
                            Dim myRGB As ULong = thisBuildingEl.colour
                            red = CInt(myRGB Mod 256)
                            Dim QuotientRG As Long = myRGB \ 256
                            green = CInt(QuotientRG Mod 256)
                            blue = CInt((QuotientRG \ 256) Mod 256)

                            addSubitemColour.Name = newName & "Colour"
                            ' The string is converted back to a number for the comparison. The
                            ' element's own width is shown unless it is 0 or -1. If it is, the
                            ' summed slash width is shown when exactly two matches were found (for
                            ' example "0.5 m"). Otherwise the text is "Not Available".
                            If CStr(newWidth) <> 0 AndAlso CStr(newWidth) <> (-1) Then
                                addSubitemColour.Text = newWidth.ToString & " m"
                            ElseIf bectr = 2 Then
                                addSubitemColour.Text = bewidth.ToString & " m"
                            Else
                                addSubitemColour.Text = "Not Available"
                            End If

                            addSubitemColour.BackColor = System.Drawing.Color.FromArgb(red, green, blue)

                            'Add ListViewItem to ListView
                            Dim sval As System.Windows.Forms.ListViewItem
                            ' The second argument is an image key and receives the GUID; the
                            ' ImageIndex set below takes over. Column order after the name is
                            ' width/colour, construction, status and GUID, so SubItems(3) is the
                            ' status column.
                            sval = theExplorerForm.CtlTBDBE1.ListView1.Items.Add(newName, newGuid)
                            sval.SubItems.Add(addSubitemColour)
                            sval.SubItems.Add(addSubitem2)
                            sval.SubItems.Add(addSubitem)
                            sval.SubItems.Add(addSubitemGuid)

                            ' Needed so the colour sub-item can show its own BackColor instead of
                            ' the item's style.
                            sval.UseItemStyleForSubItems = False

                            sval.Tag = newGuid
                            sval.ImageIndex = 0
                        End If
                    Next
                End With

            End If
            ' Finds the selected node in the TBD branch so the matching row can be selected again.
            Dim myRootNode As TreeNode = theExplorerForm.TreeView.Nodes("RootTBDbe")
            Dim node As TreeNode = Nothing
            For Each item As TreeNode In myRootNode.Nodes
                If item.IsSelected Then
                    node = item
                    Exit For
                End If
            Next

            If Not node Is Nothing Then
                Dim tag As String = node.Tag
                If skipClear Then
                    theExplorerForm.CtlTBDBE1.ListView1.SelectedItems.Clear()
                End If

                Dim selectbe As Boolean = False
                For Each myPcmbe In theExplorerForm.CtlTBDBE1.ListView1.Items


                    If tag = myPcmbe.Tag Then

                        myPcmbe.Selected = True


                        selectbe = True

                        If Not myTDEDoc Is Nothing Then
                        For Each pcmBE As tdePCM In myTDEDoc.PCMCollection
                            If pcmBE.guid = myPcmbe.Tag Then
                                ' A nonzero splitLayer1 means the split layer has been chosen;
                                ' zero marks the record as not finished.
                                If Not pcmBE.splitLayer1 = 0 Then

                                    myPcmbe.SubItems(3).Text = "Phase change element"
                                    Exit For
                                Else
                                    myPcmbe.SubItems(3).Text = "Set up incomplete"
                                End If

                            End If
                        Next
                        End If
                    End If
                    If selectbe Then
                        Exit For
                    End If
                Next
            End If

            ' Every row that has a PCM record is selected, and its status column is set from
            ' splitLayer1.
            If Not myTDEDoc Is Nothing Then
                If Not myTDEDoc.PCMCollection.Count = 0 Then
                    For Each pcmBE As tdePCM In myTDEDoc.PCMCollection

                        For Each myPcmbe As System.Windows.Forms.ListViewItem In theExplorerForm.CtlTBDBE1.ListView1.Items
                            If pcmBE.guid = myPcmbe.Tag Then

                                myPcmbe.Selected = True
                                If Not pcmBE.splitLayer1 = 0 Then

                                    myPcmbe.SubItems(3).Text = "Phase change element"
                                    Exit For
                                Else
                                    myPcmbe.SubItems(3).Text = "Set up incomplete"
                                End If

                            End If
                        Next

                    Next
                End If
            End If

        End If
    End Sub
    '************************************************************************
    '* listview for list of PCM Building Elements
    '************************************************************************
    Public Sub DisplayPCMBEListView()

        ' Without a loaded document nothing is shown.
        If Not myTDEDoc Is Nothing Then
            theExplorerForm.CtlTBDBE1.buttonConSel.Visible = False
            theExplorerForm.CtlTBDBE1.Visible = True

            With theExplorerForm.CtlTBDBE1.ListView1
                'clear the listview
                .Items.Clear()
                .Visible = True

                Dim i As System.Windows.Forms.ListViewItem
                Dim newName As String
                Dim newGuid As String
                Dim newWidth As Single
                Dim red, green, blue As Integer
                Dim thisBuildingEl As buildingElement
                Dim myconName As String = ""
                thisBuildingEl = Nothing
                'Add all ListViewItems to the control
                theExplorerForm.CtlTBDBE1.ListView1.View = View.Details
                i = New System.Windows.Forms.ListViewItem


                ' Rows follow the record order in PCMCollection; a record whose GUID matches no
                ' building element is left out.
                For Each pcmBE As tdePCM In myTDEDoc.PCMCollection
                    thisBuildingEl = Nothing
                    For Each bE In myBECollection
                        If pcmBE.guid = bE.GUID Then

                            thisBuildingEl = bE
                            Exit For
                        End If
                    Next


                    If Not thisBuildingEl Is Nothing Then
                        ' The row text uses the record's name, while width, colour and
                        ' construction come from the matching building element.
                        newName = pcmBE.name
                        newGuid = pcmBE.guid
                        newWidth = thisBuildingEl.width
                        If Not thisBuildingEl.ghost Then
                            Try
                                Dim tbdcon As Construction
                                tbdcon = thisBuildingEl.GetConstruction()
                                If Not tbdcon Is Nothing Then
                                    myconName = thisBuildingEl.GetConstruction.name
                                End If
                            Catch ex As Exception
                                Trace.WriteLine("conName failed to load")
                                MsgBox("Failed to retrieve construction name", MsgBoxStyle.Critical, UtilityName)
                                Call Quit()
                            End Try
                        Else
                            myconName = "Null"
                        End If


                        'collects identical building elements and their widths
                        Dim bectr As Long = 0
                        Dim bewidth As Single = 0.0
                        Dim beEndPos As Long = InStr(newName, "/")
                        Dim beLength As Long = Len(newName)
                        If beEndPos <> 0 Then
                            Dim beleft As String
                            Dim beright As String
                            beleft = Left(newName, beEndPos - 1)
                            beright = Right(newName, beLength - beEndPos)
                            For Each beOBJ In myBECollection
                                If beOBJ.name = beleft Then
                                    bewidth = bewidth + beOBJ.width
                                    bectr = bectr + 1
                                End If
                                If beOBJ.name = beright Then
                                    bewidth = bewidth + beOBJ.width
                                    bectr = bectr + 1
                                End If
                            Next
                        End If

                        'creates subitems for listview
                        Dim addSubitem As System.Windows.Forms.ListViewItem.ListViewSubItem
                        addSubitem = New System.Windows.Forms.ListViewItem.ListViewSubItem
                        addSubitem.Name = newName
                        addSubitem.Text = ""

                        Dim addSubitem2 As System.Windows.Forms.ListViewItem.ListViewSubItem
                        addSubitem2 = New System.Windows.Forms.ListViewItem.ListViewSubItem
                        addSubitem2.Name = newName
                        addSubitem2.Text = myconName

                        Dim addSubitemGuid As System.Windows.Forms.ListViewItem.ListViewSubItem
                        addSubitemGuid = New System.Windows.Forms.ListViewItem.ListViewSubItem
                        addSubitemGuid.Name = newName
                        addSubitemGuid.Text = newGuid

                        Dim addSubitemColour As System.Windows.Forms.ListViewItem.ListViewSubItem
                        addSubitemColour = New System.Windows.Forms.ListViewItem.ListViewSubItem
                        Dim myRGB As ULong = thisBuildingEl.colour
                        red = CInt(myRGB Mod 256)
                        Dim QuotientRG As Long = myRGB \ 256
                        green = CInt(QuotientRG Mod 256)
                        blue = CInt((QuotientRG \ 256) Mod 256)
                        addSubitemColour.Name = newName & "Colour"
                        If CStr(newWidth) <> 0 AndAlso CStr(newWidth) <> (-1) Then
                            addSubitemColour.Text = CStr(newWidth) & " m"
                        ElseIf bectr = 2 Then
                            addSubitemColour.Text = CStr(bewidth) & " m"
                        Else
                            addSubitemColour.Text = "Not Available"
                        End If

                        addSubitemColour.BackColor = System.Drawing.Color.FromArgb(red, green, blue)

                        'Add ListViewItem to ListView
                        i = theExplorerForm.CtlTBDBE1.ListView1.Items.Add(newName, newGuid)
                        i.SubItems.Add(addSubitemColour)
                        i.SubItems.Add(addSubitem2)
                        i.SubItems.Add(addSubitem)
                        i.SubItems.Add(addSubitemGuid)

                        i.UseItemStyleForSubItems = False

                        i.Tag = newGuid
                        ' Image index 1 marks PCM rows, where TBD rows use 0.
                        i.ImageIndex = 1
                        ' The status starts empty, becomes "Set up complete" once splitLayer1 is
                        ' nonzero, and is overwritten when the record is built.
                        If Not pcmBE.splitLayer1 = 0 Then


                            i.SubItems(3).Text = "Set up complete"
                        End If
                        If pcmBE.built Then
                            i.SubItems(3).Text = "Phase change element built"
                        End If
                    End If

                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Records that are already built, either flagged in PCMCollection or present in
    ''' builtPCMCollection, show the PCM list and return before the layer editor is touched.
    ''' </summary>
    Public Sub DisplayPCMControl(ByVal _InGuid As String)

        ' Remains set to the last record with this GUID when none of them is built, and is used
        ' later for the label suffix.
        Dim selectedbe As tdePCM = Nothing
        For Each pcmBE As tdePCM In myTDEDoc.PCMCollection
            If pcmBE.guid = _InGuid Then
                selectedbe = pcmBE
                If pcmBE.built Then
                    myTBDBElistview = False
                    TBDBE_ListView_Check = False
                    DisplayPCMBEListView()
                    myPCMBElistview = True
                    Exit Sub
                End If
            End If
        Next

        For Each bldelBuilt As tdePCM In builtPCMCollection
            If bldelBuilt.guid = _InGuid Then
                myTBDBElistview = False
                TBDBE_ListView_Check = False
                DisplayPCMBEListView()
                myPCMBElistview = True
                Exit Sub
            End If
        Next


        Dim thisBuildingEl As buildingElement = Nothing
        For Each bE In PCMBECollection
            If bE.GUID = _InGuid Then
                thisBuildingEl = bE
                Exit For
            End If
        Next
        ' A match in myBECollection replaces one found in PCMBECollection.
        For Each bE In myBECollection
            If bE.guid = _InGuid Then


                thisBuildingEl = bE
                Exit For
            End If
        Next
        'set controls, labels and buttons visible according to PCM or TBD building element selections
        theExplorerForm.CtlTBDBE1.Visible = False
        currentPCMelement = thisBuildingEl
        If thisBuildingEl IsNot Nothing Then
            With theExplorerForm.CtlPCMBE1
                .Visible = True
                .lblpcmBEname.Text = thisBuildingEl.name
                .Enabled = True
                If Not selectedbe Is Nothing Then
                    If Not selectedbe.splitLayer1 = 0 Then
                        theExplorerForm.CtlPCMBE1.lblpcmBEname.Text = thisBuildingEl.name & " - Set up complete"
                    End If
                End If

            End With
        End If
        theExplorerForm.CtlPCMBE1.buttonConSel.Enabled = False

        'declare and reset variables
        Dim MylistvewItems As System.Windows.Forms.ListView.ListViewItemCollection = theExplorerForm.CtlPCMBE1.ListView2.Items

        ' The items are copied to an array first, so removing them does not change the collection
        ' being enumerated.
        For Each MylvItem As System.Windows.Forms.ListViewItem In MylistvewItems.Cast(Of System.Windows.Forms.ListViewItem)().ToArray()
            MylvItem.Remove()
        Next
        Dim icon As Integer

        Dim tbdconstruction As TBD.Construction
        tbdconstruction = thisBuildingEl.GetConstruction()

        Dim mycount As Long = 1
        Dim tbdMaterial As TBD.material

        'declare and reset variables
        'array of materials for building element's construction
        Dim BEColl As New Collection
        ' Material indexes start at 1 and run until the construction returns Nothing; BEColl keys
        ' each layer with its index as a string.
        While Not tbdconstruction.materials(mycount) Is Nothing
            BEColl.Add(tbdconstruction.materials(mycount), CStr(mycount))
            mycount = mycount + 1
        End While
        '************************************************************************
        '* Loop through array of materials
        'LOOP START
        '************************************************************************
        mycount = 0
        For Each tbdMaterial In BEColl

            'since loop refers to every (layer) material in the array it is putting the layers of material to the palistvew
            mycount = mycount + 1
            Dim sval As New System.Windows.Forms.ListViewItem

            'each icon displayed is set to the material type icon from the icon collection.
            'So the actual matTypeID value is converted to the icon collection key
            Select Case CType(tbdMaterial.type, TBD.MaterialTypes)


                Case TBD.MaterialTypes.tbdInsulating
                    icon = 1
                Case TBD.MaterialTypes.tbdAir
                    icon = 0
                Case TBD.MaterialTypes.tbdGas
                    icon = 0
                Case TBD.MaterialTypes.tbdNonInsulating
                    icon = 2

            End Select

            ' The first layer is labelled "Inner" and the rest by their layer number; the string
            ' is compared as a number.
            If CStr(mycount) = 1 Then

                sval = theExplorerForm.CtlPCMBE1.ListView2.Items.Add("Inner", icon)

            Else

                sval = theExplorerForm.CtlPCMBE1.ListView2.Items.Add(CStr(mycount), icon)
            End If
            ' The row tag holds the icon number as a string, so other code can read the layer kind
            ' without the icon.
            Select Case icon
                Case 0 'gas/air
                    sval.Tag = "0"
                Case 1 'insulating/nonready
                    sval.Tag = "1"
                Case 2 'nonInsulating
                    sval.Tag = "2"
            End Select


            'EACH MATERIAL LOOP START
            'populates the actual layer material data to the palistview
            Dim mycount2 As Integer = 1
            ' Adds eight columns in this order: name, width in mm, conductivity, convection
            ' coefficient, vapour diffusion factor, density, specific heat and description. Each
            ' numeric column keeps the raw value in Name.
            Do
                Dim matList As New System.Windows.Forms.ListViewItem.ListViewSubItem
                Dim rndNum As Double
                Select Case mycount2

                    Case 1
                        matList.Name = tbdMaterial.name
                        matList.Text = tbdMaterial.name
                    Case 2
                        matList.Name = CStr(tbdMaterial.width)
                        ' Uses the construction's width for this layer, times 1000, rounded to 2
                        ' places. If rounding gives 0, the unrounded value is shown, so 0.000001
                        ' shows as 0.001. If that value is 0.00002 or less, the material's own
                        ' width times 1000 is shown instead, so 0.05 shows as 50.
                        rndNum = ((SymArith((1000 * tbdconstruction.materialWidth(mycount)), 2)))
                        If CStr(rndNum) = 0.0 Then
                            matList.Text = CStr((1000 * tbdconstruction.materialWidth(mycount)))
                            If CDbl(matList.Text) <= 0.00002 Then
                                matList.Text = CStr(1000 * tbdMaterial.width)
                            End If
                        Else
                            matList.Text = CStr((SymArith((1000 * tbdconstruction.materialWidth(mycount)), 2)))
                        End If
                    Case 3
                        matList.Name = CStr(tbdMaterial.conductivity)
                        ' The same rule applies to the next four properties: the rounded value is
                        ' shown unless rounding gives 0. In that case the raw value is kept, so a
                        ' conductivity of 0.0004 shows as 0.0004 rather than 0.
                        rndNum = ((SymArith((tbdMaterial.conductivity), 3)))
                        If CStr(rndNum) = 0.0 Then
                            matList.Text = CStr((tbdMaterial.conductivity))

                        Else
                            matList.Text = CStr((SymArith((tbdMaterial.conductivity), 3)))

                        End If
                    Case 4
                        matList.Name = CStr(tbdMaterial.convectionCoefficient)
                        rndNum = (SymArith(tbdMaterial.convectionCoefficient, 3))
                        If CStr(rndNum) = 0.0 Then
                            matList.Text = CStr(tbdMaterial.convectionCoefficient)
                        Else
                            matList.Text = CStr((SymArith(tbdMaterial.convectionCoefficient, 3)))
                        End If
                    Case 5
                        matList.Name = CStr(tbdMaterial.vapourDiffusionFactor)
                        rndNum = (SymArith(tbdMaterial.vapourDiffusionFactor, 3))
                        If CStr(rndNum) = 0.0 Then
                            matList.Text = CStr(tbdMaterial.vapourDiffusionFactor)
                        Else
                            matList.Text = CStr((SymArith(tbdMaterial.vapourDiffusionFactor, 3)))
                        End If
                    Case 6
                        matList.Name = CStr(tbdMaterial.density)
                        rndNum = (SymArith(tbdMaterial.density, 2))
                        If CStr(rndNum) = 0.0 Then
                            matList.Text = CStr(tbdMaterial.density)
                        Else
                            matList.Text = CStr((SymArith(tbdMaterial.density, 2)))
                        End If
                    Case 7
                        matList.Name = CStr(tbdMaterial.specificHeat)
                        rndNum = (SymArith(tbdMaterial.specificHeat, 2))
                        If CStr(rndNum) = 0.0 Then
                            matList.Text = CStr(tbdMaterial.specificHeat)
                        Else
                            matList.Text = CStr((SymArith(tbdMaterial.specificHeat, 2)))
                        End If
                    Case 8
                        matList.Name = tbdMaterial.description
                        matList.Text = tbdMaterial.description


                End Select
                sval.SubItems.Add(matList)
                mycount2 = mycount2 + 1
            Loop Until mycount2 > 8
            'EACH MATERIAL LOOP END


        Next
        'LOOP END

        theExplorerForm.CtlPCMBE1.ListView2.Show()

        ' Restores the saved split layers for this element's record. splitLayer1 counts layers
        ' from 1 and is valid only if it is not the last layer. With 4 layers and splitLayer1 = 2,
        ' item 1 is checked because 1 < 3. With splitLayer1 = 4 the index 3 fails that test.
        Dim deletePcm As Boolean = False
        Dim selectedPCMBE As tdePCM = Nothing
        If Not myTDEDoc.PCMCollection.Count = 0 Then
            For Each pcmBE As tdePCM In myTDEDoc.PCMCollection
                If pcmBE.guid = thisBuildingEl.GUID Then
                    selectedPCMBE = pcmBE
                    ' A record whose split layer has not been chosen leaves every box unchecked.
                    If pcmBE.splitLayer1 = 0 Then
                        Exit For
                    End If


                    Dim splitlayerLower1 As Integer = pcmBE.splitLayer1 - 1
                    Dim splitlayerLOwer2 As Integer = pcmBE.splitLayer2 - 1
                    If splitlayerLower1 < theExplorerForm.CtlPCMBE1.ListView2.Items.Count - 1 Then
                        If Not splitlayerLower1 = 0 Then

                            theExplorerForm.CtlPCMBE1.ListView2.Items.Item(splitlayerLower1).Checked = True
                            theExplorerForm.CtlPCMBE1.tbnumLayers.Text = CStr(pcmBE.numPCMlayers1)
                        Else
                            ' Index 0 is reached through TopItem, which is the first row once the
                            ' list has just been refilled.
                            theExplorerForm.CtlPCMBE1.ListView2.TopItem.Checked = True
                            theExplorerForm.CtlPCMBE1.tbnumLayers.Text = CStr(pcmBE.numPCMlayers1)

                        End If

                    Else

                        ' A saved layer that no longer fits the construction resets splitLayer1 to
                        ' 0, so ValidateBuild rejects the build until the split is chosen again,
                        ' and the element's PCM node is deleted.
                        MsgBox("WARNING: Construction changed for " & thisBuildingEl.name & " building element." & vbCrLf & vbCrLf & "Building element removed from PCM Element list.", MsgBoxStyle.Exclamation, UtilityName)
                        Dim tbdNodeDestroy As TreeNode = Nothing
                        Dim RootNode1 As TreeNode

                        RootNode1 = theExplorerForm.TreeView.Nodes("RootPCMbe")

                        ' The last node tagged with this GUID is the one deleted.
                        For Each node In RootNode1.Nodes

                            If node.Tag = thisBuildingEl.GUID Then

                                tbdNodeDestroy = node

                            End If


                        Next

                        pcmBE.splitLayer1 = 0
                        theExplorerForm.deleteTreeNode(tbdNodeDestroy)

                        deletePcm = True

                    End If

                    ' The second insertion point is checked only when the record uses two of them;
                    ' a failure there also resets splitLayer1, not splitLayer2.
                    If Not selectedPCMBE.twoInsertionPoints Then
                        Exit For
                    End If
                    If splitlayerLOwer2 < theExplorerForm.CtlPCMBE1.ListView2.Items.Count - 1 Then
                        If Not splitlayerLOwer2 = 0 Then

                            theExplorerForm.CtlPCMBE1.ListView2.Items.Item(splitlayerLOwer2).Checked = True
                            theExplorerForm.CtlPCMBE1.tbnumLayers.Text = CStr(pcmBE.numPCMlayers2)
                        Else
                            theExplorerForm.CtlPCMBE1.ListView2.TopItem.Checked = True
                            theExplorerForm.CtlPCMBE1.tbnumLayers.Text = CStr(pcmBE.numPCMlayers2)

                        End If

                    Else

                        MsgBox("WARNING: Construction changed for " & thisBuildingEl.name & " building element." & vbCrLf & vbCrLf & "Building element removed from PCM Element list. ", MsgBoxStyle.Exclamation, UtilityName)
                        Dim tbdNodeDestroy As TreeNode = Nothing
                        Dim RootNode1 As TreeNode = Nothing

                        RootNode1 = theExplorerForm.TreeView.Nodes("RootPCMbe")

                        For Each node In RootNode1.Nodes

                            If node.Tag = thisBuildingEl.GUID Then

                                tbdNodeDestroy = node

                            End If


                        Next

                        pcmBE.splitLayer1 = 0
                        theExplorerForm.deleteTreeNode(tbdNodeDestroy)

                        deletePcm = True

                    End If

                    Exit For
                End If

            Next

        End If

        theExplorerForm.CtlPCMBE1.ListView2.BringToFront()
        theExplorerForm.CtlPCMBE1.Visible = True

        ' A construction with a single layer leaves nothing to split around, so its node is
        ' removed, unless a node was already deleted above.
        If deletePcm = False And BEColl.Count = 1 Then
            MsgBox("WARNING: Incompatible construction. " & thisBuildingEl.name & " building element contruction only has one material layer." & vbCrLf & vbCrLf & "Building element removed from PCM Element list. ", MsgBoxStyle.Exclamation, UtilityName)
            Dim tbdNodeDestroy As TreeNode = Nothing
            Dim RootNode1 As TreeNode = Nothing

            RootNode1 = theExplorerForm.TreeView.Nodes("RootPCMbe")

            For Each node In RootNode1.Nodes

                If node.Tag = thisBuildingEl.GUID Then

                    tbdNodeDestroy = node

                End If


            Next
            theExplorerForm.deleteTreeNode(tbdNodeDestroy)
        End If

    End Sub
    ''' <summary>
    ''' Rounds half away from zero rather than to even. For example, 0.125 to 2 places gives 0.13
    ''' and -0.125 gives -0.13, where the default rounding would give 0.12. Factor defaults to 3
    ''' places.
    ''' </summary>
    Public Function SymArith(ByVal X As Double, Optional ByVal Factor As Integer = 3) As Double
        SymArith = System.Math.Round(X, Factor, MidpointRounding.AwayFromZero)
    End Function


    '************************************************************************
    '* Start build
    '************************************************************************

    Public Sub StartBuild()

        ' The setup file is saved before validation, so it is written even when the build is
        ' refused.
        Call SaveSetupFile()

        'Make sure all PCM elements have been built
        If ValidateBuild() Then


            'make sure copied pcm data matches master data BEFORE SPLITTING AND SAVING
            Call correctPCMData()
            'turn flagged TorneraThermal elements in output data file into PCM zones
            Call BuildPCMzones()
            ' These steps run after the PCM zones are built, in this fixed order.
            Call correctTBDBuildingElements()
            Call deleteUnusedTBDBEs()

            ' Only a copied TBD file is saved and released here.
            If itsacopy Then
                myTBDDoc.save()
                myTBDDoc = Nothing
                MsgBox("Changes applied to copied TBD file.", vbOKOnly)
            End If


            'now, finally, release the TDE helper data
            myTDEData = Nothing

            GC.Collect()


            Call ClosePCMUtility()

        Else

            MsgBox("Please complete phase change element set up.", MsgBoxStyle.Information, UtilityName)

        End If

    End Sub
    ''' <summary>
    ''' Returns True only when at least one record exists and every record has a nonzero
    ''' splitLayer1; an empty collection returns False.
    ''' </summary>
    Private Function ValidateBuild() As Boolean
        ValidateBuild = True
        'check if all PCM Tornera elements are built
        For Each pcm As tdePCM In myTDEDoc.PCMCollection
            If pcm.splitLayer1 = 0 Then
                ValidateBuild = False
                Exit For
            End If
        Next
        If myTDEDoc.PCMCollection.Count = 0 Then
            ValidateBuild = False
        End If

    End Function

    '************************************************************************
    '* shut down
    '************************************************************************
    Public Sub ShutDown()

        ' The form's flag is raised first, so it is already set when CloseFiles and the form's own
        ' Close run.
        If Not theExplorerForm Is Nothing Then
            theExplorerForm.isClosing = True
        End If

        'first, tell the file handling module to clean up
        CloseFiles()

        'make sure all local members are properly closed
        If Not theExplorerForm Is Nothing Then
            theExplorerForm.Close()

            theExplorerForm = Nothing
        End If

        ' Forces a collection after the form and its references have been released.
        GC.Collect()

    End Sub
    Public Sub ClosePCMUtility()

        If runErrors = True Then
            'this code for creating an errmessage at the end of the PCM Utility process

            Dim myErrorList As New errForm
            ' The report form is linked to the explorer before it is built; if building it fails,
            ' the session ends through Quit.
            theExplorerForm.myChildErrFrm = myErrorList

            Try
                theExplorerForm.ToolStripStatusLabel.Text = "Generating error report..."
                myErrorList.createErrForm()
            Catch ex As Exception
                Trace.WriteLine("errForm Failed to load")
                MsgBox("Error Form Load Error", MsgBoxStyle.Critical, UtilityName)
                Call Quit()
            End Try
        End If
    End Sub

    Public Sub Quit()
        ' The process is only created here and is started only if the user answers Yes, which
        ' opens the TBD file by its path.
        Dim tbdProcess As New System.Diagnostics.Process()
        tbdProcess.StartInfo.FileName = TBDPath
        tbdProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal

        Try
            ' Waits one second, still handling window messages, before the file is tested.
            Pause(1000)
            ' Opening the file is offered only when openModifiedTBD is True and the file is free.
            ' ShutDown is called on either path.
            If openModifiedTBD AndAlso checkFileOpenable(TBDPath) Then
                If MsgBox("The tbd file has been updated and saved: " & vbCrLf & TBDPath & vbCrLf & vbCrLf & "Open tbd file?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, UtilityName) = MsgBoxResult.Yes Then
                    tbdProcess.Start()
                    Call ShutDown()
                Else
                    Call ShutDown()

                End If

            Else
                Call ShutDown()
            End If

        Catch ex As Exception
            ' If an exception is thrown here, only the message is shown and ShutDown is not called
            ' on that path.
            Trace.WriteLine("tbd failed to open")
            MsgBox("Error opening tbd file.", MsgBoxStyle.Exclamation, UtilityName)

        End Try


    End Sub
    ''' <summary>
    ''' Does not block the thread: it keeps calling DoEvents until the end time passes, so the form
    ''' keeps repainting and handling input.
    ''' </summary>
    Public Sub Pause(ByVal Milliseconds As Long)
        Dim EndTime As DateTime
        EndTime = Now.AddMilliseconds(Milliseconds)

        While EndTime > Now
            Application.DoEvents()
        End While
    End Sub

    'this function just opens the file and then closes it again
    'red flag if this operation fails because the file is open
    Private Function IsFileAlreadyOpen(ByVal FileName As String) As Boolean
        ' Opens the file for reading with no sharing and closes it at once. Any failure, including
        ' a missing file, counts as open. When openModifiedTBD is False the file is always
        ' reported as open.
        If openModifiedTBD Then
            Try

                System.IO.File.Open(FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read,
                                    System.IO.FileShare.None).Close()
                Return False
            Catch Exp As Exception
                Return True
            End Try
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Tries again every second. After five failed tries it asks the user. Cancel sets
    ''' openModifiedTBD False and returns False. Any other answer sets the count back to 4, so the
    ''' question comes again after one more failed try. Quit calls this only when openModifiedTBD is
    ''' True.
    ''' </summary>
    Public Function checkFileOpenable(ByVal FileName As String) As Boolean

        Dim ctr As Long = 0

        While IsFileAlreadyOpen(FileName) = True
            Pause(1000)
            ctr += 1
            If ctr = 5 Then
                If MsgBox("Unable to open tbd: " & vbCrLf & FileName, MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.YesNo, UtilityName) = MsgBoxResult.Cancel Then
                    openModifiedTBD = False
                    Exit Function
                Else
                    ctr = 4
                End If
            End If
        End While

        Return True
    End Function

End Module
