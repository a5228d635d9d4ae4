' Writes a small construction database with a Notional folder of two constructions. TCDWrapper
' must return the requested names as a dictionary, with Nothing for any name it lacks, and Nothing
' overall when no name matches. TBDHelpers.GenerateNewBE must copy a construction's layers into a
' new building element.
Imports UKBRData2021

Public Class TCDConstructionTests
    Private Shared Function MakeTcd(dir As String) As String
        Dim path = IO.Path.Combine(dir, "notional.tcd")
        Dim tcd As New TCD.Document()
        tcd.create(path)
        ' Materials are numbered from 1 in the order added, so materialWidth(1) is the brick's
        ' thickness.
        Dim folder = tcd.constructionRoot.AddChildFolder()
        folder.name = "Notional"
        Dim wall = folder.AddConstruction()
        wall.name = "Wall A"
        wall.type = 1
        Dim brick = wall.AddMaterial()
        brick.name = "Brick"
        brick.conductivity = 0.77F
        wall.materialWidth(1) = 0.1F
        Dim board = wall.AddMaterial()
        board.name = "Insulation"
        ' Stored as a Boolean, but read back from the building element as a non-zero number.
        board.isBlind = True
        wall.materialWidth(2) = 0.12F
        ' Never requested below, so it must not appear in the wrapper's result.
        Dim other = folder.AddConstruction()
        other.name = "Roof A"
        Assert.True(tcd.save())
        Return path
    End Function

    <Fact>
    Public Sub ConstructionFromTcdFolderBecomesTbdElement()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim tcdPath = MakeTcd(dir)
            Using wrapper As New TCDWrapper(tcdPath)
                ' One entry per requested name: "Wall B" is not in the folder, so the count stays
                ' 2 and its value is Nothing.
                Dim cons = wrapper.GetConstructionsFromTCDFolder("Notional", {"Wall A", "Wall B"})
                Assert.Equal(2, cons.Count)
                Assert.Null(cons("Wall B"))

                Dim tbdDoc As New TBD.TBDDocument()
                tbdDoc.create(IO.Path.Combine(dir, "b.tbd"))
                Dim be = TBDHelpers.GenerateNewBE(tbdDoc.Building, "Notional wall", 0UI, TBD.BuildingElementType.EXTERNALWALL, cons("Wall A"))

                Dim con = be.GetConstruction()
                Assert.Equal("Wall A", con.name)
                Assert.Equal("Brick", con.materials(1).name)
                Assert.Equal(0.77F, con.materials(1).conductivity)
                Assert.True(con.materials(2).isBlind <> 0)
                Assert.Equal(0.12F, con.materialWidth(2))
                ' The construction has only two layers, so index 3 gives Nothing.
                Assert.Null(con.materials(3))
            End Using
            ' When none of the requested names exist, the whole result is Nothing rather than an
            ' empty dictionary.
            Assert.Null(New TCDWrapper(tcdPath).GetConstructionsFromTCDFolder("Notional", {"Floor"}))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
