''' <summary>A dry cooler circuit generated into the plant document.</summary>
Public Class DryCoolerExportTests

    ''' <summary>Heating page: a "Heat Pump, Dry Cooler(s)" circuit added from the menu. The document's dry cooler
    ''' carries the circuit's fixed maximum flow rate (1500) as its value.</summary>
    <Fact>
    Public Sub Generate_DryCoolerCircuit_ExportsItsFixedMaxFlowRateAsTheValue()
        Dim dir = NewFolder()
        Dim tsdPath = MakeResults(dir)
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "plant.tpd"))
        Dim host As New frmHost()
        host.SetPointer(doc, Path.Combine(dir, "plant.tpd"))

        Dim run = GenerationTests.RunToGenerate(host, tsdPath,
            Sub(h, page)
                If h.PnlStage32.Visible AndAlso TheProject.Plantroom.Circuits.Count = 0 Then h.PnlStage32.HeatPumpDryCoolersToolStripMenuItem.PerformClick()
            End Sub)

        Assert.Equal("", String.Join(" | ", run.Messages))
        Dim back As New TPD.TPDDoc()
        Assert.True(back.Open(Path.Combine(dir, "results.tpd")))
        Dim room = back.EnergyCentre.GetPlantRoom(1)
        Dim cooler = Enumerable.Range(1, room.GetComponentCount()).Select(Function(i) room.GetComponent(i)).OfType(Of TPD.DryCooler)().Single()
        Assert.Equal(1500.0, cooler.MaxFlowRate.Value)
    End Sub

End Class
