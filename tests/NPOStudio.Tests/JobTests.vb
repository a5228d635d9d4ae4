Imports NPOData

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The jobs of NPOStudio run through its own forms on projects made with NPOData's API.</summary>
Public Class JobTests

    Private Shared Function NewDir() As String
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "npostudio-" & Guid.NewGuid().ToString("N"))).FullName
        FileDetails.ProjectDirectory = dir
        Return dir
    End Function

    ''' <summary>A project saved at path, made as frmMain's New does, holding a proposed TBD entry.</summary>
    Private Shared Function SavedProject(dir As String) As String
        Dim file = Path.Combine(dir, "job.npo")
        Dim p As New Project()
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
            GetType(NPOStudio.frmMain).GetMethod("OpenProject", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {file})
            Assert.Equal(1, f.myProject.ProposedFiles.Count)
            Assert.Equal("proposed.tbd", f.myProject.ProposedFiles(0).FileName)
            Assert.True(f.SaveToolStripMenuItem.Enabled)
            f.myProject.CloseProject()
        End Using
    End Sub

    <Fact>
    Public Sub ZonesEdit_CombosSelectTheZonesStoredValues()
        Dim z As New Zone With {.SpaceType = SpaceType.Semiheated, .ZoneCategory = ZoneCategory.NonResidential, .BuildingAreaType = BuildingAreaType.RetailStripMall}
        Using p As New NPOStudio.pnlZonesEdit(Nothing)
            p.SetSelection(New ObjectModel.Collection(Of Zone) From {z})
            Assert.Equal(Zone.SpaceTypeToString(SpaceType.Semiheated), p.cmbSpaceType.Text)
            Assert.Equal(Zone.ZoneCategoryToString(ZoneCategory.NonResidential), p.cmbZoneCategory.Text)
            Assert.Equal(Zone.BuildingAreaTypeToString(BuildingAreaType.RetailStripMall), p.cmbBuildingAreaType.Text)
        End Using
    End Sub

End Class
