Imports UKBRData

Public Class ComplianceTests
    Private Shared Function ActualWithModel(ByRef dir As String) As Project
        Dim p = SimulatedActual(dir)
        Dim fs = p.CurrentRun.ActualFileSet
        fs.TPDFile.FilePath = Path.Combine(p.CurrentRun.RunDirectory, "source_actual.tpd")
        NoMessages(Answering(Sub()
                                 fs.RetrieveTSDData(Worker())
                                 p.Building.PrepareActualTPDx(fs, Worker())
                             End Sub))
        ' the plant simulation's fan energy, 0.1 every hour on grid electricity, and the grid electricity of
        ' lighting and equipment, as 004's results parse adds them
        Dim elec As New TPDx.FuelSource(TPDx.tpdxEnums.FuelType.GridSuppliedElectricity)
        Dim fan As New ResultItem With {.HourlyValues = Enumerable.Repeat(0.1F, 8760).ToArray(), .ComponentType = ResultComponentType.Fan, .FuelSource = elec}
        fs.ResultSet.Auxiliary.Add(fan)
        For Each li In fs.ResultSet.Lighting.Concat(fs.ResultSet.Equipment)
            li.FuelSource = elec
        Next
        Return p
    End Function

    ''' <summary>004's TPD results task, actual building: UpdateActualBRUKLData fills the BRUKL container
    ''' (compliance header; the actual building's floor area, each zone counted by its system's multiplicity).</summary>
    <Fact>
    Public Sub UpdateActualBRUKLData_FillsTheActualBuildingData()
        Dim dir As String = Nothing
        Dim p = ActualWithModel(dir)
        NoMessages(Answering(Sub() p.UpdateActualBRUKLData(p.CurrentRun.ActualFileSet)))
        Assert.Equal("TAS", p.BRUKLData.Compliance.COMPLIANCE)
        Assert.Equal(epcAnalysis.ACTUAL, p.BRUKLData.Building_DataActual.ANALYSIS)
        Assert.Equal(200.0, CDbl(p.BRUKLData.Building_DataActual.AREA), 3)
        p.CloseProject()
    End Sub

    ''' <summary>A CAV terminal system that serves no zone adds no SBEM fan or pump energy, and the update
    ''' goes on.</summary>
    <Fact>
    Public Sub UpdateActualBRUKLData_PassesOverASystemWithNoZones()
        Dim dir As String = Nothing
        Dim p = ActualWithModel(dir)
        Dim fs = p.CurrentRun.ActualFileSet
        fs.TPDxTemplate.Systems.Add(New TPDx.sysCAVTerminal)
        NoMessages(Answering(Sub() p.UpdateActualBRUKLData(fs)))
        Assert.Equal(200.0, CDbl(p.BRUKLData.Building_DataActual.AREA), 3)
        p.CloseProject()
    End Sub

    ''' <summary>004's finalise step: CreateBRUKL writes the BRUKL input next to the TPD and the ini naming it, and
    ''' runs brukl.exe (its plain stand-in here), whose document it then finds.</summary>
    <Fact>
    Public Sub CreateBRUKL_WritesTheInputAndIni()
        Dim dir As String = Nothing
        Dim p = ActualWithModel(dir)
        Dim fs = p.CurrentRun.ActualFileSet
        Dim msgs = Answering(Sub()
                                 p.UpdateActualBRUKLData(fs)
                                 p.CreateBRUKL(fs, False)
                             End Sub)
        Assert.Equal(Path.Combine(p.CurrentRun.RunDirectory, "source_actual_brukl.inp"), fs.BRUKLIMPFile.FilePath)
        Dim inp = File.ReadAllText(fs.BRUKLIMPFile.FilePath)
        Assert.Contains("""CHECK5"" = CHECK5", inp)
        Dim ini = File.ReadAllLines(Path.Combine(dir, "BRUKL.ini"))
        Assert.Equal(fs.BRUKLIMPFile.FilePath, ini(1))
        NoMessages(msgs)
        Assert.Equal(fs.BRUKLIMPFile.FilePath.Replace(".inp", ".pdf"), fs.ResultSet.BRUKLPDF.FilePath)
        Assert.True(File.Exists(fs.ResultSet.BRUKLPDF.FilePath))
        p.CloseProject()
    End Sub

    ''' <summary>004's finalise step: CreateEPC writes the EPC input (*_epc.inp) and runs EPCgen.exe (its plain
    ''' stand-in here), which writes the certificate.</summary>
    <Fact>
    Public Sub CreateEPC_WritesTheEpcInput()
        Dim dir As String = Nothing
        Dim p = ActualWithModel(dir)
        Dim fs = p.CurrentRun.ActualFileSet
        Dim failure As Exception = Nothing
        Dim msgs = Answering(Sub()
                                 p.UpdateActualEPCData(fs)
                                 failure = Record.Exception(Sub() p.CreateEPC(fs))
                             End Sub)
        NoMessages(msgs)
        Assert.Null(failure)
        Assert.EndsWith("_epc.inp", fs.EPCIMPFile.FilePath)
        Assert.True(File.Exists(fs.ResultSet.EPCPDF.FilePath))
        p.CloseProject()
    End Sub

    <Fact>
    Public Sub EpcBlockWritesTheStoredNosLevel()
        Dim e As New EPC_EPC() With {.NOS_LEVEL = epcNOSLevel.Level4}
        Using ms As New MemoryStream()
            Using w As New StreamWriter(ms)
                e.WriteComponent(w)
            End Using
            Assert.Contains("NOS-LEVEL = Level 4", Text.Encoding.UTF8.GetString(ms.ToArray()))
        End Using
    End Sub
End Class
