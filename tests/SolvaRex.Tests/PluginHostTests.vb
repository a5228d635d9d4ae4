' Runs the PluginHost program's Main through reflection on a TBD made for the test, drives its
' form as a user would, then reopens the TBD from disk. The second step proves that the build's
' changes were saved to the file.
Imports SolvaRex

Public Class PluginHostTests

    <Fact>
    Public Sub PluginHost_RunsTheBuildOnTheNamedTbdAndKeepsItsChanges()
        ' the user works on the TBD itself ("copy?" No) and closes the error report with OK
        Dim path As String = NewPath()
        Dim wallGuid As String = Element(MakeTbd(path), "Wall").GUID
        Dim main = Reflection.Assembly.Load("PluginHost").GetType("PluginHost.Program").GetMethod("Main")
        ' The four arguments are, in order, the plugin assembly's location, the app type to load
        ' from it, the TBD to work on and the command to run.
        Dim args As String() = {GetType(SolvaRexApp).Assembly.Location, "SolvaRex.SolvaRexApp", path, "RunSolvaRex"}
        RunUi(Sub() main.Invoke(Nothing, {args}), Sub(f)
                                                       DropOnTree(f, wallGuid)
                                                       SetUpLayers(f, "Wall", {2}, "1")
                                                       f.ToolStripButtonBuild.PerformClick()
                                                   End Sub, Function(m) If(m.StartsWith("Create PCM source tbd file copy?"), DialogResult.No, CType(Nothing, DialogResult?)))
        ' A new document opened from the path sees only what was written to disk, so both asserts
        ' show the changes were kept in the file.
        Dim doc As New TBD.TBDDocument()
        doc.open(path)
        Assert.Equal(-4, doc.Building.GetZoneByName("PCM_Zone1").fixedConvectionCoefficient)
        Assert.StartsWith("TBD output from SolvaRex.", doc.Building.description)
    End Sub
End Class
