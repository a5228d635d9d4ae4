Imports UKBRData

Public Class SfpTests
    ''' <summary>004's TPD results task: CalculateEquivalentSFP finds the fans of the simulated TPD through its
    ''' electrical groups by their GUIDs and puts each fan-coil zone's simulated fan energy (series 9) beside
    ''' the SBEM figure, written to "Equivalent SFP.csv" beside the TPD.</summary>
    <Fact>
    Public Sub CalculateEquivalentSFP_TakesTheSimulatedFanEnergyOfEachZone()
        Dim dir As String = Nothing
        Dim p = SimulatedActual(dir, Function() New TPDx.sysFancoilHeatingOnly With {.Name = "FCU"})
        Dim fs = p.CurrentRun.ActualFileSet
        fs.TPDFile.FilePath = Path.Combine(p.CurrentRun.RunDirectory, "source_actual.tpd")
        NoMessages(Answering(Sub()
                                 fs.RetrieveTSDData(Worker())
                                 p.Building.PrepareActualTPDx(fs, Worker())
                             End Sub))
        Dim member = CType(fs.TPDxTemplate.Systems(0).Members(0), TPDx.sysFancoilHeatingOnlyMember)

        ' the simulated TPD: one electrical group feeding the member's three fans, 1, 2 and 3 W every hour
        Dim doc As TPD.TPDDoc = New TPD.TPDDocClass
        doc.Create(fs.TPDFile.FilePath)
        Dim pr = doc.EnergyCentre.AddPlantRoom("Plant Room")
        Dim eg = pr.AddElectricalGroup()
        Dim tsys = pr.AddSystem("FCU")
        Dim w = 1.0F
        For Each f In {member.FreshAirFan, member.ExtractFan, member.TerminalFan}
            Dim fan = tsys.AddComponent(New TPD.Fan With {.Name = f.Name})
            f.GUID = fan.GUID ' as the TPD export gives each fan the engine's GUID
            fan.SetElectricalGroup1(eg)
            fan.SetResultsData(9, Enumerable.Repeat(w, 8760).ToArray())
            w += 1
        Next

        NoMessages(Answering(Sub() p.Building.CalculateEquivalentSFP(doc)))
        Dim rd = Assert.Single(p.CurrentRun.DSMEquvalentSFP.SystemDataCol)
        Assert.Equal("FCU", rd.Name)
        Assert.Equal(Math.Round(6.0 * 8760 / 1000, 3), CDbl(rd.DSMAnnualFanEnergy), 3)
        Assert.Equal("Office 1", Assert.Single(rd.FanDataCol).ZoneName)
        Assert.Contains("DSM calculated equivalent SFP", File.ReadAllText(fs.ResultSet.EquivalentSFPFile.FilePath))
        p.CloseProject()
    End Sub

    ''' <summary>A CAV rooftop system gets its row too: its zone's simulated fresh-air and extract fan energy
    ''' (1 and 2 W every hour).</summary>
    <Fact>
    Public Sub CalculateEquivalentSFP_ReportsACAVRooftopSystem()
        Dim dir As String = Nothing
        Dim p = SimulatedActual(dir, Function() New TPDx.sysCAVRooftop With {.Name = "RT"})
        Dim fs = p.CurrentRun.ActualFileSet
        fs.TPDFile.FilePath = Path.Combine(p.CurrentRun.RunDirectory, "source_actual.tpd")
        NoMessages(Answering(Sub()
                                 fs.RetrieveTSDData(Worker())
                                 p.Building.PrepareActualTPDx(fs, Worker())
                             End Sub))
        Dim member = CType(fs.TPDxTemplate.Systems(0).Members(0), TPDx.sysCAVRooftopMember)
        Dim doc As TPD.TPDDoc = New TPD.TPDDocClass
        doc.Create(fs.TPDFile.FilePath)
        Dim pr = doc.EnergyCentre.AddPlantRoom("Plant Room")
        Dim eg = pr.AddElectricalGroup()
        Dim tsys = pr.AddSystem("RT")
        Dim w = 1.0F
        For Each f In {member.FreshAirFan, member.ExtractFan}
            Dim fan = tsys.AddComponent(New TPD.Fan With {.Name = f.Name})
            f.GUID = fan.GUID
            fan.SetElectricalGroup1(eg)
            fan.SetResultsData(9, Enumerable.Repeat(w, 8760).ToArray())
            w += 1
        Next

        NoMessages(Answering(Sub() p.Building.CalculateEquivalentSFP(doc)))
        Dim rd = Assert.Single(p.CurrentRun.DSMEquvalentSFP.SystemDataCol)
        Assert.Equal("RT", rd.Name)
        Assert.Equal(Math.Round(3.0 * 8760 / 1000, 3), CDbl(rd.DSMAnnualFanEnergy), 3)
        Assert.Equal("Office 1", Assert.Single(rd.FanDataCol).ZoneName)
        p.CloseProject()
    End Sub
End Class
