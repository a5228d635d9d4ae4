Imports UKBRStudio2021

''' <summary>The jobs of UKBRStudio2021 run through its own frmMain (the program's one main form).</summary>
Public Class JobTests

    <Fact>
    Public Sub NewSaveOpen_WritesTheTplp2021ThatOpensAgainOnTheWizardsFirstPage()
        Dim file = Path.Combine(NewDir(), "job.tplp2021")
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", file)
        Assert.True(IO.File.Exists(file))
        Assert.True(f.lstPages.Items.Count > 1)
        frmMain.myProject.Description = "Tower"
        Click(f, "SaveToolStripMenuItem_Click")
        frmMain.myProject.Description = "changed, not saved"
        Drive(f, "OpenProject", {file})
        Assert.Equal("Tower", frmMain.myProject.Description)
        Assert.Equal(file, frmMain.myProject.ProjectFile.FilePath)
        Assert.Equal(0, f.UKBRWizard.PageIndex)
        frmMain.myProject.CloseProject()
    End Sub

    <Fact>
    Public Sub WizardNext_OnTheSourcePageWithoutASourceTbd_SaysSoAndStays()
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(NewDir(), "empty.tplp2021"))
        Dim messages As New List(Of String)
        Drive(f.UKBRWizard, "PerformNext", {}, messages:=messages)
        Assert.Contains(messages, Function(m) m.Contains("Import a source .tbd file before proceeding"))
        Assert.Equal(0, f.UKBRWizard.PageIndex)
        frmMain.myProject.CloseProject()
    End Sub

    <Fact>
    Public Sub ImportSourceTbd_OnTheFirstPage_AddsTheSourceSetWithItsZone()
        Dim dir = NewDir()
        Dim tbdFile = SourceTbd(dir)
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "import.tplp2021"))
        Dim messages As New List(Of String)
        Click(Wizard(f), "btnSourceTBD_Click", tbdFile, messages)
        Assert.Empty(messages)
        Dim ss = Assert.Single(frmMain.myProject.Building.SourceSets)
        Assert.Equal(tbdFile, ss.SourceTBD.FilePath)
        Assert.Equal("WC 1", Assert.Single(ss.Zones).Name)
        frmMain.myProject.CloseProject()
    End Sub

    <Fact>
    Public Sub WizardNext_AfterTheImport_StopsOnTheConstructionsPageUntilItsDatabaseIsLocated()
        Dim dir = NewDir()
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "pages.tplp2021"))
        Click(Wizard(f), "btnSourceTBD_Click", SourceTbd(dir))
        frmMain.myProject.Building.TCDPath = Path.Combine(dir, "gone.tcd")
        Dim messages As New List(Of String)
        For page = 1 To 6
            Drive(f.UKBRWizard, "PerformNext", {}, messages:=messages)
        Next
        Assert.Equal("WizardPageBase6", f.UKBRWizard.Pages(f.UKBRWizard.PageIndex).Name)
        Assert.Contains(messages, Function(m) m.Contains("Specified NCM Constructions database could not be found"))
        Dim tcd = Path.Combine(dir, "NCMConstructions_v6.1e (Part L 2021).tcd")
        IO.File.WriteAllText(tcd, "")
        Click(Wizard(f), "btnConOpenDlg_Click", tcd)
        messages.Clear()
        Drive(f.UKBRWizard, "PerformNext", {}, messages:=messages)
        Assert.Empty(messages)
        Assert.Equal(tcd, frmMain.myProject.Building.TCDPath)
        Assert.Equal("WizardPageBase11", f.UKBRWizard.Pages(f.UKBRWizard.PageIndex).Name)
        frmMain.myProject.CloseProject()
    End Sub

    <Fact>
    Public Sub LightingPage_OpensOnTheHeatGainFilterWithItsZoneListed()
        Dim dir = NewDir()
        Dim src = SourceTbd(dir)
        Dim doc As New TBD.TBDDocument
        doc.open(src)
        Dim grp = doc.Building.GetZoneGroup(0)
        grp.type = TBD.ZoneGroupType.HeatGain
        grp.InsertZone(doc.Building.GetZone(0))
        doc.save() : doc.close()
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "light.tplp2021"))
        Click(Wizard(f), "btnSourceTBD_Click", src)
        Dim tcd = Path.Combine(dir, "NCMConstructions_v6.1e (Part L 2021).tcd")
        IO.File.WriteAllText(tcd, "")
        frmMain.myProject.Building.TCDPath = tcd
        ' the lighting page chosen from the page list, the pages before it validated on the way
        Dim target = Enumerable.Range(0, f.UKBRWizard.Pages.Count).First(Function(i) f.UKBRWizard.Pages(i).Name = "WizardPageBase7")
        f.lstPages.SelectedIndex = target
        Assert.Equal("WizardPageBase7", f.UKBRWizard.Pages(f.UKBRWizard.PageIndex).Name)
        Dim wiz = Wizard(f)
        Dim filter = CType(wiz.GetType().GetField("_cmbZGTFilter", Flags).GetValue(wiz), ToolStripComboBox)
        Assert.Equal(CInt(TBD.ZoneGroupType.HeatGain), CInt(CallByName(filter.SelectedItem, "EnumValue", CallType.Get)))
        Dim tree = CType(wiz.GetType().GetField("_tvaLighting", Flags).GetValue(wiz), EDSL.Controls.Tree.TreeViewAdv)
        tree.ExpandAll()
        Assert.Contains(tree.AllNodes, Function(n) CStr(CallByName(n.Tag, "Text", CallType.Get)) = "WC 1")
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>The EPC form loaded for a project whose NOS level is Level 4 shows that level and keeps it.</summary>
    <Fact>
    Public Sub EpcForm_OnAProjectOfNosLevel4_KeepsThatLevel()
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(NewDir(), "epc.tplp2021"))
        frmMain.myProject.EPCData.bw.NOS_LEVEL = UKBRData2021.epcNOSLevel.Level4
        CType(Wizard(f), frmTBDWizard).InitializeEPCForm()
        Assert.Equal(UKBRData2021.epcNOSLevel.Level4, frmMain.myProject.EPCData.bw.NOS_LEVEL)
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>The infiltration panel on two zones of different air permeability: Refresh reloads them and leaves
    ''' nothing marked as changed.</summary>
    <Fact>
    Public Sub InfiltrationPanel_RefreshOnZonesOfDifferentAirPermeability_IsNoChange()
        Dim dir = NewDir()
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "inf.tplp2021"))
        Click(Wizard(f), "btnSourceTBD_Click", SourceTbd(dir))
        Dim zones As New ObjectModel.Collection(Of UKBRData2021.Zone) From {
            New UKBRData2021.Zone With {.AirPermeability = 5}, New UKBRData2021.Zone With {.AirPermeability = 10}}
        Dim panel As New pnlInfEdit(CType(Wizard(f), frmTBDWizard))
        Dim ss = frmMain.myProject.Building.SourceSets(0)
        If ss.CIBSEBuildingType <> UKBRData2021.CIBSEBuildingUseType.CIBSE_Office Then ss.CIBSEBuildingType = UKBRData2021.CIBSEBuildingUseType.CIBSE_Office
        panel.SetSelection(ss, zones)
        Drive(panel, "btnRefresh_Click", {Nothing, EventArgs.Empty})
        Assert.False(panel.Changed)
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>The U-value list marks a weighted U-value over its limit red, also where the value has more digits
    ''' before the point than the limit (12 against 3).</summary>
    <Fact>
    Public Sub UValueList_AWeightedUValueOfTwelveAgainstALimitOfThree_IsMarkedRed()
        Dim wiz = CType(Wizard(MainForm()), frmTBDWizard)
        Dim u As New UKBRData2021.HelperClasses.WeightedUValueObj With {.WeightedUValue = 12, .MaxUValue = 12}
        wiz.AddUValueItem(u, "High usage entrance doors", "3", "3", 3, 3)
        Dim list = Field(Of ListView)(wiz, "_lvwUValues")
        Assert.Equal(Drawing.Color.Red, list.Items(list.Items.Count - 1).SubItems(2).ForeColor)
        list.Items.Clear()
    End Sub

    ''' <summary>The lighting page's Excel buttons, all zones shown: the export (no desktop opener here, so saved as a
    ''' copy where the user says) imports back into the zone's lighting.</summary>
    <Fact>
    Public Sub LightingExcel_ExportedFromTheLightingPage_ImportsBackIntoItsZone()
        Dim dir = NewDir()
        Dim src = SourceTbd(dir)
        Dim doc As New TBD.TBDDocument
        doc.open(src)
        Dim wall = doc.Building.GetZone(0).AddSurface() ' the zone's one wall: a daylight factor of 0
        wall.area = 10
        wall.buildingElement = doc.Building.GetBuildingElement(0)
        doc.save() : doc.close()
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "xlsx.tplp2021"))
        Click(Wizard(f), "btnSourceTBD_Click", src)
        Dim tcd = Path.Combine(dir, "NCMConstructions_v6.1e (Part L 2021).tcd")
        IO.File.WriteAllText(tcd, "")
        frmMain.myProject.Building.TCDPath = tcd
        f.lstPages.SelectedIndex = Enumerable.Range(0, f.UKBRWizard.Pages.Count).First(Function(i) f.UKBRWizard.Pages(i).Name = "WizardPageBase7")
        Dim filter = CType(Wizard(f).GetType().GetField("_cmbZGTFilter", Flags).GetValue(Wizard(f)), ToolStripComboBox)
        filter.SelectedItem = filter.Items.Cast(Of Object)().First(Function(i) CInt(CallByName(i, "EnumValue", CallType.Get)) = -1)
        Dim lights = frmMain.myProject.Building.SourceSets(0).Zones(0).CurrentLights
        lights.MaintenanceFactor = 0.7
        Dim xlsx = Path.Combine(dir, "lighting.xlsx")
        Dim messages As New List(Of String)
        Click(Wizard(f), "tsButtonLightingExcelOutput_Click", xlsx, messages)
        Assert.True(IO.File.Exists(xlsx), String.Join("|", messages))
        lights.MaintenanceFactor = 0.9
        messages.Clear()
        Click(Wizard(f), "tsButtonLightingExcelInput_Click", xlsx, messages)
        Assert.Equal(0.7, lights.MaintenanceFactor, 6)
        Assert.DoesNotContain(messages, Function(m) m.StartsWith("Error"))
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>A 2013 project (this program's save with the 2013 TPDx class names) whose source TBD holds a v5.2.7
    ''' condition, opened: its .tplp2021 opens, and the source update it offers (accepted) takes the
    ''' 6.1.b condition from the user's NCM conditions database and the weather year the user picks from a weather
    ''' database (the stand-ins' files; their paths where the update dialog's Browse keeps them).</summary>
    <Fact>
    Public Sub Open_ATplp2013_UpgradesItAndItsSourceTbd()
        Dim dir = NewDir()
        Dim src = SourceTbd(dir)
        Dim f = MainForm()
        Dim current = Path.Combine(dir, "saved.tplp2021")
        Click(f, "NewToolStripMenuItem_Click", current)
        Click(Wizard(f), "btnSourceTBD_Click", src)
        frmMain.myProject.Description = "Old school"
        Click(f, "SaveToolStripMenuItem_Click")
        frmMain.myProject.CloseProject()
        Dim xml As String
        Using zip = Ionic.Zip.ZipFile.Read(current), ms As New MemoryStream()
            zip("database").Extract(ms)
            xml = Text.Encoding.UTF8.GetString(ms.ToArray())
        End Using
        Dim old = Path.Combine(dir, "old.tplp2013")
        Using zip As New Ionic.Zip.ZipFile()
            zip.AddEntry("database", xml.Replace("__TYPE__=""TPDx2021.", "__TYPE__=""TPDx."))
            zip.Save(old)
        End Using
        Dim doc As New TBD.TBDDocument
        doc.open(src)
        doc.Building.GetIC(0).name = "Toilets_v5.2.7"
        doc.save()
        Dim tic = Path.Combine(dir, "ncm.tic")
        Dim newIc = doc.Building.AddIC(doc.Building.GetIC(0))
        newIc.name = "Toilets_v6.1.b"
        Using fs = IO.File.Create(tic)
            Call New Runtime.Serialization.DataContractSerializer(GetType(List(Of TBD.InternalCondition))).WriteObject(fs, New List(Of TBD.InternalCondition) From {newIc})
        End Using
        doc.close()
        Dim galdavia = Path.Combine(dir, "try.galdavia")
        Dim weather As New GALDAVIA.Document
        weather.create(galdavia)
        weather.weatherRoot.AddWeatherYear().name = "London 2016 TRY"
        weather.save()
        Application.UserAppDataRegistry.SetValue("NCMTICDatabase2021", tic)
        Application.UserAppDataRegistry.SetValue("CIBSE2016TRYDatabase", galdavia)

        ' OK on the update dialog and on every message; the weather database loaded as its Browse does, its year picked
        Dim messages As New List(Of String)
        Dim timer As New Timer With {.Interval = 150}
        AddHandler timer.Tick,
            Sub()
                For Each w In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot f AndAlso x.Visible).ToList()
                    messages.Add(w.Name & ": " & MessageText(w))
                    If w.Name = "frmSelectWeather" Then
                        w.GetType().GetMethod("LoadGALDAVIAData", Flags).Invoke(w, {galdavia})
                        Dim tree = CType(w.Controls.Find("tvWeather", True)(0), EDSL.Controls.Tree.TreeViewAdv)
                        tree.ExpandAll()
                        tree.SelectedNode = tree.AllNodes.Last()
                    End If
                    Try
                        AllControls(w).OfType(Of Button)().First(Function(b) b.Name = "btnContinue" OrElse b.Text = "OK").PerformClick()
                    Catch ex As Exception
                        messages.Add(ex.Message)
                        w.Close()
                    End Try
                Next
            End Sub
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        timer.Start()
        f.OpenProject(old)
        Dim t = Date.Now
        While Date.Now < t.AddSeconds(10)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        timer.Stop()

        Assert.Equal(3, messages.Count)
        Assert.StartsWith("frmEvolveTBDDlg", messages(0))
        Assert.Contains("Failed to update the weather year", messages(1))
        Assert.StartsWith("frmSelectWeather", messages(2))
        Assert.Equal(Path.Combine(dir, "old.tplp2021"), frmMain.myProject.ProjectFile.FilePath)
        Assert.Equal("Old school", frmMain.myProject.Description)
        Assert.Equal("WC 1", Assert.Single(frmMain.myProject.Building.SourceSets(0).Zones).Name)
        doc.openReadOnly(src)
        Assert.Equal("Toilets_v6.1.b", doc.Building.GetZone(0).GetIC(0).name)
        Assert.Equal("London 2016 TRY", doc.Building.GetWeatherYear().name)
        doc.close()
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>The weather dialog's Browse, its file dialog cancelled: nothing is loaded (the remembered database was);
    ''' a database chosen: its folder is shown, the tree's model changed on the form's thread (it was changed on the
    ''' loading thread).</summary>
    <Fact>
    Public Sub SelectWeather_BrowseCancelled_LoadsNothing_AndAChosenDatabaseFillsTheTreeOnTheFormsThread()
        Dim galdavia = Path.Combine(NewDir(), "try.galdavia")
        Dim weather As New GALDAVIA.Document
        weather.create(galdavia)
        weather.save()
        Application.UserAppDataRegistry.SetValue("CIBSE2016TRYDatabase", galdavia)
        Using w As New frmSelectWeather(Nothing, galdavia)
            Dim shown = w.Handle
            Drive(w, "btnGALDAVIABrowse_Click", {Nothing, EventArgs.Empty})
            Threading.Thread.Sleep(500)
            Application.DoEvents()
            Assert.Empty(Field(Of EDSL.Controls.Tree.TreeModel)(w, "_leftModel").Nodes)
            Dim tree = CType(w.Controls.Find("tvWeather", True)(0), EDSL.Controls.Tree.TreeViewAdv)
            Dim fromOtherThread As Boolean? = Nothing
            AddHandler Field(Of EDSL.Controls.Tree.TreeModel)(w, "_leftModel").NodesInserted, Sub() fromOtherThread = w.InvokeRequired
            Drive(w, "btnGALDAVIABrowse_Click", {Nothing, EventArgs.Empty}, galdavia)
            Dim t = Date.Now
            While Not w.btnGALDAVIABrowse.Enabled AndAlso Date.Now < t.AddSeconds(10)
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Assert.False(fromOtherThread)
            Assert.Single(tree.AllNodes)
        End Using
    End Sub

    ''' <summary>A failed conversion (of a converted project, or of a .tplp2013 that is no zip) says so and puts the window
    ''' back as at the start: File/Save off and no wizard (their handlers read the project left closed and the program
    ''' died); File/New then works.</summary>
    <Fact>
    Public Sub Open_AnAlreadyConvertedTplp2013_WithAProjectOpen_SaysSoAndLeavesTheWindowAsAtTheStart()
        Dim dir = NewDir()
        Dim f = MainForm()
        ' shown, as the program is (its Load takes the test host's arguments for files and says it can't open them)
        Drive(f, "SetVisibleCore", {True})
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "current.tplp2021"))
        IO.File.Copy(Path.Combine(dir, "current.tplp2021"), Path.Combine(dir, "old.tplp2021"))
        IO.File.Copy(Path.Combine(dir, "current.tplp2021"), Path.Combine(dir, "old.tplp2013"))
        Dim messages As New List(Of String)
        Drive(f, "OpenProject", {Path.Combine(dir, "old.tplp2013")}, messages:=messages)
        Assert.Contains(messages, Function(m) m.Contains("Has already been converted for use in the UKBR2021 studio."))
        Assert.Null(frmMain.myProject)
        Assert.False(f.SaveToolStripMenuItem.Enabled)
        Assert.False(f.Contains(f.UKBRWizard))
        ' a .tplp2013 that is no zip: its message, and no project for the evolution step to read (the program died)
        IO.File.WriteAllText(Path.Combine(dir, "x.tplp2013"), "not a project")
        messages.Clear()
        Drive(f, "OpenProject", {Path.Combine(dir, "x.tplp2013")}, messages:=messages)
        Assert.Contains(messages, Function(m) m.Contains("Cannot read that as a ZipFile"))
        Assert.Null(frmMain.myProject)
        Assert.False(f.SaveToolStripMenuItem.Enabled)
        Assert.False(f.Contains(f.UKBRWizard))
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "again.tplp2021"))
        f.Hide()
        Assert.Equal(Path.Combine(dir, "again.tplp2021"), frmMain.myProject.ProjectFile.FilePath)
        Assert.True(f.Contains(f.UKBRWizard))
        frmMain.myProject.CloseProject()
    End Sub

    ''' <summary>File/Exit on a new project (the wizard's first-page boxes empty), No to saving: the main window closes.</summary>
    <Fact>
    Public Sub Exit_OnANewProject_ClosesTheMainWindow()
        Dim f = MainForm()
        Drive(f, "SetVisibleCore", {True})
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(NewDir(), "exit.tplp2021"))
        Dim timer As New Timer With {.Interval = 150}
        AddHandler timer.Tick, Sub() AllControls(Application.OpenForms.Cast(Of Form)().Last()).OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "No")?.PerformClick()
        timer.Start()
        f.ExitToolStripMenuItem.PerformClick()
        timer.Stop()
        Assert.True(f.IsDisposed)
    End Sub

End Class
