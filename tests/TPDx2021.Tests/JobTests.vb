Imports TPDx2021

''' <summary>Each job from the plug-in's start (SetPointer, Launch) on input made with the stand-ins, its result read back.</summary>
Public Class JobTests

    Private Shared Function Dialog(host As frmHost, name As String) As FileDialog
        Return Field(Of FileDialog)(host, "_" & name)
    End Function

    <Fact>
    Public Sub NewProjectFromTsd_WritesTpdx2021WithZonesAndDesignDays()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        Dim messages = RunWizard(doc, doc.FilePath,
            Function(h)
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h)
                Field(Of RadioButton)(h, "_radNew").Checked = True
                Dialog(h, "dlgOpen").FileName = tsdPath
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h) Field(Of ListView)(h, "_lvwTSD").Items.Count = 1,
            Function(h)
                ' on to the zones page: the project is saved with its TSD on every forward move
                Wizard(h).PerformNext()
                Return Wizard(h).PageIndex = 4
            End Function)
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Dim project As Model = Nothing
        OpenProject(project, Path.Combine(dir, "b.tpdx2021"))
        Assert.Equal({"Office", "Hall"}, project.Zones.Select(Function(z) z.Name))
        Assert.Equal({"Winter", "Summer"}, project.Plantroom.DesignConditions.Select(Function(d) d.Name))
        Assert.Equal({tsdPath}, project.TSDs)
    End Sub

    ''' <summary>Welcome, new project, one TSD imported: the steps a user takes to reach the zones page.</summary>
    Private Shared Function NewProjectSteps(tsdPath As String) As List(Of Func(Of frmHost, Boolean))
        Return New List(Of Func(Of frmHost, Boolean)) From {
            Function(h)
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h)
                Field(Of RadioButton)(h, "_radNew").Checked = True
                Dialog(h, "dlgOpen").FileName = tsdPath
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h) Field(Of ListView)(h, "_lvwTSD").Items.Count = 1}
    End Function

    ''' <summary>To the systems page: the office dropped on the zones page's empty systems tree makes an
    ''' occupied-and-unheated system, which the systems page retypes with the menu item named.</summary>
    Private Shared Function OfficeSystemSteps(tsdPath As String, menuItem As String) As List(Of Func(Of frmHost, Boolean))
        Dim steps = NewProjectSteps(tsdPath)
        steps.Add(Function(h)
                      Wizard(h).PerformNext()
                      Return Wizard(h).PageIndex = 4
                  End Function)
        steps.Add(Function(h)
                      Dim zones = Field(Of pnlStageZones)(h, "_PnlStage11")
                      Dim zoneTree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(zones, "_tvwZones")
                      zoneTree.ExpandAll()
                      Dim row = zoneTree.AllNodes.First(Function(n) TypeOf CallByName(n.Tag, "Tag", CallType.Get) Is Zone AndAlso CStr(CallByName(n.Tag, "Name", CallType.Get)) = "Office")
                      Dim dragged As Object = Activator.CreateInstance(GetType(Collections.ObjectModel.Collection(Of )).MakeGenericType(row.Tag.GetType()))
                      dragged.Add(row.Tag)
                      Dim args As New DragEventArgs(New DataObject(dragged), 0, 0, 0, DragDropEffects.All, DragDropEffects.Copy)
                      GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Field(Of Control)(zones, "_tvwSystems"), {args})
                      Wizard(h).PerformNext()
                      Return Wizard(h).PageIndex = 5
                  End Function)
        steps.Add(Function(h)
                      Field(Of ToolStripMenuItem)(Field(Of pnlStageSystems)(h, "_PnlStage21"), menuItem).PerformClick()
                      Return True
                  End Function)
        Return steps
    End Function

    ''' <summary>On to the systems page with the office on a fan coil system, then on each circuit page (heating,
    ''' cooling, DHW) the system's first row dropped on the circuits tree's empty space: a new circuit serving it.</summary>
    Private Shared Function FancoilPlantSteps(tsdPath As String) As List(Of Func(Of frmHost, Boolean))
        Dim steps = OfficeSystemSteps(tsdPath, "_ToolStripMenuItem5")
        For Each page In {"_PnlStage32", "_PnlStage41", "_PnlStage51"}
            steps.Add(Function(h)
                          Wizard(h).PerformNext()
                          Dim circuits = Field(Of Control)(h, page)
                          Dim comps = Field(Of EDSL.Controls.Tree.TreeViewAdv)(circuits, "_tvwComponents")
                          comps.SelectedNode = comps.Root.Children(0)
                          DropOn(Field(Of EDSL.Controls.Tree.TreeViewAdv)(circuits, "_tvwCircuits"), comps)
                          Return True
                      End Function)
        Next
        Return steps
    End Function

    ''' <summary>Adds: Next to the export page, Generate, and wait for the wizard to close itself (once the document is saved).</summary>
    Private Shared Function GenerateSteps(steps As List(Of Func(Of frmHost, Boolean))) As List(Of Func(Of frmHost, Boolean))
        steps.Add(Function(h)
                      Wizard(h).PerformNext()
                      Return Wizard(h).PageIndex = 12
                  End Function)
        steps.Add(Function(h)
                      Field(Of Button)(Field(Of pnlStageExport)(h, "_PnlStage31"), "_btnGenerate").PerformClick()
                      Return True
                  End Function)
        steps.Add(Function(h) False)
        Return steps
    End Function

    Private Shared Function OpenTpd(dir As String) As TPD.TPDDoc
        Dim tpd As New TPD.TPDDocClass()
        Assert.True(tpd.Open(Path.Combine(dir, "b.tpd")))
        Return tpd
    End Function

    ''' <summary>The fan coil plant's circuits; on the heating page also a "Heat Pump, Cooling Tower(s)" circuit whose
    ''' tower's design range is typed in its grid: the document's tower is the circuit's own, with that range.</summary>
    <Fact>
    Public Sub CircuitPages_ComponentsDroppedOnEmptyTreesGetNewCircuitsThatAreGenerated()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        Dim steps = FancoilPlantSteps(tsdPath)
        steps.Insert(steps.Count - 2, Function(h)
                                          Dim page = Field(Of Control)(h, "_PnlStage32")
                                          Field(Of ToolStripMenuItem)(page, "_HeatPumpCoolingTowersToolStripMenuItem").PerformClick()
                                          Dim row = GridRows(Field(Of PropertyGrid)(page, "_pgCircuit")).First(Function(g) g.Label = "Design Range")
                                          row.PropertyDescriptor.SetValue(row.Parent.Value, "6")
                                          Return True
                                      End Function)
        Dim messages = RunWizard(doc, doc.FilePath, GenerateSteps(steps).ToArray())
        doc.Save()
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Dim room = OpenTpd(dir).EnergyCentre.GetPlantRoom(1)
        Assert.Equal({1, 1, 1}, {room.GetHeatingGroupCount(), room.GetCoolingGroupCount(), room.GetDHWGroupCount()})
        Dim plant = Enumerable.Range(1, room.GetComponentCount()).Select(Function(i) room.GetComponent(i)).ToList()
        Assert.Equal({"New Heating Circuit boiler", "New DHW Circuit boiler"}, plant.OfType(Of TPD.MultiBoiler)().Select(Function(b) b.Name))
        Assert.Single(plant.OfType(Of TPD.MultiChiller)())
        Dim tower = plant.OfType(Of TPD.CoolingTower)().Single()
        Assert.Equal("Cooling Tower", tower.Name)
        Assert.Equal(6.0, tower.DesignRange)
    End Sub

    ''' <summary>The rows of a property grid (three levels from its root).</summary>
    Private Shared Function GridRows(grid As PropertyGrid) As IEnumerable(Of GridItem)
        Dim root = grid.SelectedGridItem
        While root.Parent IsNot Nothing
            root = root.Parent
        End While
        Dim rows As IEnumerable(Of GridItem) = {root}
        For depth = 1 To 3
            rows = rows.SelectMany(Function(g) {g}.Concat(g.GridItems.Cast(Of GridItem)())).ToList()
        Next
        Return rows
    End Function

    ''' <summary>On a circuit page: its first circuit chosen, then the grid's profiles row of that type chosen, which
    ''' opens the profile editor (editorType); in it a unit is added, the capacities made equal, OK.</summary>
    Private Shared Function AddUnitInProfileEditor(h As frmHost, pageName As String, profilesType As Type, editorType As Type) As Boolean
        Dim page = Field(Of Control)(h, pageName)
        Dim circuits = Field(Of EDSL.Controls.Tree.TreeViewAdv)(page, "_tvwCircuits")
        circuits.SelectedNode = circuits.Root.Children(0)
        Dim row = GridRows(Field(Of PropertyGrid)(page, "_pgCircuit")).First(Function(g) g.Value IsNot Nothing AndAlso g.Value.GetType() Is profilesType)
        Dim editor As New Timer With {.Interval = 100}
        AddHandler editor.Tick, Sub()
                                    Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.GetType() Is editorType)
                                    If f Is Nothing Then Return
                                    editor.Stop()
                                    Click(f, "btnAdd")
                                    Click(f, "btnEqualCap")
                                    Click(f, "btnOK")
                                End Sub
        editor.Start()
        row.Select()
        Return True
    End Function

    ''' <summary>Each circuit page's profile editor, opened from its grid: a second boiler on the heating circuit, a
    ''' second chiller on the cooling circuit; both generated.</summary>
    <Fact>
    Public Sub CircuitPages_ProfileEditorsOpenFromTheGridAndAddAUnit()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        Dim steps = FancoilPlantSteps(tsdPath)
        steps.Insert(steps.Count - 2, Function(h) AddUnitInProfileEditor(h, "_PnlStage32", GetType(compBoiler.BoilerProfilesObject), GetType(frmBoilerEditor)))
        steps.Insert(steps.Count - 1, Function(h) AddUnitInProfileEditor(h, "_PnlStage41", GetType(compChiller.ChillerProfilesObject), GetType(frmChillerProfileEditor)))
        Dim messages = RunWizard(doc, doc.FilePath, GenerateSteps(steps).ToArray())
        doc.Save()
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Dim room = OpenTpd(dir).EnergyCentre.GetPlantRoom(1)
        Dim plant = Enumerable.Range(1, room.GetComponentCount()).Select(Function(i) room.GetComponent(i)).ToList()
        Assert.Equal(2, plant.OfType(Of TPD.MultiBoiler)().First(Function(b) b.Name = "New Heating Circuit boiler").Multiplicity)
        Assert.Equal(2, plant.OfType(Of TPD.MultiChiller)().Single().Multiplicity)
    End Sub

    <Fact>
    Public Sub FuelSourcesPage_BoilerDroppedOnANewSourceTypedNaturalGasIsGeneratedWithIt()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        Dim steps = FancoilPlantSteps(tsdPath)
        ' renewables page, then the fuel sources page: the heating boiler dropped on empty space makes an unassigned
        ' source, typed from the menu
        steps.Add(Function(h)
                      Wizard(h).PerformNext()
                      Return Wizard(h).PageIndex = 10
                  End Function)
        steps.Add(Function(h)
                      Dim page = Field(Of pnlStageFuelSources)(h, "_PnlFuelSrcs")
                      Dim comps = Field(Of EDSL.Controls.Tree.TreeViewAdv)(page, "_tvwComponents")
                      Dim sources = Field(Of EDSL.Controls.Tree.TreeViewAdv)(page, "_tvwCircuits")
                      comps.SelectedNode = comps.AllNodes.First(Function(n) CStr(CallByName(n.Tag, "Text", CallType.Get)).StartsWith("New Heating Circuit - Boiler"))
                      DropOn(sources, comps)
                      sources.SelectedNode = sources.Root.Children(0)
                      Field(Of ToolStripMenuItem)(page, "_NaturalGasToolStripMenuItem").PerformClick()
                      Return True
                  End Function)
        Dim messages = RunWizard(doc, doc.FilePath, GenerateSteps(steps).ToArray())
        doc.Save()
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Dim room = OpenTpd(dir).EnergyCentre.GetPlantRoom(1)
        Dim boiler = Enumerable.Range(1, room.GetComponentCount()).Select(Function(i) room.GetComponent(i)).OfType(Of TPD.MultiBoiler)().First(Function(b) b.Name = "New Heating Circuit boiler")
        Assert.Equal("Natural Gas", boiler.GetFuelSource(1).Name)
    End Sub

    <Fact>
    Public Sub RenewablesPage_PVPanelGivenARoofSurfaceIsGeneratedOnThatSurface()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        ' the office's roof is put out for solar gain (the zone's output on): a surface eligible for PV
        Dim tbd As New TBD.TBDDocument()
        tbd.open(Path.Combine(dir, "b.tbd"))
        Dim office = tbd.Building.GetZone(0)
        office.output = -1
        Dim spec = tbd.Building.AddSurfaceOutputSpec()
        spec.solarGain = -1
        Dim roof = office.AddSurface()
        roof.area = 20
        spec.AddSurface(roof)
        tbd.save()
        tbd.close()
        Dim doc = MakeTpd(dir)
        Dim steps = NewProjectSteps(tsdPath)
        steps.Add(Function(h)
                      Wizard(h).PerformNext()
                      Return Wizard(h).PageIndex = 9
                  End Function)
        steps.Add(Function(h)
                      Dim page = Field(Of pnlStageRenewables)(h, "_PnlRenewables")
                      Field(Of ToolStripButton)(page, "_tsPVAdd").PerformClick()
                      Dim surfaces = Field(Of EDSL.Controls.Tree.TreeViewAdv)(page, "_tvwComponents")
                      Dim sources = Field(Of EDSL.Controls.Tree.TreeViewAdv)(page, "_tvwCircuits")
                      surfaces.ExpandAll()
                      surfaces.SelectedNode = surfaces.AllNodes.Last()
                      DropOn(sources, surfaces, sources.Root.Children(0))
                      Return True
                  End Function)
        Dim messages = RunWizard(doc, doc.FilePath, GenerateSteps(steps).ToArray())
        doc.Save()
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Dim tpd = OpenTpd(dir)
        Dim room = tpd.EnergyCentre.GetPlantRoom(1)
        Assert.Equal("New PV Panel", Enumerable.Range(1, room.GetComponentCount()).Select(Function(i) room.GetComponent(i)).OfType(Of TPD.PVPanel)().Single().Name)
        Dim load = tpd.EnergyCentre.GetTSDData(1).GetZoneLoad(1)
        Assert.Equal("Office", load.Name)
        Assert.Equal(4, load.GetSurface(1).Marked)
    End Sub

    <Fact>
    Public Sub OpenProject_RelocatesTheMissingTsdInTheProjectAndTheActiveTpd()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        ' the project and the TPD were made when the results lay in dir/old
        Dim oldTsd = Path.Combine(dir, "old", "b.tsd")
        Dim projectPath = Path.Combine(dir, "p.tpdx2021")
        Dim project As New Model With {.Path = projectPath}
        project.TSDs.Add(oldTsd)
        project.TBDFilePaths.Add(Path.Combine(dir, "b.tbd"))
        SaveProject(project, projectPath)
        Dim doc = MakeTpd(dir)
        doc.EnergyCentre.AddTSDData(oldTsd, Path.Combine(dir, "b.tbd"))
        Dim messages = RunWizard(doc, doc.FilePath,
            Function(h)
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h)
                Field(Of RadioButton)(h, "_radOld").Checked = True
                Dialog(h, "dlgTPDx").FileName = projectPath
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h) Field(Of Label)(h, "_lblImportDone").Visible)
        ' asked to keep the TSD, told it cannot be accessed (then the file dialog in the project folder)
        Assert.Equal(2, messages.Count)
        Assert.Contains(oldTsd, messages(1))
        Dim reopened As Model = Nothing
        OpenProject(reopened, projectPath)
        Assert.Equal({tsdPath}, reopened.TSDs)
        Assert.Equal(tsdPath, doc.EnergyCentre.GetTSDData(1).TSDPath)
    End Sub

    <Fact>
    Public Sub GenerateTpd_ExportPageBuildsTheDocumentFromTheProject()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        ' the office on natural ventilation with zone heating; Next through every page to the export page (one press a
        ' tick), then Generate; the wizard closes itself once the document is saved (MSG_COMPLETE), and the host saves it after
        Dim steps = GenerateSteps(OfficeSystemSteps(tsdPath, "_ToolStripMenuItem11"))
        Dim messages = RunWizard(doc, doc.FilePath, steps.ToArray())
        doc.Save()
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Dim tpd As New TPD.TPDDocClass()
        Assert.True(tpd.Open(Path.Combine(dir, "b.tpd")))
        Assert.Equal(1, tpd.EnergyCentre.GetPlantRoomCount())
        Assert.True(tpd.EnergyCentre.GetPlantRoom(1).GetSystemCount() > 0)
        Dim results = tpd.EnergyCentre.GetTSDData(1)
        Assert.Equal(tsdPath, results.TSDPath)
        Assert.Equal(2, results.GetZoneLoadCount())
        Assert.Equal({"Winter", "Summer"}, Enumerable.Range(1, tpd.EnergyCentre.GetDesignConditionCount()).Select(Function(i) tpd.EnergyCentre.GetDesignCondition(i).Name))
    End Sub

    ''' <summary>The office on baseline "7: VAV with Reheat" (its group of damper and zone, its chilled-water circuit with
    ''' pumps), then Generate: the document's system holds the group with the office's damper and zone.</summary>
    <Fact>
    Public Sub GenerateTpd_BaselineVAVWithReheatExportsTheSystemAndItsCircuit()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        Dim messages = RunWizard(doc, doc.FilePath, GenerateSteps(OfficeSystemSteps(tsdPath, "_VAVWithReheatToolStripMenuItem")).ToArray())
        doc.Save()
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Dim room = OpenTpd(dir).EnergyCentre.GetPlantRoom(1)
        Dim sys = room.GetSystem(1)
        Dim group = Enumerable.Range(1, sys.GetComponentCount()).Select(Function(i) sys.GetComponent(i)).OfType(Of TPD.ComponentGroup)().Single()
        Dim members = Enumerable.Range(1, group.GetComponentCount()).Select(Function(i) group.GetComponent(i)).ToList()
        Assert.Single(members.OfType(Of TPD.Damper)())
        Assert.Equal({"Office"}, members.OfType(Of TPD.SystemZone)().Select(Function(z) z.GetZoneLoad(1).Name))
        Assert.Equal(1, room.GetCoolingGroupCount())
    End Sub

    <Fact>
    Public Sub OpenProject_RelocatesTheMissingTbdAndTiesTheProjectToTheActiveTpd()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        ' the project and its results were made where the building file was dir/old/b.tbd; it now lies in dir
        Dim oldTbd = Path.Combine(dir, "old", "b.tbd")
        Dim tsd As New TSD.TSDDocument()
        tsd.open(tsdPath)
        tsd.SimulationData.buildingPath = oldTbd
        tsd.save()
        Dim projectPath = Path.Combine(dir, "p.tpdx2021")
        Dim project As New Model With {.Path = projectPath}
        project.TSDs.Add(tsdPath)
        project.TBDFilePaths.Add(oldTbd)
        SaveProject(project, projectPath)
        Dim doc = MakeTpd(dir)
        doc.EnergyCentre.AddTSDData(tsdPath, oldTbd)
        Dim filter As String = Nothing
        Dim messages = RunWizard(doc, doc.FilePath,
            Function(h)
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h)
                Field(Of RadioButton)(h, "_radOld").Checked = True
                filter = Dialog(h, "dlgTPDx").Filter
                Dialog(h, "dlgTPDx").FileName = projectPath
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h) Field(Of Label)(h, "_lblImportDone").Visible,
            Function(h)
                Wizard(h).PerformNext()
                Return Wizard(h).PageIndex = 4
            End Function)
        ' the open dialog's first filter lists the 2021 projects
        Assert.Equal("*.tpdx2021", filter.Split("|"c)(1))
        ' asked to keep the TSD, told the TBD is missing (then the file dialog in the project folder)
        Assert.Equal(2, messages.Count)
        Dim reopened As Model = Nothing
        OpenProject(reopened, projectPath)
        Dim newTbd = Path.Combine(dir, "b.tbd")
        Assert.Equal({newTbd}, reopened.TBDFilePaths)
        Assert.Equal(doc.FilePath, reopened.TPDFilePath)
        tsd.open(tsdPath)
        Assert.Equal(newTbd, tsd.SimulationData.buildingPath)
        Assert.Equal(newTbd, doc.EnergyCentre.GetTSDData(1).TBDPath)
    End Sub

    <Fact>
    Public Sub AddPlantroomToActiveTpd_ImportsItsZonesAndExportsANewPlantroom()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        doc.EnergyCentre.AddTSDData(tsdPath, 0)
        doc.EnergyCentre.AddPlantRoom("Existing")
        Dim zones As String() = Nothing
        Dim messages = RunWizard(doc, doc.FilePath,
            Function(h)
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h)
                Field(Of RadioButton)(h, "_radCurrent").Checked = True
                Wizard(h).PerformNext()
                zones = Field(Of Model)(h, "TheProject").Zones.Select(Function(z) z.Name).ToArray()
                Return True
            End Function,
            Function(h)
                Wizard(h).PerformNext()
                Return Wizard(h).PageIndex = 12
            End Function,
            Function(h)
                Field(Of Button)(Field(Of pnlStageExport)(h, "_PnlStage31"), "_btnGenerate").PerformClick()
                Return True
            End Function,
            Function(h) False)
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Assert.Equal({"Office", "Hall"}, zones)
        ' a plant room beside the existing one; the design days already there are not exported again
        Assert.Equal(2, doc.EnergyCentre.GetPlantRoomCount())
        Assert.Equal("Existing", doc.EnergyCentre.GetPlantRoom(1).Name)
        Assert.Equal(2, doc.EnergyCentre.GetDesignConditionCount())
    End Sub

    <Fact>
    Public Sub OpenTpdx2013_EvolvesItToTpdx2021AndOpensIt()
        Dim dir = NewDir()
        Dim oldPath = MakeTpdx2013(dir)
        Dim doc = MakeTpd(dir)
        Dim messages = RunWizard(doc, doc.FilePath,
            Function(h)
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h)
                Field(Of RadioButton)(h, "_radOld").Checked = True
                Dialog(h, "dlgTPDx").FileName = oldPath
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h) Field(Of Label)(h, "_lblImportDone").Visible,
            Function(h)
                Wizard(h).PerformNext()
                Return Wizard(h).PageIndex = 4
            End Function)
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Dim project As Model = Nothing
        OpenProject(project, Path.Combine(dir, "old.tpdx2021"))
        Assert.Equal({"Office"}, project.Zones.Select(Function(z) z.Name))
        ' the 2013 fuel source (class FuelSource) comes in as FuelSource_v1 and is turned into the defaults of its type
        Dim fuel = Assert.IsType(Of FuelSourceDefaults)(project.Plantroom.FuelSources.Single())
        Assert.Equal(tpdxEnums.FuelType.NaturalGas, fuel.Type)
        Assert.Equal(doc.FilePath, project.TPDFilePath)
        ' the 2013 file is left as it was
        Using zip = Ionic.Zip.ZipFile.Read(oldPath)
            Using reader As New StreamReader(zip("database").OpenReader())
                Assert.Contains("<FuelSource Name=""Gas""", reader.ReadToEnd())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub BoilerEditor_AddsBoilersAndSharesTheCapacityEqually()
        Dim project As New Model()
        Dim boiler As New compBoiler(New BaseCircuit(project.Plantroom))
        Dim profiles = boiler.Profiles.profiles
        Dim messages = RunModal(New frmBoilerEditor(project, profiles),
            Sub(f)
                Click(f, "btnAdd")
                Click(f, "btnAdd")
                Click(f, "btnEqualCap")
                Click(f, "btnOK")
            End Sub)
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Assert.Equal(3, profiles.Count)
        Assert.All(profiles, Sub(p)
                                 Assert.Equal(100 / 3, p.Capacity, 6)
                                 ' every profile is padded to span 0 to 100 % part load on closing
                                 Assert.Equal(0, p.EfficiencyProfile.First.X)
                                 Assert.Equal(100, p.EfficiencyProfile.Last.X)
                             End Sub)
    End Sub

    <Fact>
    Public Sub WizardPages_NewDesignConditionIsEditedAndKeptInTheProject()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        Dim steps = NewProjectSteps(tsdPath)
        ' zones, heating, cooling, DHW, renewables, fuel sources pages as they come, then the design conditions page
        steps.Add(Function(h)
                      Wizard(h).PerformNext()
                      Return Wizard(h).PageIndex = 11
                  End Function)
        ' a new condition, chosen and given a name and days 152 to 243
        steps.Add(Function(h)
                      Dim page = Field(Of pnlStageDesignConds)(h, "_PnlStageDesignConds1")
                      Field(Of ToolStripButton)(page, "_btnNewCirc").PerformClick()
                      Dim conditions = Field(Of EDSL.Controls.Tree.TreeViewAdv)(page, "_tvwCircuits")
                      conditions.SelectedNode = conditions.Root.Children.Last()
                      Field(Of TextBox)(page, "_txtName").Text = "Summer period"
                      Field(Of TextBox)(page, "_txtStart").Text = "152"
                      Field(Of TextBox)(page, "_txtEnd").Text = "243"
                      Wizard(h).PerformNext()
                      Return True
                  End Function)
        Dim messages = RunWizard(doc, doc.FilePath, steps.ToArray())
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Dim project As Model = Nothing
        OpenProject(project, Path.Combine(dir, "b.tpdx2021"))
        Dim added = project.Plantroom.DesignConditions.Last()
        Assert.Equal(3, project.Plantroom.DesignConditions.Count)
        Assert.Equal(tpdxEnums.DesignConditionType.Standard, added.TypeEnum)
        Assert.Equal("Summer period", added.Name)
        Assert.Equal({3625, 5832}, {added.StartHour, added.EndHour})
    End Sub
End Class
