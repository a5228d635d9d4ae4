Imports UKBRData
Imports UKBRStudio

''' <summary>The generation panel run from its own Generate button on a project with one imported source TBD.</summary>
Public Class GenerationTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        If frmMain.myProject IsNot Nothing Then frmMain.myProject.CloseProject()
        frmMain.myProject = Nothing
    End Sub

    ''' <summary>With page 1's EPC ticked and a heated system for the zone, ticking the documents of the Actual,
    ''' Notional and Reference buildings (every earlier stage comes with them) and pressing Generate makes a new run
    ''' "New Run": each building's TBD is generated, simulated and its results read, its TPD generated from the
    ''' systems (past "Setting Up Airside Systems": the zone is occupied on the calendar's day types, so the system
    ''' schedules have operable hours), simulated and its results read; then the Criterion 3 check, the BRUKL
    ''' document and the EPC documents are written.</summary>
    <Fact>
    Public Sub Generate_AllBuildings_TbdTpdBruklEpc_InNewRun()
        Dim dir = TempDir()
        Dim pnl = GenerateAll(dir)
        Dim steps = Field(Of TreeView)(pnl, "_tvwOutput").Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).Select(Function(n) n.Text)
        Assert.DoesNotContain(steps, Function(t) t.StartsWith("Failed") OrElse t.StartsWith("Aborted"))

        Dim run = Path.Combine(dir, "Runs", "New Run")
        Dim fs = frmMain.myProject.CurrentRun.ActualFileSet
        Assert.Equal(Path.Combine(run, "source_actual.tbd"), fs.BuildingSet.Single().TBDFile.FilePath)
        Assert.True(IO.File.Exists(Path.Combine(run, "Reports", "Criterion 3 Check.pdf")))
        Dim xls = IO.File.ReadAllText(Path.Combine(run, "Reports", "Criterion 3 Check.xlsx"))
        Assert.Contains(vbCrLf & "Office 1,", xls)
        For Each s In {frmMain.myProject.CurrentRun.ActualFileSet, frmMain.myProject.CurrentRun.NotionalFileSet, frmMain.myProject.CurrentRun.ReferenceFileSet}
            Assert.True(IO.File.Exists(s.TPDFile.FilePath), s.TPDFile.FilePath)
            Assert.NotNull(s.ResultSet)
        Next
        Assert.Contains("Floor Area (m²),100,", IO.File.ReadAllText(Path.Combine(run, "Reports", "actual_data_dump.csv")))
        ' the BRUKL and EPC documents list the input files the run wrote
        Dim tpd = fs.TPDFile.FilePath
        Assert.Contains("(ACT-AREA = {1002, 100})", IO.File.ReadAllText(tpd.Replace(".tpd", "_brukl.pdf")))
        Assert.Contains("(ACT-AREA = {1002, 100})", IO.File.ReadAllText(tpd.Replace(".tpd", "_epc[epc].pdf")))
    End Sub

    ''' <summary>A source whose two output zones are each in an output group (zone group type 2): each building's
    ''' simulation gives one results file per group, numbered from 1, holding the group's zone, and its TPD imports both.</summary>
    <Fact>
    Public Sub Generate_TwoOutputGroups_OneTsdPerGroup()
        GenerateAll(TempDir(), Sub(b)
                                   Dim z = b.AddZone()
                                   z.name = "Office 2" : z.output = -1 : z.floorArea = 50 : z.volume = 150
                                   z.AssignIC(b.GetIC(0), True)
                                   For Each member In {b.GetZone(0), z}
                                       Dim g = b.AddZoneGroup()
                                       g.name = member.name : g.type = TBD.ZoneGroupType.Output : g.InsertZone(member)
                                   Next
                               End Sub)
        Dim run = frmMain.myProject.CurrentRun
        For Each s In {run.ActualFileSet, run.NotionalFileSet, run.ReferenceFileSet}
            Dim bs = s.BuildingSet.Single()
            Assert.Equal({1, 2}.Select(Function(i) bs.TBDFile.FilePath.Replace(".tbd", " " & i & ".tsd")), bs.TSDFiles.Select(Function(f) f.FilePath))
            For i = 1 To 2
                Dim tsd As New TSD.TSDDocument
                tsd.openReadOnly(bs.TSDFiles(i - 1).FilePath)
                Assert.Equal({"Office " & i}, {tsd.SimulationData.GetBuildingData().GetZoneData(1).name, tsd.SimulationData.GetBuildingData().GetZoneData(2)?.name}.Where(Function(n) n IsNot Nothing))
                tsd.close()
            Next
            Dim tpd As New TPD.TPDDocClass
            tpd.Open(s.TPDFile.FilePath)
            Assert.Equal(2, tpd.EnergyCentre.GetTSDDataCount())
            tpd.Close()
        Next
    End Sub

    ''' <summary>After a run, Export all to pdf on the run's "Actual Building Reports" folder (its context menu in the
    ''' file tree) writes each of its reports into the run's Reports folder, with the figures of the run.</summary>
    <Fact>
    Public Sub ExportAll_WritesTheFolderReports()
        Dim dir = TempDir()
        GenerateAll(dir)
        Dim f = MainForm()
        Dim files = Field(Of EDSL.Controls.Tree.TreeViewAdv)(f, "_tvwFiles")
        Dim folder = files.AllNodes.First(Function(n) CType(n.Tag, EDSL.Controls.Tree.Node).Text = "Actual Building Reports")
        files.SelectedNode = folder
        f.GetType().GetMethod("ShowContextMenu", Flags).Invoke(f, {folder})
        Dim menu = Field(Of ToolStripMenuItem)(f, "_ExportAllToPdfToolStripMenuItem")
        Assert.True(menu.Visible)
        Field(Of ContextMenuStrip)(f, "_ContextMenuStrip1").Close()
        menu.PerformClick()

        Dim reports = Path.Combine(dir, "Runs", "New Run", "Reports")
        Dim written = Directory.GetFiles(reports, "Actual Building Reports - *.pdf").Select(Function(x) Path.GetFileName(x)).ToList()
        Assert.Equal(CType(folder.Tag, EDSL.Controls.Tree.Node).Nodes.Count, written.Count)
        Dim consumption = IO.File.ReadAllText(Path.Combine(reports, "Actual Building Reports - Annual Consumption.pdf"))
        Assert.Contains("(Actual Annual Consumption Report)", consumption)
        Assert.Contains("( | 100 | ", consumption) ' the zone's area
    End Sub

    ''' <summary>After a run the run's results documents get non-zero series (the stand-ins' simulations write zeros):
    ''' 1 kW of lights every hour in the Actual TSD, 2 kW of fuel every hour on each boiler of the Actual TPD. Retrieve
    ''' Results, then Simulate TPD, on the existing run read them in; the Annual Consumption report of the file tree
    ''' shows the floor area and the sums per floor area, and the Input Summary the source TBD's area-weighted wall
    ''' U-value.</summary>
    <Fact>
    Public Sub ReportPanel_ShowsTheFiguresOfTheRunResults()
        Dim dir = TempDir()
        Dim pnl = GenerateAll(dir)
        Dim run = frmMain.myProject.CurrentRun
        For Each file In run.ActualFileSet.BuildingSet.SelectMany(Function(b) b.TSDFiles)
            Dim tsd As New TSD.TSDDocument
            tsd.open(file.FilePath)
            tsd.SimulationData.GetBuildingData().GetZoneData(1).SetHourlyZoneResult(8, Enumerable.Repeat(1000.0F, 8760).ToArray())
            tsd.save() : tsd.close()
        Next
        Dim tpd As New TPD.TPDDocClass
        tpd.Open(run.ActualFileSet.TPDFile.FilePath)
        Dim room = tpd.EnergyCentre.GetPlantRoom(1)
        For Each boiler In Enumerable.Range(1, room.GetComponentCount()).Select(Function(i) room.GetComponent(i)).OfType(Of TPD.MultiBoiler)()
            boiler.SetResultsData(5, Enumerable.Repeat(2000.0F, 8760).ToArray()) ' the boiler's consumption
        Next
        tpd.Save() : tpd.Close()
        For Each name In {"_chkActRes", "_chkActSimSys"} ' Retrieve Results, then Simulate TPD, on the existing run
            pnl.Init()
            Field(Of RadioButton)(pnl, "_radOverwrite").Checked = True
            Dim chk = Field(Of CheckBox)(pnl, name)
            chk.GetType().GetMethod("OnClick", Flags).Invoke(chk, {EventArgs.Empty})
            Drive(Sub()
                      pnl.GetType().GetMethod("btnGenerate_Click", Flags).Invoke(pnl, {Nothing, EventArgs.Empty})
                      WaitWhile(Function() Field(Of Boolean)(pnl, "isRunning"))
                  End Sub)
        Next

        Dim f = MainForm()
        Dim files = Field(Of EDSL.Controls.Tree.TreeViewAdv)(f, "_tvwFiles")
        Dim node = files.AllNodes.First(Function(n) CType(n.Tag, EDSL.Controls.Tree.Node).Text = "Actual Building Reports").Children.First(Function(n) CType(n.Tag, EDSL.Controls.Tree.Node).Text = "Annual Consumption")
        f.GetType().GetMethod("tvwFiles_NodeMouseClick", Flags).Invoke(f, {files, New EDSL.Controls.Tree.TreeNodeAdvMouseEventArgs(New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), node, Nothing)})
        Dim annual = CType(f.ReportView.ReportView.ReportViewer.LocalReport.DataSources(0).Value, IEnumerable).Cast(Of Object)().Single()
        Assert.Equal(100, CDbl(annual.Area), 3)
        Assert.Equal(175.2, CDbl(annual.Heating), 3) ' kWh/m2
        Assert.Equal(87.6, CDbl(annual.Lighting), 3)
        Drive(f, "GenerateInputSummaryToolStripMenuItem_Click", {Nothing, EventArgs.Empty})
        Dim uValues = CType(f.ReportView.ReportView.ReportViewer.LocalReport.DataSources(2).Value, IEnumerable).Cast(Of WeightedUValueObj)()
        Dim wall = uValues.Single(Function(u) u.Type = Functions.WeightedUValueObjType.Wall)
        Assert.Equal(40, wall.TotalArea, 3)
        Assert.Equal(1 / (0.13 + 0.1 / 0.05 + 0.04), wall.WeightedUValue, 3)
    End Sub

    ''' <summary>The user's NCM constructions database (stand-in API): the notional and reference constructions the
    ''' panel looks for before it starts.</summary>
    Private Function NcmConstructions(dir As String) As String
        Dim file = Path.Combine(dir, "ncm.tcd")
        Dim tcd As New TCD.Document
        tcd.create(file)
        For Each kind In {"Notional", "Reference"}
            Dim folder = tcd.constructionRoot.AddChildFolder()
            folder.name = kind & " Constructions"
            For Each name In {"Ground Floor", "Exposed Floor", "External Wall 1", "Internal Partition", "Internal Floor", "Frame",
                              "Roof 1", "Pedestrian Door", "Vehicle Door", "External Wall 2", "Roof 2", "Side Lit Glazing",
                              "Roof Lit Glazing", "Floor", "External Wall", "Internal Wall", "Internal Window", "Roof",
                              "Vehicle Access Door", "Display Window", "Glazing 1", "Glazing 2", "Glazing 3"}
                folder.AddConstruction().name = kind & " " & name
            Next
        Next
        tcd.save()
        Return file
    End Function

    ''' <summary>A new project (File/New) in dir with a source TBD imported, EPC ticked on page 1, the user's NCM
    ''' constructions database, a heated mechanically ventilated system for its zone with boiler heating and hot
    ''' water, and the Actual, Notional and Reference documents generated from the panel's Generate button; source
    ''' changes the source TBD's building first.</summary>
    Private Function GenerateAll(dir As String, Optional source As Action(Of TBD.Building) = Nothing) As pnlGeneration
        ' the workers report back on this thread, as on the program's UI thread
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim f = NewProject(dir)
        Dim src = NewSourceTbd(dir)
        Dim doc As New TBD.TBDDocument
        doc.open(src)
        For d = 1 To 365 : doc.Building.AddDaysShade().day = d : Next ' shading calculated for every day
        Dim occupancy = doc.Building.GetIC(0).GetInternalGain().GetProfile(10) ' occupied all day
        occupancy.type = 1 : occupancy.value = 1 : occupancy.factor = 1
        doc.Building.path3DFile = Path.Combine(dir, "source.t3d")
        IO.File.WriteAllText(doc.Building.path3DFile, "")
        If source IsNot Nothing Then source(doc.Building)
        doc.save() : doc.close()
        frmMain.myProject.Building.TCDPath = NcmConstructions(dir)
        Dim wiz = Field(Of frmTBDWizard)(f, "UKBRWizField")
        Drive(Sub()
                  wiz.ImportSourceTBD(src, frmMain.myProject, False, False, False)
                  WaitWhile(Function() Not Field(Of Button)(wiz, "_btnSourceTBD").Enabled)
              End Sub)
        Drive(Sub() wiz.InitialisePage(f.UKBRWizard.Pages(1))) ' page 2 shows the project's options; EPC is ticked there
        Field(Of CheckBox)(wiz, "_chkDoEPC").Checked = True
        Dim hvac = frmMain.myProject.Building.TPDxSource
        Dim sys As New TPDx.sysMechVent With {.Multiplicity = 1}
        hvac.Systems.Add(sys)
        sys.AddZone(hvac.Zones(0))
        ' the heating circuits page: a boiler circuit takes the system's heating, as a drop of it on the page makes
        Dim heat As New TPDx.HeatGroup
        hvac.Plantroom.Circuits.Add(New TPDx.hcircOneBoiler(heat))
        For Each c In sys.Components.Concat(sys.Members.SelectMany(Function(m) m.Components))
            If TypeOf c Is TPDx.compHeatCoil Then CType(c, TPDx.compHeatCoil).HeatingGroup = heat
            If TypeOf c Is TPDx.compZoneHeating Then CType(c, TPDx.compZoneHeating).Group = heat
        Next
        ' the hot water page: a boiler circuit serves the zone; the boiler editor: both boilers burn gas
        Dim dhw As New TPDx.DHWGroup
        hvac.Plantroom.Circuits.Add(New TPDx.dcircBoilerNoTank(dhw))
        hvac.Zones(0).DHWGroup = dhw
        Dim gas As New TPDx.FuelSource(TPDx.tpdxEnums.FuelType.NaturalGas)
        hvac.Plantroom.FuelSources.Add(gas)
        For Each boiler In hvac.Plantroom.Circuits.SelectMany(Function(x) x.Components).OfType(Of TPDx.compBoiler)()
            For Each profile In boiler.BoilerProfiles : profile.FuelSource = gas : Next
        Next
        Drive(Sub() wiz.InitialisePage(f.TPDXWizard(10))) ' the fuel sources page gives the fans grid electricity

        Dim pnl = Field(Of pnlGeneration)(wiz, "_PnlGeneration1")
        Dim shown = pnl.Handle
        pnl.Init()
        For Each name In {"_chkActGenDoc", "_chkNotGenDoc", "_chkRefGenDoc"}
            Dim chk = Field(Of CheckBox)(pnl, name)
            If Not chk.Checked Then chk.GetType().GetMethod("OnClick", Flags).Invoke(chk, {EventArgs.Empty})
        Next
        Dim msgs As New List(Of String)
        Drive(Sub()
                  pnl.GetType().GetMethod("btnGenerate_Click", Flags).Invoke(pnl, {Nothing, EventArgs.Empty})
                  WaitWhile(Function() Field(Of Boolean)(pnl, "isRunning"))
              End Sub, messages:=msgs)
        Assert.Empty(msgs)
        Return pnl
    End Function

    Private Sub WaitWhile(busy As Func(Of Boolean))
        Dim t = Date.Now
        While busy() AndAlso Date.Now < t.AddSeconds(60)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Class
