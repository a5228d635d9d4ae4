Imports ClosedXML.Excel

Public Class SAPGeomJobTests

    <Fact>
    Public Sub RunHidden_WritesDwellingWorkbook()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "sapgeom-" & Guid.NewGuid().ToString("N"))).FullName
        Dim path = MakeBox(dir)
        Dim doc As New TBD.TBDDocument()
        doc.open(path)
        Dim app As New SAPGeom.SAPGeomApp()
        app.SetPointer(doc)
        Assert.True(app.RunHidden(path))

        Using book As New XLWorkbook(IO.Path.Combine(dir, "box.xlsx"))
            Dim sheet = book.Worksheets.First()
            Assert.Equal("Flat 1", sheet.Name)
            ' storey: floor area 12, volume 30
            Assert.Equal("Ground", sheet.Cell("B7").GetString())
            Assert.Equal(12.0, sheet.Cell("C7").GetDouble())
            Assert.Equal(30.0, sheet.Cell("E7").GetDouble())
            ' the four walls: 35 m2 gross with the 1 m2 window as opening
            Assert.Equal(35.0, sheet.Cell("D20").GetDouble())
            Assert.Equal(1.0, sheet.Cell("E20").GetDouble())
            ' bridges: the window's lintel, sill and jambs, then the wall/floor junctions
            Dim lengths = Enumerable.Range(31, 20).Select(Function(r) sheet.Cell(r, 6).GetString()).ToList()
            Assert.Equal({"1", "1", "1", "1", "3", "3", "4", "4"}, lengths.Take(8))
        End Using
    End Sub

End Class
