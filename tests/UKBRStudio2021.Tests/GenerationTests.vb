Imports UKBRStudio2021

''' <summary>The generation panel run from its own Generate button on a project with one imported source TBD.</summary>
Public Class GenerationTests

    Private Shared Function Field(Of T)(target As Object, name As String) As T
        Return CType(target.GetType().GetField(name, Flags).GetValue(target), T)
    End Function

    ''' <summary>A source TBD whose shading is calculated for every day; ticking Actual / Results and pressing Generate
    ''' makes the run "New Run" in the project's Runs folder: the actual TBD, simulated into its TSD.</summary>
    <Fact>
    Public Sub Generate_ActualFromASourceWithShadingDays_WritesTheRun()
        Dim dir = NewDir()
        Dim src = SourceTbd(dir)
        Dim doc As New TBD.TBDDocument
        doc.open(src)
        For d = 1 To 365 : doc.Building.AddDaysShade().day = d : Next
        doc.save() : doc.close()
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "gen.tplp2021"))
        Click(Wizard(f), "btnSourceTBD_Click", src)
        Dim hvac = frmMain.myProject.Building.TPDxSource
        Dim sys As New TPDx2021.sysNatVent(hvac)
        hvac.Systems.Add(sys)
        sys.AddZone(hvac.Zones(0))

        Dim pnl = Field(Of pnlGeneration)(Wizard(f), "_PnlGeneration1")
        Dim shown = pnl.Handle
        pnl.Init()
        Dim chk = Field(Of CheckBox)(pnl, "_chkActRes")
        chk.GetType().GetMethod("OnClick", Flags).Invoke(chk, {EventArgs.Empty})
        Dim msgs As New List(Of String)
        Drive(pnl, "btnGenerate_Click", {Nothing, EventArgs.Empty}, messages:=msgs)
        Dim t = Date.Now
        While Field(Of Boolean)(pnl, "isRunning") AndAlso Date.Now < t.AddSeconds(60)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.Empty(msgs)

        Dim fs = frmMain.myProject.CurrentRun.ActualFileSet
        Dim actual = fs.BuildingSet.Single().TBDFile.FilePath
        Assert.Equal(Path.Combine(dir, "Runs", "New Run"), Path.GetDirectoryName(actual))
        Assert.True(IO.File.Exists(actual))
        Assert.True(IO.File.Exists(fs.BuildingSet.Single().TSDFiles.Single().FilePath))
        frmMain.myProject.CloseProject()
    End Sub
End Class
