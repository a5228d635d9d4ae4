''' <summary>
''' The explorer that RunDrameTec shows: the zones, airscoops and sunscoops of the setup in the tree, the
''' panel of the selected item beside it, and the commands of modMain and modFileHandling on the tool bar.
''' Root nodes are keyed and tagged "RootZones", "RootAir" and "RootSun"; item nodes carry their GUID in Tag
''' and their kind in ImageKey ("Zone", "Airscoop", "Sunscoop"), as the drop handlers of ctlZone read them.
''' </summary>
Public Class frmExplorer
    Public myChildErrFrm As errForm

    Private Sub frmExplorer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The title set on the form becomes UtilityName, which later message boxes use as their
        ' caption.
        UtilityName = Me.Text
        LoadTree()
        EnableButtons()
    End Sub

    ''' <summary>
    ''' The splash stays up while the host's TBD and its setup file load.
    ''' </summary>
    Private Sub frmExplorer_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The splash is shown before OpenTBD so it stays up while the TBD and set-up load. It is
        ' then closed and cleared so that About builds a new one.
        mySScreen = New SplashScreen
        mySScreen.Show()
        OpenTBD(TBDPath)
        If mySScreen IsNot Nothing Then
            mySScreen.Close()
            mySScreen = Nothing
        End If
    End Sub

    Private Sub frmExplorer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The user is asked only when the scoop data has unsaved changes. Cancel keeps the form
        ' open and skips CloseFiles, Yes saves first, and No closes without saving.
        If myScoopData IsNot Nothing AndAlso myScoopData.ObjectSpaceHasChanges Then
            Select Case MsgBox("Do you want to save the current file before closing?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, UtilityName)
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
                Case MsgBoxResult.Yes
                    SaveSetupFile()
            End Select
        End If
        CloseFiles()
    End Sub

    Public Sub LoadTree()
        With TreeView.Nodes
            .Clear()
            ' Key and Tag get the same string, and the Tag is what DisplayZonesListView receives
            ' when a root is selected.
            .Add("RootZones", "Zones", "Zone", "Zone").Tag = "RootZones"
            .Add("RootAir", "Airscoops", "Airscoop", "Airscoop").Tag = "RootAir"
            .Add("RootSun", "Sunscoops", "Sunscoop", "Sunscoop").Tag = "RootSun"
        End With
    End Sub

    Public Sub EnableButtons()
        Dim isOpen As Boolean = myScoopData IsNot Nothing
        ' Copy and delete also need a scoop node to be selected, while the other commands need
        ' only open data.
        Dim isScoop As Boolean = SelectedScoopNode() IsNot Nothing
        ToolStripButtonSave.Enabled = isOpen
        ToolStripButtonNew.Enabled = isOpen
        ToolStripButtonAddAir.Enabled = isOpen
        ToolStripButtonAddSun.Enabled = isOpen
        ToolStripButtonCopy.Enabled = isOpen And isScoop
        ToolStripButtonDelete.Enabled = isOpen And isScoop
        ToolStripButtonBuild.Enabled = isOpen
        ToolStripButtonClearDF.Enabled = isOpen
        ToolStripButtonRestoreDF.Enabled = isOpen
    End Sub

    Public Sub ShowProgress(ByVal Message As String)
        ToolStripStatusLabel.Text = Message
        ToolStripProgressBar.Visible = True
        Me.Cursor = Cursors.WaitCursor
    End Sub

    Public Sub HideProgress()
        ToolStripStatusLabel.Text = "Ready"
        ToolStripProgressBar.Visible = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The selected airscoop or sunscoop node, or Nothing (roots and zones are no scoops).
    ''' </summary>
    Private Function SelectedScoopNode() As TreeNode
        Dim nd As TreeNode = TreeView.SelectedNode
        ' A scoop node is any non-root node whose ImageKey is not "Zone", so this test depends on
        ' the ImageKeys given to item nodes.
        If nd IsNot Nothing AndAlso nd.Parent IsNot Nothing AndAlso nd.ImageKey <> "Zone" Then Return nd
        Return Nothing
    End Function

    Private Sub TreeView_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView.AfterSelect
        ' With no scoop document, no panel is shown, but the buttons are still updated below.
        If myScoopDoc IsNot Nothing Then
            If e.Node.Parent Is Nothing Then
                DisplayZonesListView(e.Node.Tag)
            Else
                ' Item nodes are dispatched on their ImageKey kind, and their Tag passes the GUID
                ' to the panel.
                Select Case e.Node.ImageKey
                    Case "Zone"
                        DisplayZoneControl(e.Node.Tag)
                    Case "Airscoop"
                        DisplayAirControl(e.Node.Tag)
                    Case "Sunscoop"
                        DisplaySunControl(e.Node.Tag)
                End Select
            End If
        End If
        ' This runs on every selection because copy and delete depend on which node is selected.
        EnableButtons()
    End Sub

    ''' <summary>
    ''' Scoop nodes are dragged onto the zone panel's lists (ctlZone), which open frmQuantity.
    ''' </summary>
    Private Sub TreeView_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles TreeView.ItemDrag
        Dim nd As TreeNode = e.Item
        ' Only scoop nodes can be dragged, and the node itself is the drag data with a Link
        ' effect.
        If nd.Parent IsNot Nothing AndAlso nd.ImageKey <> "Zone" Then DoDragDrop(nd, DragDropEffects.Link)
    End Sub

    Private Sub ToolStripButtonSave_Click(sender As Object, e As EventArgs) Handles ToolStripButtonSave.Click
        SaveSetupFile()
    End Sub

    Private Sub ToolStripButtonNew_Click(sender As Object, e As EventArgs) Handles ToolStripButtonNew.Click
        NewSetUpFile()
    End Sub

    Private Sub ToolStripButtonAddAir_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAddAir.Click
        AddAirscoop()
    End Sub

    Private Sub ToolStripButtonAddSun_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAddSun.Click
        AddSunscoop()
    End Sub

    ''' <summary>
    ''' The shown panel's edits go into the scoop before it is copied.
    ''' </summary>
    Private Sub ToolStripButtonCopy_Click(sender As Object, e As EventArgs) Handles ToolStripButtonCopy.Click
        Dim nd As TreeNode = SelectedScoopNode()
        If nd Is Nothing Then Exit Sub
        If nd.ImageKey = "Airscoop" Then
            ' The panel's edits are written back first, so the copy includes them.
            UpdateAirscoop(nd.Tag)
            AddAirscoop(nd.Tag)
        Else
            UpdateSunscoop(nd.Tag)
            AddSunscoop(nd.Tag)
        End If
    End Sub

    Private Sub ToolStripButtonDelete_Click(sender As Object, e As EventArgs) Handles ToolStripButtonDelete.Click
        Dim nd As TreeNode = SelectedScoopNode()
        If nd Is Nothing Then Exit Sub
        If nd.ImageKey = "Airscoop" Then
            ' The scoop leaves the data before its node leaves the tree. Selecting the parent root
            ' then raises AfterSelect, which shows that root's list and disables copy and delete.
            DeleteAirScoop(nd.Tag)
        Else
            DeleteSunScoop(nd.Tag)
        End If
        Dim root As TreeNode = nd.Parent
        nd.Remove()
        TreeView.SelectedNode = root
    End Sub

    Private Sub ToolStripButtonBuild_Click(sender As Object, e As EventArgs) Handles ToolStripButtonBuild.Click
        StartBuild()
    End Sub

    Private Sub ToolStripButtonClearDF_Click(sender As Object, e As EventArgs) Handles ToolStripButtonClearDF.Click
        ClearTBDzoneDaylightFactors()
    End Sub

    Private Sub ToolStripButtonRestoreDF_Click(sender As Object, e As EventArgs) Handles ToolStripButtonRestoreDF.Click
        RestoreTBDzoneDaylightFactors()
    End Sub

    Private Sub ToolStripButtonAirInfo_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAirInfo.Click
        ' Each info page is created once and reused, and its OK button is made visible on every
        ' open from this button.
        If myAirscoopPage Is Nothing Then myAirscoopPage = New AirscoopInfo
        myAirscoopPage.btOK.Visible = True
        myAirscoopPage.Show()
    End Sub

    Private Sub ToolStripButtonSunInfo_Click(sender As Object, e As EventArgs) Handles ToolStripButtonSunInfo.Click
        If mySunscoopPage Is Nothing Then mySunscoopPage = New SunscoopInfo
        mySunscoopPage.btOK.Visible = True
        mySunscoopPage.Show()
    End Sub

    Private Sub ToolStripButtonAbout_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAbout.Click
        If mySScreen Is Nothing Then mySScreen = New SplashScreen
        mySScreen.btOK.Visible = True
        mySScreen.Show()
    End Sub
End Class
