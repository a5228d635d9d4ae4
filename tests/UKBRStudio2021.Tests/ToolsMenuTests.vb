Imports UKBRStudio2021

''' <summary>The Tools menu's reports and the Dev Settings' Simulate, on a project whose Actual run is generated.</summary>
Public Class ToolsMenuTests

    ''' <summary>A project in dir (File/New) with a source TBD (shading for every day) and its 3D model (the TBD's zone
    ''' and one more), the zone on a naturally ventilated system "Nat vent", and the Actual results generated from the
    ''' generation panel into "Runs/New Run" (unless generate is False).</summary>
    Private Function ProjectWithActualRun(dir As String, Optional generate As Boolean = True) As UKBRStudio2021.frmMain
        Dim src = SourceTbd(dir)
        Dim doc As New TBD.TBDDocument
        doc.open(src)
        For d = 1 To 365 : doc.Building.AddDaysShade().day = d : Next
        Dim t3d As New TAS3D.T3DDocument
        t3d.Create()
        t3d.Building.AddZoneSet("All", "", 2)
        t3d.Building.GetZone(1).GUID = doc.Building.GetZone(0).GUID
        t3d.Save(doc.Building.path3DFile)
        doc.save() : doc.close()
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "tools.tplp2021"))
        Click(Wizard(f), "btnSourceTBD_Click", src)
        Dim hvac = frmMain.myProject.Building.TPDxSource
        Dim sys As New TPDx2021.sysNatVent(hvac) With {.Name = "Nat vent", .Multiplicity = 1}
        hvac.Systems.Add(sys)
        sys.AddZone(hvac.Zones(0))
        If Not generate Then Return f
        Dim pnl = Field(Of pnlGeneration)(Wizard(f), "_PnlGeneration1")
        Dim shown = pnl.Handle
        pnl.Init()
        Dim chk = Field(Of CheckBox)(pnl, "_chkActRes")
        chk.GetType().GetMethod("OnClick", Flags).Invoke(chk, {EventArgs.Empty})
        Drive(pnl, "btnGenerate_Click", {Nothing, EventArgs.Empty})
        Dim t = Date.Now
        While Field(Of Boolean)(pnl, "isRunning") AndAlso Date.Now < t.AddSeconds(60)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return f
    End Function

    ''' <summary>Each report of the Tools menu (the solar gain check's item is hidden but joined) shows the project in
    ''' the report panel: a tab per data source, a row per zone or system line.</summary>
    <Theory>
    <InlineData("GenerateInputSummaryToolStripMenuItem_Click", "UKBRData_Zone", "|WC 1|")>
    <InlineData("GenerateSystemAndPlantSummaryToolStripMenuItem_Click", "CYDAFEN_ReportGenerator_objSysData", "Nat vent|Nat vent|Zone|Name|WC 1")>
    <InlineData("ZoneAndSystemAssignmentsToolStripMenuItem_Click", "CYDAFEN_ReportGenerator_objZoneAssignment", "WC 1|Toilets_v6.1|Nat vent")>
    <InlineData("Criterion3CheckToolStripMenuItem_Click", "EDSL_ReportGenerator_objSolarGain", "WC 1|0|10|")>
    Public Sub ToolsReport_ShowsTheProjectsRows(handler As String, source As String, row As String)
        Dim f = ProjectWithActualRun(NewDir())
        Dim msgs As New List(Of String)
        Click(f, handler, messages:=msgs)
        Assert.Empty(msgs)
        Dim tab = AllControls(f.ReportView).OfType(Of TabPage)().Single(Function(p) p.Text = source)
        Dim rows = AllControls(tab).OfType(Of DataGridView)().Single().Rows.Cast(Of DataGridViewRow)()
        Assert.Contains(rows, Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))).Contains(row))
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>The Actual results write the same reports into the run's Reports folder.</summary>
    <Fact>
    Public Sub ActualResults_WriteTheToolsReportsIntoTheRunsReportsFolder()
        Dim dir = NewDir()
        ProjectWithActualRun(dir)
        Dim reports = Path.Combine(dir, "Runs", "New Run", "Reports")
        For Each name In {"Solar Gain Check.pdf", "Solar Gain Check.xlsx", "Input Summary.pdf", "System and Plant Summary.pdf", "Zone and System Assignment.pdf"}
            Assert.True(IO.File.Exists(Path.Combine(reports, name)), name)
        Next
        Assert.Contains("(WC 1 | Toilets_v6.1 | Nat vent", IO.File.ReadAllText(Path.Combine(reports, "Zone and System Assignment.pdf")))
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>Recolour source t3d, applied with its defaults (HVAC systems, a copy of the model) and the model not opened
    ''' after: the copy holds the system's zone in its colour (khaki for natural ventilation), the other zone in gray.</summary>
    <Fact>
    Public Sub RecolourSourceT3d_WritesACopyWithZonesInTheirSystemsColour()
        Dim dir = NewDir()
        Dim f = ProjectWithActualRun(dir)
        Dim timer As New Timer With {.Interval = 150}
        AddHandler timer.Tick,
            Sub()
                For Each dlg In Application.OpenForms.OfType(Of frmColour)().ToList()
                    CType(AllControls(dlg).Single(Function(c) c.Name = "chkOpen"), CheckBox).Checked = False
                    CType(AllControls(dlg).Single(Function(c) c.Name = "btnOK"), Button).PerformClick()
                Next
            End Sub
        timer.Start()
        Click(f, "RecolourSourceT3dToolStripMenuItem_Click")
        timer.Stop()
        Dim t3d As New TAS3D.T3DDocument
        Assert.True(t3d.Open(Path.Combine(dir, "source[recoloured].t3d")))
        Assert.Equal(CUInt(Drawing.ColorTranslator.ToWin32(Drawing.Color.Khaki)), t3d.Building.GetZone(1).colour)
        Assert.Equal(CUInt(Drawing.ColorTranslator.ToWin32(Drawing.Color.Gray)), t3d.Building.GetZone(2).colour)
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>Simulate (Dev Settings) ticks every stage and generates a new run: the actual and notional TBDs generated and
    ''' simulated (the notional from the user's NCM constructions database), the actual TPD generated, the reports written.</summary>
    <Fact>
    Public Sub Simulate_GeneratesTheBuildingsInANewRun()
        Dim dir = NewDir()
        Dim f = ProjectWithActualRun(dir, False)
        frmMain.myProject.Building.TCDPath = GenerationTests.NcmConstructions(dir)
        pnlGeneration.Instance = Nothing ' its own panel, as when the generation page was not shown; it stops at the notional TPD (zone heating on no circuit)
        Drive(f, "Simulate", {})
        Dim run = Path.Combine(dir, "Runs", "New Run")
        Dim files = {"source_actual.tsd", "source_notional.tsd", "source_actual.tpd"}.Select(Function(n) Path.Combine(run, n))
        Dim t = Date.Now
        While Not files.All(AddressOf IO.File.Exists) AndAlso Date.Now < t.AddSeconds(180)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Drive(pnlGeneration.Instance, "btnAbort_Click", {Nothing, EventArgs.Empty})
        Assert.All(files, Sub(file) Assert.True(IO.File.Exists(file), file))
        Assert.True(IO.File.Exists(Path.Combine(run, "Reports", "Input Summary.pdf")))
        pnlGeneration.Instance = Nothing
        frmMain.myProject.CloseProject()
    End Sub

End Class
