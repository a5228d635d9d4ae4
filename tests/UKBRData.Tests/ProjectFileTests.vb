Imports UKBRData

Public Class ProjectFileTests
    Private Shared Function TempPath(name As String) As String
        Dim d = Path.Combine(Path.GetTempPath(), "ukbrdata_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return Path.Combine(d, name)
    End Function

    ''' <summary>New project as 004's New command makes it, saved, closed and opened again.</summary>
    <Fact>
    Public Sub NewSaveOpen_KeepsTheProjectData()
        Dim file = TempPath("a.tplp")
        Dim p As New Project
        p.myProject = p
        p.SetFullProjectPath(file)
        p.NewProject(file)
        p.Description = "Office block"
        p.SaveProject(True)
        p.CloseProject()
        Assert.True(IO.File.Exists(file))

        Dim q As New Project
        q.myProject = q
        q.SetFullProjectPath(file)
        Dim opened = q.OpenProject(file)
        Assert.NotNull(opened)
        Assert.Equal("Office block", opened.Description)
        Assert.False(opened.DoReImport)
        opened.CloseProject()
    End Sub
End Class
