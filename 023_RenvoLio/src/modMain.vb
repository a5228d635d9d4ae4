' Keeps the explorer window's tree view, list views and element editor in step with two documents:
' the open building model, whose building elements are held in myBECollection keyed by GUID, and
' the PCM document, whose PCMCollection holds one tdePCM record per chosen element. Refresh is the
' common entry point: it rebuilds the PCM tree branch and then the TBD branch, then fills the list
' view with either every building element or only the PCM records. MakeAssociation adds an element
' to PCMBECollection and creates its record, and DisplayPCMControl loads one element's layers and
' saved choices into the editor. StartBuild checks that every record has an insertion layer before
' running the build steps, then closes the utility through ClosePCMUtility, Quit and ShutDown.
Option Explicit On

Imports libTDE
Imports System.IO
Imports TBD
Imports System.Math
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports libTDE.modDeclarations
Imports System.Reflection
Imports System.Drawing.Imaging

Module modMain
    'Objects:
    Public theExplorerForm As frmExplorer = Nothing
    ''' <summary>
    ''' Shared document and model handles. They are set elsewhere and read by every routine here;
    ''' several routines test myTDEDoc for Nothing before use, while MakeAssociation,
    ''' DisplayPCMControl and ValidateBuild use it directly.
    ''' </summary>
    Public myTBDDoc As TBDDocument
    Public myBuilding As Building
    Public myTDEData As tdeData
    Public myTDEDoc As tdeDoc
    ''' <summary>
    ''' Building elements keyed by GUID; MakeAssociation relies on that key when it looks up
    ''' myBECollection(_BEGuid).
    ''' </summary>
    Public myBECollection As New Collection
    ''' <summary>
    ''' Building elements the user has picked as PCM elements, keyed by GUID. It is cleared when the
    ''' PCM document has no records left.
    ''' </summary>
    Public PCMBECollection As New Collection
    'Declarations:
    Public UtilityName As String
    ''' <summary>
    ''' While this stays True, ClosePCMUtility builds the error report form before the utility
    ''' finishes.
    ''' </summary>
    Public runErrors As Boolean = True
    ''' <summary>
    ''' Both variables are Long, because each name in a VB.NET Dim list with a trailing As clause
    ''' takes that type.
    ''' </summary>
    Public PCMSplitLayer1, PCMSplitLayer2 As Long
    Public currentPCMelement As TBD.buildingElement
    Public myPCMPage As PCMInfo
    Public myErrorCol As New Collection
    Public RunCheckdeleteTDEFile As Boolean = True
    Public numErrors As Long
    ''' <summary>
    ''' While this is set, DisplayTBDBEListView does nothing at all. MakeAssociation clears it on
    ''' both of its paths.
    ''' </summary>
    Public dragdropInAction As Boolean = False
    ''' <summary>
    ''' These two flags record which list view Refresh or DisplayPCMControl last filled.
    ''' </summary>
    Public myTBDBElistview As Boolean = False
    Public myPCMBElistview As Boolean = False
    ''' <summary>
    ''' Set by ctlPCM_Load so that the product combo box is filled only once.
    ''' </summary>
    Public ComboBoxDrawn As Boolean = False
    Public mySScreen As SplashScreen
    Public builtPCMCollection As New ObjectModel.Collection(Of tdePCM)
    ''' <summary>
    ''' Starts True so that the first PCM tree rebuild compares stored construction names with the
    ''' current ones. AddpcmBEToTreeview then clears it, so the check runs once until something sets
    ''' it again.
    ''' </summary>
    Public checkConName As Boolean = True
    ''' <summary>
    ''' Two-dimensional array with bounds 0 to 8 and 0 to 50, which is 9 by 51 values.
    ''' </summary>
    Public GetDSCCurve(8, 50) As Double
    ''' <summary>
    ''' When set, StartBuild saves and closes the building document itself after a build.
    ''' </summary>
    Public itsacopy As Boolean = False
    ''' <summary>
    ''' Cleared when the user cancels the retry prompt in checkFileOpenable. Quit then skips its
    ''' offer to open the file, and IsFileAlreadyOpen reports every file as open.
    ''' </summary>
    Private openModifiedTBD As Boolean = True

    'Add TBD building elements to treeview
    Private Sub AddtbdBEToTreeview()
        'Create TBD Node:
        Dim TBDRoot As TreeNode = theExplorerForm.TreeView.Nodes.Item("RootTBDbe")
        If Not myBuilding Is Nothing Then
            'Create collection of building elements:
            Dim buildingElementCol As New Collection
            Dim iCnt As Long = 0
            ' GetBuildingElement is read with a 0-based index until it returns Nothing, so the
            ' first Nothing ends the scan. Each element is fetched three times per step.
            While Not myBuilding.GetBuildingElement(iCnt) Is Nothing
                ' The VB Collection is keyed by GUID, and Add raises an error if two elements
                ' share a GUID.
                buildingElementCol.Add(myBuilding.GetBuildingElement(iCnt), myBuilding.GetBuildingElement(iCnt).GUID,,)
                iCnt += 1
            End While
            'Iterate through collection to create subnode in TBD Node:
            Dim aBE As buildingElement
            Dim match As Boolean
            With TBDRoot
                For Each aBE In buildingElementCol
                    match = False
                    ' Elements whose name is the literal "Null" get no tree node.
                    If aBE.name <> "Null" Then
                        Dim SubNode As New TreeNode
                        ' The empty Then branch skips the duplicate scan when the root has no
                        ' children yet.
                        If .Nodes.Count = 0 Then
                        Else
                            For Each existingNode As TreeNode In .Nodes
                                If existingNode.Tag = aBE.GUID Then
                                    match = True
                                    Exit For
                                End If
                            Next
                        End If
                        If Not match Then
                            SubNode = New TreeNode
                            With SubNode
                                .Tag = aBE.GUID
                                .Name = aBE.name
                                .Text = aBE.name
                                .ImageIndex = 2
                                .SelectedImageKey = "tbdBE"
                                .ImageKey = "tbdBE"
                            End With
                            TBDRoot.Nodes.Add(SubNode)
                        End If
                    End If
                Next
            End With
        End If
    End Sub

    'Add PCM building elements to treeview
    Private Sub AddpcmBEToTreeview()

        Dim PCMRoot As TreeNode = theExplorerForm.TreeView.Nodes.Item("RootPCMbe")
        ' Clearing the branch first means the duplicate test in the second pass only sees nodes
        ' added during this call.
        PCMRoot.Nodes.Clear()

        Dim nextNode As TreeNode
        Dim match As Boolean
        nextNode = PCMRoot
        If Not myTDEDoc Is Nothing Then
            If myTDEDoc.PCMCollection.Count <> 0 Then
                For Each aTDEcon As libTDE.tdePCM In myTDEDoc.PCMCollection
                    'Compare with building elements in building elements collection:
                    match = False
                    ' A record is shown in pass one only when its GUID exists among the model's
                    ' building elements.
                    For Each aBE As Object In myBECollection
                        If aTDEcon.guid = aBE.guid Then
                            match = True
                            Exit For
                        End If
                    Next
                    'Compare with building elements in PCM collection
                    For Each aBE As Object In PCMBECollection
                        If aBE.guid = aTDEcon.guid Then
                            match = False
                            Exit For
                        End If
                    Next
                    If match Then
                        Dim SubNode As New TreeNode
                        With SubNode
                            .Tag = aTDEcon.guid
                            .Name = aTDEcon.name
                            .Text = aTDEcon.displayName
                            .ImageIndex = 3
                            .SelectedImageKey = "pcmBE"
                            .ImageKey = "pcmBE"
                        End With
                        nextNode.Nodes.Add(SubNode)
                    End If
                Next
            End If
        End If
        ' Second pass. For example, an element that was dragged in but whose record was just
        ' skipped above still gets a node, because no node carries its GUID yet.
        For Each abe As buildingElement In PCMBECollection
            match = False
            Dim SubNode As New TreeNode
            If nextNode.Nodes.Count = 0 Then
            Else
                ' Unlike the first routine, this scan does not stop at the first hit, but the
                ' outcome is the same: any node with the same Tag sets match.
                For Each SubNode2 As TreeNode In nextNode.Nodes
                    If SubNode2.Tag = abe.GUID Then
                        match = True
                    End If
                Next
            End If
            If Not match Then
                SubNode = New TreeNode
                With SubNode
                    .Tag = abe.GUID
                    .Name = abe.name
                    .Text = abe.name
                    .ImageIndex = 6
                    .SelectedImageKey = "pcmBE"
                    .ImageKey = "pcmBE"
                End With
                nextNode.Nodes.Add(SubNode)
            End If
        Next
        nextNode = Nothing

        Dim removalNode As New Collection
        ' One-time check over records that are not yet built. If an element's opaque construction
        ' was renamed since the record stored splitConName, only a warning is shown. If the
        ' element now has a transparent construction, its node is queued for removal.
        If checkConName Then
            If Not myTDEDoc Is Nothing Then
                If myTDEDoc.PCMCollection.Count <> 0 Then
                    For Each atdeCon As libTDE.tdePCM In myTDEDoc.PCMCollection
                        If atdeCon.built Then
                        Else
                            For Each aBE As buildingElement In myBECollection
                                If atdeCon.guid = aBE.GUID Then
                                    For Each PCMnode As TreeNode In PCMRoot.Nodes
                                        If PCMnode.Tag = atdeCon.guid Then
                                            If aBE.GetConstruction.type <> ConstructionTypes.ConstructionType_Transparent Then
                                                If atdeCon.splitConName = aBE.GetConstruction.name Then
                                                    'Same construction is being used
                                                Else
                                                    'WARNING: The chosen construction has been changed. Please review building element in PCM Element List.
                                                    MsgBox("WARNING: Construction changed for " & PCMnode.Text & " building element." & vbNewLine & vbNewLine & _
                                                           "Please review set up in PCM Element list.", MsgBoxStyle.Exclamation, UtilityName)
                                                    Exit For
                                                End If
                                            Else
                                                'WARNING: Transparent construction used.
                                                MsgBox("WARNING: Transparent construction used for " & PCMnode.Text & " building element." & _
                                                       vbNewLine & vbNewLine & "Building element removed from PCM Element list.", MsgBoxStyle.Exclamation, UtilityName)
                                                ' Nodes are collected here and deleted after the
                                                ' loops, so PCMRoot.Nodes is not changed while it is
                                                ' being enumerated. The key is the node Tag, so one
                                                ' GUID can be queued only once.
                                                removalNode.Add(PCMnode, PCMnode.Tag)
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' Leaves the building element loop once the record's element
                                    ' is found, whether or not a node matched.
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        End If
        checkConName = False

        For Each myNode As Object In removalNode
            theExplorerForm.deleteTreeNode(myNode)
        Next
        ' When the PCM document has no records, the branch and PCMBECollection are both emptied,
        ' which undoes whatever the second pass added.
        If Not myTDEDoc Is Nothing Then
            If myTDEDoc.PCMCollection.Count = 0 Then
                PCMRoot.Nodes.Clear()
                PCMBECollection.Clear()
            End If
        End If

    End Sub

    'Public sub and functions:
    Public Sub Refresh(ByVal displayTBDBE As Boolean, ByVal SkipRefreshTBDBE_lv As Boolean)

        theExplorerForm.EnableButtons()
        If Not myTDEDoc Is Nothing Then AddpcmBEToTreeview()
        AddtbdBEToTreeview()
        'Display building elements in constructionNormalListView
        If displayTBDBE Then
            DisplayTBDBEListView(SkipRefreshTBDBE_lv)
            myTBDBElistview = True
        Else
            DisplayPCMBEListView()
            myPCMBElistview = True
        End If

    End Sub

    ''' <summary>
    ''' _BEGuid must be a key in myBECollection, otherwise the indexed lookup raises an error.
    ''' myTDEDoc must also be set, because its PCMCollection is used without a Nothing check.
    ''' </summary>
    Public Sub MakeAssociation(ByVal _BEGuid As String)
        'Add to PCMBECollection
        'Add to pcmCollection
        Dim addbeCollection As buildingElement
        addbeCollection = myBECollection(_BEGuid)

        ' Only non-transparent constructions can become PCM elements. A transparent one only gets
        ' the warning and clears dragdropInAction.
        If addbeCollection.GetConstruction.type <> ConstructionTypes.ConstructionType_Transparent Then
            Dim addBE As Boolean
            addBE = True
            ' Linear scan instead of a keyed lookup, so adding the same element twice is a no-op
            ' instead of a duplicate key error.
            For Each aBE As Object In PCMBECollection
                If aBE.guid = addbeCollection.GUID Then
                    addBE = False
                    Exit For
                End If
            Next
            If addBE Then
                PCMBECollection.Add(addbeCollection, addbeCollection.GUID,,)
            End If
            Dim addComponent As Boolean
            addComponent = False
            ' A PCM record is created only when none already carries this GUID, so a second drop
            ' of the same element keeps the existing settings.
            If myTDEDoc.PCMCollection.Count <> 0 Then
                For Each acon As tdePCM In myTDEDoc.PCMCollection
                    If acon.guid = addbeCollection.GUID Then
                        addComponent = True
                        Exit For
                    End If
                Next
            End If
            If Not addComponent Then
                Dim AddConstruction As New libTDE.tdePCM

                ' A new record starts unbuilt, with no insertion layer, which keeps ValidateBuild
                ' False until it is set up. It records the current construction name in
                ' splitConName so that AddpcmBEToTreeview can later spot a renamed construction.
                With AddConstruction
                    .name = addbeCollection.name
                    .guid = addbeCollection.GUID
                    .spaceHeight1 = 0.011
                    .convectionCoefficient = -4
                    .built = False
                    .displayName = addbeCollection.name
                    .innerBEGuid = addbeCollection.GUID
                    .splitConName = addbeCollection.GetConstruction.name
                    myTDEDoc.PCMCollection.Add(AddConstruction)
                End With

                'Automatically saves after added to collection.
                myTDEData.Save()
            End If
            ' Both list view flags and the drag flag are cleared before Refresh(False, False),
            ' which then fills the PCM list and sets myPCMBElistview again.
            dragdropInAction = False
            myTBDBElistview = False
            myPCMBElistview = False

            Refresh(False, False)
        Else
            'Transparent constructions may not be used to create a Phase Change Element
            MsgBox("WARNING: Transparent construction applied to " & addbeCollection.name & _
                   " building element." & vbNewLine & vbNewLine & _
                   "Building elements with transparent constructions not added to PCM Elements.", MsgBoxStyle.Exclamation, UtilityName)
            dragdropInAction = False
        End If

    End Sub

    ''' <summary>
    ''' Fills the list with every named building element, unless skipClear keeps the rows already
    ''' there. It then selects the row of the selected TBD tree node and marks rows that have PCM
    ''' records. Nothing happens during a drag, apart from the control visibility changes at the
    ''' top.
    ''' </summary>
    Public Sub DisplayTBDBEListView(ByVal skipClear As Boolean)

        theExplorerForm.CtlPCMBE1.Visible = False
        theExplorerForm.CtlTBDBE1.buttonConSel.Visible = True
        theExplorerForm.CtlTBDBE1.Visible = True

        If Not dragdropInAction Then

            If Not skipClear Then
                With theExplorerForm.CtlTBDBE1.ListView1
                    .Items.Clear()
                    .Visible = True
                    Dim lvItem As New ListViewItem
                    theExplorerForm.CtlTBDBE1.ListView1.View = View.Details
                    Dim alertCol As String = ""
                    For Each aBE As buildingElement In myBECollection
                        ' Row columns: text is the element name, then width (1), construction name
                        ' (2), a blank status column (3) filled below, and GUID (4).
                        If aBE.name <> "Null" Then
                            Dim displayName As String = aBE.name
                            Dim GUID As String = aBE.GUID
                            Dim width As Single = aBE.width
                            ' Ghost elements show "Null" as their construction. A failure to read
                            ' a construction name ends the utility through Quit.
                            If Not aBE.ghost Then
                                Try
                                    If Not aBE.GetConstruction Is Nothing Then
                                        alertCol = aBE.GetConstruction.name
                                    End If
                                Catch
                                    Trace.WriteLine("conName failed to load")
                                    MsgBox("Failed to retrieve construction name", MsgBoxStyle.Critical, UtilityName)
                                    Quit()
                                End Try
                            Else
                                alertCol = "Null"
                            End If
                            Dim SubCount As Long = 0
                            Dim SubWidth As Single = 0
                            ' InStr is 1-based and returns 0 when there is no "/". For "AB/CD",
                            ' location is 3 and length is 5, which gives FirstName "AB" and
                            ' SecondName "CD". The widths of elements with those names are summed
                            ' for use when this element has no width of its own.
                            Dim location As Long = InStr(displayName, "/")
                            If location Then
                                Dim length As Long
                                Dim FirstName, SecondName As String
                                length = Len(displayName)
                                FirstName = Left(displayName, location - 1)
                                SecondName = Right(displayName, length - location)

                                For Each BEnamecon As Object In myBECollection
                                    If BEnamecon.name = FirstName Then
                                        SubWidth += BEnamecon.width
                                        SubCount += 1
                                    End If
                                    If BEnamecon.name = SecondName Then
                                        SubWidth += BEnamecon.width
                                        SubCount += 1
                                    End If
                                Next
                            End If

                            Dim itemBEGUIDlv As New ListViewItem.ListViewSubItem
                            With itemBEGUIDlv
                                .Name = displayName
                                .Text = ""
                            End With
                            Dim itemconName As New ListViewItem.ListViewSubItem
                            With itemconName
                                .Name = displayName
                                .Text = alertCol
                            End With
                            Dim itemBEName As New ListViewItem.ListViewSubItem
                            With itemBEName
                                .Name = displayName
                                .Text = GUID
                            End With
                            Dim itemWidth As New ListViewItem.ListViewSubItem
                            ' The colour is split into its low, middle and high bytes for
                            ' FromArgb(red, green, blue). For example, 65280 gives 65280 Mod 256 =
                            ' 0, 65280 \ 256 Mod 256 = 255 and a high byte of 0, so the cell is
                            ' painted pure green.
                            Dim BEColour As ULong
                            BEColour = aBE.colour
                            Dim ColourLeft As Integer = CInt(CLng(BEColour) Mod 256)
                            Dim ColourCenter As Integer = CInt(CLng(BEColour) \ 256 Mod 256)
                            Dim ColourRight As Integer = CInt(CLng(BEColour) \ 256 \ 256 Mod 256)
                            With itemWidth
                                .Name = displayName & "Colour"
                                ' A width of 0 or -1 counts as unavailable. The summed width is
                                ' shown only when exactly two name matches were found in total.
                                ' For example, halves of 0.2 m and 0.3 m show "0.5 m".
                                If CStr(width) <> 0 AndAlso CStr(width) <> -1 Then
                                    .Text = width.ToString & " m"
                                ElseIf SubCount = 2 Then
                                    .Text = SubWidth.ToString & " m"
                                Else
                                    .Text = "Not Available"
                                End If
                                .BackColor = System.Drawing.Color.FromArgb(ColourLeft, ColourCenter, ColourRight)
                            End With
                            lvItem = theExplorerForm.CtlTBDBE1.ListView1.Items.Add(displayName, GUID)

                            lvItem.SubItems.Add(itemWidth)
                            lvItem.SubItems.Add(itemconName)
                            lvItem.SubItems.Add(itemBEGUIDlv)
                            lvItem.SubItems.Add(itemBEName)
                            ' Turning off the item style lets the width cell show its own
                            ' BackColor.
                            lvItem.UseItemStyleForSubItems = False
                            lvItem.Tag = GUID
                            lvItem.ImageIndex = 0
                        End If
                    Next
                End With
            End If

            Dim TBDRoot As TreeNode = theExplorerForm.TreeView.Nodes.Item("RootTBDbe")
            Dim nextNode, subBiNode As TreeNode
            Dim selectedNode As TreeNode = Nothing
            nextNode = TBDRoot
            ' Only direct children of the TBD root are searched, and the first selected one wins.
            For Each subBiNode In nextNode.Nodes
                If subBiNode.IsSelected Then
                    selectedNode = subBiNode
                    Exit For
                End If
            Next
            If Not selectedNode Is Nothing Then
                Dim BEKeyStr As String = CStr(selectedNode.Tag)

                ' When rows were kept, the old selection is cleared first, so only the tree's
                ' element plus any PCM rows end up selected.
                If skipClear Then
                    theExplorerForm.CtlTBDBE1.ListView1.SelectedItems.Clear()
                End If

                Dim Matchbe As Boolean = False
                For Each aTBDBEItem As Object In theExplorerForm.CtlTBDBE1.ListView1.Items
                    If BEKeyStr = aTBDBEItem.Tag Then
                        aTBDBEItem.Selected = True
                        Matchbe = True

                        If Not myTDEDoc Is Nothing Then
                        For Each atdePCM As tdePCM In myTDEDoc.PCMCollection
                            If atdePCM.guid = aTBDBEItem.Tag Then
                                ' splitLayer1 acts as a truth value here: nonzero means an
                                ' insertion layer is chosen and the row is marked as a phase
                                ' change element.
                                If atdePCM.splitLayer1 Then
                                    aTBDBEItem.SubItems(3).Text = "Phase change element"
                                    Exit For
                                Else
                                    aTBDBEItem.SubItems(3).Text = "Set up incomplete"
                                End If
                            End If
                        Next
                        End If
                    End If
                    If Matchbe Then Exit For
                Next
            End If
            ' Each PCM record selects its matching row and writes its status. The inner loop stops
            ' at the first matching row only when that record has an insertion layer set.
            If Not myTDEDoc Is Nothing Then
                If myTDEDoc.PCMCollection.Count <> 0 Then
                    For Each atdePCM As tdePCM In myTDEDoc.PCMCollection
                        For Each aTBDBEItem As ListViewItem In theExplorerForm.CtlTBDBE1.ListView1.Items
                            If atdePCM.guid = aTBDBEItem.Tag Then
                                aTBDBEItem.Selected = True
                                If atdePCM.splitLayer1 Then
                                    aTBDBEItem.SubItems(3).Text = "Phase change element"

                                    Exit For
                                Else
                                    aTBDBEItem.SubItems(3).Text = "Set up incomplete"
                                End If

                            End If
                        Next
                    Next
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Lists only PCM records whose GUID matches a current building element, using the same column
    ''' layout, width and colour rules as the full list. Rows get image 1, and the status column
    ''' reads set up complete, or built, with built taking precedence.
    ''' </summary>
    Public Sub DisplayPCMBEListView()
        If Not myTDEDoc Is Nothing Then
            theExplorerForm.CtlTBDBE1.buttonConSel.Visible = False

            theExplorerForm.CtlTBDBE1.Visible = True

            With theExplorerForm.CtlTBDBE1.ListView1
                .Items.Clear()
                .Visible = True
                Dim lvItem As New ListViewItem
                Dim TDEbuildingElement As buildingElement = Nothing
                theExplorerForm.CtlTBDBE1.ListView1.View = View.Details
                Dim alertCol As String = ""
                ' Records whose element is no longer in the model are skipped without any message.
                For Each atdePCM As tdePCM In myTDEDoc.PCMCollection
                    TDEbuildingElement = Nothing

                    For Each aBE As Object In myBECollection
                        If atdePCM.guid = aBE.GUID Then
                            TDEbuildingElement = aBE
                            Exit For
                        End If
                    Next

                    ' The row text comes from the record's name, while width, colour and
                    ' construction come from the live building element.
                    If Not TDEbuildingElement Is Nothing Then
                        Dim displayName As String = atdePCM.name
                        Dim GUID As String = atdePCM.guid
                        Dim width As Single = TDEbuildingElement.width
                        If Not TDEbuildingElement.ghost Then
                            Try
                                If Not TDEbuildingElement.GetConstruction Is Nothing Then
                                    alertCol = TDEbuildingElement.GetConstruction.name
                                End If
                            Catch
                                Trace.WriteLine("conName failed to load")
                                MsgBox("Failed to retrieve construction name", MsgBoxStyle.Critical, UtilityName)
                                Quit()
                            End Try
                        Else
                            alertCol = "Null"
                        End If
                        Dim SubCount As Long = 0
                        Dim SubWidth As Single = 0
                        Dim location As Long = InStr(displayName, "/")
                        If location Then
                            Dim length As Long
                            Dim FirstName, SecondName As String
                            length = Len(displayName)
                            FirstName = Left(displayName, location - 1)
                            SecondName = Right(displayName, length - location)

                            For Each BEnamecon As Object In myBECollection
                                If BEnamecon.name = FirstName Then
                                    SubWidth += BEnamecon.width
                                    SubCount += 1
                                End If
                                If BEnamecon.name = SecondName Then
                                    SubWidth += BEnamecon.width
                                    SubCount += 1
                                End If
                            Next
                        End If
                        Dim itemBEGUIDlv As New ListViewItem.ListViewSubItem
                        With itemBEGUIDlv
                            .Name = displayName
                            .Text = ""
                        End With
                        Dim itemconName As New ListViewItem.ListViewSubItem
                        With itemconName
                            .Name = displayName
                            .Text = alertCol
                        End With
                        Dim itemBEName As New ListViewItem.ListViewSubItem
                        With itemBEName
                            .Name = displayName
                            .Text = GUID
                        End With
                        Dim itemWidth As New ListViewItem.ListViewSubItem
                        Dim BEColour As ULong
                        BEColour = TDEbuildingElement.colour
                        Dim ColourLeft As Integer = CInt(CLng(BEColour) Mod 256)
                        Dim ColourCenter As Integer = CInt(CLng(BEColour) \ 256 Mod 256)
                        Dim ColourRight As Integer = CInt(CLng(BEColour) \ 256 \ 256 Mod 256)
                        With itemWidth
                            .Name = displayName & "Colour"
                            If CStr(width) <> 0 AndAlso CStr(width) <> -1 Then
                                .Text = width & " m"
                            ElseIf SubCount = 2 Then
                                .Text = SubWidth & " m"
                            Else
                                .Text = "Not Available"
                            End If
                            .BackColor = System.Drawing.Color.FromArgb(ColourLeft, ColourCenter, ColourRight)
                        End With
                        lvItem = theExplorerForm.CtlTBDBE1.ListView1.Items.Add(displayName, GUID)
                        lvItem.SubItems.Add(itemWidth)
                        lvItem.SubItems.Add(itemconName)
                        lvItem.SubItems.Add(itemBEGUIDlv)
                        lvItem.SubItems.Add(itemBEName)
                        lvItem.UseItemStyleForSubItems = False
                        lvItem.Tag = GUID
                        lvItem.ImageIndex = 1
                        ' The built status is written second, so it overwrites "Set up complete"
                        ' when both apply.
                        If atdePCM.splitLayer1 Then
                            lvItem.SubItems(3).Text = "Set up complete"
                        End If

                        If atdePCM.built Then
                            lvItem.SubItems(3).Text = "Phase change element built"
                        End If
                    End If
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Built records, and GUIDs in builtPCMCollection, send the user back to the PCM list.
    ''' Otherwise the element is looked up first in PCMBECollection and then in myBECollection. Its
    ''' construction layers are loaded into ListView2, and any saved insertion layers, substitution
    ''' mode and layer counts are restored into the editor.
    ''' </summary>
    Public Sub DisplayPCMControl(ByVal _InGuid As String)

        Dim selectElement As tdePCM = Nothing
        For Each acon As tdePCM In myTDEDoc.PCMCollection
            If acon.guid = _InGuid Then
                selectElement = acon
                If acon.built Then
                    myTBDBElistview = False
                    DisplayPCMBEListView()
                    myPCMBElistview = True
                    Exit Sub
                End If
            End If
        Next
        For Each abe As tdePCM In builtPCMCollection
            If abe.guid = _InGuid Then
                myTBDBElistview = False
                DisplayPCMBEListView()
                myPCMBElistview = True
                Exit Sub
            End If
        Next

        Dim selectBE As TBD.buildingElement = Nothing
        For Each abe As buildingElement In PCMBECollection
            If abe.GUID = _InGuid Then
                selectBE = abe
                Exit For
            End If
        Next
        If selectBE Is Nothing Then
            For Each abeCO As Object In myBECollection
                If abeCO.guid = _InGuid Then
                    selectBE = CType(abeCO, buildingElement)
                    Exit For
                End If
            Next
        End If
        theExplorerForm.CtlTBDBE1.Visible = False
        ' currentPCMelement holds the element that the editor now shows.
        currentPCMelement = selectBE
        With theExplorerForm.CtlPCMBE1
            .pbProductImage.Visible = True
            .rtbProductInfo.Visible = True
            .Panel1.Visible = True
            .Panel2.Visible = True

            .Panel4.Visible = True
            .rbSubCon.Checked = False
            .rbSubMat.Checked = False
            .rbInsert.Checked = False
            .rbSubCon.Enabled = True
            .rbSubMat.Enabled = True
            .rbInsert.Enabled = True

            ' The combo's selected item decides which of the layer count and width boxes can be
            ' edited. Items are the strings "0" and up from ctlPCM_Load, and they are compared
            ' with the integer cases.
            Dim PCMEnable As Object = theExplorerForm.CtlPCMBE1.PCMComboBox.SelectedItem

            Select Case PCMEnable
                Case 0
                    theExplorerForm.CtlPCMBE1.tbnumLayers.Enabled = False
                    theExplorerForm.CtlPCMBE1.tbPCMwidth.Enabled = False
                Case 1, 5, 6 'all and inner layer(s) enabled
                    theExplorerForm.CtlPCMBE1.tbnumLayers.Enabled = True
                    theExplorerForm.CtlPCMBE1.tbPCMwidth.Enabled = True
                Case 2, 3, 7, 8  'substitution enabled
                    theExplorerForm.CtlPCMBE1.tbnumLayers.Enabled = True
                    theExplorerForm.CtlPCMBE1.tbPCMwidth.Enabled = False
                Case 4
                    theExplorerForm.CtlPCMBE1.tbnumLayers.Enabled = True
                    theExplorerForm.CtlPCMBE1.tbPCMwidth.Enabled = True
                    theExplorerForm.CtlPCMBE1.rbSubCon.Enabled = False
                    theExplorerForm.CtlPCMBE1.rbSubMat.Enabled = True
            End Select

            If Not selectBE Is Nothing Then
                With theExplorerForm.CtlPCMBE1
                    .Visible = True
                    .lblpcmBEname.Text = selectBE.name
                    .Enabled = True

                    If Not selectElement Is Nothing Then

                        ' Only an element with an insertion layer chosen gets the completed label
                        ' and its stored layer count and width. The product picture and info are
                        ' hidden in that case.
                        If selectElement.splitLayer1 Then

                            Dim tdeProduct As String = ""

                            ' pcmProductID 0 to 8 picks the product label appended to the element
                            ' name. Any other value leaves the label text empty.
                            Select Case selectElement.pcmProductID
                                Case 0
                                    tdeProduct = "Armstrong Coolzone"
                                Case 1
                                    tdeProduct = "Scherff Accoustic Plaster PCM"
                                Case 2
                                    tdeProduct = "Rigips Alba Balance (23)"
                                Case 3
                                    tdeProduct = "Rigips Alba Balance (26)"
                                Case 4
                                    tdeProduct = "RALLETEC Elastocoat"
                                Case 5
                                    tdeProduct = "SG Weber weber.mur clima (23)"
                                Case 6
                                    tdeProduct = "SG Weber weber.mur clima (26)"
                                Case 7
                                    tdeProduct = "Eco Building Boards PCM Clay Boards (23)"
                                Case 8
                                    tdeProduct = "Eco Building Boards PCM Clay Boards (25)"
                            End Select

                            .lblpcmBEname.Text = selectBE.name & " - Set up complete: " & tdeProduct
                            .pbProductImage.Visible = False
                            .rtbProductInfo.Visible = False

                            .Panel2.Visible = False
                            .tbnumLayers.Text = selectElement.numPCMlayers1
                            .tbPCMwidth.Text = selectElement.spaceHeight1
                        End If
                    End If
                End With
            End If
            theExplorerForm.CtlPCMBE1.buttonConSel.Enabled = False
            Dim listviewItemCol As ListView.ListViewItemCollection
            listviewItemCol = .ListView2.Items
            Dim lvItem As ListViewItem
            ' The items are copied to an array first, because removing items while enumerating the
            ' live collection would change it during the loop.
            For Each lvItem In listviewItemCol.Cast(Of ListViewItem)().ToArray()
                lvItem.Remove()
            Next
            Dim aConstruction As TBD.IConstruction = CType(selectBE, TBD.IBuildingElement).GetConstruction
            Dim Layer As Long = 1
            Dim invertCon As New Collection
            ' Construction materials are 1-based and read until the first Nothing. They are keyed
            ' by layer number in invertCon, which keeps them in order from the inner layer
            ' outwards.
            While Not aConstruction.materials(Layer) Is Nothing
                invertCon.Add(aConstruction.materials(Layer), CStr(Layer),,)
                Layer += 1
            End While
            Layer = 0
            Dim amaterial As TBD.material
            For Each amaterial In invertCon
                Layer += 1
                Dim listview2Item As New ListViewItem
                Dim itemType As Integer = 0
                ' Gas rows get image 1, solid rows image 2, and liquid and opaque rows image 0.
                ' The Tag holds the same index as a string.
                Select Case CType(amaterial.type, MaterialTypes)
                    Case MaterialTypes.MaterialType_Gas
                        itemType = 1
                    Case MaterialTypes.MaterialType_Liquid
                        itemType = 0
                    Case MaterialTypes.MaterialType_Opaque
                        itemType = 0
                    Case MaterialTypes.MaterialType_Solid
                        itemType = 2
                End Select

                ' Layer 1 is labelled "Inner", and every other row shows its layer number.
                If CStr(Layer) = 1 Then
                    listview2Item = theExplorerForm.CtlPCMBE1.ListView2.Items.Add("Inner", itemType)
                Else
                    listview2Item = theExplorerForm.CtlPCMBE1.ListView2.Items.Add(CStr(Layer), itemType)
                End If

                Select Case itemType
                    Case 0
                        listview2Item.Tag = "0"
                    Case 1
                        listview2Item.Tag = "1"
                    Case 2
                        listview2Item.Tag = "2"
                End Select

                Dim subItemnumber As Integer = 1
                For subItemnumber = 1 To 8
                    Dim lvSubItem As New ListViewItem.ListViewSubItem
                    Select Case subItemnumber
                        Case 1
                            lvSubItem.Name = amaterial.name
                            lvSubItem.Text = amaterial.name
                        Case 2
                            lvSubItem.Name = CStr(amaterial.width)
                            ' Layer width in metres times 1000, shown to two decimals. If the
                            ' rounding gives 0, the raw value is shown, and if even that is no
                            ' more than 0.00002, the material's own width times 1000 is used. For
                            ' example, a layer of 0.0125 m shows 12.5.
                            If SymArith(1000 * aConstruction.materialWidth(Layer), 2) = 0 Then
                                lvSubItem.Text = CStr(1000 * aConstruction.materialWidth(Layer))
                                If lvSubItem.Text <= 0.00002 Then
                                    lvSubItem.Text = CStr(1000 * (amaterial.width))
                                End If
                            Else
                                lvSubItem.Text = CStr(SymArith(1000 * aConstruction.materialWidth(Layer), 2))
                            End If
                        Case 3
                            lvSubItem.Name = CStr(amaterial.conductivity)
                            ' Values that round to 0 at three decimals are shown unrounded, so a
                            ' conductivity of 0.0004 shows as 0.0004 and not as 0.
                            If SymArith(amaterial.conductivity) = 0 Then
                                lvSubItem.Text = CStr(amaterial.conductivity)
                            Else
                                lvSubItem.Text = CStr(SymArith(amaterial.conductivity))
                            End If
                        Case 4
                            lvSubItem.Name = CStr(amaterial.convectionCoefficient)
                            If SymArith(amaterial.convectionCoefficient) = 0 Then
                                lvSubItem.Text = CStr(amaterial.convectionCoefficient)
                            Else
                                lvSubItem.Text = CStr(SymArith(amaterial.convectionCoefficient))
                            End If
                        Case 5
                            lvSubItem.Name = CStr(amaterial.vapourDiffusionFactor)
                            If SymArith(amaterial.vapourDiffusionFactor) = 0 Then
                                lvSubItem.Text = CStr(amaterial.vapourDiffusionFactor)
                            Else
                                lvSubItem.Text = CStr(SymArith(amaterial.vapourDiffusionFactor))
                            End If
                        Case 6
                            lvSubItem.Name = CStr(amaterial.density)
                            If SymArith(amaterial.density, 2) = 0 Then
                                lvSubItem.Text = CStr(amaterial.density)
                            Else
                                lvSubItem.Text = CStr(SymArith(amaterial.density, 2))
                            End If
                        Case 7
                            lvSubItem.Name = CStr(amaterial.specificHeat)
                            If SymArith(amaterial.specificHeat, 2) = 0 Then
                                lvSubItem.Text = CStr(amaterial.specificHeat)
                            Else
                                lvSubItem.Text = CStr(SymArith(amaterial.specificHeat, 2))
                            End If
                        Case 8
                            lvSubItem.Name = amaterial.description
                            lvSubItem.Text = amaterial.description
                    End Select
                    listview2Item.SubItems.Add(lvSubItem)
                Next

            Next
            theExplorerForm.CtlPCMBE1.ListView2.Show()
            ' PCM is set to the record that matches the element and is read below for
            ' twoInsertionPoints. The whole block runs only when a record with this GUID exists.
            Dim PCM As tdePCM = Nothing

            If Not myTDEDoc Is Nothing Then
                If myTDEDoc.PCMCollection.Count <> 0 Then
                    For Each atdePCM As tdePCM In myTDEDoc.PCMCollection
                        If atdePCM.guid = selectBE.GUID Then
                            PCM = atdePCM
                            If atdePCM.splitLayer1 Then
                                ' In construction substitution mode the layer count is restored,
                                ' and the loop then exits before any layer row is checked.
                                If atdePCM.pcmSubCon Then
                                    theExplorerForm.CtlPCMBE1.tbnumLayers.Text = atdePCM.numPCMlayers1
                                    theExplorerForm.CtlPCMBE1.rbSubCon.Checked = True
                                    theExplorerForm.CtlPCMBE1.rbSubMat.Checked = False
                                    theExplorerForm.CtlPCMBE1.rbInsert.Checked = False
                                    theExplorerForm.CtlPCMBE1.buttonConSel.Enabled = False
                                    Exit For
                                ElseIf atdePCM.pcmSubMat Then
                                    theExplorerForm.CtlPCMBE1.rbInsert.Checked = False
                                    theExplorerForm.CtlPCMBE1.rbSubMat.Checked = True
                                    theExplorerForm.CtlPCMBE1.rbSubCon.Checked = False
                                Else
                                    theExplorerForm.CtlPCMBE1.rbSubMat.Checked = False
                                    theExplorerForm.CtlPCMBE1.rbInsert.Checked = True
                                    theExplorerForm.CtlPCMBE1.rbSubCon.Checked = False
                                End If
                                ' Stored layers are 1-based, while list indices are 0-based. For
                                ' example, splitLayer1 = 3 checks row index 2. A stored 1 becomes
                                ' 0, which takes the TopItem branch.
                                Dim SplitLayer1 As Integer = CInt(atdePCM.splitLayer1) - 1
                                Dim SplitLayer2 As Integer = CInt(atdePCM.splitLayer2) - 1

                                ' An index past the last row means the construction now has fewer
                                ' layers than when the record was saved. For example, splitLayer1
                                ' = 3 with only 2 rows gives 2 > 1. The warning is shown,
                                ' splitLayer1 is reset to 0 and the element's PCM node is deleted.
                                If SplitLayer1 <= theExplorerForm.CtlPCMBE1.ListView2.Items.Count - 1 Then
                                    If SplitLayer1 Then
                                        theExplorerForm.CtlPCMBE1.ListView2.Items.Item(SplitLayer1).Checked = True
                                        theExplorerForm.CtlPCMBE1.tbnumLayers.Text = atdePCM.numPCMlayers1
                                    Else
                                        theExplorerForm.CtlPCMBE1.ListView2.TopItem.Checked = True
                                        theExplorerForm.CtlPCMBE1.tbnumLayers.Text = atdePCM.numPCMlayers1
                                    End If
                                Else

                                    'WARNING: The chosen construction has been changed. Please review building element in PCM Element List.
                                    MsgBox("WARNING: Construction changed for " & selectBE.name & " building element." & _
                                           vbNewLine & vbNewLine & "Building element removed from PCM Element list.", MsgBoxStyle.Exclamation, UtilityName)
                                    Dim selectNode As TreeNode = Nothing
                                    Dim nextNode As TreeNode
                                    nextNode = theExplorerForm.TreeView.Nodes.Item("RootPCMbe")
                                    For Each foundNode As TreeNode In nextNode.Nodes
                                        If foundNode.Tag = selectBE.GUID Then
                                            selectNode = foundNode
                                        End If
                                    Next
                                    atdePCM.splitLayer1 = 0
                                    theExplorerForm.deleteTreeNode(selectNode)
                                End If

                                ' The second insertion point repeats the same check for
                                ' splitLayer2, and its layer count replaces the first one in
                                ' tbnumLayers. When it is out of range, splitLayer1 is the field
                                ' that gets reset.
                                If PCM.twoInsertionPoints Then
                                    If SplitLayer2 <= theExplorerForm.CtlPCMBE1.ListView2.Items.Count - 1 Then
                                        If SplitLayer2 Then
                                            theExplorerForm.CtlPCMBE1.ListView2.Items.Item(SplitLayer2).Checked = True
                                            theExplorerForm.CtlPCMBE1.tbnumLayers.Text = atdePCM.numPCMlayers2
                                        Else
                                            theExplorerForm.CtlPCMBE1.ListView2.TopItem.Checked = True
                                            theExplorerForm.CtlPCMBE1.tbnumLayers.Text = atdePCM.numPCMlayers2
                                        End If
                                    Else

                                        'WARNING: The chosen construction has been changed. Please review building element in PCM Element List.
                                        MsgBox("WARNING: Construction changed for " & selectBE.name & " building element." & _
                                               vbNewLine & vbNewLine & "Building element removed from PCM Element list. ", MsgBoxStyle.Exclamation, UtilityName)
                                        Dim selectNode As TreeNode = Nothing
                                        Dim nextNode As TreeNode
                                        nextNode = theExplorerForm.TreeView.Nodes.Item("RootPCMbe")
                                        For Each foundNode As TreeNode In nextNode.Nodes
                                            If foundNode.Tag = selectBE.GUID Then
                                                selectNode = foundNode
                                            End If
                                        Next
                                        atdePCM.splitLayer1 = 0
                                        theExplorerForm.deleteTreeNode(selectNode)
                                    End If

                                End If
                            Else
                                ' With no insertion layer set yet, a construction of a single
                                ' layer cannot use material substitution, so that option is turned
                                ' off.
                                If invertCon.Count = 1 Then
                                    theExplorerForm.CtlPCMBE1.rbSubMat.Checked = False
                                    theExplorerForm.CtlPCMBE1.rbSubMat.Enabled = False
                                End If
                            End If
                            Exit For
                        End If
                    Next
                End If
            End If
        End With
        theExplorerForm.CtlPCMBE1.ListView2.BringToFront()

        ' The combo box is filled the first time the editor opens, after the fields above are
        ' already set.
        If Not ComboBoxDrawn Then
            Call ctlPCM_Load()
        End If
        theExplorerForm.CtlPCMBE1.Visible = True

    End Sub

    ''' <summary>
    ''' Fills PCMComboBox with one item per product image, "0" to "n-1", and switches it to
    ''' owner-drawn, fixed-list mode. The final Size assignment sets the width to 225, whatever the
    ''' earlier Width line set.
    ''' </summary>
    Private Sub ctlPCM_Load()
        Dim ImageList(0 To theExplorerForm.CtlPCMBE1.ProductImageList.Images.Count - 1) As String

        For Counter As Integer = 0 To theExplorerForm.CtlPCMBE1.ProductImageList.Images.Count - 1
            ImageList(Counter) = Counter.ToString
        Next
        theExplorerForm.CtlPCMBE1.PCMComboBox.Items.AddRange(ImageList)
        theExplorerForm.CtlPCMBE1.PCMComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        theExplorerForm.CtlPCMBE1.PCMComboBox.DrawMode = DrawMode.OwnerDrawVariable
        theExplorerForm.CtlPCMBE1.PCMComboBox.ItemHeight = theExplorerForm.CtlPCMBE1.ProductImageList.ImageSize.Height
        theExplorerForm.CtlPCMBE1.PCMComboBox.Width = theExplorerForm.CtlPCMBE1.ProductImageList.ImageSize.Width + 18
        theExplorerForm.CtlPCMBE1.PCMComboBox.MaxDropDownItems = theExplorerForm.CtlPCMBE1.ProductImageList.Images.Count
        theExplorerForm.CtlPCMBE1.PCMComboBox.Size = New System.Drawing.Size(225, 21)

        ComboBoxDrawn = True

    End Sub

    ''' <summary>
    ''' Rounds X to Factor decimals, three by default, with halves rounded away from zero. For
    ''' example, SymArith(0.125, 2) gives 0.13, where the default banker's rounding would give 0.12.
    ''' </summary>
    Public Function SymArith(ByVal X As Double, Optional ByVal Factor As Integer = 3) As Double
        SymArith = Round(X, Factor, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Saves the setup file first, so the PCM settings are stored even when validation fails. The
    ''' four modBuildPCM steps then run in this fixed order.
    ''' </summary>
    Public Sub StartBuild()

        modFileHandling.SaveSetupFile()

        If ValidateBuild() Then

            modBuildPCM.correctPCMData()
            modBuildPCM.BuildPCMzones()
            modBuildPCM.correctTBDBuildingElements()
            modBuildPCM.deleteUnusedTBDBEs()

            ' For a copied building file, the document is saved and closed here, and the handle is
            ' cleared.
            If itsacopy Then
                myTBDDoc.save()
                myTBDDoc.close()
                myTBDDoc = Nothing
                MsgBox("Changes applied to copied TBD file.")
            End If

            ' The PCM data handle is dropped and a garbage collection is forced before the closing
            ' sequence.
            myTDEData = Nothing
            System.GC.Collect()
            ClosePCMUtility()
        Else
            MsgBox("Please complete phase change element set up.", MsgBoxStyle.Information, UtilityName)
        End If

    End Sub

    ''' <summary>
    ''' Returns False when the PCM document has no records, or when any record has no insertion
    ''' layer (splitLayer1 = 0). Otherwise it returns True.
    ''' </summary>
    Private Function ValidateBuild() As Boolean
        Dim result As Boolean = True
        For Each abe As tdePCM In myTDEDoc.PCMCollection
            If abe.splitLayer1 = 0 Then
                result = False
                Exit For
            End If
        Next

        If myTDEDoc.PCMCollection.Count = 0 Then
            result = False

        End If

        Return result
    End Function

    ''' <summary>
    ''' isClosing is set before files are closed and the form is closed. The form reference is then
    ''' cleared and a garbage collection is forced.
    ''' </summary>
    Public Sub ShutDown()
        If Not theExplorerForm Is Nothing Then
            theExplorerForm.isClosing = True
        End If
        modFileHandling.CloseFiles()
        If Not theExplorerForm Is Nothing Then
            theExplorerForm.Close()
            theExplorerForm = Nothing
        End If
        GC.Collect()
    End Sub

    ''' <summary>
    ''' When runErrors is False this does nothing. Otherwise it builds the error report form and
    ''' attaches it to the explorer. If that fails, Quit is called.
    ''' </summary>
    Public Sub ClosePCMUtility()
        If runErrors Then
            Dim childErrFrm As New errForm
            theExplorerForm.myChildErrFrm = childErrFrm

            Try
                theExplorerForm.ToolStripStatusLabel.Text = "Generating error report..."
                childErrFrm.createErrForm()
            Catch ex As Exception
                Trace.WriteLine("errForm Failed to load")
                MsgBox("Error Form Load Error", MsgBoxStyle.Critical, UtilityName)
                Quit()
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Waits one second, then polls until the building file can be opened exclusively. It offers to
    ''' start a process on that path and calls ShutDown. Any exception only shows a message and does
    ''' not shut down.
    ''' </summary>
    Public Sub Quit()

        Dim newP As New Process
        newP.StartInfo.FileName = modFileHandling.TBDPath
        newP.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        Try
            Pause(1000)
            ' checkFileOpenable returns False only after the user cancels its retry prompt, and
            ' that leads straight to ShutDown.
            If checkFileOpenable(modFileHandling.TBDPath) Then
                Dim response As MsgBoxResult

                ' The open prompt runs only when openModifiedTBD is set; ShutDown runs on every path.
                If openModifiedTBD Then
                    response = MsgBox("The tbd file has been updated and saved: " & vbNewLine & modFileHandling.TBDPath & _
                                  vbNewLine & vbNewLine & "Open tbd file?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, UtilityName)
                    If response = MsgBoxResult.Yes Then
                        newP.Start()
                        ShutDown()
                    Else
                        ShutDown()
                    End If
                End If

            Else
                ShutDown()
            End If

        Catch ex As Exception
            Trace.WriteLine("tbd failed to open")
            MsgBox("Error opening tbd file.", MsgBoxStyle.Exclamation, UtilityName)
        End Try

    End Sub

    ''' <summary>
    ''' Busy-waits while pumping the message queue, so the window stays responsive. Other event
    ''' handlers can run during the pause.
    ''' </summary>
    Public Sub Pause(ByVal Milliseconds As Long)
        Dim TimeToStop As Date = Now.AddMilliseconds(Milliseconds)
        Do While TimeToStop > Now
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Tries an exclusive read open. Any exception counts as open, including a missing file or
    ''' denied access. While openModifiedTBD is False, every file is reported as open.
    ''' </summary>
    Private Function IsFileAlreadyOpen(ByVal FileName As String) As Boolean

        If openModifiedTBD Then
            Try
                Dim InputFile As IO.FileStream = IO.File.Open(FileName, FileMode.Open, FileAccess.Read, FileShare.None)
                InputFile.Close()

                Return False ' if code gets this far, file is accessible hence closed hence return false to indicate file is not open
            Catch
                Return True ' exception means file is open
            End Try
        Else
            Return True ' don't open modified file Or file does not exist
        End If

    End Function

    ''' <summary>
    ''' Polls once a second while the file is reported as open. After five failures it asks Retry or
    ''' Cancel. Retry sets the counter back to 4, so the prompt returns after one more failed
    ''' second. Cancel clears openModifiedTBD and returns the default False.
    ''' </summary>
    Public Function checkFileOpenable(ByVal FileName As String) As Boolean

        Dim loopCount As Long = 0

        While IsFileAlreadyOpen(FileName)

            Pause(1000)
            loopCount += 1

            If loopCount = 5 Then
                Dim response As Integer
                response = MsgBox("Unable to open tbd: " & vbNewLine & FileName, MsgBoxStyle.RetryCancel + MsgBoxStyle.Question, UtilityName)
                Select Case response
                    Case vbCancel
                        openModifiedTBD = False
                        Exit Function
                    Case Else
                        loopCount = 4
                End Select
            End If
        End While

        ' Reached only once IsFileAlreadyOpen reports the file as free.
        Return True

    End Function

End Module
