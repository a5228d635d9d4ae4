' Drives the SolvaRex plugin form through RunPlugin on a TBD made by MakeTbd, one job per test.
' Each job is checked by reading back the TBD and its setup file, which shares the TBD's path with
' the extension .tde. Opening lists the elements and starts the setup file, and a drop adds a
' record. Choosing layers fills that record, building splits the element into a PCM zone, and a
' later open can restore the original construction. Each test gets its own path from the field,
' since xUnit makes a new instance for each test.
Imports SolvaRex

Public Class PluginJobTests
    Private ReadOnly path As String = NewPath()

    <Fact>
    Public Sub Open_ListsTheElementsAndStartsASetupFileForTheTbd()
        Dim doc = MakeTbd(path)
        Dim tree As New List(Of String), rows As New List(Of String)
        Dim tde As libTDE.tdeDoc = Nothing, tdeWritten As Boolean
        RunPlugin(doc, path, Sub(f)
                                 tde = modMain.myTDEDoc
                                 ' Checked while the form is still open, because the closing
                                 ' assert shows the file is gone once the plugin closes.
                                 tdeWritten = IO.File.Exists(IO.Path.ChangeExtension(path, ".tde"))
                                 tree.AddRange(f.TreeView.Nodes("RootTBDbe").Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                                 rows.AddRange(f.CtlTBDBE1.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text & "|" & i.SubItems(2).Text))
                             End Sub)
        Assert.Equal({"Wall", "Partition", "Glazing"}, tree.ToArray())
        ' Each row joins the item text and its first two subitems with "|". Only the wall shows a
        ' thickness; the partition and glazing show Not Available.
        Assert.Equal({"Wall|0.213 m|External wall", "Partition|Not Available|Partition", "Glazing|Not Available|Double glazing"}, rows.ToArray())
        Assert.Equal(doc.Building.GUID, tde.TBDguid)
        Assert.Equal("office.tbd", tde.TBDname)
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
        Dim pcm = ReadTde(path).PCMCollection.Single()
        Assert.Equal(Element(doc, "Wall").GUID, pcm.guid)
        Assert.Equal("External wall", pcm.splitConName)
        ' A freshly dropped element has no insertion layer yet, so splitLayer1 stays 0 until
        ' layers are chosen.
        Assert.Equal(0, pcm.splitLayer1)
    End Sub

    <Fact>
    Public Sub ChooseLayers_StoresTheInsertionLayerAndThickness()
        Dim doc = MakeTbd(path)
        RunPlugin(doc, path, Sub(f)
                                 DropOnTree(f, Element(doc, "Wall").GUID)
                                 SetUpLayers(f, "Wall", {2}, "2")
                             End Sub)
        Dim pcm = ReadTde(path).PCMCollection.Single()
        Assert.Equal(2, pcm.splitLayer1)
        Assert.Equal(2, pcm.numPCMlayers1)
        ' Compared to six decimal places rather than exactly, as the value is a floating-point
        ' number.
        Assert.Equal(0.01052, pcm.spaceHeight1, 6)
        Assert.False(pcm.twoInsertionPoints)
    End Sub

    <Fact>
    Public Sub Build_SplitsTheElementIntoAPcmZoneAndReportsIt()
        Dim doc = MakeTbd(path)
        ' the wall's construction builds its plaster and brick thicker than the materials' own widths
        doc.Building.GetConstructionByName("External wall").materialWidth(1) = 0.015F
        doc.Building.GetConstructionByName("External wall").materialWidth(3) = 0.12F
        Dim log = RunPlugin(doc, path, Sub(f)
                                           DropOnTree(f, Element(doc, "Wall").GUID)
                                           SetUpLayers(f, "Wall", {2}, "1")
                                           f.ToolStripButtonBuild.PerformClick()
                                       End Sub)
        Dim b = doc.Building
        Dim pcmZone = b.GetZoneByName("PCM_Zone1")
        Assert.Equal(-4, pcmZone.fixedConvectionCoefficient)
        ' Layers reads material names from index 1 upward. With insertion layer 2, layers 1 and 2
        ' go to the inner part and the brick that followed goes to the outer part.
        Assert.Equal({"Plaster", "Insulation"}, Layers(b.GetConstructionByName("Wall_Inner")))
        Assert.Equal({"Brick"}, Layers(b.GetConstructionByName("Wall_Outer")))
        ' The construction's own widths must carry over into the split parts. The plaster keeps
        ' 0.015 in the inner part, and the brick, now the outer part's first layer, keeps 0.12.
        Assert.Equal(0.015F, b.GetConstructionByName("Wall_Inner").materialWidth(1))
        Assert.Equal(0.12F, b.GetConstructionByName("Wall_Outer").materialWidth(1))
        ' the wall surface of the office now holds the inner part and links to the PCM zone, whose face outside takes the outer part
        Dim officeWall = b.GetZoneByName("Office").GetSurface(0)
        Assert.Equal("Wall_Inner", officeWall.buildingElement.name)
        Assert.Same(pcmZone, officeWall.linkSurface.zone)
        Assert.Equal("Wall_Outer", pcmZone.GetSurface(0).buildingElement.name)
        Assert.Equal(CInt(libTDE.tdeSurfaceTypes.Exposed), CInt(pcmZone.GetSurface(0).type))
        Assert.Equal("PCM_Wall", pcmZone.GetIC(0).name)
        Assert.True(ReadTde(path).PCMCollection.Single().built)
        ' The first line of Report is the summary of errors and warnings; a clean build has zero
        ' of each.
        Assert.Equal("Summary: 0 error(s) and 0 warning(s)", log.Report.First())
    End Sub

    <Fact>
    Public Sub Restore_PutsTheOriginalConstructionBackWhenThePcmZonesAreGone()
        Dim doc = MakeTbd(path)
        RunPlugin(doc, path, Sub(f)
                                 DropOnTree(f, Element(doc, "Wall").GUID)
                                 SetUpLayers(f, "Wall", {2}, "1")
                                 f.ToolStripButtonBuild.PerformClick()
                             End Sub)
        ' a model re-exported from 3D: the PCM zone is no longer marked
        doc.Building.GetZoneByName("PCM_Zone1").fixedConvectionCoefficient = 0
        doc.save()
        ' The answer function returns Yes only for the already-built prompt and Nothing for every
        ' other message.
        Dim log = RunPlugin(doc, path, Sub(f)
                                       End Sub, Function(m) If(m.StartsWith("Selected TBD has already been built"), DialogResult.Yes, CType(Nothing, DialogResult?)))
        Assert.Contains(log.Messages, Function(m) m.StartsWith("Selected TBD has already been built"))
        Assert.Equal("External wall", Element(doc, "Wall_Inner").GetConstruction().name)
        ' The split construction is kept under a _DELETE suffix, while the element named
        ' Wall_Inner gets the original construction back.
        Assert.NotNull(doc.Building.GetConstructionByName("Wall_Inner_DELETE"))
    End Sub

    ''' <summary>
    ''' Collects material names from index 1 until an index returns Nothing; a construction with no
    ''' materials gives an empty array.
    ''' </summary>
    Private Shared Function Layers(c As TBD.Construction) As String()
        Dim names As New List(Of String)
        Dim i As Integer = 1
        While c.materials(i) IsNot Nothing
            names.Add(c.materials(i).name)
            i += 1
        End While
        Return names.ToArray()
    End Function
End Class
