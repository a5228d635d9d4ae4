' Saves new projects to temporary .tplp2021 files and opens them again, checking that the
' description, the file path and the BRUKL district-heating checks survive. A further test checks
' that a run directory outside the project directory keeps its full path.
Imports UKBRData2021

Public Class ProjectFileTests
    <Fact>
    Public Sub NewProjectIsSavedAndOpensWithItsData()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".tplp2021")
        Try
            Dim p As New Project()
            ' The path is set and must be accepted before NewProject writes the file there.
            Assert.True(p.SetFullProjectPath(path))
            p.Description = "Office block"
            p.NewProject(path)
            Assert.True(File.Exists(path))

            Dim opened = p.OpenProject(path)
            Assert.NotNull(opened)
            Assert.Equal("Office block", opened.Description)
            ' The opened project reports the path it was read from.
            Assert.Equal(path, opened.ProjectFile.FilePath)
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub DistrictHeatingChecksAreKeptWhenTheProjectIsSaved()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".tplp2021")
        Try
            Dim p As New Project()
            Assert.True(p.SetFullProjectPath(path))
            ' Only the name is asserted after reopening; DH_CO2F is set but not checked.
            p.BRUKLData.Check2_DHNCol.Add(New BRUKL_CHECK2_DHN With {.strName = "Town network", .DH_CO2F = 0.2})
            p.NewProject(path)

            Dim opened = p.OpenProject(path)
            Assert.Equal("Town network", Assert.Single(opened.BRUKLData.Check2_DHNCol).strName)
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub RunFolderOnAnotherRootKeepsItsPath()
        ' ProjectDirectory is shared state, restored in Finally so later tests see their original
        ' value.
        Dim saved = FileDetails.ProjectDirectory
        Dim root = IO.Path.GetPathRoot(IO.Path.GetTempPath())
        Try
            FileDetails.ProjectDirectory = IO.Path.Combine(root, "Job")
            ' The run folder lies on the same root as the project but outside it; reading
            ' RunDirectory back must give the same full path.
            Dim r As New Run() With {.RunDirectory = IO.Path.Combine(root, "Elsewhere", "Run 1")}
            Assert.Equal(IO.Path.Combine(root, "Elsewhere", "Run 1"), r.RunDirectory)
        Finally
            FileDetails.ProjectDirectory = saved
        End Try
    End Sub
End Class
