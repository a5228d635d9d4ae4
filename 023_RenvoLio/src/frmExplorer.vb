' A window lists the TBD's building elements and the PCM elements in a tree and fills the
' right-hand side from whatever node is selected. It keeps two flags, myTBDBElistview and
' myPCMBElistview, that record which list view is showing. Building elements become PCM elements
' when they are dragged from the element list inside CtlTBDBE1 and dropped on the tree. They
' travel as tab-joined GUID text, and MakeAssociation runs for each GUID found in myBECollection.
' Save and build are enabled only while myTDEDoc is set, and closing runs CloseFiles once, guarded
' by isClosing.
Imports libTDE

''' <summary>
''' The explorer window: the TBD's building elements and the PCM elements in the tree, the element
''' list or the layer set-up of one PCM element on the right.
''' </summary>
Public Class frmExplorer

    ''' <summary>
    ''' Set before CloseFiles runs, so a second FormClosing does not close the files again.
    ''' </summary>
    Public isClosing As Boolean = False
    Public myChildErrFrm As errForm

    Private Sub frmExplorer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = UtilityName
        ' a new explorer has a new, empty product picker (the plug-in may be started again in the host's session)
        ComboBoxDrawn = False
        ' The list belongs to the user control, so its ItemDrag event is attached here by hand.
        AddHandler CtlTBDBE1.ListView1.ItemDrag, AddressOf ListView1_ItemDrag
        EnableButtons()
    End Sub

    Private Sub frmExplorer_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        TBDStartup()
    End Sub

    Private Sub frmExplorer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Not isClosing Then
            isClosing = True
            CloseFiles()
        End If
    End Sub

    Public Sub EnableButtons()
        ' A set-up counts as open while myTDEDoc is set, and both the menu and tool bar copies of
        ' save and build follow that one flag.
        Dim setUpOpen As Boolean = myTDEDoc IsNot Nothing
        SaveToolStripMenuItem.Enabled = setUpOpen
        ToolStripButtonSave.Enabled = setUpOpen
        BuildToolStripMenuItem.Enabled = setUpOpen
        ToolStripButtonBuild.Enabled = setUpOpen
    End Sub

    Public Sub ShowProgress(ByVal message As String)
        ToolStripStatusLabel.Text = message
        ToolStripProgressBar.Visible = True
        Me.Cursor = Cursors.WaitCursor
    End Sub

    Public Sub HideProgress()
        ToolStripProgressBar.Visible = False
        ToolStripStatusLabel.Text = "Ready"
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>Takes a building element off the PCM element list: its node, its entry and its set-up record.</summary>
    Public Sub deleteTreeNode(ByVal node As TreeNode)
        If node Is Nothing Then Exit Sub
        ' The node's Tag is the element's GUID string, used both as the PCMBECollection key and to
        ' match pcm.guid.
        Dim guid As String = node.Tag
        node.Remove()
        ' Removing a missing key from a Collection raises an error, so the key is checked first.
        If PCMBECollection.Contains(guid) Then PCMBECollection.Remove(guid)
        If Not myTDEDoc Is Nothing Then
            For Each pcm As tdePCM In myTDEDoc.PCMCollection
                ' Only a set-up record that has not been built is removed, and the change is saved
                ' at once.
                If pcm.guid = guid AndAlso Not pcm.built Then
                    myTDEDoc.PCMCollection.Remove(pcm)
                    myTDEData.Save()
                    ' The loop stops right after the removal, so the collection is never
                    ' enumerated again after it has changed.
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub TreeView_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView.AfterSelect
        ' Root nodes choose the list, with RootPCMbe showing the PCM elements and any other root
        ' showing the TBD list. Children of RootPCMbe open the PCM control for their GUID.
        If e.Node.Parent Is Nothing Then
            If e.Node.Name = "RootPCMbe" Then
                DisplayPCMBEListView()
                myTBDBElistview = False
                myPCMBElistview = True
            Else
                DisplayTBDBEListView(False)
                myTBDBElistview = True
                myPCMBElistview = False
            End If
        ElseIf e.Node.Parent.Name = "RootPCMbe" Then
            DisplayPCMControl(e.Node.Tag)
        Else
            ' The flag's value from before this selection is passed in, and only then is it set to
            ' True.
            DisplayTBDBEListView(myTBDBElistview)
            myTBDBElistview = True
            myPCMBElistview = False
        End If
    End Sub

    ' Building elements are dragged from the element list onto the tree to become PCM elements.
    Private Sub ListView1_ItemDrag(sender As Object, e As ItemDragEventArgs)
        ' Dragging starts only with a set-up open and while the control's buttonConSel is visible.
        If myTDEDoc Is Nothing OrElse Not CtlTBDBE1.buttonConSel.Visible Then Exit Sub
        Dim guids As New List(Of String)
        For Each item As ListViewItem In CtlTBDBE1.ListView1.SelectedItems
            guids.Add(item.Tag)
        Next
        dragdropInAction = True
        ' The selected GUIDs go as one text value, so two items tagged a and b travel as "a", tab,
        ' "b". DoDragDrop returns only when the drag ends, so dragdropInAction stays True for the
        ' whole drag.
        CtlTBDBE1.ListView1.DoDragDrop(String.Join(vbTab, guids), DragDropEffects.Copy)
        dragdropInAction = False
    End Sub

    ''' <summary>
    ''' This handles both DragEnter and DragOver, and any text on offer is accepted as a copy.
    ''' </summary>
    Private Sub TreeView_DragEnter(sender As Object, e As DragEventArgs) Handles TreeView.DragEnter, TreeView.DragOver
        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub TreeView_DragDrop(sender As Object, e As DragEventArgs) Handles TreeView.DragDrop
        ' Splitting on the tab undoes the join. Text whose parts are not keys in myBECollection
        ' makes no association.
        For Each guid As String In CStr(e.Data.GetData(DataFormats.Text)).Split(vbTab)
            If myBECollection.Contains(guid) Then MakeAssociation(guid)
        Next
    End Sub

    Private Sub Save_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click, ToolStripButtonSave.Click
        SaveSetupFile()
    End Sub

    Private Sub Build_Click(sender As Object, e As EventArgs) Handles BuildToolStripMenuItem.Click, ToolStripButtonBuild.Click
        StartBuild()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        ShutDown()
    End Sub

    Private Sub ProductInfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProductInfoToolStripMenuItem.Click
        ' Each click creates a new info page.
        myPCMPage = New PCMInfo
        myPCMPage.Show()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        mySScreen = New SplashScreen
        mySScreen.Show()
    End Sub
End Class
