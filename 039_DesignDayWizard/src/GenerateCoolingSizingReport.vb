' Builds the data behind a cooling design-day sizing report. It starts with 24 hours of weather
' for the design day. Then, for each exported zone, it reads the internal-condition profiles and
' places them next to the simulated hourly gains and cooling load from the TSD results. The
' constructor stores the zones to report. GenerateReportData then works through the weather table,
' the design condition lookup, zone indexing and the zone rows, in that order. Every SI value is
' converted to display units through shared converter objects such as TuRad and TuTemp.
' ExtractICProfileData turns one profile into 24 hourly values and marks function-driven hours
' with -1, and GenerateParameters supplies the labels and header values that the RDLC layout
' reads.
Imports DesignDayWizard.Data.ASHRAE.ASHRAEEnums

''' <summary>
''' Supplies the cooling report's RDLC resource name and its data. It closes the TSD file through
''' CloseTSDFile both after a successful run and before rethrowing a failure.
''' </summary>
Public Class GenerateCoolingSizingReport
    Inherits Base1DesignConditionReport

    ''' <summary>
    ''' Stays empty unless a zone marked for export was not exported to the TSD. It then holds one
    ''' localized notice, set only once however many zones are skipped, which becomes the
    ''' NonOutputZones parameter.
    ''' </summary>
    Private zonesNotExportedToTSDString As String = ""
    ''' <summary>
    ''' Read from the TBD building while its lock is held in the zone loop. It stays empty if no
    ''' zone gets that far, and it is passed on as the BuildingName parameter.
    ''' </summary>
    Private buildingName As String = ""
    ''' <summary>
    ''' Manifest name of the embedded RDLC layout. The data source names and parameter names added
    ''' below must match the names this layout uses.
    ''' </summary>
    Private _ReportEmbeddedResource As String = "DesignDayWizard.CoolingSizingReport.rdlc"

    Public Overrides ReadOnly Property ReportEmbeddedResource As String
        Get
            Return _ReportEmbeddedResource
        End Get
    End Property

    ''' <summary>
    ''' Passes the shared inputs to the base constructor first, so the base is set up even if the
    ''' zone check below then throws.
    ''' </summary>
    Public Sub New(theBuilding As TBD.Building, theTsdFilepath As String,
                    designConditionType As DesignDayWizard.Data.ASHRAE.ASHRAEEnums.DesignConditionType,
                    theWeatherData As WeatherDayForGraphs, zonesToReport As List(Of pnlCDDZoneSetup.TBDItem), theWeatherStation As String)
        MyBase.New(theBuilding, theTsdFilepath, designConditionType, theWeatherData, theWeatherStation)

        ' A null list is rejected here because GenerateReportData reads CoolingDDZones.First
        ' without checking it.
        If zonesToReport Is Nothing Then
            Throw New ArgumentException("The zonesToReport parameter cannot be null!")
        Else
            CoolingDDZones = zonesToReport
        End If
    End Sub

    ''' <summary>
    ''' Fills the two report data sources and the parameter list. Progress reaches 10% after the
    ''' weather table, then shares up to 90% more over the zones, and ends with a final 100. On any
    ''' exception the TSD file is closed and the exception is rethrown.
    ''' </summary>
    Public Overrides Sub GenerateReportData(progress As IProgress(Of Integer))
        Try
            ' set up the units for the tsd conversions
            InitTasConvTasUnits()

            'Keep track of Progress %, out of 100%
            Dim PercentComplete As Double = 0
            'The weather data table
            Dim tblWeatherData As New Collection
            Dim aWeatherRow As CDDWeatherDataReport
            ' Hours run from 1 to 24 to match the weatherData indexers. Each converter is loaded
            ' with an SI value and read back straight away, because one instance such as TuRad is
            ' reused for several quantities in turn.
            For hour As Integer = 1 To 24
                aWeatherRow = New CDDWeatherDataReport
                With aWeatherRow
                    ' Cloud cover and humidity are only rounded, not converted, and wind direction
                    ' is copied across unchanged.
                    .CloudCover = Math.Round(weatherData.CloudCover(hour), 2, MidpointRounding.AwayFromZero)
                    TuRad.SetSIVal(weatherData.DiffuseRadiation(hour))
                    .DiffuseRadiation = Math.Round(TuRad.GetDisplayVal, 2, MidpointRounding.AwayFromZero)
                    TuTemp.SetSIVal(weatherData.DryBulb(hour))
                    .DryBulb = Math.Round(TuTemp.GetDisplayVal, 2, MidpointRounding.AwayFromZero)
                    ' The default indexer of weatherData supplies the global radiation.
                    TuRad.SetSIVal(weatherData(hour))
                    .GlobalRadiation = Math.Round(TuRad.GetDisplayVal, 2, MidpointRounding.AwayFromZero)
                    .Hour = hour
                    .Humidity = Math.Round(weatherData.Humidity(hour), 2, MidpointRounding.AwayFromZero)
                    .WindDirection = weatherData.WindDirection(hour)
                    TuSpeed.SetSIVal(weatherData.WindSpeed(hour))
                    .WindSpeed = Math.Round(TuSpeed.GetDisplayVal, 2, MidpointRounding.AwayFromZero)
                End With
                tblWeatherData.Add(aWeatherRow)
            Next

            ' The weather table accounts for the first 10% of progress. Progress reporting is
            ' optional, so each report call is guarded.
            If progress IsNot Nothing Then
                PercentComplete += 10
                progress.Report(CInt(Int(PercentComplete)))
            End If
            Dim anItem As pnlCDDZoneSetup.ZoneItemCDD = Nothing
            Dim ICName As String = Nothing
            Dim anIC As TBD.InternalCondition = Nothing
            Dim aZoneData As TSD.ZoneData = Nothing
            Dim tblZoneResults As New Collection
            Dim tblZoneData As New Collection
            ' Despite its name, this holds the peak hourly cooling load of the current zone in SI
            ' units, and later that peak multiplied by the size factor.
            Dim totalCooling As Single = 0
            Dim hasCooling As Boolean = False   'If any zone in the building contains cooling, set to true

            'create a dictionary between zones and their corresponding z-index
            'get the correct design condition
            Dim i As Integer = 0
            Dim aDesignCondition As TSD.CoolingDesignData = Nothing
            ' Design conditions are indexed from 0, and the list ends at the first Nothing. The
            ' first entry whose name equals the full string of designCondition wins. For example,
            ' a match at index 2 exits the loop with i = 2 and aDesignCondition set.
            While SimData.GetCoolingDesignData(i) IsNot Nothing
                aDesignCondition = SimData.GetCoolingDesignData(i)
                If aDesignCondition.name = DesignDayWizard.Data.ASHRAE.ASHRAEEnums.ToFullString(designCondition) Then
                    Exit While
                End If
                aDesignCondition = Nothing
                i += 1
            End While
            ' aDesignCondition is Nothing here when no entry is named after designCondition.
            If aDesignCondition Is Nothing Then
                Throw New Exception(Misc.rm.GetString("BaseReport_CannotFindDesignCondition"))
            End If

            ' Zone numbers start at 1 here. The loop stops at the first missing zone in the
            ' building data but reads each GUID from the design condition's zone data, so both
            ' must use the same numbering. A GUID that appears twice makes Dictionary.Add throw
            ' ArgumentException.
            Dim z As Integer = 1
            Dim zoneIndexDict As New Dictionary(Of String, Integer)
            ' All hourly profile lookups and TSD lookups below use the first day of the design
            ' condition.
            Dim day As Integer = aDesignCondition.firstDay
            While SimData.GetBuildingData.GetZoneData(z) IsNot Nothing
                zoneIndexDict.Add(aDesignCondition.GetZoneData(z).zoneGUID, z)
                z += 1
            End While
            ' Only the zones of the first item in CoolingDDZones are reported. An empty
            ' CoolingDDZones makes First throw InvalidOperationException.
            For Each zoneEntry As KeyValuePair(Of String, pnlCDDZoneSetup.ZoneItemCDD) In CoolingDDZones.First.zones
                anItem = zoneEntry.Value

                ' Zones not marked for export are skipped silently. Zones marked for export but
                ' missing from the TSD are skipped as well, and leave only the generic notice
                ' behind.
                If anItem.Export = False Then Continue For
                If anItem.isExportedToTSD = False Then
                    If zonesNotExportedToTSDString = "" Then
                        zonesNotExportedToTSDString = Misc.rm.GetString("Reports_ZoneSetupButNotReported")
                    End If
                    Continue For
                End If

                ' These receive function text from ExtractICProfileData and stay Nothing unless
                ' the profile is function-driven. Both are copied into the zone row.
                Dim ventilationFunction As String = Nothing
                Dim lightingFunction As String = Nothing
                Dim infiltration, ventilation, lighting, sensibleOccupancy, latentOccupancy, sensibleEquipment, latentEquipment, coolingSetpoint As Single()

                'LOCK THE THREAD WHILE INFORMATION IS COLLECTED FROM THE TBD
                'ADDED THE INTERNAL CONDITION DATA RETRIEVAL SO AS TO NOT HAVE TO CALL
                'INTO OBJECTS AND LOCK THREADS FOR EACH HOUR
                SyncLock DesignDayGlobals.tbdLock
                    'get internal condition from dictionary only once per zone iteration (not once for every extract profile data call)
                    ICName = "CDD - " & anItem.AssignedIC
                    ' The internal condition is looked up by the prefix "CDD - " plus the zone's
                    ' assigned name. A missing key throws KeyNotFoundException, which ends the
                    ' whole report rather than just this zone.
                    anIC = DesignDayGlobals.CoolingICsDict(ICName)
                    building.FindZone(anItem.guid)
                    ' Throws KeyNotFoundException when the zone's GUID was not found among the
                    ' design condition's zones.
                    aZoneData = aDesignCondition.GetZoneData(zoneIndexDict(anItem.guid))
                    ' Reset for each zone so that one zone's peak and cooling flag never carry
                    ' over into the next.
                    totalCooling = 0
                    hasCooling = False

                    ' Get the list of hourly data
                    infiltration = ExtractICProfileData(anIC, TBD.Profiles.ticI, Nothing, day)
                    ' Only ventilation and lighting get a variable for the function text. The
                    ' other profiles pass Nothing, so any function text returned for them is
                    ' dropped.
                    ventilation = ExtractICProfileData(anIC, TBD.Profiles.ticV, ventilationFunction, day)
                    lighting = ExtractICProfileData(anIC, TBD.Profiles.ticLG, lightingFunction, day)
                    sensibleOccupancy = ExtractICProfileData(anIC, TBD.Profiles.ticOSG, Nothing, day)
                    latentOccupancy = ExtractICProfileData(anIC, TBD.Profiles.ticOLG, Nothing, day)
                    sensibleEquipment = ExtractICProfileData(anIC, TBD.Profiles.ticESG, Nothing, day)
                    latentEquipment = ExtractICProfileData(anIC, TBD.Profiles.ticELG, Nothing, day)
                    coolingSetpoint = ExtractICProfileData(anIC, TBD.Profiles.ticUL, Nothing, day)

                    'get some building information
                    buildingName = building.name

                    '----- Now get the tsd information for the zone
                End SyncLock

                ' TSD results are read after the lock is released. Each call returns the design
                ' day's values for one result type, which are read below with hours 1 to 24.
                Dim tsdSolGain As Array = aZoneData.GetDailyZoneResult(day, TSD.tsdZoneArray.solarGain)
                Dim tsdLightingGain As Array = aZoneData.GetDailyZoneResult(day, TSD.tsdZoneArray.lightingGain)
                Dim tsdInfVenGain As Array = aZoneData.GetDailyZoneResult(day, TSD.tsdZoneArray.infVentGain)
                Dim tsdAirMvmntGain As Array = aZoneData.GetDailyZoneResult(day, TSD.tsdZoneArray.airMovementGain)
                Dim tsdBldgHeatTrnsf As Array = aZoneData.GetDailyZoneResult(day, TSD.tsdZoneArray.buildingHeatTransfer)
                Dim tsdExtCondOpaque As Array = aZoneData.GetDailyZoneResult(day, TSD.tsdZoneArray.externalConductionOpaque)
                Dim tsdExtCondGlazing As Array = aZoneData.GetDailyZoneResult(day, TSD.tsdZoneArray.externalConductionGlazing)
                Dim tsdOccSensGain As Array = aZoneData.GetDailyZoneResult(day, TSD.tsdZoneArray.occupantSensibleGain)
                Dim tsdEquipSensGain As Array = aZoneData.GetDailyZoneResult(day, TSD.tsdZoneArray.equipmentSensibleGain)
                Dim tsdCoolingLoad As Array = aZoneData.GetDailyZoneResult(day, TSD.tsdZoneArray.coolingLoad)

                ' Zone-level row. It is not added to a collection itself but reaches the report
                ' through the ParentZoneDataObject of each of its 24 hourly rows.
                Dim z_row As New CDDZoneDataReport
                ' Fill in the values for the row

                'Write Hourly results
                For hour As Integer = 1 To 24
                    Dim zoneResultsRow As New CDDICAndZoneResultsDataReport
                    With zoneResultsRow
                        .ParentZoneDataObject = z_row
                        .Hour = hour
                        ' Infiltration is stored as extracted, without rounding or unit
                        ' conversion.
                        .Infiltration = infiltration(hour)


                        ' -1 is the marker that ExtractICProfileData writes for function-driven
                        ' hours, so the cell shows localized text instead of a number. The
                        ' function itself is recorded once on the zone row.
                        If ventilation(hour) = -1 Then
                            .Ventilation = Misc.rm.GetString("CoolingReportRDLC_Function")
                        Else
                            .Ventilation = Math.Round(ventilation(hour), 2, MidpointRounding.AwayFromZero)
                        End If

                        If lighting(hour) = -1 Then
                            .Lighting = Misc.rm.GetString("CoolingReportRDLC_Function")
                        Else
                            ' From SI Watts/m2 to rIP Btu/hr.ft2
                            TuRad.SetSIVal(lighting(hour))


                            .Lighting = Math.Round(TuRad.GetDisplayVal, 2, MidpointRounding.AwayFromZero)
                        End If

                        'Sensible and latent occupancy
                        ' JUST CONVERT AND PUT THE VALUES INTO THE REPORT
                        ' From SI Watts/m2 to rIP Btu/hr.ft2
                        TuHeatGainBTU.SetSIVal(sensibleOccupancy(hour))
                        ' Occupancy gains go through TuHeatGainBTU while equipment gains go
                        ' through TuRad. Neither is rounded, unlike lighting and ventilation.
                        .SensibleOccupancy = TuHeatGainBTU.GetDisplayVal
                        TuHeatGainBTU.SetSIVal(latentOccupancy(hour))
                        .latentOccupancy = TuHeatGainBTU.GetDisplayVal

                        'Sensible and latent equipment
                        ' JUST CONVERT AND PUT THE VALUES INTO THE REPORT
                        ' From SI Watts/m2 to rIP Btu/hr.ft2
                        TuRad.SetSIVal(sensibleEquipment(hour))
                        .SensibleEquipment = TuRad.GetDisplayVal
                        TuRad.SetSIVal(latentEquipment(hour))
                        .LatentEquipment = TuRad.GetDisplayVal

                        'Cooling setpoint
                        If coolingSetpoint(hour) = 150 Then
                            ' A setpoint of exactly 150 is shown as the localized no-cooling text.
                            ' Any other value is converted and flags the zone, so one such hour is
                            ' enough to mark the zone as having cooling.
                            .CoolingSetpoint = Misc.rm.GetString("CoolingReportRDLC_NoCooling")
                        Else
                            TuTemp.SetSIVal(coolingSetpoint(hour))
                            .CoolingSetpoint = Math.Round(TuTemp.GetDisplayVal, 2, MidpointRounding.AwayFromZero)
                            hasCooling = True
                        End If

                        ' TSD results
                        'Solar gain
                        TuBTU.SetSIVal(tsdSolGain(hour))
                        .SolarGain = TuBTU.GetDisplayVal
                        'LightingGainTSDResults
                        TuBTU.SetSIVal(tsdLightingGain(hour))
                        .LightingResults = TuBTU.GetDisplayVal
                        'InfVentGain 
                        TuBTU.SetSIVal(tsdInfVenGain(hour))
                        .InfVentGain = TuBTU.GetDisplayVal
                        'AirMovementGain 
                        TuBTU.SetSIVal(tsdAirMvmntGain(hour))
                        .AirMovementGain = TuBTU.GetDisplayVal
                        'Building heat transfer 
                        TuBTU.SetSIVal(tsdBldgHeatTrnsf(hour))
                        .BuildingHeatTransfer = TuBTU.GetDisplayVal
                        'ExtCond 
                        TuBTU.SetSIVal(tsdExtCondOpaque(hour) + tsdExtCondGlazing(hour))
                        .ExternalConduction = TuBTU.GetDisplayVal
                        'SensibleOccupancyAndEquipmentGain 
                        TuBTU.SetSIVal(tsdOccSensGain(hour) + tsdEquipSensGain(hour))
                        .SensibleOccupancyAndEquipmentGain = TuBTU.GetDisplayVal
                        'RequiredCooling 
                        TuBTU.SetSIVal(tsdCoolingLoad(hour))
                        ' Keeps the largest SI hourly load. Because the running value starts at 0,
                        ' a zone whose loads are all negative reports a peak of 0. For example,
                        ' hourly loads of 3200, 4100 and 3900 W leave 4100.
                        If TuBTU.GetSIVal > totalCooling Then
                            totalCooling = TuBTU.GetSIVal
                        End If
                        ' Add to list
                        .HourlyCoolingLoad = TuBTU.GetDisplayVal
                    End With
                    tblZoneResults.Add(zoneResultsRow)
                Next

                ' The size factor is applied to the peak only after all hours are scanned, so the
                ' hourly rows keep their unscaled loads. For example, a 4100 W peak with factor
                ' 1.2 becomes 4920 W.
                totalCooling *= anItem.SizeFactor
                With z_row
                    .ZoneName = anItem.name
                    .LightingFunction = lightingFunction
                    .VentilationFunction = ventilationFunction
                    .SizeFactor = anItem.SizeFactor

                    TuArea.SetSIVal(aZoneData.floorArea)
                    .Area = TuArea.GetDisplayVal
                    TuVolume.SetSIVal(aZoneData.volume)
                    .Volume = TuVolume.GetDisplayVal

                    TuBTU.SetSIVal(totalCooling)
                    .CoolingLoad = TuBTU.GetDisplayVal
                    ' The per-area load divides the SI load by TuArea's SI area and then converts
                    ' the result. For example, 4920 W over 82 m² gives 60 W/m² before conversion.
                    ' The per-volume load below instead divides the two display values.
                    TuHeatGainBTU.SetSIVal(totalCooling / TuArea.GetSIVal)
                    .CoolingLoadPerArea = TuHeatGainBTU.GetDisplayVal
                    .CoolingLoadPerVolume = TuBTU.GetDisplayVal / TuVolume.GetDisplayVal

                    .HasCooling = hasCooling
                    ' IndexOf returns -1 when the zone name is not in orderedZoneNameList, so such
                    ' zones get a sort key of -1.
                    .ReportOrderInt = DesignDayGlobals.orderedZoneNameList.IndexOf(anItem.name)
                End With
                If progress IsNot Nothing Then
                    ' Each zone in the first item's dictionary is worth an equal share of the
                    ' remaining 90%. Skipped zones leave the loop before this point, so progress
                    ' can stay below 100 until the final report. For example, 4 exported zones add
                    ' 22.5 each and are reported as 32, 55, 77 and 100.
                    PercentComplete += (1 / CoolingDDZones.First.zones.Count) * 90
                    progress.Report(CInt(Int(PercentComplete)))
                End If

            Next

            ' Only two data sources are added, because zone-level values travel inside the hourly
            ' rows through their parent reference.
            Dim rdsWeatherData As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource("DesignDayWizard_CDDWeatherDataReport", tblWeatherData)
            AddDataSourceToList(rdsWeatherData)

            Dim rdsZoneData As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource("DesignDayWizard_CDDICAndZoneResultsDataReport", tblZoneResults)
            AddDataSourceToList(rdsZoneData)
            ' Runs after the zone loop because it reads buildingName and
            ' zonesNotExportedToTSDString. It runs before ClearTasConvTasUnits because its labels
            ' include the converters' unit strings.
            GenerateParameters()

            'Done with the tsd file
            ClearTasConvTasUnits()
            CloseTSDFile()
            If progress IsNot Nothing Then progress.Report(100)

        Catch ex As Exception
            ' Closes the TSD file before rethrowing, so a failure at any step does not leave it
            ' open.
            CloseTSDFile()
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Registers every label the RDLC layout reads, each taken from the localized resources. Labels
    ''' for measured quantities include the matching converter's unit string, so they agree with the
    ''' converted values in the data sources.
    ''' </summary>
    Private Sub GenerateParameters()
        AddParameterToList("Hour", Misc.rm.GetString("pnlCDDWeather_Graph_Hour"))
        AddParameterToList("GlobalRad", Misc.FmtStr("pnlCDDWeather_Graph_GlobalRad", TuRad.GetUnitString))
        AddParameterToList("DiffuseRad", Misc.FmtStr("pnlCDDWeather_Graph_DiffuseRad", TuRad.GetUnitString))
        AddParameterToList("CloudCover", Misc.rm.GetString("CoolingReportRDLC_CloudCover"))
        AddParameterToList("DBT", Misc.FmtStr("pnlCDDWeather_Graph_DBT", TuTemp.GetUnitString))
        AddParameterToList("RH", Misc.rm.GetString("CoolingReportRDLC_RH"))
        AddParameterToList("WindSpeed", Misc.FmtStr("CoolingReportRDLC_WindSpeed", TuSpeed.GetUnitString))
        AddParameterToList("WindDirection", Misc.rm.GetString("CoolingReportRDLC_WindDirection"))
        AddParameterToList("CDDReportTitle", Misc.rm.GetString("CoolingReportRDLC_Title"))
        AddParameterToList("Peaks", Misc.rm.GetString("CoolingReportRDLC_Peaks"))
        AddParameterToList("NA", Misc.rm.GetString("CoolingReportRDLC_NA"))
        AddParameterToList("WeatherData", Misc.rm.GetString("CoolingReportRDLC_WeatherData"))
        AddParameterToList("Infiltration", Misc.rm.GetString("CoolingReportRDLC_Inf"))
        AddParameterToList("Ventilation", Misc.rm.GetString("CoolingReportRDLC_Vent"))
        AddParameterToList("LightingGain", Misc.FmtStr("CoolingReportRDLC_LightingGain", TuRad.GetUnitString))
        AddParameterToList("CoolingSetpoint", Misc.FmtStr("CoolingReportRDLC_CoolingSetpoint", TuTemp.GetUnitString))
        AddParameterToList("SensEquipmentGain", Misc.FmtStr("CoolingReportRDLC_SensEquip", TuRad.GetUnitString))
        AddParameterToList("LatentEquipmentGain", Misc.FmtStr("CoolingReportRDLC_LatentEquip", TuRad.GetUnitString))
        AddParameterToList("SensOccupancyGain", Misc.FmtStr("CoolingReportRDLC_SensOccupancy", TuHeatGainBTU.GetUnitString))
        AddParameterToList("LatentOccupancyGain", Misc.FmtStr("CoolingReportRDLC_LatentOccupancy", TuHeatGainBTU.GetUnitString))
        AddParameterToList("LightingFunction", Misc.rm.GetString("CoolingReportRDLC_LightingFunction"))
        AddParameterToList("VentilationFunction", Misc.rm.GetString("CoolingReportRDLC_VentilationFunction"))
        AddParameterToList("Area", Misc.FmtStr("CoolingReportRDLC_Area", TuArea.GetUnitString))
        AddParameterToList("Volume", Misc.FmtStr("CoolingReportRDLC_Volume", TuVolume.GetUnitString))
        AddParameterToList("ZoneBreakdown", Misc.rm.GetString("CoolingReportRDLC_ZoneBreakdown"))
        AddParameterToList("ICSummary", Misc.rm.GetString("CoolingReportRDLC_ICSummary"))
        AddParameterToList("SizeFactor", Misc.rm.GetString("CoolingReportRDLC_SizeFactor"))
        AddParameterToList("SolarGain", Misc.FmtStr("CoolingReportRDLC_SolarGain", TuBTU.GetUnitString))
        AddParameterToList("LightingGainTSDResults", Misc.FmtStr("CoolingReportRDLC_LightingGain", TuBTU.GetUnitString))
        AddParameterToList("InfVentGain", Misc.FmtStr("CoolingReportRDLC_InfVentGain", TuBTU.GetUnitString))
        AddParameterToList("AirMovementGain", Misc.FmtStr("CoolingReportRDLC_AirMoveGain", TuBTU.GetUnitString))
        AddParameterToList("BuildingHeatTransfer", Misc.FmtStr("CoolingReportRDLC_BHTGain", TuBTU.GetUnitString))
        AddParameterToList("ExtCond", Misc.FmtStr("CoolingReportRDLC_ExtCondOp", TuBTU.GetUnitString))
        AddParameterToList("SensOccAndEquip", Misc.FmtStr("CoolingReportRDLC_SensibleOccAndEquip", TuBTU.GetUnitString))
        AddParameterToList("RequiredCooling", Misc.FmtStr("CoolingReportRDLC_HourlyCooling", TuBTU.GetUnitString))
        AddParameterToList("SensEnergyBreakdown", Misc.rm.GetString("CoolingReportRDLC_SensEnergyBreakdown"))
        AddParameterToList("PeakHourlySensCoolingLoad", Misc.FmtStr("CoolingReportRDLC_PeakHourlySensCoolingLoad", TuBTU.GetUnitString))
        AddParameterToList("CoolingLoadWithSF", Misc.FmtStr("CoolingReportRDLC_CoolingLoadWithSF", TuBTU.GetUnitString))
        AddParameterToList("CoolingLoadPerUnitAreaWithSF", Misc.FmtStr("CoolingReportRDLC_CoolingLoadPerAreaWithSF", TuHeatGainBTU.GetUnitString))
        ' Per-volume labels take two unit strings, the load unit and the volume unit, matching the
        ' division of display values used for CoolingLoadPerVolume.
        AddParameterToList("CoolingLoadPerUnitVolumeWithSF", Misc.FmtStr("CoolingReportRDLC_CoolingLoadPerVolumeWithSF", TuBTU.GetUnitString, TuVolume.GetUnitString))
        AddParameterToList("ReportedBuildingArea", Misc.FmtStr("CoolingReportRDLC_ReportedBuildingArea", TuArea.GetUnitString))
        AddParameterToList("ReportedBuildingVolume", Misc.FmtStr("CoolingReportRDLC_ReportedBuildingVolume", TuVolume.GetUnitString))
        AddParameterToList("BuildingSummary", Misc.rm.GetString("CoolingReportRDLC_BuildingSummary"))
        AddParameterToList("SumOfPeakZoneCoolingLoads", Misc.FmtStr("CoolingReportRDLC_SoPZCoolingLoads", TuBTU.GetUnitString))
        AddParameterToList("SumOfPeakZoneCoolingLoadsArea", Misc.FmtStr("CoolingReportRDLC_SoPZCoolingLoadsArea", TuHeatGainBTU.GetUnitString))
        AddParameterToList("SumOfPeakZoneCoolingLoadsVolume", Misc.FmtStr("CoolingReportRDLC_SoPZCoolingLoadsVolume", TuBTU.GetUnitString, TuVolume.GetUnitString))
        AddParameterToList("ZoneName", Misc.rm.GetString("CoolingReportRDLC_ZoneName"))
        AddParameterToList("ZoneByZoneBreakdownTable", Misc.rm.GetString("CoolingReportRDLC_ZoneByZoneBreakdown"))
        AddParameterToList("BuildingName", buildingName)
        ' Backslashes are changed to forward slashes so that the split keeps only the file name.
        ' For example, a\b\c.tbd gives c.tbd.
        AddParameterToList("TBDFileName", DesignDayGlobals.TBDFilePath.Replace("\", "/").Split("/"c).Last)
        AddParameterToList("TandD", Misc.rm.GetString("HeatSizingReportRDLC_TandD"))
        AddParameterToList("BuildingNameLabel", Misc.rm.GetString("HeatSizingReportRDLC_BuildingNameLabel"))
        AddParameterToList("TBDLabel", Misc.rm.GetString("HeatSizingReportRDLC_TBDLabel"))
        AddParameterToList("ProjectDetails", Misc.rm.GetString("HeatSizingReportRDLC_ProjectDetails"))

        AddParameterToList("NonOutputZones", zonesNotExportedToTSDString)
        AddParameterToList("DesignConditionNameLabel", Misc.rm.GetString("HeatSizingReportRDLC_DesignConditionLabel"))
        ' Without a station name, only the full string of the design condition is shown. Otherwise
        ' the station name is lowercased, title-cased under the current culture and placed in
        ' front of it, so CENTRAL STATION becomes Central Station.
        If weatherStationName Is Nothing Then
            AddParameterToList("DesignConditionName", ToFullString(designCondition))
        Else
            Dim textInfo As System.Globalization.TextInfo = System.Globalization.CultureInfo.CurrentCulture.TextInfo
            AddParameterToList("DesignConditionName", String.Format("{0} {1}", textInfo.ToTitleCase(weatherStationName.ToLower), ToFullString(designCondition)))
        End If
    End Sub


    ' Outputs
    '   Lighting
    '   Vent 
    Private Function ExtractICProfileData(InternalCondition As TBD.InternalCondition, profile As TBD.Profiles, ByRef functionString As String, ByVal CDDDay As Integer) As Single()
        ' Builds 24 hourly values for one profile on day CDDDay. Each value is the profile value
        ' times its factor, or setbackValue times factor where the attached schedule is 0.
        ' Function-driven hours get -1, and the function text is returned through functionString.
        Dim internalGains As TBD.InternalGain = InternalCondition.GetInternalGain
        Dim thermostat As TBD.Thermostat = InternalCondition.GetThermostat
        Dim outputProfile As TBD.profile = Nothing

        ' The ticUL profile comes from the thermostat. Every other profile is read from the
        ' internal gains.
        If profile = TBD.Profiles.ticUL Then
            outputProfile = thermostat.GetProfile(profile)
        Else
            outputProfile = internalGains.GetProfile(profile)

        End If

        'Yes, add a schedule
        Dim schedule As TBD.schedule = outputProfile.schedule
        ' New Single(24) allocates indices 0 to 24, so hour numbers index it directly and slot 0
        ' stays 0.
        Dim d() As Single = New Single(24) {}

        ' Only the yearly branches use this, indexing yearlyValues by hour of year. For example,
        ' day 180 covers hours 4297 to 4320.
        Dim startHour As Integer = CDDDay * 24 - 23 'So day =1 => start =1, 2=>25, 3=>49
        ' Output slot for the yearly branches. It advances with i, so the schedule and output are
        ' indexed 1 to 24 while yearlyValues uses the hour of year.
        Dim hourIndex As Integer = 1

        ' Profile types not handled below leave all 24 hours at 0 and leave functionString
        ' unchanged.
        Select Case outputProfile.type
            Case TBD.ProfileTypes.constant
                If schedule Is Nothing Then
                    For hour As Integer = 1 To 24
                        d(hour) = outputProfile.value * outputProfile.factor
                    Next
                Else
                    For hour As Integer = 1 To 24
                        ' The schedule is read with hour 1 to 24. A schedule value of 0 switches
                        ' that hour to the setback value.
                        If schedule.values(hour) = 0 Then
                            d(hour) = outputProfile.setbackValue * outputProfile.factor
                        Else
                            d(hour) = outputProfile.value * outputProfile.factor
                        End If
                    Next
                End If

            Case TBD.ProfileTypes.hourly
                'NO, need to figure the schedule
                If schedule Is Nothing Then
                    For hour As Integer = 1 To 24
                        ' Hourly profiles repeat the same 24 values whatever the day, so CDDDay is
                        ' ignored here.
                        d(hour) = outputProfile.hourlyValues(hour) * outputProfile.factor
                    Next
                Else
                    For hour As Integer = 1 To 24
                        If schedule.values(hour) = 0 Then
                            d(hour) = outputProfile.setbackValue * outputProfile.factor
                        Else
                            d(hour) = outputProfile.hourlyValues(hour) * outputProfile.factor
                        End If
                    Next
                End If
            Case TBD.ProfileTypes.yearly
                'NO, need to figure the schedule
                If schedule Is Nothing Then
                    ' Copies the design day's slice of the year's values, scaled by the factor.
                    For i As Integer = startHour To startHour + 23
                        d(hourIndex) = outputProfile.yearlyValues(i) * outputProfile.factor
                        hourIndex += 1
                    Next
                Else
                    For i As Integer = startHour To startHour + 23
                        ' The schedule is read by hourIndex (1 to 24), while yearlyValues is read
                        ' by hour of year.
                        If schedule.values(hourIndex) = 0 Then
                            d(hourIndex) = outputProfile.setbackValue * outputProfile.factor
                        Else
                            d(hourIndex) = outputProfile.yearlyValues(i) * outputProfile.factor
                        End If

                        hourIndex += 1
                    Next
                End If
            Case TBD.ProfileTypes.avfile
                'NO, need to figure the schedule
                functionString = outputProfile.[function]

                If schedule Is Nothing Then
                    For hour As Integer = 1 To 24
                        d(hour) = -1.0
                    Next
                Else
                    For hour As Integer = 1 To 24
                        If schedule.values(hour) = 0 Then
                            d(hour) = outputProfile.setbackValue * outputProfile.factor
                        Else
                            d(hour) = -1.0
                        End If
                    Next
                End If
            Case TBD.ProfileTypes.schedule
                'ventilation scheduled
                'NO, need to figure the schedule
                functionString = outputProfile.[function]

                If schedule Is Nothing Then
                    For hour As Integer = 1 To 24
                        ' Here hourlyValues act as on/off flags. 0 gives the setback value, and
                        ' anything else marks the hour as function-driven with -1.
                        If outputProfile.hourlyValues(hour) = 0 Then
                            d(hour) = outputProfile.setbackValue * outputProfile.factor
                        Else
                            d(hour) = -1.0
                        End If
                    Next
                Else
                    For hour As Integer = 1 To 24
                        If schedule.values(hour) = 0 Then
                            d(hour) = outputProfile.setbackValue * outputProfile.factor
                        Else
                            ' The hour is function-driven only when both the schedule and the
                            ' profile's own flag are nonzero. If either is 0, the hour gets the
                            ' setback value.
                            If outputProfile.hourlyValues(hour) = 0 Then
                                d(hour) = outputProfile.setbackValue * outputProfile.factor
                            Else
                                d(hour) = -1.0
                            End If
                        End If
                    Next
                End If
            Case TBD.ProfileTypes.yearlySchedule
                ' Same flag rules as the scheduled case, but the flags come from the design day's
                ' slice of yearlyValues.
                functionString = outputProfile.[function]

                If schedule Is Nothing Then
                    For i As Integer = startHour To startHour + 23
                        If outputProfile.yearlyValues(i) = 0 Then
                            d(hourIndex) = outputProfile.setbackValue * outputProfile.factor
                        Else
                            d(hourIndex) = -1.0
                        End If

                        hourIndex += 1
                    Next
                Else
                    For i As Integer = startHour To startHour + 23
                        If schedule.values(hourIndex) = 0 Then
                            d(hourIndex) = outputProfile.setbackValue * outputProfile.factor
                        Else
                            ' Both the daily schedule and the yearly flag must be nonzero for the
                            ' hour to be marked -1.
                            If outputProfile.yearlyValues(i) = 0 Then
                                d(hourIndex) = outputProfile.setbackValue * outputProfile.factor
                            Else
                                d(hourIndex) = -1.0
                            End If
                        End If

                        hourIndex += 1
                    Next
                End If
        End Select
        ' The caller reads only slots 1 to 24 of the returned array.
        Return d
    End Function

End Class
