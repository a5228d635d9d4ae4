Partial Public Class JobTests

    ''' <summary>The fan coil plant with a "Heat Pump, Dry Cooler(s)" circuit added on the heating page, then Generate:
    ''' the document's dry cooler carries the circuit's fixed maximum flow rate (1500) as its value.</summary>
    <Fact>
    Public Sub GenerateTpd_DryCoolerExportsItsFixedMaxFlowRateAsTheValue()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        Dim steps = FancoilPlantSteps(tsdPath)
        steps.Insert(steps.Count - 2, Function(h)
                                          Field(Of ToolStripMenuItem)(Field(Of Control)(h, "_PnlStage32"), "_HeatPumpDryCoolersToolStripMenuItem").PerformClick()
                                          Return True
                                      End Function)
        Dim messages = RunWizard(doc, doc.FilePath, GenerateSteps(steps).ToArray())
        doc.Save()
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Dim room = OpenTpd(dir).EnergyCentre.GetPlantRoom(1)
        Dim cooler = Enumerable.Range(1, room.GetComponentCount()).Select(Function(i) room.GetComponent(i)).OfType(Of TPD.DryCooler)().Single()
        Assert.Equal(1500.0, cooler.MaxFlowRate.Value)
    End Sub

End Class
