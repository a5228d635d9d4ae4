' Runs the plug-in through PluginHost's Main, found by reflection, with the plug-in assembly, its
' type, the TBD path and the start method as arguments. The explorer is driven through RunUi, and
' the TBD is then opened afresh from disk. The assertions read that reopened file, so they pass
' only if the host run saved the build's zone and construction changes.
Imports RenvoLio

Public Class PluginHostTests

    <Fact>
    Public Sub PluginHost_RunsTheBuildOnTheNamedTbdAndKeepsItsChanges()
        Dim path As String = NewPath()
        Dim wallGuid As String = Element(MakeTbd(path), "Wall").GUID
        Dim main = Reflection.Assembly.Load("PluginHost").GetType("PluginHost.Program").GetMethod("Main")
        ' These are in the order Main reads them: plug-in assembly file, type name, TBD path, and
        ' the method to call.
        Dim args As String() = {GetType(RenvoLioApp).Assembly.Location, "RenvoLio.RenvoLioApp", path, "RunRenvoLio"}
        RunUi(Sub() main.Invoke(Nothing, {args}), Sub(f)
                                                       DropOnTree(f, wallGuid)
                                                       SetUp(f, "Wall", 2, "Insert", {2})
                                                       f.ToolStripButtonBuild.PerformClick()
                                                   End Sub)
        Dim doc As New TBD.TBDDocument()
        doc.open(path)
        ' A fixed convection coefficient of -4 marks a built PCM zone; the restore test clears it
        ' to unmark the zone.
        Assert.Equal(-4, doc.Building.GetZoneByName("PCM_Zone1").fixedConvectionCoefficient)
        Assert.StartsWith("TBD output from RenvoLio.", doc.Building.description)
    End Sub

    <Fact>
    Public Sub PluginHost_SubstituteModes_ReplaceTheChosenLayerOrTheWholeConstructionByThePcmLayer()
        Dim path As String = NewPath()
        Dim made = MakeTbd(path)
        Dim wallGuid As String = Element(made, "Wall").GUID, partGuid As String = Element(made, "Partition").GUID
        Dim main = Reflection.Assembly.Load("PluginHost").GetType("PluginHost.Program").GetMethod("Main")
        Dim args As String() = {GetType(RenvoLioApp).Assembly.Location, "RenvoLio.RenvoLioApp", path, "RunRenvoLio"}
        RunUi(Sub() main.Invoke(Nothing, {args}), Sub(f)
                                                       DropOnTree(f, wallGuid, partGuid)
                                                       SetUp(f, "Wall", 2, "SubMat", {2})
                                                       ' SubCon ticks no layers, as the whole partition
                                                       ' construction is replaced.
                                                       SetUp(f, "Partition", 0, "SubCon", {})
                                                       f.ToolStripButtonBuild.PerformClick()
                                                   End Sub)
        Dim doc As New TBD.TBDDocument()
        doc.open(path)
        Dim b = doc.Building
        ' the insulation (layer 2) is what the PCM layer substitutes
        Assert.Equal({"Plaster"}, Layers(b.GetConstructionByName("Wall_Inner")))
        Assert.Equal({"Brick"}, Layers(b.GetConstructionByName("Wall_Outer")))
        ' the whole partition (both boards) is what the PCM layer substitutes: no inner and no outer layer left
        Assert.Empty(Layers(b.GetConstructionByName("Partition_Inner")))
        Assert.Empty(Layers(b.GetConstructionByName("Partition_Outer")))
        ' the PCM layer (zone) is as thick as the product: Rigips board 0.025 on the 10 m2 wall
        Dim wallZone = b.GetZoneByName("Office").GetSurface(0).linkSurface.zone
        Assert.Equal(-4, wallZone.fixedConvectionCoefficient)
        ' The volume is the wall area times the product thickness: 10 × 0.025 = 0.25.
        Assert.Equal(10 * 0.025, wallZone.volume, 4)
    End Sub
End Class
