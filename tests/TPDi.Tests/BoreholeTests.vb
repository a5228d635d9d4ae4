' Tests the borehole importer launched on a single ground source. RunImporter opens the borehole
' form, selects the first row whose node passes pick (or none), clicks OK, closes the form if it
' is still open, and returns every message shown. One test saves and re-reads the document to
' check the count, ratio and g-function that were written. The other presses OK with nothing
' selected and expects a prompt and an unchanged source.
Imports TPDi

''' <summary>The borehole importer, from the plug-in's start on a ground source of a plant document.</summary>
Public Class BoreholeTests

    Private Shared Function RunImporter(source As TPD.GroundSource, pick As Func(Of BoreholeTypeNode, Boolean)) As List(Of String)
        Dim messages As New List(Of String)
        Dim app As New TPDiApp()
        Drive(Sub() app.LaunchBoreholeImporter(source),
              Function(msgs)
                  Dim frm = OpenForm(Of frmBorehole)()
                  If frm Is Nothing OrElse Not frm.Visible Then Return False
                  ' When pick matches no node, FirstOrDefault gives Nothing and OK is clicked with
                  ' no row selected.
                  Dim row = frm.tvaBoreholeTypes.AllNodes.FirstOrDefault(Function(n) pick(DirectCast(n.Tag, BoreholeTypeNode)))
                  If row IsNot Nothing Then row.IsSelected = True
                  frm.btnOK.PerformClick()
                  ' OK can leave the form open, as after the no-selection prompt, so it is closed
                  ' here to end the run.
                  If frm.Visible Then frm.Close()
                  Return True
              End Function, messages)
        Return messages
    End Function

    <Fact>
    Public Sub Borehole_WritesCountRatioAndGFunctionIntoTheGroundSource()
        Dim dir = NewFolder()
        Dim gdb = MakeDatabase(Path.Combine(dir, "gfunc.tpdi"), "borehole.sql")
        ' Only the g-function database is created; the plant database path is written but no file
        ' is made there.
        WriteInstallerKeys(Path.Combine(dir, "plant.tpdi"), gdb)
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "ground.tpd"))
        Dim source = doc.EnergyCentre.AddPlantRoom("Plant Room").AddComponent(New TPD.GroundSource With {.Name = "Boreholes"})

        Dim messages = RunImporter(source, Function(n) n.NumBoreholes = 4)

        Assert.Empty(messages)
        ' Saving and reopening checks that the imported values reach the file and are not only
        ' held in memory.
        doc.Save()
        Dim back As New TPD.TPDDoc()
        Assert.True(back.Open(Path.Combine(dir, "ground.tpd")))
        Dim saved = CType(back.EnergyCentre.GetPlantRoom(1).GetComponent(1), TPD.GroundSource)
        Assert.Equal(4, saved.NumBoreholes)
        Assert.Equal(0.0005, saved.GfunctionReferenceRatio)
        Assert.Equal(3, saved.Gfunction.GetAxisSize(1))
        Assert.Equal({-4.0, -2.0, 0.0}, {1, 2, 3}.Select(Function(i) saved.Gfunction.GetAxisValue(1, i)))
        Assert.Equal({3.5, 7.25, 10.5}, {1, 2, 3}.Select(Function(i) saved.Gfunction.GetDataValue(i, 1, 1)))
    End Sub

    <Fact>
    Public Sub Borehole_OkWithoutASelection_AsksForOneAndLeavesTheSourceAlone()
        Dim dir = NewFolder()
        Dim gdb = MakeDatabase(Path.Combine(dir, "gfunc.tpdi"), "borehole.sql")
        WriteInstallerKeys(Path.Combine(dir, "plant.tpdi"), gdb)
        ' This source belongs to no document, and its NumBoreholes of 9 must survive the refused
        ' import.
        Dim source As New TPD.GroundSource With {.NumBoreholes = 9}

        Dim messages = RunImporter(source, Function(n) False)

        Assert.Equal({"You must select borehole data to import"}, messages)
        Assert.Equal(9, source.NumBoreholes)
    End Sub
End Class
