Imports UKBRStudio2021

''' <summary>The generation panel run from its own Generate button on a project with one imported source TBD.</summary>
Public Class GenerationTests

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

    ''' <summary>With page 1's EPC ticked, ticking the Notional and Reference results and the Actual system simulation
    ''' (every earlier stage comes with them) and pressing Generate makes "New Run": each building's TBD generated (the
    ''' notional and reference ones from the constructions database), simulated and its results read; the actual TPD
    ''' generated from the systems, simulated and its results read.</summary>
    <Fact>
    Public Sub Generate_AllBuildingsTbd_ActualTpd_InNewRun()
        Dim dir = NewDir()
        Dim pnl = GenerateAll(dir, {"_chkActSimSys", "_chkNotRes", "_chkRefRes"})
        Dim steps = Field(Of TreeView)(pnl, "_tvwOutput").Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).Select(Function(n) n.Text).ToList()
        Assert.DoesNotContain(steps, Function(t) t.StartsWith("Failed") OrElse t.StartsWith("Aborted"))
        Dim run = frmMain.myProject.CurrentRun
        Assert.Equal(Path.Combine(dir, "Runs", "New Run"), run.RunDirectory)
        Assert.Equal({"source_actual.tbd", "source_notional.tbd", "source_reference.tbd"},
                     {run.ActualFileSet, run.NotionalFileSet, run.ReferenceFileSet}.Select(Function(s) Path.GetFileName(s.BuildingSet.Single().TBDFile.FilePath)))
        For Each s In {run.ActualFileSet, run.NotionalFileSet, run.ReferenceFileSet}
            Assert.True(IO.File.Exists(s.BuildingSet.Single().TSDFiles.Single().FilePath))
            Assert.NotNull(s.ResultSet)
        Next
        Assert.True(IO.File.Exists(run.ActualFileSet.TPDFile.FilePath))
        Assert.True(run.ActualFileSet.TPDxTemplate.HasSimulated)
        Assert.True(run.ActualFileSet.ResultSet.Heating.Count > 0) ' the boiler's consumption read into the run's results
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>Ticking the Notional and Reference documents (BRUKL and EPC) brings every stage before them: the notional
    ''' and reference TPDs generated from the actual one, simulated and read, then the BRUKL and EPC checkers run on the
    ''' run's inputs and their documents kept in the run.</summary>
    <Fact>
    Public Sub Generate_NotionalAndReferenceTpd_BruklAndEpc()
        Dim dir = NewDir()
        Dim pnl = GenerateAll(dir, {"_chkActGenDoc", "_chkNotGenDoc", "_chkRefGenDoc"})
        ' Next from the heating circuits page: its monitoring check reads the zone heating on its boiler circuit
        Assert.True(CBool(Wizard(MainForm()).GetType().GetMethod("HVACMonitoringCheck").Invoke(Wizard(MainForm()), {1})))
        Dim steps = Field(Of TreeView)(pnl, "_tvwOutput").Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).Select(Function(n) n.Text).ToList()
        Assert.DoesNotContain(steps, Function(t) t.StartsWith("Failed") OrElse t.StartsWith("Aborted"))
        Dim run = frmMain.myProject.CurrentRun
        For Each s In {run.NotionalFileSet, run.ReferenceFileSet}
            Assert.True(IO.File.Exists(s.TPDFile.FilePath))
            Assert.True(s.TPDxTemplate.HasSimulated)
        Next
        Assert.True(IO.File.Exists(run.ActualFileSet.ResultSet.BRUKLPDF.FilePath))
        Assert.True(IO.File.Exists(run.ActualFileSet.ResultSet.EPCPDF.FilePath))
        ' the raw data dumps, one row a result series (written one to a column), the SBEM auxiliary rows last
        For Each dump In {"actual", "notional", "reference"}
            Dim head = IO.File.ReadLines(Path.Combine(run.RunDirectory, "Reports", dump & "_data_dump.csv")).Skip(6).First()
            Assert.Contains(If(dump = "reference", "SBEM Reference", "SBEM Fans"), head)
        Next
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>On a generated run, Export all to pdf and to Excel on each report folder of the file list writes each of
    ''' its reports into the run's Reports folder, named "folder - report".</summary>
    <Fact>
    Public Sub ExportAll_EachReportFolderOfAGeneratedRun_WritesItsReports()
        Dim dir = NewDir()
        GenerateAll(dir, {"_chkActGenDoc", "_chkNotGenDoc", "_chkRefGenDoc"})
        Dim f = MainForm()
        Dim tree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(f, "_tvwFiles")
        Dim reports = Path.Combine(frmMain.myProject.CurrentRun.RunDirectory, "Reports")
        Dim expected As New List(Of String)
        For Each folder In tree.AllNodes.Where(Function(n) CType(n.Tag, EDSL.Controls.Tree.Node).Text.EndsWith("Reports") AndAlso
                                                   CType(n.Tag, EDSL.Controls.Tree.Node).Nodes.Count > 0).ToList()
            tree.SelectedNode = folder
            Drive(f, "ShowContextMenu", {folder}) ' the folder's right-click menu offers the two exports
            Assert.True(Field(Of ToolStripMenuItem)(f, "_ExportAllToPdfToolStripMenuItem").Available AndAlso Field(Of ToolStripMenuItem)(f, "_ExportAllToExcelToolStripMenuItem").Available)
            Field(Of ContextMenuStrip)(f, "_ContextMenuStrip1").Close()
            Dim node = CType(folder.Tag, EDSL.Controls.Tree.Node)
            For Each report As Object In node.Nodes
                If report.ReportType <> 0 Then expected.AddRange({".pdf", ".xlsx"}.Select(Function(x) Path.Combine(reports, node.Text & " - " & report.Text & x)))
            Next
            For Each handler In {"ExportAllToPdfToolStripMenuItem_Click", "ExportAllToExcelToolStripMenuItem_Click"}
                Dim msgs As New List(Of String)
                Click(f, handler, messages:=msgs)
                Dim t = Date.Now
                While Application.OpenForms.OfType(Of frmPdfExport)().Any() AndAlso Date.Now < t.AddSeconds(60)
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
            Next
        Next
        Assert.Contains(Path.Combine(reports, "Part L & EPC Reports - Tabular Results.pdf"), expected)
        Assert.Empty(expected.Where(Function(x) Not IO.File.Exists(x)).Select(AddressOf Path.GetFileName))
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>The actual building's category usage report of a generated run lists equipment among its rows.</summary>
    <Fact>
    Public Sub CategoryUsageReport_OfAGeneratedRun_ListsEquipment()
        GenerateAll(NewDir(), {"_chkActGenDoc", "_chkNotGenDoc", "_chkRefGenDoc"})
        Dim view As New CYDAFEN.ReportGenerator.pnlMain
        Call New CategoryUseageReportGenerator(view).GenerateCategoryUseageReport(1, frmMain.myProject.CurrentRun)
        view.ShowReport()
        Dim rows = CType(view.ReportViewer.LocalReport.DataSources.Single().Value, IList).Cast(Of CYDAFEN.ReportGenerator.objTPDGeneric)()
        Assert.Contains(rows, Function(r) r.Name = "Equipment")
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>The notional TBD generated alone: its building elements carry the constructions of the user's NCM
    ''' constructions database.</summary>
    <Fact>
    Public Sub Generate_NotionalTbd_TakesItsElementsFromTheConstructionsDatabase()
        GenerateAll(NewDir(), {"_chkNotGenTbd"})
        Dim doc As New TBD.TBDDocument
        Assert.True(doc.openReadOnly(frmMain.myProject.CurrentRun.NotionalFileSet.BuildingSet.Single().TBDFile.FilePath) <> 0)
        Dim bes = Enumerable.Range(0, 1000).Select(Function(i) doc.Building.GetBuildingElement(i)).TakeWhile(Function(b) b IsNot Nothing).ToList()
        Dim con = bes.Single(Function(b) b.name = "Notional External Wall 1").GetConstruction()
        Assert.Equal("Notional External Wall 1", con.name)
        Assert.Equal("Layer", con.materials(1).name)
        doc.close()
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>A project saved (File/Save) with its zone heating on a boiler circuit and opened again: the zone heating
    ''' is still on that circuit's heat group (the notional preparation reads its circuit), the assessor number kept.</summary>
    <Fact>
    Public Sub SaveAndOpen_KeepsTheZoneHeatingOnItsBoilerCircuit()
        Dim dir = NewDir()
        Dim file = Path.Combine(dir, "reopen.tplp2021")
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", file)
        Click(Wizard(f), "btnSourceTBD_Click", SourceTbd(dir))
        frmMain.myProject.EPCData.GENERAL.C_REG_NUMBER = "ABCD123456"
        Dim hvac = frmMain.myProject.Building.TPDxSource
        Dim sys As New TPDx2021.sysNatVent(hvac)
        hvac.Systems.Add(sys)
        sys.AddZone(hvac.Zones(0))
        Dim zoneHeating = Function(s As TPDx2021.HVACSystem) s.Components.Concat(s.Members.SelectMany(Function(m) m.Components)).OfType(Of TPDx2021.compZoneHeating)().Single()
        Dim heat As New TPDx2021.HeatGroup(hvac.Plantroom)
        hvac.Plantroom.Circuits.Add(New TPDx2021.hcircOneBoiler(hvac.Plantroom, heat))
        zoneHeating(sys).Group = heat
        Click(f, "SaveToolStripMenuItem_Click")
        frmMain.myProject.CloseProject()
        Drive(f, "OpenProject", {file})
        hvac = frmMain.myProject.Building.TPDxSource
        Dim group = zoneHeating(hvac.Systems.Single()).Group
        Assert.Same(hvac.Plantroom.HeatGroups.Single(), group)
        Assert.IsType(Of TPDx2021.hcircOneBoiler)(group.Circuit)
        Assert.Equal("ABCD123456", frmMain.myProject.EPCData.GENERAL.C_REG_NUMBER)
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>The user's NCM constructions database (stand-in API): the notional and reference constructions the
    ''' panel looks for before it starts.</summary>
    Friend Shared Function NcmConstructions(dir As String) As String
        Dim file = Path.Combine(dir, "ncm.tcd")
        Dim tcd As New TCD.Document
        tcd.create(file)
        ' the folders the panel checks, and those the notional (England) and reference generation take theirs from
        For Each kind In {"Notional Constructions", "Reference Constructions", "Notional Constructions 2021"}
            Dim folder = tcd.constructionRoot.AddChildFolder()
            folder.name = kind
            For Each name In {"Ground Floor", "Exposed Floor", "External Wall 1", "Internal Partition", "Internal Floor", "Frame",
                              "Roof 1", "Pedestrian Door", "Vehicle Door", "External Wall 2", "Roof 2", "Side Lit Glazing",
                              "Roof Lit Glazing", "Floor", "External Wall", "Internal Wall", "Internal Window", "Roof",
                              "Vehicle Access Door", "Display Window", "Glazing 1", "Glazing 2", "Glazing 3", "Glazing 3 Flat", "Glazing 3 Pitched",
                              "Top-Lit Ground Floor", "Top-Lit Exposed Floor", "Top-Lit External Wall 1", "Top-Lit External Wall 2",
                              "Internal Floor/Ceiling", "Top-Lit Roof 1", "Top-Lit Roof 2", "Side-Lit Glazing Vertical", "Side-Lit Glazing Pitched",
                              "Top-Lit Glazing Flat", "Top-Lit Glazing Pitched"}
                Dim c = folder.AddConstruction()
                c.name = kind.Split(" "c)(0) & " " & name
                c.AddMaterial().name = "Layer"
            Next
        Next
        tcd.save()
        Return file
    End Function

    ''' <summary>A new project in dir (File/New) with a source TBD imported (shading for every day, occupied all day),
    ''' EPC ticked on page 1, the user's NCM constructions database, a naturally ventilated system for its zone with boiler
    ''' heating and hot water on gas, and
    ''' the boxes ticked and Generate pressed on the panel, with its default task count.</summary>
    Private Function GenerateAll(dir As String, boxes As String()) As pnlGeneration
        Dim src = SourceTbd(dir)
        Dim doc As New TBD.TBDDocument
        doc.open(src)
        For d = 1 To 365 : doc.Building.AddDaysShade().day = d : Next
        Dim occupancy = doc.Building.GetIC(0).GetInternalGain().GetProfile(10)
        occupancy.type = 1 : occupancy.value = 1 : occupancy.factor = 1
        doc.save() : doc.close()
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "gen.tplp2021"))
        Click(Wizard(f), "btnSourceTBD_Click", src)
        frmMain.myProject.Building.TCDPath = NcmConstructions(dir)
        Drive(Wizard(f), "InitialisePage", {f.UKBRWizard.Pages(1)})
        Field(Of CheckBox)(Wizard(f), "_chkDoEPC").Checked = True
        Dim hvac = frmMain.myProject.Building.TPDxSource
        Dim sys As New TPDx2021.sysNatVent(hvac) With {.Multiplicity = 1}
        hvac.Systems.Add(sys)
        sys.AddZone(hvac.Zones(0))
        ' the heating circuits page: a boiler circuit takes the zone's heating; hot water from a boiler; both burn gas
        Dim heat As New TPDx2021.HeatGroup(hvac.Plantroom)
        hvac.Plantroom.Circuits.Add(New TPDx2021.hcircOneBoiler(hvac.Plantroom, heat))
        For Each c In sys.Components.Concat(sys.Members.SelectMany(Function(m) m.Components))
            If TypeOf c Is TPDx2021.compHeatCoil Then CType(c, TPDx2021.compHeatCoil).HeatingGroup = heat
            If TypeOf c Is TPDx2021.compZoneHeating Then CType(c, TPDx2021.compZoneHeating).Group = heat
        Next
        Dim dhw As New TPDx2021.DHWGroup(hvac.Plantroom)
        hvac.Plantroom.Circuits.Add(New TPDx2021.dcircBoilerNoTank(hvac.Plantroom, dhw))
        hvac.Zones(0).DHWGroup = dhw
        Dim gas As New TPDx2021.FuelSourceDefaults(TPDx2021.tpdxEnums.FuelType.NaturalGas)
        hvac.Plantroom.FuelSources.Add(gas)
        For Each boiler In hvac.Plantroom.Circuits.SelectMany(Function(x) x.Components).OfType(Of TPDx2021.compBoiler)()
            For Each profile In boiler.BoilerProfiles : profile.FuelSource = gas : Next
        Next
        Drive(Wizard(f), "InitialisePage", {f.TPDXWizard(10)}) ' the fuel sources page gives the fans grid electricity

        Dim pnl = Field(Of pnlGeneration)(Wizard(f), "_PnlGeneration1")
        Dim shown = pnl.Handle
        pnl.Init()
        For Each name In boxes
            Dim chk = Field(Of CheckBox)(pnl, name)
            If Not chk.Checked Then chk.GetType().GetMethod("OnClick", Flags).Invoke(chk, {EventArgs.Empty})
        Next
        Dim msgs As New List(Of String)
        Drive(pnl, "btnGenerate_Click", {Nothing, EventArgs.Empty}, messages:=msgs)
        Dim t = Date.Now
        While Field(Of Boolean)(pnl, "isRunning") AndAlso Date.Now < t.AddSeconds(120)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.Empty(msgs)
        Return pnl
    End Function
End Class
