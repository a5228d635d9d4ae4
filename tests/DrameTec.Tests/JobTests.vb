Imports DrameTec

''' <summary>Each job once, through the plug-in's start and explorer, on a TBD made here; results read back.</summary>
Public Class JobTests

    <Fact>
    Public Sub PluginHost_LoadsTheTbdAndMakesItsSetupFile()
        Dim path As String = TempPath(".tbd")
        MakeTbd(path).close()
        Dim main = Reflection.Assembly.Load("PluginHost").GetType("PluginHost.Program").GetMethod("Main")
        Dim args As String() = {GetType(JalritecApp).Assembly.Location, "DrameTec.JalritecApp", path, "RunDrameTec"}
        Dim shown As New List(Of String)
        Dim messages = RunUi(Sub() main.Invoke(Nothing, {args}),
                             Sub(f) shown.AddRange(f.TreeView.Nodes("RootZones").Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text)))
        Assert.Contains("Create scoop source tbd file copy?", messages)
        Assert.Equal({"Office", "Store"}, shown)
        ' the setup file sits beside the TBD whose path RunDrameTec was given
        Dim d = OpenSetup(IO.Path.ChangeExtension(path, ".pas"))
        Assert.Equal({Office, Store}, d.ZoneCollection.Select(Function(z) z.ZoneGUID))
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
                                 f.ToolStripButtonCopy.PerformClick()
                                 f.ToolStripButtonAddSun.PerformClick()
                                 f.SunControl.txtName.Text = "S1"
                                 f.SunControl.txtLength.Text = "3"
                                 f.ToolStripButtonCopy.PerformClick()
                                 Assert.Equal("S1-copy", f.TreeView.SelectedNode.Text)
                                 f.ToolStripButtonDelete.PerformClick()
                                 f.ToolStripButtonSave.PerformClick()
                             End Sub)
        Dim d = OpenSetup(IO.Path.ChangeExtension(path, ".pas"))
        Assert.Equal({"A1", "A1-copy"}, d.AirscoopCollection.Select(Function(a) a.AirscoopName))
        For Each a In d.AirscoopCollection
            Assert.Equal(2.5F, a.Height)
            Assert.Equal(2, a.Model)
            Assert.Equal({True, False, True, True, True, True, True, True}, a.Favourable)
        Next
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
        Assert.Equal(2, d.ZoneAirCol.Where(Function(z) z.ZoneGUID = Office And z.AirscoopGUID = "air-1").Count())
        Assert.Equal("Office", d.ZoneSunCol.Single().ZoneName)
        Assert.Equal("sun-1", d.ZoneSunCol.Single().SunscoopGUID)
    End Sub

End Class
