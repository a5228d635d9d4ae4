' Runs the tool as an outside host would: it loads the PluginHost assembly and calls its
' Program.Main with the tool's assembly path, class name, TBD path and method name, then checks
' the edited setting in the file.
Imports LightingControlTool

Public Class PluginHostTests

    <Fact>
    Public Sub PluginHost_RunsTheToolOnTheNamedTbdAndKeepsItsChanges()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "lct_" & Guid.NewGuid().ToString("N") & ".tbd")
        MakeTbd(path).close()
        Dim main = Reflection.Assembly.Load("PluginHost").GetType("PluginHost.Program").GetMethod("Main")
        Dim args As String() = {GetType(LCTApp).Assembly.Location, "LightingControlTool.LCTApp", path, "RunLightingControlTool"}
        RunUi(Sub() main.Invoke(Nothing, {args}), Sub(f)
                                                       f.dgvMain(1, 1).Value = "Photocell control"
                                                       f.btnApply.PerformClick()
                                                   End Sub)
        ' Reopening the file shows that the host saved the TBD after Apply.
        Dim doc As New TBD.TBDDocument()
        doc.open(path)
        Assert.Equal("plclg,0,0,200,8,8,0", doc.Building.GetICByName("Corridor").GetInternalGain().GetProfile(9).function)
    End Sub
End Class
