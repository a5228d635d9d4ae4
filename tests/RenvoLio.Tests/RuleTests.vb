' Drives the plug-in's explorer the way a user would. Each test builds a fresh model with MakeTbd
' at its own temporary path and starts the plug-in through RunPlugin. It performs its steps inside
' the action, which runs once the explorer has loaded. Values read from controls are copied into
' locals there and asserted after RunPlugin returns, while message box texts and error report
' lines come back in the RunLog. Stored results are checked by reading the .tde beside the TBD,
' and an element must be dropped on the tree before its node under "RootPCMbe" can be selected and
' set up.
Imports RenvoLio

Public Class RuleTests
    ''' <summary>
    ''' xUnit creates a new instance of the class for every test, so this initializer gives each
    ''' test its own folder and its own .tde.
    ''' </summary>
    Private ReadOnly path As String = NewPath()

    <Fact>
    Public Sub ProductPicker_SetsEachProductsThicknessAndLimits()
        Dim doc = MakeTbd(path)
        ' Snapshots are appended in the order the steps run and compared as one array at the end.
        Dim seen As New List(Of String)
        RunPlugin(doc, path, Sub(f)
                                 DropOnTree(f, Element(doc, "Wall").GUID)
                                 ' Selecting the dropped element's node is what loads it into
                                 ' CtlPCMBE1, whose controls the rest of the action reads and
                                 ' sets.
                                 f.TreeView.SelectedNode = Node(f, "RootPCMbe", "Wall")
                                 Dim c = f.CtlPCMBE1
                                 ' Armstrong CoolZone: one fixed 23 mm tile, count not editable
                                 c.PCMComboBox.SelectedIndex = 0
                                 ' Records the width text and whether the layer count can be
                                 ' edited; the first product is expected to give "0.023|False".
                                 seen.Add(c.tbPCMwidth.Text & "|" & c.tbnumLayers.Enabled)
                                 ' Scherff plaster: two 10 mm layers are raised to its 80 mm minimum
                                 c.PCMComboBox.SelectedIndex = 1
                                 c.tbnumLayers.Text = "2"
                                 ' Two layers of the second product are expected to show "0.08",
                                 ' the raised minimum, not their summed thickness.
                                 seen.Add(c.tbPCMwidth.Text)
                                 ' RALLETEC coating: insert only, typed thickness held within 5-15 mm
                                 c.rbSubMat.Checked = True
                                 c.PCMComboBox.SelectedIndex = 4
                                 seen.Add(c.rbInsert.Checked & "|" & c.rbSubCon.Enabled)
                                 c.tbPCMwidth.Text = "0.02"
                                 ' Setting Text in code does not move focus, so the protected
                                 ' OnLostFocus is invoked through reflection to run the check that
                                 ' pulls the typed 0.02 down to the 0.015 limit.
                                 GetType(Control).GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c.tbPCMwidth, {EventArgs.Empty})
                                 seen.Add(c.tbPCMwidth.Text)
                                 ' two coats and back to one, then the count cleared and typed again: one 15 mm coat
                                 For Each n In {"2", "1", "", "1"}
                                     c.tbnumLayers.Text = n
                                 Next
                                 ' Only the width after the last count is recorded; the empty
                                 ' count in between is applied like the others.
                                 seen.Add(c.tbPCMwidth.Text)
                             End Sub)
        Assert.Equal({"0.023|False", "0.08", "True|False", "0.015", "0.015"}, seen.ToArray())
    End Sub

    <Fact>
    Public Sub SubstituteMaterialAndSubstituteConstruction_AreStoredWithTheirLayer()
        Dim doc = MakeTbd(path)
        RunPlugin(doc, path, Sub(f)
                                 DropOnTree(f, Element(doc, "Wall").GUID, Element(doc, "Partition").GUID)
                                 ' Each element gets its own product number, mode and ticked
                                 ' layers; the product number is what later appears as
                                 ' pcmProductID.
                                 SetUp(f, "Wall", 5, "SubMat", {2})
                                 SetUp(f, "Partition", 7, "SubCon", {})
                             End Sub)
        ' Read after RunPlugin returns, when the plug-in has closed and the set-ups are on disk.
        Dim tde = ReadTde(path).PCMCollection
        ' Single fails on a missing or repeated name, so this also checks there is exactly one
        ' record per dropped element.
        Dim wall = tde.Single(Function(p) p.name = "Wall"), part = tde.Single(Function(p) p.name = "Partition")
        ' Layer numbers are 1-based, as in SetUpLayers, so the ticked second layer is stored as 2.
        Assert.Equal({5, 2}, {wall.pcmProductID, wall.splitLayer1})
        ' Exactly one of the three mode flags is set, the one matching the mode passed in.
        Assert.True(wall.pcmSubMat And Not wall.pcmInserted And Not wall.pcmSubCon)
        ' a substituted construction starts at the inner layer, with no layer ticked
        Assert.Equal({7, 1}, {part.pcmProductID, part.splitLayer1})
        Assert.True(part.pcmSubCon And Not part.pcmInserted And Not part.pcmSubMat)
    End Sub

    <Fact>
    Public Sub SingleLayerConstruction_IsNotOfferedMaterialSubstitution()
        Dim doc = MakeTbd(path)
        ' A roof with a single concrete layer, unlike the multi-layer constructions from MakeTbd.
        Dim roofCon = doc.Building.AddConstruction(Nothing)
        roofCon.name = "Slab"
        AddLayer(roofCon, "Concrete", 2, 0.2, 1.4)
        Dim roof = doc.Building.AddBuildingElement() : roof.name = "Roof" : roof.AssignConstruction(roofCon)
        doc.save()
        ' Both start opposite to the expected results, so the asserts fail if the action never
        ' ran.
        Dim subMat As Boolean = True, insert As Boolean
        RunPlugin(doc, path, Sub(f)
                                 DropOnTree(f, roof.GUID)
                                 f.TreeView.SelectedNode = Node(f, "RootPCMbe", "Roof")
                                 ' Same product index as in the ticking test, so only the
                                 ' construction differs.
                                 f.CtlPCMBE1.PCMComboBox.SelectedIndex = 2
                                 subMat = f.CtlPCMBE1.rbSubMat.Enabled
                                 insert = f.CtlPCMBE1.rbInsert.Enabled
                             End Sub)
        Assert.False(subMat)
        Assert.True(insert)
    End Sub

    <Fact>
    Public Sub TwoLayersTicked_AreRefusedAndCleared()
        Dim doc = MakeTbd(path)
        ' -1 cannot be a count, so the assert fails if the action never ran.
        Dim checkedAfter As Integer = -1
        Dim log = RunPlugin(doc, path, Sub(f)
                                           DropOnTree(f, Element(doc, "Wall").GUID)
                                           f.TreeView.SelectedNode = Node(f, "RootPCMbe", "Wall")
                                           f.CtlPCMBE1.PCMComboBox.SelectedIndex = 2
                                           ' The second tick breaks the one-position rule; the
                                           ' harness answers the message box with OK, and both
                                           ' ticks are expected to be cleared, not just the
                                           ' second.
                                           f.CtlPCMBE1.ListView2.Items(0).Checked = True
                                           f.CtlPCMBE1.ListView2.Items(1).Checked = True
                                           checkedAfter = f.CtlPCMBE1.ListView2.CheckedItems.Count
                                       End Sub)
        Assert.Contains("Only one phase change material position can be added to each PCM element.", log.Messages)
        Assert.Equal(0, checkedAfter)
    End Sub

    <Fact>
    Public Sub SetUpElement_ReopensLockedWithItsProductAndLayer()
        Dim doc = MakeTbd(path)
        Dim label As String = "", listEnabled As Boolean = True, ticked As New List(Of Integer)
        RunPlugin(doc, path, Sub(f)
                                 DropOnTree(f, Element(doc, "Wall").GUID)
                                 SetUp(f, "Wall", 2, "Insert", {2})
                                 ' Moving the selection to the TBD root and back makes the control
                                 ' reload the element from its stored set-up.
                                 f.TreeView.SelectedNode = f.TreeView.Nodes("RootTBDbe")
                                 f.TreeView.SelectedNode = Node(f, "RootPCMbe", "Wall")
                                 label = f.CtlPCMBE1.lblpcmBEname.Text
                                 listEnabled = f.CtlPCMBE1.ListView2.Enabled
                                 ' CheckedIndices is 0-based, so the second layer ticked in SetUp
                                 ' reads back as index 1.
                                 ticked.AddRange(f.CtlPCMBE1.ListView2.CheckedIndices.Cast(Of Integer)())
                             End Sub)
        Assert.Equal("Wall - Set up complete: Rigips Alba Balance (23)", label)
        Assert.False(listEnabled)
        Assert.Equal({1}, ticked.ToArray())
    End Sub

    <Fact>
    Public Sub TransparentElement_IsRefusedWithAWarning()
        Dim doc = MakeTbd(path)
        Dim count As Integer = -1
        Dim log = RunPlugin(doc, path, Sub(f)
                                           DropOnTree(f, Element(doc, "Glazing").GUID)
                                           ' Reads the plug-in's module state directly, right
                                           ' after the drop; this works because the harness runs
                                           ' tests one after another.
                                           count = modMain.myTDEDoc.PCMCollection.Count
                                       End Sub)
        ' MakeTbd gives Glazing a construction of glazing type, so the drop adds no record.
        Assert.Equal(0, count)
        Assert.Contains(log.Messages, Function(m) m.StartsWith("WARNING: Transparent construction applied to Glazing"))
    End Sub

    <Fact>
    Public Sub ScherffPlaster_OneLayer_IsStoredAtItsMinimumWidth()
        Dim doc = MakeTbd(path)
        RunPlugin(doc, path, Sub(f)
                                 DropOnTree(f, Element(doc, "Wall").GUID)
                                 SetUp(f, "Wall", 1, "Insert", {2})
                             End Sub)
        ' spaceHeight1 holds the stored width, compared to 6 decimal places as a floating-point
        ' value.
        Assert.Equal(0.08, ReadTde(path).PCMCollection.Single().spaceHeight1, 6)
    End Sub

    <Fact>
    Public Sub LayerCount_OutsideOneToTwo_IsRefused()
        Dim doc = MakeTbd(path)
        Dim log = RunPlugin(doc, path, Sub(f)
                                           DropOnTree(f, Element(doc, "Wall").GUID)
                                           ' The extra "3" is the layer count, outside the allowed
                                           ' 1 or 2.
                                           SetUp(f, "Wall", 2, "Insert", {2}, "3")
                                       End Sub)
        Assert.Contains(log.Messages, Function(m) m.StartsWith("Please enter a value of 1 or 2"))
        ' The drop alone leaves a record for Wall, so Single succeeds; splitLayer1 still at 0
        ' shows the refused set-up stored no layer.
        Assert.Equal(0, ReadTde(path).PCMCollection.Single().splitLayer1)
    End Sub

    <Fact>
    Public Sub SubstituteConstruction_OfACavityWall_LeavesNoCutWhoseGasLayerIsReported()
        Dim doc = MakeTbd(path)
        Dim cavityCon = doc.Building.AddConstruction(Nothing)
        cavityCon.name = "Cavity wall"
        AddLayer(cavityCon, "Brick", 2, 0.1, 0.77)
        AddLayer(cavityCon, "Cavity", 4, 0.05, 0.3)
        AddLayer(cavityCon, "Brick", 2, 0.1, 0.77)
        ' Replaces Wall's three-layer construction from MakeTbd for this test only.
        Element(doc, "Wall").AssignConstruction(cavityCon)
        doc.save()
        Dim log = RunPlugin(doc, path, Sub(f)
                                           DropOnTree(f, Element(doc, "Wall").GUID)
                                           SetUp(f, "Wall", 2, "SubCon", {})
                                           ' The build opens the error report; the harness records
                                           ' its summary as the first Report entry and closes it
                                           ' with OK.
                                           f.ToolStripButtonBuild.PerformClick()
                                       End Sub)
        ' the cavity (layer 2) would face the cut after layer 1, but the whole wall is substituted
        Assert.Equal("Summary: 0 error(s) and 0 warning(s)", log.Report.First())
        Assert.Empty(Layers(doc.Building.GetConstructionByName("Wall_Outer")))
    End Sub

    <Fact>
    Public Sub Build_WithASetupIncomplete_IsRefused()
        Dim doc = MakeTbd(path)
        Dim log = RunPlugin(doc, path, Sub(f)
                                           DropOnTree(f, Element(doc, "Wall").GUID)
                                           ' Wall was dropped but never set up, so the build must
                                           ' stop before creating anything.
                                           f.ToolStripButtonBuild.PerformClick()
                                       End Sub)
        Assert.Contains("Please complete phase change element set up.", log.Messages)
        ' Checked on the document handed to the plug-in: no zone created by the build.
        Assert.Null(doc.Building.GetZoneByName("PCM_Zone1"))
    End Sub

    <Fact>
    Public Sub ConstructionChangedSinceTheSetUp_IsWarnedOnOpen()
        Dim doc = MakeTbd(path)
        ' The stored "Old wall" differs from Wall's current construction "External wall", which is
        ' what the open-time check compares.
        WriteTde(New libTDE.tdePCM With {.guid = Element(doc, "Wall").GUID, .name = "Wall", .displayName = "Wall", .splitConName = "Old wall"})
        Dim pcmNodes As Integer = -1
        ' the check runs once per start of the plug-in (the flag is set when its module loads)
        modMain.checkConName = True
        Dim log = RunPlugin(doc, path, Sub(f) pcmNodes = f.TreeView.Nodes("RootPCMbe").Nodes.Count)
        Assert.Contains(log.Messages, Function(m) m.StartsWith("WARNING: Construction changed for Wall building element."))
        ' The element is still loaded as a PCM node; the warning does not stop the file from
        ' loading.
        Assert.Equal(1, pcmNodes)
    End Sub

    <Fact>
    Public Sub SetupFileOlderThanTheRelease_IsNotLoaded()
        Dim doc = MakeTbd(path)
        ' Here splitConName matches the construction, so only the file's age can stop it from
        ' loading.
        WriteTde(New libTDE.tdePCM With {.guid = Element(doc, "Wall").GUID, .name = "Wall", .displayName = "Wall", .splitConName = "External wall"})
        ' Sets the .tde's write time back so the plug-in treats the file as made before the
        ' release.
        IO.File.SetLastWriteTime(IO.Path.ChangeExtension(path, ".tde"), New Date(2010, 12, 14))
        Dim pcmNodes As Integer = -1
        ' The beta message is answered No; every other message box gets OK.
        Dim log = RunPlugin(doc, path, Sub(f) pcmNodes = f.TreeView.Nodes("RootPCMbe").Nodes.Count,
                            Function(m) If(m.StartsWith("Set up file created in beta version"), DialogResult.No, CType(Nothing, DialogResult?)))
        Assert.Contains(log.Messages, Function(m) m.StartsWith("Set up file created in beta version cannot be loaded."))
        Assert.Equal(0, pcmNodes)
        ' The refused file is left on disk with its one record.
        Assert.Single(ReadTde(path).PCMCollection)
    End Sub

    ''' <summary>
    ''' Writes a .tde holding just the given record at the path the plug-in reads beside the TBD; it
    ''' is called before RunPlugin so the file is there when the explorer opens.
    ''' </summary>
    Private Sub WriteTde(pcm As libTDE.tdePCM)
        Dim data As New libTDE.tdeData()
        data.NewProject(IO.Path.ChangeExtension(path, ".tde"))
        data.Document.PCMCollection.Add(pcm)
        data.Save()
    End Sub
End Class
