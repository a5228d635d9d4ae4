Imports UKBRData

Public Class ResultsTests
    ''' <summary>004's TBD results task: FileSet.RetrieveTSDData sums the zones' hourly lighting (8) and
    ''' equipment (15) gains, times their system's multiplicity, into the file set's demand.</summary>
    <Fact>
    Public Sub RetrieveTSDData_SumsLightingAndEquipmentDemand()
        TPDx.Model.ForceClient(TPDx.tpdxEnums.LaunchClientType.UKBRStudio)
        Dim dir As String = Nothing
        Dim p = ImportedProjectWithRun(dir)
        Dim tz = p.Building.TPDxSource.Zones(0)
        Dim sys As New TPDx.sysNatVent
        sys.AddZone(tz)
        sys.Multiplicity = 2
        p.Building.TPDxSource.Systems.Add(sys)
        Assert.True(Answering(Sub() p.Building.GenerateActual(p.Building.SourceSets(0), Worker())).Count = 0)

        ' the results document the host's simulation writes
        Dim tsdPath = Path.Combine(p.CurrentRun.RunDirectory, "source_actual.tsd")
        Dim tsd As New TSD.TSDDocument
        tsd.create(tsdPath)
        Dim zd = tsd.SimulationData.GetBuildingData().AddZoneData(tz.Name, tz.GUID, 100)
        zd.SetHourlyZoneResult(8, Enumerable.Repeat(1.5F, 8760).ToArray())
        zd.SetHourlyZoneResult(15, Enumerable.Repeat(0.25F, 8760).ToArray())
        Assert.True(tsd.save())
        Dim fs = p.CurrentRun.ActualFileSet
        fs.BuildingSet(0).TSDFiles.Add(New FileDetails(tsdPath))

        Dim msgs = Answering(Sub() fs.RetrieveTSDData(Worker()))
        Assert.Empty(msgs)
        Dim lighting = fs.ResultSet.Demand.Single(Function(d) d.type = DemandType.Lighting)
        Dim equipment = fs.ResultSet.Demand.Single(Function(d) d.type = DemandType.Equipment)
        Assert.Equal(3.0F, lighting.HourlyValues(0))
        Assert.Equal(3.0F * 8760, lighting.HourlyValues.Cast(Of Single).Sum(), 0)
        Assert.Equal(0.5F, equipment.HourlyValues(8759))
        p.CloseProject()
    End Sub
End Class
