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

    <Fact>
    Public Sub Open_ATplp2013_UpgradesItToATplp2021WithItsSource()
        Dim dir = NewDir()
        Dim src = SourceTbd(dir)
        Dim f = MainForm()
        Dim current = Path.Combine(dir, "saved.tplp2021")
        Click(f, "NewToolStripMenuItem_Click", current)
        Click(Wizard(f), "btnSourceTBD_Click", src)
        frmMain.myProject.Description = "Old school"
        Click(f, "SaveToolStripMenuItem_Click")
        frmMain.myProject.CloseProject()
        ' the 2013 file: the same project under the 2013 TPDx class names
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
        Dim messages As New List(Of String)
        Click(f, "OpenToolStripMenuItem_Click", old, messages)
        ' its source TBD's old conditions and weather: the update is offered (here declined)
        Assert.Equal("Update TBD Internal Conditions & Weather", Assert.Single(messages).Split(":"c)(0))
        Assert.Equal(Path.Combine(dir, "old.tplp2021"), frmMain.myProject.ProjectFile.FilePath)
        Assert.Equal("Old school", frmMain.myProject.Description)
        Assert.Equal("WC 1", Assert.Single(frmMain.myProject.Building.SourceSets(0).Zones).Name)
        frmMain.myProject.CloseProject()
    End Sub

End Class
