Imports RenvoLio

Public Class PluginHostTests

    <Fact>
    Public Sub PluginHost_RunsTheBuildOnTheNamedTbdAndKeepsItsChanges()
        Dim path As String = NewPath()
        Dim wallGuid As String = Element(MakeTbd(path), "Wall").GUID
        Dim main = Reflection.Assembly.Load("PluginHost").GetType("PluginHost.Program").GetMethod("Main")
        Dim args As String() = {GetType(RenvoLioApp).Assembly.Location, "RenvoLio.RenvoLioApp", path, "RunRenvoLio"}
        RunUi(Sub() main.Invoke(Nothing, {args}), Sub(f)
                                                       DropOnTree(f, wallGuid)
                                                       SetUp(f, "Wall", 2, "Insert", {2})
                                                       f.ToolStripButtonBuild.PerformClick()
                                                   End Sub)
        Dim doc As New TBD.TBDDocument()
        doc.open(path)
        Assert.Equal(-4, doc.Building.GetZoneByName("PCM_Zone1").fixedConvectionCoefficient)
        Assert.StartsWith("TBD output from RenvoLio.", doc.Building.description)
    End Sub
End Class
