Imports UKBRData

Friend Module Simulated
    ''' <summary>An imported project whose zone is served by a natural ventilation system (multiplicity 2) heated by a boiler and its hot water from another, the
    ''' actual TBD generated and the results document of its simulation written (lighting gain 1.5 and
    ''' equipment gain 0.25 every hour; a heat loss of 2000 on the NCM design day), as 004's generation leaves it before the results task.</summary>
    Function SimulatedActual(ByRef dir As String, Optional makeOther As Func(Of TPDx.HVACSystem) = Nothing) As Project
        TPDx.Model.ForceClient(TPDx.tpdxEnums.LaunchClientType.UKBRStudio)
        Dim p = ImportedProjectWithRun(dir)
        Dim tz = p.Building.TPDxSource.Zones(0)
        Dim sys As New TPDx.sysNatVent
        If makeOther IsNot Nothing Then
            Dim other = makeOther()
            ' another kind of system serving the zone, alone
            other.AddZone(tz)
            p.Building.TPDxSource.Systems.Add(other)
        Else
        sys.AddZone(tz)
        sys.Multiplicity = 2
        p.Building.TPDxSource.Systems.Add(sys)
        ' its radiator on a heat group fed by a one-boiler circuit, as the wizard's heating page links them
        Dim hg As New TPDx.HeatGroup
        Dim circ As New TPDx.hcircOneBoiler With {.HeatGroup = hg}
        circ.InitComponents()
        p.Building.TPDxSource.Plantroom.HeatGroups.Add(hg)
        p.Building.TPDxSource.Plantroom.Circuits.Add(circ)
        CType(sys.Members(0), TPDx.sysNatVentMember).ZoneHeating.Group = hg
        ' its hot water from a boiler with no tank, as the wizard's DHW page links them
        Dim dg As New TPDx.DHWGroup
        Dim dcirc As New TPDx.dcircBoilerNoTank With {.DHWGroup = dg}
        dcirc.InitComponents()
        p.Building.TPDxSource.Plantroom.DHWGroups.Add(dg)
        p.Building.TPDxSource.Plantroom.Circuits.Add(dcirc)
        tz.DHWGroup = dg
        End If
        Assert.Empty(Answering(Sub() Assert.True(p.Building.GenerateActual(p.Building.SourceSets(0), Worker()))))

        Dim tsdPath = Path.Combine(p.CurrentRun.RunDirectory, "source_actual.tsd")
        Dim tsd As New TSD.TSDDocument
        tsd.create(tsdPath)
        Dim zd = tsd.SimulationData.GetBuildingData().AddZoneData(tz.Name, tz.GUID, 100)
        zd.SetHourlyZoneResult(8, Enumerable.Repeat(1.5F, 8760).ToArray())
        zd.SetHourlyZoneResult(15, Enumerable.Repeat(0.25F, 8760).ToArray())
        Dim hd = tsd.SimulationData.AddHeatingDesignData("NCM Design Day").AddZoneData(tz.Name, tz.GUID, 100)
        hd.SetHourlyZoneResult(5, Enumerable.Repeat(2000.0F, 24).ToArray())
        Assert.True(tsd.save())
        p.CurrentRun.ActualFileSet.BuildingSet(0).TSDFiles.Add(New FileDetails(tsdPath))
        Return p
    End Function
End Module

Public Class ResultsTests
    ''' <summary>004's TBD results task: FileSet.RetrieveTSDData sums the zones' hourly lighting (8) and
    ''' equipment (15) gains, times their system's multiplicity, into the file set's demand.</summary>
    <Fact>
    Public Sub RetrieveTSDData_SumsLightingAndEquipmentDemand()
        Dim dir As String = Nothing
        Dim p = SimulatedActual(dir)
        Dim fs = p.CurrentRun.ActualFileSet
        Dim msgs = Answering(Sub() fs.RetrieveTSDData(Worker()))
        NoMessages(msgs)
        Dim lighting = fs.ResultSet.Demand.Single(Function(d) d.type = DemandType.Lighting)
        Dim equipment = fs.ResultSet.Demand.Single(Function(d) d.type = DemandType.Equipment)
        Assert.Equal(3.0F, lighting.HourlyValues(0))
        Assert.Equal(3.0F * 8760, lighting.HourlyValues.Cast(Of Single).Sum(), 0)
        Assert.Equal(0.5F, equipment.HourlyValues(8759))
        p.CloseProject()
    End Sub

    ''' <summary>A zone of the results that the building set's source set no longer holds still adds its
    ''' lighting; only its solar gain is not kept.</summary>
    <Fact>
    Public Sub RetrieveTSDData_TakesAZoneMissingFromTheSourceSet()
        Dim dir As String = Nothing
        Dim p = SimulatedActual(dir)
        Dim fs = p.CurrentRun.ActualFileSet
        p.Building.SourceSets(0).Zones.Clear()
        NoMessages(Answering(Sub() fs.RetrieveTSDData(Worker())))
        Assert.Equal(3.0F, fs.ResultSet.Demand.Single(Function(d) d.type = DemandType.Lighting).HourlyValues(0))
        p.CloseProject()
    End Sub
End Class

Public Class TPDxModelTests
    ''' <summary>004's TPD generation task, actual building: PrepareActualTPDx clones the HVAC model with the
    ''' run's results documents and the monitored electric group.</summary>
    <Fact>
    Public Sub PrepareActualTPDx_ClonesTheModelWithTheRunsResults()
        Dim dir As String = Nothing
        Dim p = SimulatedActual(dir)
        Dim fs = p.CurrentRun.ActualFileSet
        Dim model As TPDx.Model = Nothing
        Dim msgs = Answering(Sub() model = p.Building.PrepareActualTPDx(fs, Worker()))
        NoMessages(msgs)
        Assert.Same(model, fs.TPDxTemplate)
        Assert.NotSame(p.Building.TPDxSource, model)
        Assert.Equal(fs.BuildingSet(0).TSDFiles(0).FilePath, Assert.Single(model.TSDs))
        Assert.Equal(TPDx.tpdxEnums.SystemType.sysNatVent, Assert.Single(model.Systems).Type)
        Assert.Contains(model.Plantroom.ElectricGroups, Function(g) g.Name = "Electrical Group - Monitored Direct Electric")
        Dim file = Path.Combine(p.CurrentRun.RunDirectory, "run1_actual.tpdx")
        model.ExportTPDxModel(file, model)
        Assert.True(IO.File.Exists(file))
        p.CloseProject()
    End Sub

    ''' <summary>Without a worker (the optional argument left out) the peak-gain dictionaries are still read
    ''' and the model is sized and kept, with no error box.</summary>
    <Fact>
    Public Sub PrepareActualTPDx_RunsWithoutAWorker()
        Dim dir As String = Nothing
        Dim p = SimulatedActual(dir)
        Dim fs = p.CurrentRun.ActualFileSet
        Dim model As TPDx.Model = Nothing
        NoMessages(Answering(Sub() model = p.Building.PrepareActualTPDx(fs)))
        Assert.Same(model, fs.TPDxTemplate)
        p.CloseProject()
    End Sub

    ''' <summary>004's TPD generation task, notional building (after the actual one): the natural ventilation
    ''' system of the actual building becomes a notional natural ventilation system serving the same zone.</summary>
    <Fact>
    Public Sub PrepareNotionalTPDx_MapsTheActualSystemToItsNotionalKind()
        Dim dir As String = Nothing
        Dim p = SimulatedActual(dir)
        Dim msgs = Answering(Sub()
                                 p.Building.PrepareActualTPDx(p.CurrentRun.ActualFileSet, Worker())
                                 Assert.True(p.Building.GenerateNotional(p.Building.SourceSets(0), Worker(), 0, Nothing))
                             End Sub)
        Dim fs = p.CurrentRun.NotionalFileSet
        Dim model As TPDx.Model = Nothing
        msgs.AddRange(Answering(Sub() model = p.Building.PrepareNotionalTPDx(fs, Worker())))
        NoMessages(msgs)
        Dim sys = Assert.Single(model.Systems)
        Assert.IsType(Of TPDx.sysNatVent)(sys)
        Assert.Equal("Notional", sys.Name)
        Assert.Equal(p.Building.TPDxSource.Zones(0).GUID, Assert.Single(sys.Zones).GUID)
        p.CloseProject()
    End Sub

    ''' <summary>004's TPD generation task, reference building (after its TBD and simulation): every served zone gets the reference fan-coil
    ''' system, fed by grid electricity and natural gas.</summary>
    <Fact>
    Public Sub PrepareReferenceTPDx_GivesTheZoneTheReferenceFancoil()
        Dim dir As String = Nothing
        Dim p = SimulatedActual(dir)
        Dim fs = p.CurrentRun.ReferenceFileSet
        NoMessages(Answering(Sub()
                                 Assert.True(p.Building.GenerateNotional(p.Building.SourceSets(0), Worker(), 0, Nothing))
                                 Assert.True(p.Building.GenerateReference(p.Building.SourceSets(0), Worker()))
                             End Sub))
        ' the reference building's simulation results: the same as the actual one's here
        Dim tsd = Path.Combine(p.CurrentRun.RunDirectory, "source_notional_reference.tsd")
        File.Copy(p.CurrentRun.ActualFileSet.BuildingSet(0).TSDFiles(0).FilePath, tsd)
        fs.BuildingSet(0).TSDFiles.Add(New FileDetails(tsd))
        Dim model As TPDx.Model = Nothing
        NoMessages(Answering(Sub() model = p.Building.PrepareReferenceTPDx(fs, Worker())))
        Dim sys = Assert.Single(model.Systems)
        Assert.IsType(Of TPDx.sysFancoil)(sys)
        Assert.Equal("Reference", sys.Name)
        Assert.Equal(2, sys.Multiplicity)
        Assert.Equal({TPDx.tpdxEnums.FuelType.GridSuppliedElectricity, TPDx.tpdxEnums.FuelType.NaturalGas}, model.Plantroom.FuelSources.Select(Function(f) f.Type).ToArray())
        p.CloseProject()
    End Sub
End Class
