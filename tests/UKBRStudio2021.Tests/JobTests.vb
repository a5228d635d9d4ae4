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

End Class
