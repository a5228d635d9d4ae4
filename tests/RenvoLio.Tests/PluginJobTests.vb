' Runs the plug-in on a freshly made two-zone TBD and checks what each user step leaves behind.
' That covers the element tree and list on open, the PCM setup record a drop creates, and the
' product, mode and layer the set-up stores. It also covers the split a build makes and the
' restore offered when a built model has lost its PCM zone mark. Setup records are read back from
' the .tde file beside the TBD, and TBD changes from the same document object the plug-in worked
' on.
Imports RenvoLio

Public Class PluginJobTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own folder and TBD path.
    ''' </summary>
    Private ReadOnly path As String = NewPath()

    <Fact>
    Public Sub Open_ListsTheElementsAndStartsASetupFileForTheTbd()
        Dim doc = MakeTbd(path)
        Dim tree As New List(Of String), rows As New List(Of String)
        Dim tde As libTDE.tdeDoc = Nothing, tdeWritten As Boolean
        RunPlugin(doc, path, Sub(f)
                                 ' These are captured inside the action because the setup file,
                                 ' holding no PCM element, is gone once the window closes.
                                 tde = modMain.myTDEDoc
                                 tdeWritten = IO.File.Exists(IO.Path.ChangeExtension(path, ".tde"))
                                 tree.AddRange(f.TreeView.Nodes("RootTBDbe").Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                                 rows.AddRange(f.CtlTBDBE1.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text & "|" & i.SubItems(2).Text))
                             End Sub)
        Assert.Equal({"Wall", "Partition", "Glazing"}, tree.ToArray())
        ' The width shows "0.213 m" only for Wall, the one element MakeTbd gives a width. The
        ' third column is the construction name.
        Assert.Equal({"Wall|0.213 m|External wall", "Partition|Not Available|Partition", "Glazing|Not Available|Double glazing"}, rows.ToArray())
        ' The setup document carries the building's GUID, which ties it to this TBD.
        Assert.Equal(doc.Building.GUID, tde.TBDguid)
        Assert.True(tdeWritten)
        ' a setup file that holds no PCM element is removed again on close
        Assert.False(IO.File.Exists(IO.Path.ChangeExtension(path, ".tde")))
    End Sub

    <Fact>
    Public Sub DragToPcmList_AddsASetupRecordAndAPcmNode()
        Dim doc = MakeTbd(path)
        Dim pcmNodes As New List(Of String)
        RunPlugin(doc, path, Sub(f)
                                 DropOnTree(f, Element(doc, "Wall").GUID)
                                 pcmNodes.AddRange(f.TreeView.Nodes("RootPCMbe").Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                             End Sub)
        Assert.Equal({"Wall"}, pcmNodes.ToArray())
        ' After the drop the .tde holds one record, keyed by the element's GUID and naming its
        ' construction, with split layer 0.
        Dim pcm = ReadTde(path).PCMCollection.Single()
        Assert.Equal(Element(doc, "Wall").GUID, pcm.guid)
        Assert.Equal("External wall", pcm.splitConName)
        Assert.Equal(0.011, pcm.spaceHeight1, 6)
        Assert.Equal(0, pcm.splitLayer1)
    End Sub

    <Fact>
    Public Sub PickProductAndInsertionLayer_StoresTheProductModeLayerAndThickness()
        Dim doc = MakeTbd(path)
        RunPlugin(doc, path, Sub(f)
                                 DropOnTree(f, Element(doc, "Wall").GUID)
                                 ' Rigips Alba balance 23: 25 mm boards, two of them
                                 SetUp(f, "Wall", 2, "Insert", {2}, "2")
                             End Sub)
        Dim pcm = ReadTde(path).PCMCollection.Single()
        Assert.Equal(2, pcm.pcmProductID)
        Assert.True(pcm.pcmInserted)
        Assert.False(pcm.pcmSubMat Or pcm.pcmSubCon)
        ' The ticked layer 2 is stored as the split layer, and "2" as the layer count.
        Assert.Equal(2, pcm.splitLayer1)
        Assert.Equal(2, pcm.numPCMlayers1)
        ' The thickness is the layer count times the board: 2 × 0.025 m = 0.05 m.
        Assert.Equal(0.05, pcm.spaceHeight1, 6)
        Assert.False(pcm.twoInsertionPoints)
    End Sub

    <Fact>
    Public Sub Build_SplitsTheElementIntoAPcmZoneAndReportsIt()
        Dim doc = MakeTbd(path)
        Dim log = RunPlugin(doc, path, Sub(f)
                                           DropOnTree(f, Element(doc, "Wall").GUID)
                                           SetUp(f, "Wall", 2, "Insert", {2})
                                           f.ToolStripButtonBuild.PerformClick()
                                       End Sub)
        Dim b = doc.Building
        Dim pcmZone = b.GetZoneByName("PCM_Zone1")
        Assert.Equal(-4, pcmZone.fixedConvectionCoefficient)
        ' Inserting at layer 2 leaves plaster and insulation on the inner side and brick outside.
        ' In SubMat mode, by contrast, layer 2 is dropped.
        Assert.Equal({"Plaster", "Insulation"}, Layers(b.GetConstructionByName("Wall_Inner")))
        Assert.Equal({"Brick"}, Layers(b.GetConstructionByName("Wall_Outer")))
        Dim officeWall = b.GetZoneByName("Office").GetSurface(0)
        Assert.Equal("Wall_Inner", officeWall.buildingElement.name)
        ' The office's wall surface now uses the inner construction and links to the PCM zone
        ' object itself.
        Assert.Same(pcmZone, officeWall.linkSurface.zone)
        Assert.Equal("PCM_Wall", pcmZone.GetIC(0).name)
        Assert.True(ReadTde(path).PCMCollection.Single().built)
        Assert.StartsWith("TBD output from RenvoLio.", b.description)
        ' RunUi adds the report's summary label first, ahead of the tree lines.
        Assert.Equal("Summary: 0 error(s) and 0 warning(s)", log.Report.First())
    End Sub

    <Fact>
    Public Sub Restore_PutsTheOriginalConstructionBackWhenThePcmZonesAreGone()
        Dim doc = MakeTbd(path)
        RunPlugin(doc, path, Sub(f)
                                 DropOnTree(f, Element(doc, "Wall").GUID)
                                 SetUp(f, "Wall", 2, "Insert", {2})
                                 f.ToolStripButtonBuild.PerformClick()
                             End Sub)
        ' a model re-exported from 3D: the PCM zone is no longer marked
        doc.Building.GetZoneByName("PCM_Zone1").fixedConvectionCoefficient = 0
        ' The model is saved so that the second run opens it with the mark cleared.
        doc.save()
        Dim log = RunPlugin(doc, path, Sub(f)
                                       End Sub, Function(m) If(m.StartsWith("Selected TBD has already been built"), DialogResult.Yes, CType(Nothing, DialogResult?)))
        Assert.Contains(log.Messages, Function(m) m.StartsWith("Selected TBD has already been built"))
        ' Restoring puts the original construction back on the Wall_Inner element, while a
        ' construction named Wall_Inner_DELETE remains.
        Assert.Equal("External wall", Element(doc, "Wall_Inner").GetConstruction().name)
        Assert.NotNull(doc.Building.GetConstructionByName("Wall_Inner_DELETE"))
    End Sub
End Class
