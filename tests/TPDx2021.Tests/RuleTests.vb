' Tests for the rules the wizard jobs depend on: renaming 2013 class names, exporting an old
' library fuel source, the checks in EvolveFile, the add-plantroom import's handling of a missing
' building file, and the chiller editor's refusals. Each test builds its own input, mostly in a
' new directory, and checks files, counts or shown messages after the call.
Imports TPDx2021

''' <summary>The rules the jobs rest on: upgrading 2013 files (a 2013 library fuel source is copied into the document once), and the add-plantroom import's refusal of a missing building.</summary>
Public Class RuleTests

    <Fact>
    Public Sub RenameClasses_MovesTypesToTpdx2021AndOldClassesToTheirV1Names()
        ' One run covers both renamings and the exception: a typed System line, an untyped
        ' FuelSource block, and an HourlyValues line that still names the old FuelSource type.
        Dim content = String.Join(vbCrLf, {
            "<Systems>",
            "<System __TYPE__=""TPDx.sysExtractOnly"" Name=""E"" />",
            "</Systems>",
            "<FuelSources>",
            "<FuelSource Name=""Gas"" />",
            "</FuelSources>",
            "<HourlyValues __TYPE__=""TPDx.FuelSource"" />"})
        Dim output As New MemoryStream()
        Dim writer As New StreamWriter(output)
        Evolution.RenameClasses(New MemoryStream(Text.Encoding.UTF8.GetBytes(content)), writer)
        ' Splitting on both CRLF and LF keeps the line indexes right whichever ending the writer
        ' uses.
        Dim lines = Text.Encoding.UTF8.GetString(output.ToArray()).Split({vbCrLf, vbLf}, StringSplitOptions.None)
        Assert.Equal("<System __TYPE__=""TPDx2021.sysExtractOnly_v1"" Name=""E"" />", lines(1))
        Assert.Equal({"<FuelSource_v1s>", "<FuelSource_v1 Name=""Gas"" />", "</FuelSource_v1s>"}, lines.Skip(3).Take(3))
        ' hourly value lines are copied as they are
        Assert.Equal("<HourlyValues __TYPE__=""TPDx.FuelSource"" />", lines(6))
    End Sub

    <Fact>
    Public Sub FuelSourceV1_CustomSourceExportedTwice_IsCopiedIntoTheEnergyCentreOnce()
        Dim doc = MakeTpd(NewDir())
        ' The source wraps a fuel source already added, so the count starts at one; a count of two
        ' after two exports shows it was copied only once.
        Dim src As New FuelSource_v1(doc.EnergyCentre.AddFuelSource(), True)
        src.Export(doc.EnergyCentre)
        src.Export(doc.EnergyCentre)
        Assert.Equal(2, doc.EnergyCentre.GetFuelSourceCount())
    End Sub

    <Fact>
    Public Sub EvolveFile_LeavesOtherFilesAndRefusesTpdxAndAnEarlierConversion()
        Dim dir = NewDir()
        ' A path that already ends in tpdx2021 comes back unchanged, even though no such file
        ' exists.
        Assert.Equal("a.tpdx2021", Evolution.EvolveFile("a.tpdx2021"))
        Assert.Contains("cannot be used", Assert.ThrowsAny(Of Exception)(Function() Evolution.EvolveFile(Path.Combine(dir, "a.TPDX"))).Message)
        Dim oldPath = MakeTpdx2013(dir)
        File.WriteAllText(Path.Combine(dir, "old.tpdx2021"), "earlier")
        ' A tpdx2021 file with the 2013 file's base name counts as an earlier conversion, and the
        ' next check shows it is not overwritten.
        Assert.Contains("already been converted", Assert.ThrowsAny(Of Exception)(Function() Evolution.EvolveFile(oldPath)).Message)
        Assert.Equal("earlier", File.ReadAllText(Path.Combine(dir, "old.tpdx2021")))
    End Sub

    <Fact>
    Public Sub AddPlantroom_MissingBuildingFileKeepsTheUserOnTheProjectTypePage()
        Dim dir = NewDir()
        Dim doc = MakeTpd(dir)
        doc.EnergyCentre.AddTSDData(Path.Combine(dir, "b.tsd"), Path.Combine(dir, "gone.tbd"))
        ' A value of -1 shows that the second step never ran.
        Dim page = -1
        Dim messages = RunWizard(doc, doc.FilePath,
            Function(h)
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h)
                Field(Of RadioButton)(h, "_radCurrent").Checked = True
                Wizard(h).PerformNext()
                page = Wizard(h).PageIndex
                Return True
            End Function)
        ' Index 1 is the project-type page, so Next did not move on because the building path in
        ' the TSD data is missing.
        Assert.Equal(1, page)
        Assert.Contains("File not found: " & Path.Combine(dir, "gone.tbd"), Assert.Single(messages))
    End Sub

    <Fact>
    Public Sub ChillerEditor_RefusesToCloseOnAnEmptyOrDuplicatedProfile()
        Dim points As New List(Of COPPoint) From {New COPPoint(100, 3)}
        Dim stayedOpen As New List(Of Boolean)
        Dim messages = RunModal(New frmChillerEditor(points),
            Sub(f)
                Click(f, "btnClear")
                Click(f, "btnOK")
                stayedOpen.Add(f.Visible)
                Click(f, "btnAdd")
                Click(f, "btnAdd")
                Click(f, "btnOK")
                stayedOpen.Add(f.Visible)
                points(0).X = 40
                Click(f, "btnOK")
            End Sub)
        Assert.Equal({True, True}, stayedOpen)
        ' One message for each refused OK: the empty profile, then the duplicated one.
        Assert.Equal(2, messages.Count)
        ' The editor works on the list it was given, so moving the first point to 40 makes the
        ' points distinct and lets the last OK close.
        Assert.Equal({40.0, 100.0}, points.Select(Function(p) p.X))
    End Sub
End Class
