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

    ''' <summary>The project dump prints a list's null item as &lt;null&gt; and goes on.</summary>
    <Fact>
    Public Sub PrintAll_ListWithANullItem_PrintsIt()
        Dim p = NewProject(TempDir())
        p.Building.TPDxSource = New TPDx.Model
        p.Building.TPDxSource.TSDs.Add(Nothing)
        Assert.Contains("0 = <null>", p.PrintAll(p))
    End Sub
End Class

Public Class ProjectExportTests
    ''' <summary>004's export: Project.Export writes "&lt;file&gt;2013", a zip whose "database" entry is the project as
    ''' XML (version 5), with the imported source set and no runs.</summary>
    <Fact>
    Public Sub Export_WritesTheZippedXmlCopy()
        Dim dir As String = Nothing
        Dim p = ImportedProjectWithRun(dir)
        p.Description = "Office block"
        p.SaveProject(True)
        Dim file = p.ProjectFile.FilePath
        Dim msgs = Answering(Sub() p.Export(file))
        NoMessages(msgs)
        Dim xml As System.Xml.Linq.XDocument
        Using zip = Ionic.Zip.ZipFile.Read(file & "2013")
            Using s = zip("database").OpenReader()
                xml = System.Xml.Linq.XDocument.Load(s)
            End Using
        End Using
        Assert.Equal("UKBrData", xml.Root.Name.LocalName)
        Assert.Equal("5", xml.Root.Element("Version").Value)
        Dim text = xml.ToString()
        Assert.Contains("Office block", text)
        Assert.Contains("Office 1", text)
        Assert.DoesNotContain("run1", text)
    End Sub
End Class

Public Class ProjectPathTests
    ''' <summary>File paths are kept relative to the project's folder, so a project moved with its files finds
    ''' them in the new place.</summary>
    <Fact>
    Public Sub MovedProject_FindsItsSourceTbdBesideIt()
        Dim dir As String = Nothing
        Dim p = ImportedProjectWithRun(dir)
        p.SaveProject(True)
        p.CloseProject()
        Dim moved = Path.Combine(TempDir(), "moved")
        Directory.Move(dir, moved)

        Dim q As New Project
        q.myProject = q
        q.SetFullProjectPath(Path.Combine(moved, "a.tplp"))
        Dim opened = q.OpenProject(Path.Combine(moved, "a.tplp"))
        Assert.Equal(Path.Combine(moved, "source.tbd"), opened.Building.SourceSets(0).SourceTBD.FilePath)
        Assert.True(File.Exists(opened.Building.SourceSets(0).SourceTBD.FilePath))
        Assert.Equal(Path.Combine(moved, "runs", "run1"), opened.CurrentRun.RunDirectory)
        opened.CloseProject()
    End Sub

    ''' <summary>A source TBD kept in a sibling folder whose name begins with the project folder's name
    ''' ("x" and "x_tbd") is found again at its own path.</summary>
    <Fact>
    Public Sub SourceTbdInASiblingFolder_KeepsItsPath()
        Dim dir = TempDir()
        Dim p = NewProject(dir)
        Dim src = NewSourceTbd(Directory.CreateDirectory(dir & "_tbd").FullName)
        Assert.True(p.Building.LoadSourceSet(src, False, Worker()))
        Assert.Equal(src, p.Building.SourceSets(0).SourceTBD.FilePath)
        p.CloseProject()
    End Sub
    <Fact>
    Public Sub HeatingHoursTableHoldsARowForEveryKnownActivity()
        Dim p As New Project
        For id = 1000 To 1316
            If p.ActivityLookupv4_1d(id) Is Nothing Then Continue For
            Assert.True(p.Sys_Heat_T_HoursLookupv4_1d(id) IsNot Nothing, CStr(id))
        Next
    End Sub
End Class
