' Drives each job of the plug-in end to end: a TBD with the zones Office and Store is made on
' disk, the plug-in runs on it, the script clicks through the explorer, and the results are read
' back from the TBD and from its .pas setup file. Store starts with an existing daylight factor of
' 2. MakeSetup adds the A1 airscoop and the S1 sunscoop, plus any zone and scoop pairs passed to
' it. A run returns its message box texts for checking, and an optional function picks the reply
' to each one. Some tests run the plug-in twice on one document, so the second run sees what the
' first build left.
Imports DrameTec

''' <summary>Each job once, through the plug-in's start and explorer, on a TBD made here; results read back.</summary>
Public Class JobTests

    <Fact>
    Public Sub PluginHost_LoadsTheTbdAndMakesItsSetupFile()
        Dim path As String = TempPath(".tbd")
        ' MakeTbd returns an open document; closing it leaves only the file, so the host started
        ' by reflection has to open the TBD from the path itself.
        MakeTbd(path).close()
        Dim main = Reflection.Assembly.Load("PluginHost").GetType("PluginHost.Program").GetMethod("Main")
        ' Main takes the plug-in assembly's location, the app type's name, the TBD path and the
        ' method to run; RunUi's second lambda reads the zone nodes from the explorer it is given.
        Dim args As String() = {GetType(JalritecApp).Assembly.Location, "DrameTec.JalritecApp", path, "RunDrameTec"}
        Dim shown As New List(Of String)
        Dim messages = RunUi(Sub() main.Invoke(Nothing, {args}),
                             Sub(f) shown.AddRange(f.TreeView.Nodes("RootZones").Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text)))
        ' No button is clicked in this run, so the copy question is asked as part of starting.
        Assert.Contains("Create scoop source tbd file copy?", messages)
        Assert.Equal({"Office", "Store"}, shown)
        ' the setup file sits beside the TBD whose path RunDrameTec was given
        Dim d = OpenSetup(IO.Path.ChangeExtension(path, ".pas"))
        Assert.Equal({Office, Store}, d.ZoneCollection.Select(Function(z) z.ZoneGUID))
        ' Index 1 is Store, which the TBD gives an existing daylight factor of 2; loading flags it
        ' with HasExistingDF.
        Dim st = d.ZoneCollection(1)
        Assert.True(st.HasExistingDF)
        Assert.Equal(2.0F, st.ExistingDF)
        Assert.Equal(50.0F, st.FloorArea)
        Assert.False(d.ScoopsBuilt)
    End Sub

    <Fact>
    Public Sub Explorer_AddsCopiesEditsAndDeletesScoops()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        RunPlugin(doc, path, Sub(f)
                                 f.ToolStripButtonAddAir.PerformClick()
                                 f.AirControl.txtName.Text = "A1"
                                 f.AirControl.txtHeight.Text = "2.5"
                                 f.AirControl.cmbModel.SelectedIndex = 2
                                 f.AirControl.CheckBox2.Checked = False
                                 ' Copy duplicates the selected node after its fields are edited,
                                 ' so the copy carries height 2.5, model 2 and the unticked box,
                                 ' as the loop below checks on both.
                                 f.ToolStripButtonCopy.PerformClick()
                                 f.ToolStripButtonAddSun.PerformClick()
                                 f.SunControl.txtName.Text = "S1"
                                 f.SunControl.txtLength.Text = "3"
                                 f.ToolStripButtonCopy.PerformClick()
                                 ' The copy is named with -copy appended and becomes the selected
                                 ' node, so Delete removes S1-copy and leaves S1.
                                 Assert.Equal("S1-copy", f.TreeView.SelectedNode.Text)
                                 f.ToolStripButtonDelete.PerformClick()
                                 f.ToolStripButtonSave.PerformClick()
                             End Sub)
        Dim d = OpenSetup(IO.Path.ChangeExtension(path, ".pas"))
        Assert.Equal({"A1", "A1-copy"}, d.AirscoopCollection.Select(Function(a) a.AirscoopName))
        For Each a In d.AirscoopCollection
            Assert.Equal(2.5F, a.Height)
            Assert.Equal(2, a.Model)
            ' Only the second of the eight directions is false, from unticking CheckBox2.
            Assert.Equal({True, False, True, True, True, True, True, True}, a.Favourable)
        Next
        ' Names and values carry over, but the copy gets a new GUID.
        Assert.NotEqual(d.AirscoopCollection(0).AirscoopGUID, d.AirscoopCollection(1).AirscoopGUID)
        Assert.Equal("S1", d.SunscoopCollection.Single().SunscoopName)
        Assert.Equal(3.0F, d.SunscoopCollection.Single().Length)
    End Sub

    <Fact>
    Public Sub ZonePanel_AssignsDroppedScoopsInTheChosenQuantityAndRemovesThem()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        Dim pas = MakeSetup(path)
        Dim listed As New List(Of String)
        RunPlugin(doc, path, Sub(f)
                                 f.TreeView.SelectedNode = Node(f, "RootZones", "Office")
                                 DropOnZone(f, Node(f, "RootAir", "A1"), "lvAir")
                                 Dim q = Application.OpenForms.OfType(Of frmQuantity)().Single()
                                 Assert.Equal("Airscoops: A1", q.Text)
                                 ' Quantity 3 adds three rows; removing the selected one leaves
                                 ' two, which are the two A1 texts in listed and the two
                                 ' ZoneAirCol rows.
                                 q.nudQuantity.Value = 3
                                 q.cmdOK.PerformClick()
                                 DropOnZone(f, Node(f, "RootSun", "S1"), "lvSun")
                                 Application.OpenForms.OfType(Of frmQuantity)().Single().cmdOK.PerformClick()
                                 f.ZoneControl.lvAir.Items(0).Selected = True
                                 f.ZoneControl.cmdRemAir.PerformClick()
                                 listed.AddRange(f.ZoneControl.lvAir.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                                 f.ToolStripButtonSave.PerformClick()
                             End Sub)
        Assert.Equal({"A1", "A1"}, listed)
        Dim d = OpenSetup(pas)
        ' Each unit assigned is its own row with the same zone and airscoop GUIDs, so the count is
        ' the quantity left.
        Assert.Equal(2, d.ZoneAirCol.Where(Function(z) z.ZoneGUID = Office And z.AirscoopGUID = "air-1").Count())
        Assert.Equal("Office", d.ZoneSunCol.Single().ZoneName)
        Assert.Equal("sun-1", d.ZoneSunCol.Single().SunscoopGUID)
    End Sub

    ''' <summary>The light of the default sunscoop (250 mm, 1 m, no bends, clean, single dome) into a zone, with
    ''' diffuse radiation a quarter of global: its area times its transmittance times 100.</summary>
    Friend Shared Function DefaultSunscoopLight() As Double
        ' 95.02 × 0.63 / 1.63 / 100 ≈ 0.3673 for direct and 92.18 × 1.05 / 2.05 / 100 ≈ 0.4721 for
        ' diffuse.
        Dim direct = 95.02 * 0.63 / (0.63 + 1) / 100
        Dim diffuse = 92.18 * 1.05 / (1.05 + 1) / 100
        ' 0.3673 × 0.75 + 0.4721 × 0.25 ≈ 0.3935.
        Dim t = direct * 0.75 + diffuse * 0.25
        ' 0.125 m is the 250 mm tube's radius, giving π × 0.125² ≈ 0.04909 m² and a light of ≈
        ' 0.3935 × 0.04909 × 100 ≈ 1.93.
        Return t * Math.PI * 0.125 * 0.125 * 100
    End Function

    <Fact>
    Public Sub Build_InACopyOfTheTbd_SetsDaylightFactorsAddsAirscoopZonesAndWritesTheWindPressureFile()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        Dim copy As String = TempPath(".tbd")
        ' The setup is made for the copy's path because the build writes into the copy; Office
        ' gets A1 twice and S1 once, and Store gets S1 once.
        Dim pas = MakeSetup(copy, {Office, "A1"}, {Office, "A1"}, {Office, "S1"}, {Store, "S1"})
        Dim summary As String = Nothing
        Dim messages = RunPlugin(doc, path, Sub(f)
                                                f.ToolStripButtonBuild.PerformClick()
                                                Dim report = Application.OpenForms.OfType(Of errForm)().Single()
                                                summary = report.lbsumErrWrn.Text
                                                report.buttonOK.PerformClick()
                                            End Sub,
                                 Function(m) If(m = "Create scoop source tbd file copy?", MsgBoxResult.Yes, 0), copy)
        Assert.Contains("Changes applied to copied TBD file.", messages)
        Assert.Equal("Summary: 0 error(s) and 0 warning(s)", summary)
        ' the host's document is left as it was
        Assert.Equal(2, Zones(doc.Building).Count)
        Assert.Equal(2, Zones(OpenTbd(path)).Count)

        Dim b = OpenTbd(copy)
        Dim zs = Zones(b)
        Dim lt = b.GetBuildingElement(1).GetConstruction().lightTransmittance
        ' Office uses window area × transmittance × 45 plus the sunscoop light, over all its
        ' surface area × 0.76; Store has no window term, so only its opaque area divides, and its
        ' existing 2 is added.
        Assert.Equal((WindowArea * lt * 45 + DefaultSunscoopLight()) / ((OpaqueArea + WindowArea) * 0.76), zs(0).daylightFactor, 4)
        Assert.Equal(DefaultSunscoopLight() / (OpaqueArea * 0.76) + 2, zs(1).daylightFactor, 4)
        ' The scoop names are appended to each description, with a count in brackets when a scoop
        ' is assigned more than once.
        Assert.Equal("Office zoneA1(x2)S1", zs(0).description)
        Assert.Equal("Store zoneS1", zs(1).description)
        Dim quadrants = Enumerable.Range(1, 4).Select(Function(i) "A1 - Quadrant " & i)
        ' Each airscoop unit adds four quadrant zones after the two existing ones, so two A1 units
        ' repeat the four names.
        Assert.Equal(quadrants.Concat(quadrants), zs.Skip(2).Select(Function(z) z.name))
        ' four base surfaces per airscoop on the office roof, each linked to its quadrant's floor
        Assert.Equal(7 + 8, Enumerable.Range(0, 99).TakeWhile(Function(i) zs(0).GetSurface(i) IsNot Nothing).Count())
        ' Index 7 is the first surface added after the office's seven, and it links to surface 0
        ' of the first quadrant.
        Assert.Same(zs(2).GetSurface(0), zs(0).GetSurface(7).linkSurface)

        Dim txt As String = IO.Path.ChangeExtension(copy, ".txt")
        ' The wind pressure file is named after the copy with .txt and is stored in the general
        ' details as a bare file name.
        Assert.Equal(IO.Path.GetFileName(txt), b.GetGeneralDetails().windPressureCoeffFile)
        Dim lines = IO.File.ReadAllLines(txt)
        Assert.Equal("8", lines(0))
        Assert.Equal("0 45 90 135 180 225 270 315", lines(1).Trim())
        ' There are two header lines, the direction count and the angles, then one line per
        ' quadrant zone: 2 + 8.
        Assert.Equal(2 + 8, lines.Length)
        Dim nums = Function(l As String) l.Trim().Split(" "c).Select(Function(x) Math.Round(Double.Parse(x, Globalization.CultureInfo.InvariantCulture), 4))
        ' zone 3 (the first quadrant), surface 3 (its aperture), facing north: the favourable set unshifted
        Assert.Equal({3, 3, 0.7, 0.4, -0.7, -0.6, -0.4, -0.6, -0.7, 0.4}, nums(lines(2)))
        ' the second quadrant faces east: the set turned by two directions
        Assert.Equal({4, 3, -0.7, 0.4, 0.7, 0.4, -0.7, -0.6, -0.4, -0.6}, nums(lines(3)))
        Assert.True(OpenSetup(pas).ScoopsBuilt)
    End Sub

    <Fact>
    Public Sub ClearDaylightFactors_ZeroesThemInTheTbdAndTheSetup()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        RunPlugin(doc, path, Sub(f) f.ToolStripButtonClearDF.PerformClick())
        ' Clearing acts on the host's document in place, so Store's 2 goes to 0 as well.
        Assert.All(Zones(doc.Building), Sub(z) Assert.Equal(0.0F, z.daylightFactor))
        Dim d = OpenSetup(IO.Path.ChangeExtension(path, ".pas"))
        Assert.All(d.ZoneCollection, Sub(z)
                                         Assert.Equal(0.0F, z.ExistingDF)
                                         Assert.False(z.HasExistingDF)
                                     End Sub)
    End Sub

    <Fact>
    Public Sub Reopening_AfterASunscoopBuild_RestoresTheDaylightFactorsAndDescriptions()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        ' Only sunscoops are assigned, so the later reopen offers to restore rather than showing
        ' the airscoop message.
        MakeSetup(path, {Office, "S1"}, {Store, "S1"})
        RunPlugin(doc, path, Sub(f)
                                 f.ToolStripButtonBuild.PerformClick()
                                 Application.OpenForms.OfType(Of errForm)().Single().buttonOK.PerformClick()
                             End Sub)
        ' The build here worked on the host's document itself, raising Store above its existing 2.
        Assert.NotEqual(2.0F, Zones(doc.Building)(1).daylightFactor)
        Assert.Equal("Store zoneS1", Zones(doc.Building)(1).description)

        Dim messages = RunPlugin(doc, path, Sub(f)
                                            End Sub, Function(m) If(m.StartsWith("Sunscoops have already been created"), MsgBoxResult.Yes, 0))
        Assert.Contains(messages, Function(m) m.StartsWith("Sunscoops have already been created"))
        Dim zs = Zones(doc.Building)
        ' Each zone gets back its stored existing factor, 0 for Office and 2 for Store, and the
        ' descriptions lose the scoop names.
        Assert.Equal({0.0F, 2.0F}, zs.Select(Function(z) z.daylightFactor))
        Assert.Equal({"Office zone", "Store zone"}, zs.Select(Function(z) z.description))
        ' Restoring clears ScoopsBuilt as well.
        Assert.False(OpenSetup(IO.Path.ChangeExtension(path, ".pas")).ScoopsBuilt)
    End Sub

End Class
