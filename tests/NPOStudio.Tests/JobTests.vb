' Drives NPOStudio's own forms on projects and files made with NPOData and the TPD API, then
' checks what each run left on disk and in the project's file lists. Handlers are called by name
' through Harness, which answers file dialogs with the given path and hands each opened form to a
' responder. Any other window is recorded as a "title: control texts" message and then closed. The
' responder runs on every timer tick, so each one keeps a stage counter to act once per step, and
' it queues slow actions with BeginInvoke so the tick can return while the form works. NewDir also
' sets the shared FileDetails.ProjectDirectory, so each test resolves files against its own
' folder.
Imports NPOData


''' <summary>The jobs of NPOStudio run through its own forms on projects made with NPOData's API.</summary>
Public Class JobTests

    Private Shared Function NewDir() As String
        ' The "N" format writes the GUID as 32 digits without hyphens, giving every test a fresh
        ' folder.
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "npostudio-" & Guid.NewGuid().ToString("N"))).FullName
        FileDetails.ProjectDirectory = dir
        Return dir
    End Function

    ''' <summary>A project saved at path, made as frmMain's New does, holding a proposed TBD entry.</summary>
    Private Shared Function SavedProject(dir As String) As String
        Dim file = Path.Combine(dir, "job.npo")
        Dim p As New Project()
        ' The project must refer to itself through myProject and know its path before NewProject;
        ' the proposed file is only listed, never written.
        p.myProject = p
        p.SetFullProjectPath(file)
        p.NewProject(file)
        p.ProposedFiles.Add(New FileDetails(Path.Combine(dir, "proposed.tbd")) With {.NPOType = NPOType.Proposed})
        p.SaveProject(True)
        p.CloseProject()
        Return file
    End Function

    <Fact>
    Public Sub OpenProject_FromThePathGiven_LoadsItAndListsItsFiles()
        Dim file = SavedProject(NewDir())
        Using f As New NPOStudio.frmMain()
            ' OpenProject is private and is reached by reflection; a loaded project must also
            ' leave Save enabled.
            GetType(NPOStudio.frmMain).GetMethod("OpenProject", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {file})
            Assert.Equal(1, f.myProject.ProposedFiles.Count)
            Assert.Equal("proposed.tbd", f.myProject.ProposedFiles(0).FileName)
            Assert.True(f.SaveToolStripMenuItem.Enabled)
            f.myProject.CloseProject()
        End Using
    End Sub

    <Fact>
    Public Sub Open_FromTheToolbar_OpensTheProjectChosenInTheDialog()
        Dim file = SavedProject(NewDir())
        Using f As New NPOStudio.frmMain()
            ' The path is typed into the open dialog when it appears, and the filter check shows
            ' that the handler set up that dialog.
            Click(f, "OpenToolStripMenuItem_Click", file)
            Assert.Equal("NPO files (*.npo)|*.npo|All files (*.*)|*.*", f.OpenFileDialog1.Filter)
            Assert.Equal("proposed.tbd", f.myProject.ProposedFiles.Single().FileName)
            f.myProject.CloseProject()
        End Using
    End Sub

    <Fact>
    Public Sub MainWindow_WithAProject_ShowsTheMenuAboveTheContent()
        Dim dir = NewDir()
        Using f As New NPOStudio.frmMain()
            ' Load would open the test host's own first argument as a project
            GetType(Form).GetEvent("Load").RemoveEventHandler(f, [Delegate].CreateDelegate(GetType(EventHandler), f, "frmMain_Load"))
            ' The form is shown so the strips get a real layout; the top panel must then reach
            ' below both the menu and the toolbar.
            f.Show()
            Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "menu.npo"))
            Dim top = f.tscMain.TopToolStripPanel
            Assert.True(f.msMain.Visible)
            Assert.True(top.Height >= f.msMain.Bottom AndAlso top.Height >= f.ToolStrip1.Bottom)
            f.myProject.CloseProject()
            f.myProject = Nothing
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ZonesEdit_CombosSelectTheZonesStoredValues()
        Dim z As New Zone With {.SpaceType = SpaceType.Semiheated, .ZoneCategory = ZoneCategory.NonResidential, .BuildingAreaType = BuildingAreaType.RetailStripMall}
        ' The panel is made with Nothing and given a one-zone selection, and each combo must show
        ' the zone's value as the matching Zone helper spells it.
        Using p As New NPOStudio.pnlZonesEdit(Nothing)
            p.SetSelection(New ObjectModel.Collection(Of Zone) From {z})
            Assert.Equal(Zone.SpaceTypeToString(SpaceType.Semiheated), p.cmbSpaceType.Text)
            Assert.Equal(Zone.ZoneCategoryToString(ZoneCategory.NonResidential), p.cmbZoneCategory.Text)
            Assert.Equal(Zone.BuildingAreaTypeToString(BuildingAreaType.RetailStripMall), p.cmbBuildingAreaType.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NewThenSave_WritesTheProjectThatOpensAgain()
        Dim file = Path.Combine(NewDir(), "new.npo")
        Using f As New NPOStudio.frmMain()
            Click(f, "NewToolStripMenuItem_Click", file)
            f.myProject.Name = "Tower"
            ' No path is given, so Save must reuse the file chosen when New ran; a dialog here
            ' would be cancelled and nothing would be written.
            Click(f, "SaveToolStripMenuItem_Click")
            f.myProject.CloseProject()
        End Using
        Using f As New NPOStudio.frmMain()
            ' Drive is used even without a dialog, so any window OpenProject raises is answered
            ' rather than left open.
            Drive(f, "OpenProject", {file})
            Assert.Equal("Tower", f.myProject.Name)
            f.myProject.CloseProject()
        End Using
    End Sub

    <Fact>
    Public Sub AddThenRemove_PutsTheFileInTheSelectedListAndTakesItOut()
        Dim dir = NewDir()
        Dim tbd = Path.Combine(dir, "b90.tbd")
        ' An empty file is enough for Add to list it.
        IO.File.WriteAllText(tbd, "")
        Using f As New NPOStudio.frmMain()
            Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "add.npo"))
            ' The selected tree node decides which list Add fills and which NPOType the file gets,
            ' which is why the proposed list stays empty.
            SelectNode(f, f.myProject.Baseline90Files)
            Click(f, "AddToolStripMenuItem_Click", tbd)
            Assert.Equal("b90.tbd", f.myProject.Baseline90Files.Single().FileName)
            Assert.Equal(NPOType.Baseline90, f.myProject.Baseline90Files(0).NPOType)
            Assert.Empty(f.myProject.ProposedFiles)
            ' Remove acts on the selected file node, so the new entry is selected first;
            ' SelectNode matches the model node's Tag by reference.
            SelectNode(f, f.myProject.Baseline90Files(0))
            Click(f, "RemoveToolStripMenuItem_Click")
            Assert.Empty(f.myProject.Baseline90Files)
            f.myProject.CloseProject()
        End Using
    End Sub

    <Fact>
    Public Sub Details_OK_SetsTheProjectAndTheUsersDetails()
        Dim dir = NewDir()
        Using f As New NPOStudio.frmMain()
            Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "det.npo"))
            ' The responder fills the details form, presses its OK button and returns True, so
            ' Drive does not close the form as a message. Building and client go into the project,
            ' while company and engineer go into the user's NPOStudio settings.
            Click(f, "SetProjectDetailsToolStripMenuItem_Click", respond:=
                Function(d)
                    If Not TypeOf d Is NPOStudio.frmDetails Then Return False
                    Dim fd = CType(d, NPOStudio.frmDetails)
                    fd.txtBuilding.Text = "Tower" : fd.txtClient.Text = "Client A"
                    fd.txtCompany.Text = "Firm" : fd.txtEngineer.Text = "Eng"
                    fd.Button1.PerformClick()
                    Return True
                End Function)
            Assert.Equal("Tower", f.myProject.Name)
            Assert.Equal("Client A", f.myProject.Client)
            Assert.Equal("Eng", GetSetting("NPOStudio", "Details", "Engineer", ""))
            f.myProject.CloseProject()
        End Using
    End Sub

    ''' <summary>
    ''' Stage 0 queues Next so the TBD page's import runs outside the tick. Stage 1 waits until the
    ''' form is enabled again, sets the library and the window type on the imported building, and
    ''' queues Run.
    ''' </summary>
    <Fact>
    Public Sub GeometryWizard_ImportThenRun_WritesFourBaselineTbds()
        Dim dir = NewDir()
        Dim f = MainWithProposed(dir)
        Dim messages As New List(Of String)
        Dim stage = 0, nextOffered = True
        Click(f, "CreateBaselineBuildingWizardToolStripMenuItem_Click", messages:=messages, respond:=
            Function(w)
                If Not TypeOf w Is NPOStudio.frmGeometryWzd Then Return False
                Dim g = CType(w, NPOStudio.frmGeometryWzd)
                If stage = 0 Then
                    stage = 1 : g.BeginInvoke(New Action(AddressOf g.TheWizard.PerformNext))      ' the TBD page imports the proposed building
                ElseIf stage = 1 AndAlso g.Enabled Then
                    stage = 2
                    Dim b = f.myProject.WzdGeometry.Building
                    b.TCDPath = MakeTcd(dir, "Table 5.5-4-Climate Zone 4", "Wall, Above-Grade.Steel Framed",
                        "Roof.Insulation Entirely above Deck", "Slab-On-Grade Floors.Unheated", "Vertical Glazing.Metal framing (all other)")
                    b.BEByName("Window-pane").ComponentType = ComponentType.VerticalGlazing_MetalFraming_AllOther
                    ' Next is pressed until the last page is reached, and nextOffered turns False
                    ' if any page withholds the Next button.
                    Do While g.TheWizard.PageIndex < g.TheWizard.Pages.Count - 1                   ' Next, page by page
                        nextOffered = nextOffered AndAlso g.TheWizard.WizardButtons.HasFlag(EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Next)
                        g.TheWizard.PerformNext()
                    Loop
                    g.BeginInvoke(New Action(Sub() GetType(NPOStudio.frmGeometryWzd).GetMethod("btnRun_Click", Flags).Invoke(g, {Nothing, EventArgs.Empty})))
                End If
                Return True
            End Function)
        Assert.Equal(2, stage)
        Assert.True(nextOffered)
        For Each l In {f.myProject.Baseline0Files, f.myProject.Baseline90Files, f.myProject.Baseline180Files, f.myProject.Baseline270Files}
            Assert.True(IO.File.Exists(l.Single().FilePath))
        Next
        ' The 180 baseline is named after the proposed TBD with the angle in three digits.
        Assert.Equal("proposedBaseline_180.tbd", f.myProject.Baseline180Files(0).FileName)
        f.myProject.CloseProject()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Each baseline is a copy of the proposed TBD, so it holds the zones the wizard imports from
    ''' the proposed file. NPOType.Baseline0 + i relies on the four baseline types following each
    ''' other in the enum.
    ''' </summary>
    <Fact>
    Public Sub LightingWizard_BuildingArea_GivesEveryBaselineTheBuildingTypesLighting()
        Dim dir = NewDir()
        Dim f = MainWithProposed(dir)
        Dim p = f.myProject
        Dim lists = {p.Baseline0Files, p.Baseline90Files, p.Baseline180Files, p.Baseline270Files}
        For i = 0 To 3
            IO.File.Copy(p.ProposedFiles(0).FilePath, Path.Combine(dir, "b" & i & ".tbd"))     ' a baseline keeps the proposed zones
            lists(i).Add(New FileDetails(Path.Combine(dir, "b" & i & ".tbd")) With {.NPOType = NPOType.Baseline0 + i})
        Next
        Dim stage = 0
        Dim messages As New List(Of String)
        Click(f, "AdjustBaselineLightingToolStripMenuItem_Click", messages:=messages, respond:=
            Function(w)
                If Not TypeOf w Is NPOStudio.frmLightingWzd Then Return False
                Dim g = CType(w, NPOStudio.frmLightingWzd)
                If stage = 0 Then
                    stage = 1 : g.BeginInvoke(New Action(AddressOf g.TheWizard.PerformNext))      ' the import page reads the proposed TBD
                ElseIf stage = 1 AndAlso g.Enabled Then
                    stage = 2
                    g.TheWizard.PerformNext() : g.TheWizard.PerformNext()                         ' the first year offered, then the zones page
                    p.WzdLighting.Method = LightingMethod.BuildingAreaMethod
                    p.WzdLighting.Building.BuildingType = LightingBuildingType.Office
                    ' Method and building type are set directly on the project's WzdLighting once
                    ' the zones page is reached, before Run is queued.
                    g.BeginInvoke(New Action(Sub() GetType(NPOStudio.frmLightingWzd).GetMethod("btnRun_Click", Flags).Invoke(g, {Nothing, EventArgs.Empty})))
                End If
                Return True
            End Function)
        Assert.Equal(2, stage)
        ' The only window recorded after the run is the single box titled "Lighting Wizard" with
        ' its OK button.
        Assert.Equal({"Lighting Wizard: OK"}, messages)
        For Each l In lists
            Dim doc As New TBD.TBDDocument
            doc.openReadOnly(l.Single().FilePath)
            ' Every copy, not only the proposed file, gets the office IC named after the building
            ' type.
            Assert.Equal("Office IC : " & LightingEnums.LightingBuildingTypeToString(LightingBuildingType.Office), doc.Building.GetZone(0).GetIC(0).name)
            doc.close()
        Next
        p.CloseProject()
        f.Dispose()
    End Sub

    ''' <summary>Opens the batch form through handler, presses Simulate and, once it offers Exit, closes it.</summary>
    Private Shared Sub BatchSimulate(f As NPOStudio.frmMain, handler As String)
        ' Stage 0 waits until Simulate is enabled and queues its click. Stage 1 waits for the
        ' cancel button to read "Exit" and then closes the form. buttonsClear records whether the
        ' file tree ends above the Simulate button.
        Dim stage = 0, buttonsClear = False
        Click(f, handler, respond:=
            Function(w)
                If Not TypeOf w Is NPOStudio.frmBatchSimulate Then Return False
                Dim b = CType(w, NPOStudio.frmBatchSimulate)
                Dim sim = CType(b.Controls.Find("btnSimulate", True).Single(), Button)
                Dim cancel = CType(b.Controls.Find("btnCancel", True).Single(), Button)
                If stage = 0 AndAlso sim.Enabled Then
                    buttonsClear = b.Controls.Find("tvwBatchSim", True).Single().Bottom <= sim.Top      ' the list leaves them in sight
                    stage = 1 : b.BeginInvoke(New Action(AddressOf sim.PerformClick))
                ElseIf stage = 1 AndAlso cancel.Text = "Exit" Then
                    stage = 2 : b.Close()
                End If
                Return True
            End Function)
        ' Both stages must have run before Click returns.
        Assert.Equal(2, stage)
        Assert.True(buttonsClear)
    End Sub

    ''' <summary>
    ''' Batch Simulate writes proposed.tsd beside proposed.tbd and adds it to the proposed list.
    ''' </summary>
    <Fact>
    Public Sub BatchSimulateTbds_WritesTheResultsAndListsThem()
        Dim dir = NewDir()
        Dim f = MainWithProposed(dir)
        BatchSimulate(f, "BatchSimulateToolStripMenuItem_Click")
        Dim tsd = Path.Combine(dir, "proposed.tsd")
        Assert.True(IO.File.Exists(tsd))
        Assert.Equal(tsd, f.myProject.ProposedFiles.Single(Function(x) x.FileName.EndsWith(".tsd")).FilePath)
        f.myProject.CloseProject()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' The TPD is simulated and saved. When it is reopened, the tpdECPrTank bit of the energy
    ''' centre's flags must be set, with the other bits masked out.
    ''' </summary>
    <Fact>
    Public Sub BatchSimulateTpds_SimulatesThePlantRoomAndSavesTheFile()
        Dim dir = NewDir()
        Dim f = MainWithProposed(dir)
        Dim tpdFile = MakeTpd(Path.Combine(dir, "proposed.tpd"))
        f.myProject.ProposedFiles.Add(New FileDetails(tpdFile) With {.NPOType = NPOType.Proposed})
        BatchSimulate(f, "BatchSimulateSystemsToolStripMenuItem_Click")
        Dim doc As TPD.TPDDoc = New TPD.TPDDocClass
        doc.Open(tpdFile)
        Assert.Equal(TPD.tpdEnergyCentreFlags.tpdECPrTank, CType(doc.EnergyCentre.Flags, TPD.tpdEnergyCentreFlags) And TPD.tpdEnergyCentreFlags.tpdECPrTank)
        doc.Close()
        f.myProject.CloseProject()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Both the proposed and the baseline TPD are updated and saved, so each must hold a non-empty
    ''' "LastRunLuaVersion" in its data store.
    ''' </summary>
    <Fact>
    Public Sub UpdateAllLua_RunsTheFanToolOnEveryTpdAndSavesIt()
        Dim dir = NewDir()
        Dim f = MainWithProposed(dir)
        Dim files = {MakeTpd(Path.Combine(dir, "proposed.tpd")), MakeTpd(Path.Combine(dir, "proposedBaseline_000.tpd"))}
        f.myProject.ProposedFiles.Add(New FileDetails(files(0)) With {.NPOType = NPOType.Proposed})
        f.myProject.Baseline0Files.Add(New FileDetails(files(1)) With {.NPOType = NPOType.Baseline0})
        Dim messages As New List(Of String)
        Click(f, "UpdateAllLuaToolStripMenuItem_Click", messages:=messages)
        Assert.Equal({"NPOStudio: OK"}, messages)      ' the update-complete box
        For Each file In files
            Dim doc As TPD.TPDDoc = New TPD.TPDDocClass
            doc.Open(file)
            Assert.NotEqual("", doc.EnergyCentre.DataStore.GetString("LastRunLuaVersion"))
            doc.Close()
        Next
        f.myProject.CloseProject()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' The proposed TPD has a fresh-air rate of 0.5 and the four baselines have 0, so a copied
    ''' value shows in every baseline.
    ''' </summary>
    <Fact>
    Public Sub CopyFreshAirRates_ProposedToBaselines_WritesTheProposedRatesIntoEveryBaselineTpd()
        Dim dir = NewDir()
        Dim f = MainWithProposed(dir)
        Dim p = f.myProject
        p.ProposedFiles.Add(New FileDetails(MakeTpd(Path.Combine(dir, "proposed.tpd"), 0.5)) With {.NPOType = NPOType.Proposed})
        Dim lists = {p.Baseline0Files, p.Baseline90Files, p.Baseline180Files, p.Baseline270Files}
        For i = 0 To 3
            lists(i).Add(New FileDetails(MakeTpd(Path.Combine(dir, "b" & i & ".tpd"))) With {.NPOType = NPOType.Baseline0 + i})
        Next
        Dim messages As New List(Of String)
        Dim stage = 0
        Click(f, "CopyFreshAirRatesToolStripMenuItem_Click", messages:=messages, respond:=
            Function(w)
                If Not TypeOf w Is NPOStudio.frmFAR Then Return False
                Dim far = CType(w, NPOStudio.frmFAR)
                If stage = 0 Then
                    stage = 1
                    ' radbutPropBase picks the proposed-to-baselines direction, and Button1 is
                    ' queued so the tick returns while the copy runs.
                    far.radbutPropBase.Checked = True
                    far.BeginInvoke(New Action(AddressOf far.Button1.PerformClick))
                End If
                Return True
            End Function)
        Assert.Equal(1, stage)
        Assert.Equal({"Tas901 Studio: OK"}, messages)      ' the copy-success box
        For Each l In lists
            Dim doc As TPD.TPDDoc = New TPD.TPDDocClass
            doc.Open(l.Single().FilePath)
            ' Indexes are one-based here: plant room 1, system 1, and component 2, which is the
            ' SystemZone added after the supply fan in MakeTpd.
            Assert.Equal(0.5, CType(doc.EnergyCentre.GetPlantRoom(1).GetSystem(1).GetComponent(2), TPD.SystemZone).FreshAir.Value, 3)
            doc.Close()
        Next
        p.CloseProject()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' The four baseline TBDs are copies of one source, so they all hold the same zone GUID, and
    ''' Batch Simulate gives each of them its TSD.
    ''' </summary>
    <Fact>
    Public Sub BaselineSystems_CopiesTheSelectedTpdToTheOtherBaselinesLinkedToTheirResults()
        Dim dir = NewDir()
        Dim f = MainWithProposed(dir)
        Dim p = f.myProject
        Dim lists = {p.Baseline0Files, p.Baseline90Files, p.Baseline180Files, p.Baseline270Files}
        Dim degs = {"000", "090", "180", "270"}
        ' each baseline's TBD (the proposed building's zones and zone group), simulated by Batch Simulate into its TSD
        Dim source = MakeTbd(IO.Directory.CreateDirectory(Path.Combine(dir, "source")).FullName)
        For i = 0 To 3
            Dim tbd = Path.Combine(dir, "bl" & degs(i) & ".tbd")
            IO.File.Copy(source, tbd)
            lists(i).Add(New FileDetails(tbd) With {.NPOType = NPOType.Baseline0 + i})
        Next
        BatchSimulate(f, "BatchSimulateToolStripMenuItem_Click")
        Dim tbdDoc As New TBD.TBDDocument
        tbdDoc.openReadOnly(Path.Combine(dir, "bl000.tbd"))
        ' The zone load in the systems file uses the GUID stored in the TBD, which every copy
        ' shares.
        Dim zoneGuid As String = tbdDoc.Building.GetZone(0).GUID
        tbdDoc.close()
        Dim tpdFile = MakeTpd(Path.Combine(dir, "sys_000.tpd"))
        Dim tpdDoc As TPD.TPDDoc = New TPD.TPDDocClass
        tpdDoc.Open(tpdFile)
        tpdDoc.EnergyCentre.AddTSDData(Path.Combine(dir, "bl000.tsd"), Path.Combine(dir, "bl000.tbd")).AddZoneLoad("Office", zoneGuid)
        tpdDoc.Save() : tpdDoc.Close()
        ' After Batch Simulate the 0-degree list holds bl000.tbd and bl000.tsd, so the TPD added
        ' here is entry 2, the node selected below.
        p.Baseline0Files.Add(New FileDetails(tpdFile) With {.NPOType = NPOType.Baseline0})
        ' PopulateFileList rebuilds the tree so that the new TPD has a node to select.
        Drive(f, "PopulateFileList", {})
        SelectNode(f, p.Baseline0Files(2))
        Dim messages As New List(Of String)
        ' The progress form is left to the job, and only the final OK box is recorded.
        Click(f, "UseForBaselineSystemsToolStripMenuItem_Click", messages:=messages, respond:=Function(w) TypeOf w Is NPOStudio.frmProgress)
        Assert.Equal({"Tas901 Studio: OK"}, messages)      ' the update-complete box
        Dim copy = p.Baseline180Files.Single(Function(x) x.FileName.EndsWith(".tpd"))
        ' The copy takes the source's name with 180 in place of 000, and its results entry points
        ' at bl180's TSD and TBD.
        Assert.Equal(Path.Combine(dir, "sys_180.tpd"), copy.FilePath)
        Dim again As TPD.TPDDoc = New TPD.TPDDocClass
        again.Open(copy.FilePath)
        Assert.Equal(Path.Combine(dir, "bl180.tsd"), again.EnergyCentre.GetTSDData(1).TSDPath)
        Assert.Equal(Path.Combine(dir, "bl180.tbd"), again.EnergyCentre.GetTSDData(1).TBDPath)
        again.Close()
        p.CloseProject()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Two results entries load the same zone GUID, which is the case where the job's worker fails.
    ''' </summary>
    <Fact>
    Public Sub BaselineSystems_WhenTheWorkerFails_ShowsAMessageAndCloses()
        Dim dir = NewDir()
        Dim f = MainWithProposed(dir)
        Dim p = f.myProject
        ' the same zone's results listed twice in the systems file
        Dim tpdFile = MakeTpd(Path.Combine(dir, "sys_000.tpd"))
        Dim tpdDoc As TPD.TPDDoc = New TPD.TPDDocClass
        tpdDoc.Open(tpdFile)
        tpdDoc.EnergyCentre.AddTSDData(Path.Combine(dir, "bl000.tsd"), Path.Combine(dir, "bl000.tbd")).AddZoneLoad("Office", "{Z1}")
        tpdDoc.EnergyCentre.AddTSDData(Path.Combine(dir, "bl000b.tsd"), Path.Combine(dir, "bl000.tbd")).AddZoneLoad("Office", "{Z1}")
        tpdDoc.Save() : tpdDoc.Close()
        p.Baseline0Files.Add(New FileDetails(tpdFile) With {.NPOType = NPOType.Baseline0})
        Drive(f, "PopulateFileList", {})
        SelectNode(f, p.Baseline0Files(0))
        Dim messages As New List(Of String)
        ' the progress form is given 20 s to close itself
        Dim until = DateTime.Now.AddSeconds(20)
        ' After 20 s the responder returns False, so Drive would close a lingering progress form
        ' and record it as a second message, failing the check below.
        Click(f, "UseForBaselineSystemsToolStripMenuItem_Click", messages:=messages, respond:=Function(w) TypeOf w Is NPOStudio.frmProgress AndAlso DateTime.Now < until)
        Assert.Equal({"Tas901 Studio: OK"}, messages)      ' the error's box, and the progress form closed by itself
        p.CloseProject()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Both spellings of the extension must give report names starting with "job_", such as
    ''' "job_Unmet Hours.pdf".
    ''' </summary>
    <Theory>
    <InlineData("job.npo")>
    <InlineData("job.NPO")>
    Public Sub GenerateDocumentation_WritesTheReportsAndListsThem(name As String)
        Dim dir = NewDir()
        Dim f = MainWithProposed(dir, name)
        Dim p = f.myProject
        Assert.Equal(name, Path.GetFileName(p.ProjectFile.FilePath))     ' as typed in the save dialog
        p.Name = "Tower" : p.Client = "Client A"
        ' proposedWindowArea holds a percentage, and 37.5 must reach the spreadsheet as "37.5 %".
        p.WzdGeometry.proposedWindowArea = 37.5
        SaveSetting("NPOStudio", "Details", "Company", "Firm")
        SaveSetting("NPOStudio", "Details", "Engineer", "Eng")
        Dim lists = {p.ProposedFiles, p.Baseline0Files, p.Baseline90Files, p.Baseline180Files, p.Baseline270Files}
        For i = 0 To 4
            ' The proposed list gets a .t3d, a .tsd and a .tpd, and each baseline gets a .tbd, a
            ' .tsd and a .tpd. Only the TPDs are real systems files; the others are empty.
            ' NPOType.Proposed + i gives each list its type in enum order.
            For Each ext In If(i = 0, {".t3d", ".tsd", ".tpd"}, {".tbd", ".tsd", ".tpd"})
                Dim file = Path.Combine(dir, "m" & i & ext)
                If ext = ".tpd" Then MakeTpd(file) Else IO.File.WriteAllText(file, "")
                lists(i).Add(New FileDetails(file) With {.NPOType = NPOType.Proposed + i})
            Next
        Next
        Dim messages As New List(Of String)
        Click(f, "GenerateDocumentationToolStripMenuItem_Click", messages:=messages, respond:=Function(w) TypeOf w Is NPOStudio.frmProgress)
        Assert.Equal({"Tas901 Studio: OK"}, messages)      ' the documents-generated box
        ' Nine reports come out of these fifteen files, and every one of them must exist on disk.
        Assert.Equal(9, p.ReportFiles.Count)
        Assert.All(p.ReportFiles, Sub(r) Assert.True(IO.File.Exists(r.FilePath), r.FilePath))
        Assert.Contains(p.ReportFiles, Function(r) r.FileName = "job_Unmet Hours.pdf")
        Assert.Contains("37.5 %", IO.File.ReadAllText(Path.Combine(dir, "job_Spreadsheet.xls")))   ' the proposed fenestration
        p.CloseProject()
        f.Dispose()
    End Sub

End Class
