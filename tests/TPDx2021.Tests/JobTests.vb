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

    <Fact>
    Public Sub GenerateTpd_ExportPageBuildsTheDocumentFromTheProject()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        Dim steps = NewProjectSteps(tsdPath)
        ' zones page: the office dropped on the systems tree's empty space makes an occupied-and-unheated system; the
        ' systems page lists it and retypes it as natural ventilation with zone heating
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
                      Field(Of ToolStripMenuItem)(Field(Of pnlStageSystems)(h, "_PnlStage21"), "_ToolStripMenuItem11").PerformClick()
                      Return True
                  End Function)
        ' Next through every page to the export page (one press a tick), then Generate; the wizard closes itself
        ' once the document is saved (MSG_COMPLETE), and the host saves it after
        steps.Add(Function(h)
                      Wizard(h).PerformNext()
                      Return Wizard(h).PageIndex = 12
                  End Function)
        steps.Add(Function(h)
                      Field(Of Button)(Field(Of pnlStageExport)(h, "_PnlStage31"), "_btnGenerate").PerformClick()
                      Return True
                  End Function)
        steps.Add(Function(h) False)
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
    Public Sub WizardPages_NewDesignConditionIsKeptInTheProject()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        Dim steps = NewProjectSteps(tsdPath)
        ' zones, heating, cooling, DHW, renewables, fuel sources pages as they come, then the design conditions page
        steps.Add(Function(h)
                      Wizard(h).PerformNext()
                      Return Wizard(h).PageIndex = 11
                  End Function)
        steps.Add(Function(h)
                      Field(Of ToolStripButton)(Field(Of pnlStageDesignConds)(h, "_PnlStageDesignConds1"), "_btnNewCirc").PerformClick()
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
        Assert.Equal({1, 8760}, {added.StartHour, added.EndHour})
    End Sub
End Class
