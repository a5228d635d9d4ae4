''' <summary>The zero-thickness re-export: a copy of the 3D model is exported again with element widths 0 into a copy of the TBD, and the .idf takes its zones and surfaces.</summary>
Public Class ZeroThicknessTests

    <Fact>
    Public Sub ReExportTakesTheZonesOfTheZeroWidthCopyAndRemovesTheCopies()
        Dim dir = NewFolder()
        Dim t3dPath = Path.Combine(dir, "model.t3d")
        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim imp As New clsProjectManager(True, True) With {.Options = ImportOptions()}
        imp.Import(WriteIdf(dir), tbdPath, t3dPath, Nothing)
        ' the zone renamed in the TBD only: the 3D model still calls it ZoneA
        Dim doc As New TBD.TBDDocument
        doc.open(tbdPath)
        doc.Building.GetZone(0).name = "Renamed"
        doc.save() : doc.close()
        Dim t3dBefore = File.ReadAllText(t3dPath)

        Dim export = Function(z As Boolean)
                         Dim outIdf = Path.Combine(dir, $"out{z}.idf")
                         Dim pm As New clsProjectManager(False, True) With {.Options = New clsOptions With {.Automation = True, .ReExportZeroThicknessBE = z}}
                         pm.Export(tbdPath, outIdf)
                         Return File.ReadAllText(outIdf)
                     End Function
        Dim plain = export(False)
        Dim zero = export(True)
        Assert.Contains("Renamed,", plain)
        Assert.DoesNotContain("Renamed", zero)
        Assert.Contains("Zone," & vbCrLf & "ZoneA,", zero)
        Assert.Equal(plain.Split({"BuildingSurface:Detailed,"}, StringSplitOptions.None).Length, zero.Split({"BuildingSurface:Detailed,"}, StringSplitOptions.None).Length)
        Assert.Contains("Wall,", zero.Substring(zero.IndexOf("BuildingSurface:Detailed,")))
        Assert.Equal({"model.t3d"}, Directory.GetFiles(dir, "*.t3d").Select(AddressOf Path.GetFileName).ToArray())
        Assert.Equal({"model.tbd"}, Directory.GetFiles(dir, "*.tbd").Select(AddressOf Path.GetFileName).ToArray())
        Assert.Equal(t3dBefore, File.ReadAllText(t3dPath))
    End Sub
End Class
