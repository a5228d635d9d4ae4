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
            Dim text = String.Join("|", sheet.CellsUsed().Select(Function(c) c.GetFormattedString()))
            Assert.Contains("Flat 1", sheet.Name & text)
            Assert.Contains("Ground", text)
            Assert.Contains("12", text)
        End Using
    End Sub

End Class
