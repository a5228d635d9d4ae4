' Builds the data for a heating sizing report from a simulated heating design day. It reads
' ghosted building elements and the building name from the TBD model, then finds the matching
' heating design data in the TSD results. Each reported zone's surface and zone results become
' per-element rows, per-building-element rows and a whole-building row. Values are summed in SI
' units, converted to display units, and handed to the report as three data sources plus label
' parameters. GenerateReportData drives the work: it calls FindZones first and GenerateParameters
' near the end, while the unit converters are still initialised and before the TSD file is closed.
Imports DesignDayWizard.Data.ASHRAE

Public Class GenerateHeatSizingReport
    Inherits Base1DesignConditionReport

    ''' <summary>
    ''' Zones chosen for heating sizing, keyed by the same zone GUIDs that FindZones collects; set
    ''' once by the constructor and never Nothing after it.
    ''' </summary>
    Private reportedHDDZones As Dictionary(Of String, pnlHDDZoneSetup.ZoneItem) = Nothing

    ''' <summary>
    ''' Stays empty unless at least one reported zone was not exported to the TSD file, in which
    ''' case it holds one resource message passed to the report as NonOutputZones.
    ''' </summary>
    Private zonesNotExportedToTSDString As String = ""

    ''' <summary>
    ''' Captured under the TBD lock during GenerateReportData so GenerateParameters can use it
    ''' without reading the building again.
    ''' </summary>
    Private buildingName As String = ""

    ''' <summary>
    ''' The embedded RDLC named here has to declare the datasets and parameters whose names are
    ''' added in GenerateReportData and GenerateParameters.
    ''' </summary>
    Public Overrides ReadOnly Property ReportEmbeddedResource As String = "DesignDayWizard.HeatSizingReport.rdlc"

    ''' <summary>
    ''' Constructor for the report.
    ''' </summary>
    ''' <param name="theBuilding">The TBD building</param>
    ''' <param name="theTsdFilepath">The path to the output TSD file</param>
    ''' <param name="designConditionType">First or last day design condition to report.</param>
    ''' <param name="theWeatherData">Weather data for the design day.</param>
    ''' <param name="zonesToReport">Thermal zones setup for heating sizing to report.</param>
    Public Sub New(theBuilding As TBD.Building, theTsdFilepath As String, designConditionType As ASHRAEEnums.DesignConditionType, theWeatherData As WeatherDayForGraphs, zonesToReport As Dictionary(Of String, pnlHDDZoneSetup.ZoneItem), theWeatherStation As String)
        MyBase.New(theBuilding, theTsdFilepath, designConditionType, theWeatherData, theWeatherStation)

        ' Rejecting Nothing here lets GenerateReportData iterate the zones without checking for
        ' it.
        If zonesToReport Is Nothing Then
            Throw New ArgumentException("The zonesToReport parameter cannot be null!")
        Else
            reportedHDDZones = zonesToReport
        End If
    End Sub

    Public Overrides Sub GenerateReportData(progress As IProgress(Of Integer))
        Try
            ' The unit converters (TuArea, TuVolume, TuPower, TuTemp and the others) stay in use
            ' until GenerateParameters has read their unit strings, and are cleared only after
            ' that.
            InitTasConvTasUnits()

            Dim progressVal As Double = 0


            '//Find the names of surfaces which are drawn as ghosts and should be excluded from infiltration/ventilation calculation.
            Dim ghostedBESurfs As New Dictionary(Of String, Boolean)
            ' Building elements are read under the shared TBD lock, walking indices from 0 until
            ' GetBuildingElement returns Nothing. Only elements whose ghost value is -1 are
            ' recorded, and later code uses only the key. A repeated element name would make Add
            ' throw.
            SyncLock DesignDayGlobals.tbdLock
                building.GetBECount()
                Dim theBeIndex As Integer = 0
                While building.GetBuildingElement(theBeIndex) IsNot Nothing
                    Dim theBE As TBD.buildingElement = building.GetBuildingElement(theBeIndex)
                    If theBE.ghost = -1 Then
                        ghostedBESurfs.Add(theBE.name, theBE.ghost)
                    End If
                    theBeIndex += 1
                End While
                buildingName = building.name
            End SyncLock


            '//Create the zones found in the tsd dictionary.
            Dim zoneNamesToIndex As Dictionary(Of String, Integer) = FindZones(SimData)
            Dim beResults As New Collection
            Dim buildingBeResults As New Dictionary(Of String, BuildingBEResults)
            Dim buildingResults As New BuildingResults

            ' Loop to find the heating design day
            Dim hdd As TSD.HeatingDesignData = Nothing
            Dim tsdCounter As Integer = 0
            ' Scans heating design data from index 0 until a name equals the full text of the
            ' requested condition. On a match hdd keeps that entry; otherwise it is reset to
            ' Nothing each pass, so it is Nothing when the scan runs out.
            While SimData.GetHeatingDesignData(tsdCounter) IsNot Nothing
                hdd = SimData.GetHeatingDesignData(tsdCounter)

                If hdd.name = ASHRAEEnums.ToFullString(designCondition) Then Exit While
                hdd = Nothing
                tsdCounter += 1
            End While

            ' Progress budget: 40 after the design day lookup, another 40 spread over the reported
            ' zones, 10 over the element rows, then 100 at the end.
            If progress IsNot Nothing Then
                progressVal = 40
                progress.Report(progressVal)
            End If

            ' Fails before any zone is processed when the condition has no heating design data;
            ' the Catch below still closes the TSD file.
            If hdd Is Nothing Then Throw New Exception(RM.GetString("BaseReport_CannotFindDesignCondition"))

            For Each zoneKVP As KeyValuePair(Of String, pnlHDDZoneSetup.ZoneItem) In reportedHDDZones
                ' A zone that was set up but not exported is skipped and only sets the one shared
                ' message. It also adds no progress, so progress stays short of 80 when zones are
                ' skipped.
                If Not zoneKVP.Value.isExportedToTSD Then
                    If zonesNotExportedToTSDString = "" Then zonesNotExportedToTSDString = RM.GetString("Reports_ZoneSetupButNotReported")
                Else
                    ' The reported zone key must be one of the GUIDs from FindZones, otherwise
                    ' this lookup throws and the whole report fails.
                    Dim designFlowZoneIndex As Integer = zoneNamesToIndex(zoneKVP.Key)
                    Dim zoneData As TSD.ZoneData = hdd.GetZoneData(designFlowZoneIndex)

                    Dim firstHeatingHour As Integer = hdd.firstDay

                    Dim airMovementLoss As Double = 0
                    Dim totalBeHeatLoss As Double = 0

                    Dim beNameToBeResult As New Dictionary(Of String, BEresults)

                    '//Calculate heat loss
                    Dim seCount As Integer = 1 'find air movement loss
                    ' Surface indices start at 1 and the walk stops at the first missing surface.
                    ' Every loss is read at hour 24, result 9, and negated: a result of -350
                    ' becomes a loss of 350.
                    While zoneData.GetSurfaceData(seCount) IsNot Nothing
                        Dim geometry As TSD.SurfaceData = zoneData.GetSurfaceData(seCount)

                        '//Get display heat loss (also adjust for display value!)
                        If ghostedBESurfs.ContainsKey(geometry.BEName) Then
                            Dim beHeatLoss As Double = geometry.GetHourlySurfaceResult(24, 9) * -1.0F
                            airMovementLoss += beHeatLoss
                            seCount = seCount + 1
                        Else
                            ' Several surfaces in a zone can share one building element, so their
                            ' losses and areas merge into one row. Two 10 m² surfaces losing 120
                            ' and 80 give one row of 20 m² and 200.
                            If beNameToBeResult.ContainsKey(geometry.BEName) Then

                                Dim newHeatLoss As Double = beNameToBeResult(geometry.BEName).heatLoss + geometry.GetHourlySurfaceResult(24, 9) * -1.0F
                                beNameToBeResult.Item(geometry.BEName).heatLoss = newHeatLoss

                                Dim totalArea As Double = beNameToBeResult(geometry.BEName).SurfaceArea + geometry.area
                                beNameToBeResult(geometry.BEName).SurfaceArea = totalArea
                            Else
                                Dim beResult As New BEresults

                                beResult.heatLoss = geometry.GetHourlySurfaceResult(24, 9) * -1.0F
                                beResult.SurfaceArea = geometry.area
                                beResult.Name = geometry.BEName
                                beResult.zone = zoneData.name
                                beResult.ZoneGuid = zoneData.zoneGUID

                                beNameToBeResult.Add(beResult.Name, beResult)
                            End If

                            ' The zone fabric total sums the same negated values over non-ghosted
                            ' surfaces only.
                            totalBeHeatLoss = totalBeHeatLoss + (geometry.GetHourlySurfaceResult(24, 9) * -1.0F)

                            seCount += 1
                        End If
                    End While

                    Dim airVolume As Double = zoneData.volume
                    ' Same hour and result index as the surfaces, but at zone level; this value is
                    ' only used to split loss between infiltration and ventilation.
                    Dim totalZoneHeatLoss As Double = zoneData.GetHourlyZoneResult(24, 9) * -1.0F

                    '//Determine infiltration and ventilation heat loss
                    Dim airFlowTotal As Double = zoneKVP.Value.Infiltration + zoneKVP.Value.Ventilation
                    ' The zone loss is shared in proportion to the two air flows. Infiltration 2
                    ' and ventilation 6 with a loss of 800 give infLoss 200 and ventLoss 600. When
                    ' both flows are zero, both shares are 0 instead of dividing by zero.
                    Dim infLoss As Double = If(airFlowTotal = 0, 0.0, (zoneKVP.Value.Infiltration / airFlowTotal) * totalZoneHeatLoss)
                    Dim ventLoss As Double = If(airFlowTotal = 0, 0.0, (zoneKVP.Value.Ventilation / airFlowTotal) * totalZoneHeatLoss)

                    ' Zone result 10 at hour 24 is negated and added on top of any ghosted-surface
                    ' losses gathered above.
                    airMovementLoss = airMovementLoss + (zoneData.GetHourlyZoneResult(24, 10) * -1.0F)

                    ' Unlike the other results, this one is used without negation and is the basis
                    ' of the sized zone load.
                    Dim totalHeatingLoad As Double = zoneData.GetHourlyZoneResult(24, 5)
                    Dim areaOfZone As Double = zoneData.floorArea
                    ' The size factor is rounded to two decimals before scaling. For example,
                    ' 1.157 becomes 1.16, so a load of 5000 becomes 5800. The building total below
                    ' applies the same rounding, so the two agree.
                    Dim sizeFractionOfZone As Single = Math.Round(zoneKVP.Value.SizeFactor, 2)
                    ' The zone's position in the global ordered name list, stored on each row as
                    ' orderInt.
                    Dim zoneIndex As Integer = DesignDayGlobals.orderedZoneNameList.IndexOf(zoneKVP.Value.name)

                    ' Zone-level figures are copied onto every element row of the zone, so each
                    ' row carries both element and zone values. A zero volume or floor area makes
                    ' the per-volume or per-area value Infinity or NaN, since these are Double
                    ' divisions.
                    For Each beRes As KeyValuePair(Of String, BEresults) In beNameToBeResult
                        beRes.Value.totalBEHeatLoss = totalBeHeatLoss
                        beRes.Value.DesignZoneDB = zoneKVP.Value.ZoneTemp
                        beRes.Value.ventilation = zoneKVP.Value.Ventilation
                        beRes.Value.infiltration = zoneKVP.Value.Infiltration
                        beRes.Value.volume = airVolume
                        beRes.Value.infLoss = infLoss
                        beRes.Value.ventLoss = ventLoss
                        beRes.Value.airMovementLoss = airMovementLoss
                        beRes.Value.totalZoneHeatLoss = totalHeatingLoad * sizeFractionOfZone
                        beRes.Value.totalZoneHeatLossPerVolume = (totalHeatingLoad * sizeFractionOfZone) / airVolume
                        beRes.Value.floorArea = areaOfZone
                        beRes.Value.totalZoneHeatLossPerFloorArea = (totalHeatingLoad * sizeFractionOfZone) / areaOfZone
                        beRes.Value.sizeFactor = zoneKVP.Value.SizeFactor
                        beRes.Value.orderInt = zoneIndex
                        beRes.Value.emitterType = zoneKVP.Value.EmitterType
                        beRes.Value.radprop = zoneKVP.Value.RadiantProportion

                        beResults.Add(beRes.Value)

                        ' Building-level element rows are keyed by element name across all zones,
                        ' summing area and loss; only name, area and loss are kept.
                        If buildingBeResults.ContainsKey(beRes.Key) Then
                            With buildingBeResults(beRes.Key)
                                .SurfaceArea += beRes.Value.SurfaceArea
                                .heatLoss += beRes.Value.heatLoss
                            End With
                        Else
                            Dim newBuildBERes As New BuildingBEResults
                            newBuildBERes.Name = beRes.Value.Name
                            newBuildBERes.SurfaceArea = beRes.Value.SurfaceArea
                            newBuildBERes.heatLoss = beRes.Value.heatLoss

                            buildingBeResults.Add(newBuildBERes.Name, newBuildBERes)
                        End If
                    Next


                    ' Whole-building totals accumulate zone by zone in SI units; the per-area
                    ' figure is derived after the loop.
                    With buildingResults
                        .airMovementLoss += airMovementLoss
                        .floorArea += areaOfZone
                        .infLoss += infLoss
                        .ventLoss += ventLoss
                        .totalBEHeatLoss += totalBeHeatLoss
                        .totalHeatLoss += totalHeatingLoad * Math.Round(zoneKVP.Value.SizeFactor, 2)
                        .volume += airVolume
                    End With

                    If progress IsNot Nothing Then
                        ' Each exported zone adds 40 divided by the number of reported zones. With
                        ' three zones the value reaches 53.33 and is reported truncated as 53.
                        progressVal += (1 / reportedHDDZones.Count) * 40
                        progress.Report(CInt(Int(progressVal)))
                    End If
                End If
            Next

            ' Computed in SI before any conversion. With no exported zones both totals are 0 and
            ' the Double division gives NaN.
            buildingResults.totalHeatLossPerFloorArea = buildingResults.totalHeatLoss / buildingResults.floorArea


            '//Create report items.
            Dim buildingBeResultsColl As New Collection
            For Each bldRes As KeyValuePair(Of String, BuildingBEResults) In buildingBeResults
                buildingBeResultsColl.Add(bldRes.Value)
            Next

            Dim buildingResultsColl As New Collection
            buildingResultsColl.Add(buildingResults)


            ' The collection holds only the building summary, so this loop runs once. Each value
            ' is loaded into a converter as SI and read back as the display value, overwriting the
            ' SI figure in place.
            For Each theBuildingRes As BuildingResults In buildingResultsColl
                TuArea.SetSIVal(theBuildingRes.floorArea)
                theBuildingRes.floorArea = TuArea.GetDisplayVal()

                TuVolume.SetSIVal(buildingResults.volume)
                theBuildingRes.volume = TuVolume.GetDisplayVal()

                TuPower.SetSIVal(theBuildingRes.totalBEHeatLoss)
                theBuildingRes.totalBEHeatLoss = TuPower.GetDisplayVal()
                TuPower.SetSIVal(theBuildingRes.infLoss)
                theBuildingRes.infLoss = TuPower.GetDisplayVal()
                TuPower.SetSIVal(theBuildingRes.ventLoss)
                theBuildingRes.ventLoss = TuPower.GetDisplayVal()
                TuPower.SetSIVal(theBuildingRes.airMovementLoss)
                theBuildingRes.airMovementLoss = TuPower.GetDisplayVal()
                TuPower.SetSIVal(theBuildingRes.totalHeatLoss)
                theBuildingRes.totalHeatLoss = TuPower.GetDisplayVal()

                TuPowerPerArea.SetSIVal(theBuildingRes.totalHeatLossPerFloorArea)
                theBuildingRes.totalHeatLossPerFloorArea = TuPowerPerArea.GetDisplayVal()

                ' Per-volume is derived from the already converted loss and volume, so it comes
                ' out in display power per display volume without a separate converter.
                theBuildingRes.totalHeatLossPerVolume = theBuildingRes.totalHeatLoss / theBuildingRes.volume
            Next

            ' Building element rows only need their loss and area converted.
            For Each theBBuildingRes As BuildingBEResults In buildingBeResultsColl
                TuPower.SetSIVal(theBBuildingRes.heatLoss)
                theBBuildingRes.heatLoss = TuPower.GetDisplayVal()

                TuArea.SetSIVal(theBBuildingRes.SurfaceArea)
                theBBuildingRes.SurfaceArea = TuArea.GetDisplayVal()
            Next

            ' Element rows: ventilation, infiltration, size factor, radiant proportion, emitter
            ' type and order are left as stored.
            For Each theBRes As BEresults In beResults
                TuArea.SetSIVal(theBRes.floorArea)
                theBRes.floorArea = TuArea.GetDisplayVal()

                TuVolume.SetSIVal(theBRes.volume)
                theBRes.volume = TuVolume.GetDisplayVal()

                TuTemp.SetSIVal(theBRes.DesignZoneDB)
                theBRes.DesignZoneDB = TuTemp.GetDisplayVal()

                TuArea.SetSIVal(theBRes.SurfaceArea)
                theBRes.SurfaceArea = TuArea.GetDisplayVal()

                TuPower.SetSIVal(theBRes.heatLoss)
                theBRes.heatLoss = TuPower.GetDisplayVal()

                TuPower.SetSIVal(theBRes.totalBEHeatLoss)
                theBRes.totalBEHeatLoss = TuPower.GetDisplayVal()

                TuPower.SetSIVal(theBRes.infLoss)
                theBRes.infLoss = TuPower.GetDisplayVal()
                TuPower.SetSIVal(theBRes.ventLoss)
                theBRes.ventLoss = TuPower.GetDisplayVal()
                TuPower.SetSIVal(theBRes.airMovementLoss)
                theBRes.airMovementLoss = TuPower.GetDisplayVal()
                TuPower.SetSIVal(theBRes.totalZoneHeatLoss)
                theBRes.totalZoneHeatLoss = TuPower.GetDisplayVal()

                TuPowerPerArea.SetSIVal(theBRes.totalZoneHeatLossPerFloorArea)
                theBRes.totalZoneHeatLossPerFloorArea = TuPowerPerArea.GetDisplayVal()

                ' As for the building row, per-volume uses the converted loss and volume.
                theBRes.totalZoneHeatLossPerVolume = theBRes.totalZoneHeatLoss / theBRes.volume

                If progress IsNot Nothing Then
                    ' Adds 10 divided by the row count for each row; with no rows the loop does
                    ' not run and no progress is added.
                    progressVal += (1 / beResults.Count) * 10
                    progress.Report(CInt(Int(progressVal)))
                End If
            Next

            ' These names must match the datasets in the embedded report definition; the three
            ' collections feed its three tables.
            Dim beResultReportData = New Microsoft.Reporting.WinForms.ReportDataSource("DesignDayWizard_BEresults", beResults)
            AddDataSourceToList(beResultReportData)

            Dim buildingBeResultsReportData = New Microsoft.Reporting.WinForms.ReportDataSource("DesignDayWizard_BuildingBEResults", buildingBeResultsColl)
            AddDataSourceToList(buildingBeResultsReportData)

            Dim buildingResultReportData = New Microsoft.Reporting.WinForms.ReportDataSource("DesignDayWizard_BuildingResults", buildingResultsColl)
            AddDataSourceToList(buildingResultReportData)

            ' Must run before ClearTasConvTasUnits, because it converts the exterior dry bulb and
            ' reads the converters' unit strings.
            GenerateParameters()

            ClearTasConvTasUnits()
            CloseTSDFile()

            If progress IsNot Nothing Then
                progress.Report(100)
            End If
        Catch ex As Exception
            ' On any failure the TSD file is closed here as well before the exception is passed
            ' on.
            CloseTSDFile()
            Throw ex
        End Try
    End Sub

    Private Sub GenerateParameters()
        ' The exterior dry bulb comes from the first DryBulb entry of the weather data, converted
        ' to the display temperature unit.
        TuTemp.SetSIVal(weatherData.DryBulb(1))
        Dim dbTemp As Double = TuTemp.GetDisplayVal()

        AddParameterToList("ExtDryBulb", CStr(dbTemp))
        AddParameterToList("BuildingName", buildingName)
        ' Backslashes become slashes, so one split finds the file name with either separator:
        ' C:\jobs\office.tbd gives office.tbd.
        AddParameterToList("TBDFileName", DesignDayGlobals.TBDFilePath.Replace("\", "/").Split("/"c).Last())
        ' Unit-bearing labels combine a resource key with the current display unit strings,
        ' matching the converted values in the data sources.
        AddParameterToList("HeatedBuildingArea", FmtStr("HeatSizingReportRDLC_HeatedBuildingArea", TuArea.GetUnitString))
        AddParameterToList("HeatedBuildingVolume", FmtStr("HeatSizingReportRDLC_HeatedBuildingVolume", TuVolume.GetUnitString))
        AddParameterToList("BuildingHeatLossFabric", FmtStr("HeatSizingReportRDLC_BuildingHeatLossFabric", TuPower.GetUnitString))
        AddParameterToList("InfLoss", FmtStr("HeatSizingReportRDLC_InfLoss", TuPower.GetUnitString))
        AddParameterToList("TotalBuildingHeatLoss", FmtStr("HeatSizingReportRDLC_TotalBuildingHeatLoss", TuPower.GetUnitString))
        AddParameterToList("TotalBuildingHeatLossPerArea", FmtStr("HeatSizingReportRDLC_TotalBuildingHeatLossPerArea", TuPower.GetUnitString, TuArea.GetUnitString))
        AddParameterToList("TotalBuildingHeatLossPerVolume", FmtStr("HeatSizingReportRDLC_TotalBuildingHeatLossPerVolume", TuPower.GetUnitString, TuVolume.GetUnitString))
        AddParameterToList("HeatLossConv", FmtStr("HeatSizingReportRDLC_HeatLossConv", TuPower.GetUnitString))
        AddParameterToList("TotalSurfaceArea", FmtStr("HeatSizingReportRDLC_TotalSurfaceArea", TuArea.GetUnitString))
        AddParameterToList("BEName", RM.GetString("HeatSizingReportRDLC_BEName"))
        AddParameterToList("BuildingBETableHeader", RM.GetString("HeatSizingReportRDLC_BuildingBETableHeader"))
        AddParameterToList("BuildingSummHeader", RM.GetString("HeatSizingReportRDLC_BuildingSummHeader"))
        AddParameterToList("FloorArea", FmtStr("HeatSizingReportRDLC_FloorArea", TuArea.GetUnitString))
        AddParameterToList("Volume", FmtStr("HeatSizingReportRDLC_Volume", TuVolume.GetUnitString))
        AddParameterToList("ExtDB", FmtStr("HeatSizingReportRDLC_ExtDB", TuTemp.GetUnitString))
        AddParameterToList("ZoneDB", FmtStr("HeatSizingReportRDLC_ZoneDB", TuTemp.GetUnitString))
        AddParameterToList("Vent", FmtStr("HeatSizingReportRDLC_Vent", TuVent.GetUnitString))
        AddParameterToList("Inf", FmtStr("HeatSizingReportRDLC_Inf", TuVent.GetUnitString))
        AddParameterToList("TotalHLforZone", FmtStr("HeatSizingReportRDLC_TotalHLforZone", TuPower.GetUnitString))
        AddParameterToList("TotalHLforZoneperArea", FmtStr("HeatSizingReportRDLC_TotalHLforZoneperArea", TuPower.GetUnitString, TuArea.GetUnitString))
        AddParameterToList("TotalHLforZoneperVolume", FmtStr("HeatSizingReportRDLC_TotalHLforZoneperVolume", TuPower.GetUnitString, TuVolume.GetUnitString))
        AddParameterToList("SizeFraction", RM.GetString("HeatSizingReportRDLC_SizeFraction"))
        AddParameterToList("ZoneBETableHeader", RM.GetString("HeatSizingReportRDLC_ZoneBETableHeader"))
        AddParameterToList("ZoneHeatLossHeader", RM.GetString("HeatSizingReportRDLC_ZoneHeatLossHeader"))
        AddParameterToList("TandD", RM.GetString("HeatSizingReportRDLC_TandD"))
        AddParameterToList("BuildingNameLabel", RM.GetString("HeatSizingReportRDLC_BuildingNameLabel"))
        AddParameterToList("TBDLabel", RM.GetString("HeatSizingReportRDLC_TBDLabel"))
        AddParameterToList("ProjectDetails", RM.GetString("HeatSizingReportRDLC_ProjectDetails"))
        AddParameterToList("ReportTitle", RM.GetString("HeatSizingReportRDLC_ReportTitle"))
        AddParameterToList("BuildingSummary", RM.GetString("HeatSizingReportRDLC_BuildingSummary"))
        AddParameterToList("EmitterType", RM.GetString("HeatSizingReportRDLC_EmitterType"))
        AddParameterToList("RadiantProportion", RM.GetString("HeatSizingReportRDLC_RadiantProportion"))
        AddParameterToList("ZoneByZoneTable", RM.GetString("HeatSizingReportRDLC_ZoneByZoneTable"))
        AddParameterToList("Zone", RM.GetString("HeatSizingReportRDLC_Zone"))
        AddParameterToList("FabricHLTable", FmtStr("HeatSizingReportRDLC_FabricHLTable", TuPower.GetUnitString))
        AddParameterToList("TotalZoneHLTable", FmtStr("HeatSizingReportRDLC_TotalZoneHLTable", TuPower.GetUnitString))
        AddParameterToList("AirMovementLoss", FmtStr("HeatSizingReportRDLC_AirMovementLoss", TuPower.GetUnitString))
        AddParameterToList("VentLoss", FmtStr("HeatSizingReportRDLC_VentLoss", TuPower.GetUnitString))
        AddParameterToList("NA", RM.GetString("CoolingReportRDLC_NA"))
        AddParameterToList("NoHeating", RM.GetString("HeatSizingReportRDLC_NoHeating"))

        ' Empty when every reported zone was exported.
        AddParameterToList("NonOutputZones", zonesNotExportedToTSDString)

        AddParameterToList("DesignConditionNameLabel", RM.GetString("HeatSizingReportRDLC_DesignConditionLabel"))
        ' Without a station name only the design condition is shown. Otherwise the station name is
        ' lowered before title casing, because TextInfo.ToTitleCase leaves all-capital words
        ' unchanged, so LONDON becomes London.
        If weatherStationName Is Nothing Then
            AddParameterToList("DesignConditionName", ASHRAEEnums.ToFullString(designCondition))
        Else
            Dim theCultureInfo As Globalization.TextInfo = Globalization.CultureInfo.CurrentCulture.TextInfo
            AddParameterToList("DesignConditionName", $"{theCultureInfo.ToTitleCase(weatherStationName.ToLower())} {ASHRAEEnums.ToFullString(designCondition)}")
        End If
    End Sub

    Private Function FindZones(simData As TSD.SimulationData) As Dictionary(Of String, Integer)
        ' Keys are zone GUIDs and values are the 1-based zone numbers. No zones gives an empty
        ' map, and a repeated GUID makes Add throw.
        Dim zoneNamesToIndex As New Dictionary(Of String, Integer)
        Dim zoneCount As Integer = simData.GetBuildingData().zoneCount
        Dim zoneNumber As Integer = 1
        Dim zoneName As String = Nothing

        For zoneNumber = 1 To zoneCount
            zoneName = simData.GetBuildingData().GetZoneData(zoneNumber).zoneGUID
            zoneNamesToIndex.Add(zoneName, zoneNumber)
        Next

        Return zoneNamesToIndex
    End Function

End Class
