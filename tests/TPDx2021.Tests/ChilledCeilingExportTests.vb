Partial Public Class JobTests

    ''' <summary>The office on "Chilled Ceiling / Chilled Beam" with its member's pre-heat coil on, then Generate: the
    ''' document's system carries the supply air on from the exchanger to the fresh-air fan.</summary>
    <Fact>
    Public Sub GenerateTpd_ChilledCeilingWithPreHeatDuctsTheExchangerToTheFreshAirFan()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        Dim steps = OfficeSystemSteps(tsdPath, "_ToolStripMenuItem3")
        steps.Add(Function(h)
                      Dim sys = Field(Of Model)(h, "TheProject").Systems.OfType(Of sysChilledCeilingChilledBeam)().Single()
                      CType(sys.Members(0), sysChilledCeilingChilledBeamMember).PreHeatCoil.Enabled = True
                      Return True
                  End Function)
        RunWizard(doc, doc.FilePath, GenerateSteps(steps).ToArray())
        doc.Save()
        Dim sysDoc = OpenTpd(dir).EnergyCentre.GetPlantRoom(1).GetSystem(1)
        Dim ducts = Enumerable.Range(1, 100).Select(Function(i) sysDoc.GetDuct(i)).TakeWhile(Function(d) d IsNot Nothing)
        Assert.Contains(ducts, Function(d) TypeOf d.GetUpstreamComponent() Is TPD.Exchanger AndAlso TypeOf d.GetDownstreamComponent() Is TPD.Fan)
    End Sub

End Class
