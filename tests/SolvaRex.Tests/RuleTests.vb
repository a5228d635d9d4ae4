' Checks the rules the SolvaRex plugin keeps by driving its form through RunPlugin and reading the
' messages, report, TBD or setup file afterwards. Transparent elements and layer counts other than
' 1 or 2 are refused, and an incomplete setup or a failed build does not build. Linked surfaces
' get one PCM zone, while two positions in an exposed surface are only reported. A TBD that still
' holds PCM zones, or a setup file older than the release, is not loaded.
Imports SolvaRex

Public Class RuleTests
    Private ReadOnly path As String = NewPath()

    <Fact>
    Public Sub TransparentElement_IsRefusedWithAWarning()
        Dim doc = MakeTbd(path)
        ' Starts at -1 so a callback that never ran cannot pass as a count of 0.
        Dim count As Integer = -1
        Dim log = RunPlugin(doc, path, Sub(f)
                                           DropOnTree(f, Element(doc, "Glazing").GUID)
                                           ' Read inside the callback while the form is open, so
                                           ' it shows the collection right after the drop.
                                           count = modMain.myTDEDoc.PCMCollection.Count
                                       End Sub)
        Assert.Equal(0, count)
        Assert.Contains(log.Messages, Function(m) m.StartsWith("WARNING: Transparent construction applied to Glazing"))
    End Sub

    <Fact>
    Public Sub LayerCount_OutsideOneToTwo_IsRefused()
        Dim doc = MakeTbd(path)
        Dim log = RunPlugin(doc, path, Sub(f)
                                           DropOnTree(f, Element(doc, "Wall").GUID)
                                           SetUpLayers(f, "Wall", {2}, "3")
                                       End Sub)
        Assert.Contains(log.Messages, Function(m) m.StartsWith("Please enter a value of 1 or 2"))
        ' The record made at drop survives the refusal, still with insertion layer 0.
        Assert.Equal(0, ReadTde(path).PCMCollection.Single().splitLayer1)
    End Sub

    <Fact>
    Public Sub Build_WithASetupIncomplete_IsRefused()
        Dim doc = MakeTbd(path)
        Dim log = RunPlugin(doc, path, Sub(f)
                                           DropOnTree(f, Element(doc, "Wall").GUID)
                                           f.ToolStripButtonBuild.PerformClick()
                                       End Sub)
        Assert.Contains("Please complete phase change element set up.", log.Messages)
        ' No PCM zone means the build stopped before changing the TBD.
        Assert.Null(doc.Building.GetZoneByName("PCM_Zone1"))
    End Sub

    <Fact>
    Public Sub Build_LinkedSurfaceGetsAPcmZoneBetween_AndTwoPositionsInAnExposedSurfaceAreOnlyReported()
        Dim doc = MakeTbd(path)
        Dim log = RunPlugin(doc, path, Sub(f)
                                           DropOnTree(f, Element(doc, "Wall").GUID, Element(doc, "Partition").GUID)
                                           ' The wall gets two insertion layers, 1 and 2, while
                                           ' the partition gets one.
                                           SetUpLayers(f, "Wall", {1, 2}, "1")
                                           SetUpLayers(f, "Partition", {1}, "1")
                                           f.ToolStripButtonBuild.PerformClick()
                                       End Sub)
        Dim b = doc.Building
        Dim pcmZone = b.GetZoneByName("PCM_Zone1")
        Dim office = b.GetZoneByName("Office").GetSurface(2), store = b.GetZoneByName("Store").GetSurface(0)
        Assert.Same(pcmZone, office.linkSurface.zone)
        Assert.Same(pcmZone, store.linkSurface.zone)
        ' Only one PCM zone is made, between the linked office and store surfaces. The exposed
        ' wall with two positions gets none and keeps its element and construction.
        Assert.Null(b.GetZoneByName("PCM_Zone2"))
        Assert.Equal("Wall", b.GetZoneByName("Office").GetSurface(0).buildingElement.name)
        Assert.Equal("External wall", b.GetZoneByName("Office").GetSurface(0).buildingElement.GetConstruction().name)
        ' Take(3) checks the summary, the warning count and the warning itself, in that order.
        Assert.Equal({"Summary: 0 error(s) and 1 warning(s)", "1 Warning(s)", "1x Two PCM positions found in exposed surface."}, log.Report.Take(3).ToArray())
    End Sub

    <Fact>
    Public Sub Build_TwoPositionsWithTwoCentralLayers_BothCutFacesOfTheCentralPartGetTheLowEmissivity()
        Dim doc = MakeTbd(path)
        ' An extra layer is added and saved so that insertion points 1 and 3 leave two layers in
        ' the central part.
        AddLayer(doc.Building.GetConstructionByName("External wall"), "Render", 2, 0.02, 1)
        doc.save()
        RunPlugin(doc, path, Sub(f)
                                 DropOnTree(f, Element(doc, "Wall").GUID)
                                 SetUpLayers(f, "Wall", {1, 3}, "1")
                                 f.ToolStripButtonBuild.PerformClick()
                             End Sub)
        Dim central = doc.Building.GetConstructionByName("Wall_Central")
        Assert.Equal("Insulation", central.materials(1).name)
        ' Both cut faces of the central part, the outer face of its first layer and the inner face
        ' of its second, must carry the same low emissivity.
        Assert.Equal(0.01, CDbl(central.materials(1).externalEmissivity), 6)
        Assert.Equal(0.01, CDbl(central.materials(2).internalEmissivity), 6)
    End Sub

    <Fact>
    Public Sub Build_ThatFails_IsReportedAsAnError()
        ' a set-up record whose insertion layer is the wall's outside layer: no layer follows the cut
        Dim doc = MakeTbd(path)
        ' Writing the setup file directly lets the record carry insertion layer 3 with one PCM
        ' layer, which leaves nothing after the cut.
        Dim data As New libTDE.tdeData()
        data.NewProject(IO.Path.ChangeExtension(path, ".tde"))
        data.Document.PCMCollection.Add(New libTDE.tdePCM With {.guid = Element(doc, "Wall").GUID, .name = "Wall", .displayName = "Wall", .splitLayer1 = 3, .numPCMlayers1 = 1})
        data.Save()
        ' The callback only presses Build; the record loaded from the setup file supplies the
        ' element.
        Dim log = RunPlugin(doc, path, Sub(f) f.ToolStripButtonBuild.PerformClick())
        Assert.Equal({"Summary: 1 error(s) and 0 warning(s)", "1 Error(s)"}, log.Report.Take(2).ToArray())
        ' The failure text follows a fixed prefix, so only the prefix is checked.
        Assert.Contains(log.Report, Function(l) l.StartsWith("Build failed: "))
    End Sub

    <Fact>
    Public Sub BuiltTbdWithItsPcmZones_IsNotOpened()
        Dim doc = MakeTbd(path)
        RunPlugin(doc, path, Sub(f)
                                 DropOnTree(f, Element(doc, "Wall").GUID)
                                 SetUpLayers(f, "Wall", {2}, "1")
                                 f.ToolStripButtonBuild.PerformClick()
                             End Sub)
        Dim rows As Integer = -1
        ' Ending at 0 rather than -1 shows the callback ran while the element tree stayed empty.
        Dim log = RunPlugin(doc, path, Sub(f) rows = f.TreeView.Nodes("RootTBDbe").Nodes.Count)
        Assert.Contains("Selected TBD has PCM zones. Please re-export and merge your Tas 3D model.", log.Messages)
        Assert.Equal(0, rows)
    End Sub

    <Fact>
    Public Sub SetupFileOlderThanTheRelease_IsNotLoaded()
        Dim doc = MakeTbd(path)
        Dim tde = IO.Path.ChangeExtension(path, ".tde")
        Dim data As New libTDE.tdeData()
        data.NewProject(tde)
        data.Document.PCMCollection.Add(New libTDE.tdePCM With {.guid = Element(doc, "Wall").GUID, .name = "Wall", .displayName = "Wall"})
        data.Save()
        ' The last-write time is set back before the release, so the plugin takes the file as made
        ' by the beta version.
        IO.File.SetLastWriteTime(tde, New Date(2010, 12, 14))
        Dim pcmNodes As Integer = -1
        Dim log = RunPlugin(doc, path, Sub(f) pcmNodes = f.TreeView.Nodes("RootPCMbe").Nodes.Count,
                            Function(m) If(m.StartsWith("Set up file created in beta version"), DialogResult.No, CType(Nothing, DialogResult?)))
        Assert.Contains(log.Messages, Function(m) m.StartsWith("Set up file created in beta version cannot be loaded."))
        Assert.Equal(0, pcmNodes)
        ' Declining the load leaves the file's one record in place.
        Assert.Single(ReadTde(path).PCMCollection)
    End Sub
End Class
