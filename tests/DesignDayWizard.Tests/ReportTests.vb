' Builds a TBD and a TSD results file in a temporary folder, runs the heating and cooling sizing
' reports on them and checks the report data they produce. The heating test writes zone and
' surface results by hand, so each expected sum can be traced from the written numbers. The
' cooling test stores one design day but asks for another, and expects the report's
' design-condition error.
Imports DesignDayWizard
Imports DesignDayWizard.Data.ASHRAE

''' <summary>The heating sizing report's sums and size factors, on a results document written here.</summary>
Public Class ReportTests

    ''' <summary>
    ''' A 24-hour series that is zero except for its last entry.
    ''' </summary>
    Private Shared Function Hourly(atHour24 As Single) As Single()
        Dim v(23) As Single : v(23) = atHour24 : Return v
    End Function

    <Fact>
    Public Sub HeatSizingReport_SumsLossesPerElementZoneAndBuilding_AndScalesByTheRoundedSizeFactor()
        Dim dir = NewDir()
        Dim tbdDoc As New TBD.TBDDocument : tbdDoc.create(Path.Combine(dir, "b.tbd"))
        Dim b = tbdDoc.Building
        b.AddBuildingElement().name = "Wall"
        ' A ghost value of -1 marks this element as a ghost. The assertion on the row names shows
        ' that its surface gets no row of its own.
        Dim ghost = b.AddBuildingElement() : ghost.name = "Ghost" : ghost.ghost = -1
        Dim ddName = ASHRAEEnums.DesignConditionType.CustomHeatingDesignDay.ToFullString()
        Dim tsdFile = Path.Combine(dir, "r.tsd")
        Dim tsd As New TSD.TSDDocument : tsd.create(tsdFile)
        Dim hdd = tsd.SimulationData.AddHeatingDesignData(ddName)
        ' Each zone is also added to the building data. The GUIDs here match the keys of the zone
        ' setup dictionary below.
        For Each z In {({"g1", "Zone 1"}), ({"g2", "Zone 2"})}
            tsd.SimulationData.GetBuildingData().AddZoneData(z(1), z(0), 50)
        Next
        ' Zone 1 has two Wall surfaces, so its row must sum them: 300 + 150 = 450.
        Dim z1 = hdd.AddZoneData("Zone 1", "g1", 50) : z1.volume = 150
        z1.SetHourlyZoneResult(5, Hourly(2000)) : z1.SetHourlyZoneResult(9, Hourly(-1600)) : z1.SetHourlyZoneResult(10, Hourly(-100))
        z1.AddSurfaceData("Wall", 10).SetHourlySurfaceResult(9, Hourly(-300))
        z1.AddSurfaceData("Wall", 5).SetHourlySurfaceResult(9, Hourly(-150))
        z1.AddSurfaceData("Ghost", 3).SetHourlySurfaceResult(9, Hourly(-40))
        Dim z2 = hdd.AddZoneData("Zone 2", "g2", 25) : z2.volume = 75
        z2.SetHourlyZoneResult(5, Hourly(1000)) : z2.SetHourlyZoneResult(9, Hourly(-800))
        z2.AddSurfaceData("Wall", 8).SetHourlySurfaceResult(9, Hourly(-200))
        tsd.save() : tsd.close()
        ' Zone 1's size factor of 1.234 is expected to be rounded to 1.23, which makes its total
        ' 2000 × 1.23 = 2460.
        Dim zones As New Dictionary(Of String, pnlHDDZoneSetup.ZoneItem) From {
            {"g1", New pnlHDDZoneSetup.ZoneItem With {.name = "Zone 1", .Infiltration = 0.25, .Ventilation = 0.75, .SizeFactor = 1.234F}},
            {"g2", New pnlHDDZoneSetup.ZoneItem With {.name = "Zone 2", .Infiltration = 1, .Ventilation = 1, .SizeFactor = 1}}}

        ' The global TBD path is set before the report is built.
        DesignDayGlobals.TBDFilePath = Path.Combine(dir, "b.tbd")
        Dim report As New GenerateHeatSizingReport(b, tsdFile, ASHRAEEnums.DesignConditionType.CustomHeatingDesignDay, New WeatherDayForGraphs(), zones, "")
        report.GenerateReportData(Nothing)

        ' w is the display value of one SI unit under this TasUnit. Every expected value is scaled
        ' by it, so the checks hold whatever unit the display uses.
        Dim watts As New TasConv.TasUnit : watts.Init(0, 53) : watts.SetSIVal(1)
        Dim w = watts.GetDisplayVal()
        ' Each data source holds a VB Collection. It is flattened to a list and keyed by the
        ' source's name.
        Dim data = report.DataSourceList.ToDictionary(Function(d) d.Name, Function(d) CType(d.Value, Microsoft.VisualBasic.Collection).Cast(Of Object)().ToList())
        Dim rows = data("DesignDayWizard_BEresults").Cast(Of BEresults)().ToList()
        Assert.Equal({"Zone 1/Wall", "Zone 2/Wall"}, rows.Select(Function(r) r.zone & "/" & r.Name))
        Dim r1 = rows(0)
        Assert.Equal(450 * w, r1.heatLoss, 3) : Assert.Equal(450 * w, r1.totalBEHeatLoss, 3)
        Assert.Equal(140 * w, r1.airMovementLoss, 3)
        ' Zone 1's result 9 of -1600 is split by its infiltration and ventilation fractions: 0.25
        ' × 1600 = 400 and 0.75 × 1600 = 1200.
        Assert.Equal(400 * w, r1.infLoss, 3) : Assert.Equal(1200 * w, r1.ventLoss, 3)
        Assert.Equal(2000 * 1.23 * w, r1.totalZoneHeatLoss, 2)
        Dim bes = data("DesignDayWizard_BuildingBEResults").Cast(Of BuildingBEResults)().Single()
        ' Building element total: 450 from zone 1 plus 200 from zone 2's wall.
        Assert.Equal(650 * w, bes.heatLoss, 3)
        Dim bld = data("DesignDayWizard_BuildingResults").Cast(Of BuildingResults)().Single()
        Assert.Equal((2000 * 1.23 + 1000) * w, bld.totalHeatLoss, 2)
        Assert.Equal(650 * w, bld.totalBEHeatLoss, 3)
        Assert.Equal((400 + 400) * w, bld.infLoss, 3)
        Assert.Equal(140 * w, bld.airMovementLoss, 3)
    End Sub

    <Fact>
    Public Sub CoolingSizingReport_WithoutItsDesignDayInTheTsd_FailsInsteadOfUsingAnother()
        Dim dir = NewDir()
        Dim tbdDoc As New TBD.TBDDocument : tbdDoc.create(Path.Combine(dir, "b.tbd"))
        Dim tsdFile = Path.Combine(dir, "r.tsd")
        Dim tsd As New TSD.TSDDocument : tsd.create(tsdFile)
        ' Only the DB1 cooling day is stored, while the report below asks for DB0p4.
        tsd.SimulationData.AddCoolingDesignData(ASHRAEEnums.DesignConditionType.AnnualCoolingDB1.ToFullString())
        tsd.save() : tsd.close()
        Dim report As New GenerateCoolingSizingReport(tbdDoc.Building, tsdFile, ASHRAEEnums.DesignConditionType.AnnualCoolingDB0p4,
                                                      New WeatherDayForGraphs(), New List(Of pnlCDDZoneSetup.TBDItem) From {New pnlCDDZoneSetup.TBDItem()}, "")
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() report.GenerateReportData(Nothing))
        Assert.Equal(Misc.RM.GetString("BaseReport_CannotFindDesignCondition"), ex.Message)
    End Sub
End Class
