''' <summary>Each job once, through the program's own project manager as its panels join it.</summary>
Public Class JobTests

    <Fact>
    Public Sub ImportIdfWritesTbdWithZonesConstructionsAndConditions()
        Dim dir = NewFolder()
        Dim idf = WriteIdf(dir)
        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim pm As New clsProjectManager(False, True) With {.Options = ImportOptions()}
        pm.Import(idf, tbdPath, Path.Combine(dir, "model.t3d"), Nothing)

        Dim doc = OpenTbd(tbdPath)
        Dim b = doc.Building
        Dim zs = Zones(b)
        Assert.Equal({"ZoneA", "ZoneB"}, zs.Select(Function(z) z.name).ToArray())
        Assert.Equal(9.0F, zs(0).floorArea, 2)
        Assert.NotNull(b.GetConstructionByName("Wall"))
        Assert.Equal(51.5F, b.latitude)
        Assert.NotNull(zs(0).GetIC(0))
    End Sub
End Class
