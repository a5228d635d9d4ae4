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
        Dim tbdFile = Path.Combine(dir, "source.tbd")
        Dim doc As New TBD.TBDDocument
        doc.create(tbdFile)
        Dim b = doc.Building
        b.GUID = Guid.NewGuid().ToString("B")
        b.path3DFile = Path.Combine(dir, "source.t3d")
        IO.File.WriteAllText(b.path3DFile, "")
        b.AddBuildingElement().AssignConstruction(b.AddConstruction(Nothing))
        b.AddZoneGroup().name = "All"
        Dim ic = b.AddIC(Nothing)
        ic.name = "Toilets_v6.1"
        ic.GetInternalGain().activityID = 1002
        For d = 1 To 3 : ic.SetDayType(b.GetCalendar().dayTypes(d), True) : Next
        Dim z = b.AddZone()
        z.name = "WC 1"
        z.output = CInt(True)
        z.floorArea = 10
        z.volume = 30
        z.AssignIC(ic, True)
        b.AddWeatherYear().name = "London TRY"
        Assert.True(doc.save())

        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "import.tplp2021"))
        Dim wizard = f.GetType().GetField("UKBRWizField", Flags).GetValue(f)
        Dim messages As New List(Of String)
        Click(CType(wizard, Form), "btnSourceTBD_Click", tbdFile, messages)
        Assert.Empty(messages)
        Dim ss = Assert.Single(frmMain.myProject.Building.SourceSets)
        Assert.Equal(tbdFile, ss.SourceTBD.FilePath)
        Assert.Equal("WC 1", Assert.Single(ss.Zones).Name)
        frmMain.myProject.CloseProject()
    End Sub

End Class
