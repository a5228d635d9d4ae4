Option Strict Off
Imports System.Globalization
Imports Microsoft.Reporting.WinForms
Imports TasConv
Imports TSD
Imports DesignDayWizard.Data.ASHRAE.ASHRAEEnums

Public Class GenerateCoolingSummaryReport
    Inherits BaseReport
    Implements IReportGen

    ''' <summary>
    ''' Only the first item of this list is read. It must be non-empty, or First() throws.
    ''' </summary>
    Private _coolingDDZones As List(Of pnlCDDZoneSetup.TBDItem)

    ''' <summary>
    ''' Stays empty unless some set-up zones were missing from the TSD results. It is passed as
    ''' NonOutputZones.
    ''' </summary>
    Private _zonesNotExportedToTSDString As String = ""

    ''' <summary>
    ''' Dictionary with the peak design day weather for each design condition.
    ''' </summary>
    Private ReadOnly _selectedCoolingDesignWeatherDict As Dictionary(Of DesignConditionType, WeatherDayForGraphs)

    ''' <summary>
    ''' Must equal the manifest name of the embedded RDLC file, namespace prefix included.
    ''' </summary>
    Private _ReportEmbeddedResource As String = "DesignDayWizard.CoolingSummaryReport.rdlc"

    Public Overrides ReadOnly Property ReportEmbeddedResource As String Implements IReportGen.ReportEmbeddedResource
        Get
            Return _ReportEmbeddedResource
        End Get
    End Property

    ''' <summary>
    ''' Initizlizes the report subclass object with appropriate data.
    ''' </summary>
    ''' <param name="theTsdFilepath">The filepath of the TSD file</param>
    ''' <param name="zonesToReport">List of zones to be reported with their relative info (Export,Size factor)</param>
    ''' <param name="theWeatherStation"></param>
    ''' <param name="coolingDesignWeatherDict"></param>
    Public Sub New(theTsdFilepath As String, theWeatherStation As String, zonesToReport As List(Of pnlCDDZoneSetup.TBDItem), coolingDesignWeatherDict As Dictionary(Of DesignConditionType, WeatherDayForGraphs))
        MyBase.New(theTsdFilepath, theWeatherStation)

        If zonesToReport Is Nothing Then
            Throw New ArgumentException("The zonesToReport parameter cannot be null!")
        End If
        _coolingDDZones = zonesToReport

        If coolingDesignWeatherDict Is Nothing Then
            Throw New ArgumentNullException("coolingDesignWeatherDict")
        End If
        _selectedCoolingDesignWeatherDict = coolingDesignWeatherDict
    End Sub

    Public Overloads Overrides ReadOnly Property ReportName As String
        Get
            Return RM.GetString("CoolingSummaryReport_Title")
        End Get
    End Property

    ''' <summary>
    ''' GENERATE FUNCTION
    ''' </summary>
    ''' <param name="progress"></param>
    Public Overrides Sub GenerateReportData(ByVal progress As IProgress(Of Integer))
        Try
            ' Progress and # of steps...
            Dim percentage As Double = 0

            ' Initialize global TasConv units.
            InitTasConvTasUnits()

            ' iterate through weather names
            Dim wcount As Integer = 0
            ' Reset for each design day. It selects the day whose results are read.
            Dim firstDayIndex As Integer = 0
            Dim zonesToReportDict As New Dictionary(Of String, CoolingSummaryZoneObj)

            ' Design days are indexed from 0 and zones from 1. Each loop stops at the first index
            ' that returns Nothing, so every populated index must be contiguous.
            While Not SimData.GetCoolingDesignData(wcount) Is Nothing
                ' Get cooling data...
                Dim TSDCoolingData As CoolingDesignData
                TSDCoolingData = SimData.GetCoolingDesignData(wcount)
                ' Get first day
                firstDayIndex = TSDCoolingData.firstDay
                Dim designConditionName As String = TSDCoolingData.name
                ' iterate through cooling design data
                Dim ZoneByIndex As Integer = 1
                While Not TSDCoolingData.GetZoneData(ZoneByIndex) Is Nothing

                    ' Current TBD Zone Data (there is a linking point with the name as well as the TBD zone name
                    Dim tsdCoolingDataZone As ZoneData = TSDCoolingData.GetZoneData(ZoneByIndex)

                    Dim zoneGUID As String = tsdCoolingDataZone.zoneGUID
                    Dim zone As pnlCDDZoneSetup.TBDItem = _coolingDDZones.First()

                    ' Check if zone exists in the cooling design day GUI pane
                    If Not zone.zones.ContainsKey(zoneGUID) Then
                        ' Advance before Continue, or the same zone index is retried forever.
                        ZoneByIndex += 1
                        Continue While
                    End If

                    ' Check if zone GUID already parsed (will happen every design weather condition) or not
                    If Not zonesToReportDict.ContainsKey(zoneGUID) Then
                        ' First time meeting a zone with this GUID

                        ' The pnlCDDZoneSetup.ZoneItemCDD object that holds the zone's export, sizing factor and reported info 
                        Dim pnlCDDTBDSetupZone As pnlCDDZoneSetup.ZoneItemCDD = (zone.zones(zoneGUID))

                        ' Zone info is captured once, from the first design day that lists the
                        ' zone. Area and volume are converted here, and the constructor throws if
                        ' either is not positive. IndexOf gives -1 for a name absent from
                        ' orderedZoneNameList.
                        If pnlCDDTBDSetupZone IsNot Nothing Then
                            zonesToReportDict.Add(zoneGUID, New CoolingSummaryZoneObj(pnlCDDTBDSetupZone.Name,
                                                                                         ConvertToDisplayUnits(TuArea,
                                                                                                               tsdCoolingDataZone.
                                                                                                                   floorArea),
                                                                                         ConvertToDisplayUnits(TuVolume,
                                                                                                               tsdCoolingDataZone.
                                                                                                                   volume),
                                                                                         pnlCDDTBDSetupZone.Export,
                                                                                         pnlCDDTBDSetupZone.SizeFactor,
                                                                                         DesignDayGlobals.orderedZoneNameList.IndexOf(pnlCDDTBDSetupZone.Name)))
                        End If
                    End If

                    Dim currentZoneSummaryObj As CoolingSummaryZoneObj = zonesToReportDict(zoneGUID)

                    ' Don't check for zone exportation here, every design condition will parse EVERY zone. 
                    ' It's on the zone data OBJECT to implement a test check every time results are added to see if
                    ' the zone will even be reported anyway or not (and also to the report pnl form gui).

                    ' PARSING B.Loads
                    Dim cdGainsData As Double = SystemArrayHelperMethods.GetPeakValueFromSystemArrayOfDoubles(tsdCoolingDataZone.GetDailyZoneResult(firstDayIndex, 6))
                    ' Each hourly series is reduced to its peak before conversion, leaving one
                    ' value per zone and condition.
                    cdGainsData = ConvertToDisplayUnits(TuBTU, cdGainsData)
                    Dim cdPeakLoadsData As Double = SystemArrayHelperMethods.GetPeakValueFromSystemArrayOfDoubles(tsdCoolingDataZone.GetDailyZoneResult(firstDayIndex, 7))
                    cdPeakLoadsData = ConvertToDisplayUnits(TuBTU, cdPeakLoadsData)

                    ' Look in Dictionary for peak temp of design condition
                    Dim tempExtTemp As Double
                    ' TSD design days are matched to weather entries by their full display name,
                    ' not by enum value.
                    For Each keyPairValue In _selectedCoolingDesignWeatherDict
                        If ToFullString(keyPairValue.Key) = designConditionName Then
                            tempExtTemp = keyPairValue.Value.PeakTemp
                            Exit For
                        End If
                    Next

                    ' If no key matched, tempExtTemp keeps its default 0 and is still converted
                    ' like a real reading.
                    tempExtTemp = ConvertToDisplayUnits(TuTemp, tempExtTemp)

                    ' Argument order sets the meaning: cdGainsData fills CoolingLoad, which drives
                    ' the zone peak, and cdPeakLoadsData fills SolarGain.
                    Dim designCondSummary As New CoolingSummaryZoneResultObj(currentZoneSummaryObj, designConditionName, cdGainsData, tempExtTemp, cdPeakLoadsData)
                    ' Throws if this zone already has a result under the same condition name, for
                    ' example when two TSD design days share one name.
                    currentZoneSummaryObj.AddNewDesignConditionCoolingResult(designCondSummary)
                    ZoneByIndex += 1

                End While
                wcount += 1

                If Not progress Is Nothing Then
                    ' Each design day adds an equal share of 90. For example, 4 dictionary entries
                    ' give 22.5, 45, 67.5, 90, reported as 22, 45, 67, 90.
                    percentage += 1 / _selectedCoolingDesignWeatherDict.Count * (90)
                    progress.Report(CInt(Int(percentage)))
                End If
            End While

            ' Rows are flat, one per zone and condition. Zone-level fields reach the report
            ' through each row's parent object.
            Dim listCoolingSummaryZoneResObj As New Collection()

            For Each summaryZoneObj As CoolingSummaryZoneObj In zonesToReportDict.Values
                ' Every zone is parsed, but only zones flagged Reported contribute rows.
                If summaryZoneObj.Reported Then
                    For Each CoolingSummaryZoneResult As CoolingSummaryZoneResultObj In summaryZoneObj.GetAllCoolingResults()
                        listCoolingSummaryZoneResObj.Add(CoolingSummaryZoneResult)
                    Next
                End If
            Next

            ' The data source name must match the dataset name inside the RDLC, or the report
            ' finds no rows.
            Dim CoolingSummreportDataSource As New ReportDataSource("DesignDayWizard_CoolingSummaryZoneResultObj", listCoolingSummaryZoneResObj)
            AddDataSourceToList(CoolingSummreportDataSource)

            ' The dictionary holds only set-up zones found in the TSD results, so a smaller count
            ' means some set-up zones had no results.
            If zonesToReportDict.Count <> _coolingDDZones.First().zones.Count Then
                _zonesNotExportedToTSDString = RM.GetString("Reports_ZoneSetupButNotReported")
            End If

            ' Parameters must be built before the units are cleared, because every caption embeds
            ' a TasUnit unit string.
            GenerateParameters()
            ClearTasConvTasUnits()
            CloseTSDFile()

            If Not progress Is Nothing Then
                ' Per-condition steps only reach 90. The jump to 100 comes after parameters and
                ' cleanup.
                progress.Report(100)
            End If

        Catch ex As Exception
            ' Release the TSD COM document even when generation fails part-way.
            CloseTSDFile()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Every name must match a parameter the RDLC defines. TBDFileName keeps only the last path
    ''' segment, for example C:\proj\office.tbd gives office.tbd.
    ''' </summary>
    Private Sub GenerateParameters()

        ' Text Labels
        AddParameterToList("TBDLabel", RM.GetString("HeatSizingReportRDLC_TBDLabel"))
        AddParameterToList("TandD", RM.GetString("HeatSizingReportRDLC_TandD"))

        ' Data
        AddParameterToList("TBDFileName", CStr(DesignDayGlobals.TBDFilePath.Replace("\", "/").Split("/"c).Last))
        AddParameterToList("ProjectDetails", RM.GetString("HeatSizingReportRDLC_ProjectDetails"))

        AddParameterToList("Area", FmtStr("CoolingReportRDLC_Area", TuArea.GetUnitString()))
        AddParameterToList("Volume", FmtStr("CoolingReportRDLC_Volume", TuVolume.GetUnitString()))
        AddParameterToList("SizeFactor", RM.GetString("CoolingReportRDLC_SizeFactor"))

        AddParameterToList("ReportTitle", RM.GetString("CoolingSummaryReport_Title"))
        AddParameterToList("BuildingSummary", RM.GetString("CoolingReportRDLC_BuildingSummary"))
        AddParameterToList("ReportedBuildingArea", FmtStr("CoolingReportRDLC_ReportedBuildingArea", TuArea.GetUnitString()))
        AddParameterToList("ReportedBuildingVolume", FmtStr("CoolingReportRDLC_ReportedBuildingVolume", TuVolume.GetUnitString()))

        AddParameterToList("ZoneName", RM.GetString("CoolingReportRDLC_ZoneName"))
        AddParameterToList("ZoneByZoneBreakdownTable", RM.GetString("CoolingReportRDLC_ZoneByZoneBreakdown"))
        AddParameterToList("SumOfPeakZoneCoolingLoads", FmtStr("CoolingReportRDLC_SoPZCoolingLoads", TuBTU.GetUnitString()))
        ' Per-area captions use TuHeatGainBTU's unit, while per-volume ones pair TuBTU with
        ' TuVolume.
        AddParameterToList("SumOfPeakZoneCoolingLoadsArea", FmtStr("CoolingReportRDLC_SoPZCoolingLoadsArea", TuHeatGainBTU.GetUnitString()))
        AddParameterToList("SumOfPeakZoneCoolingLoadsVolume", FmtStr("CoolingReportRDLC_SoPZCoolingLoadsVolume", TuBTU.GetUnitString(), TuVolume.GetUnitString()))

        AddParameterToList("PeakExternalTempLabel", FmtStr("CoolingSummaryReport_PeakExternalTempLabel", TuTemp.GetUnitString()))
        AddParameterToList("DesignConditionLabel", RM.GetString("CoolingSummaryReport_DesignCondition"))
        AddParameterToList("PeakSolarGainLabel", FmtStr("CoolingSummaryReport_PeakSolarGainLabel", TuBTU.GetUnitString()))
        AddParameterToList("PeakSensibleCoolingLoadLabel", FmtStr("CoolingSummaryReport_PeakSensibleCoolingLoadLabel", TuBTU.GetUnitString()))


        AddParameterToList("CoolingLoadWithSF", FmtStr("CoolingReportRDLC_CoolingLoadWithSF", TuBTU.GetUnitString()))
        AddParameterToList("CoolingLoadPerUnitAreaWithSF", FmtStr("CoolingReportRDLC_CoolingLoadPerAreaWithSF", TuHeatGainBTU.GetUnitString()))
        AddParameterToList("CoolingLoadPerUnitVolumeWithSF", FmtStr("CoolingReportRDLC_CoolingLoadPerVolumeWithSF", TuBTU.GetUnitString(), TuVolume.GetUnitString()))

        AddParameterToList("NonOutputZones", _zonesNotExportedToTSDString)

        AddParameterToList("BuildingSummaryPeakSolarGainLabel", FmtStr("CoolingSummaryReport_BuildingSummaryPeakSolarGainLabel", TuBTU.GetUnitString()))
        AddParameterToList("BuildingSummaryPeakSensibleCoolingLoadLabel", FmtStr("CoolingSummaryReport_BuildingSummaryPeakSensibleCoolingLoadLabel", TuBTU.GetUnitString()))

        AddParameterToList("WeatherStationNameLabel", RM.GetString("CoolingSummaryReport_WeatherStationNameLabel"))
        ' Nothing here means custom-imported weather, shown with a fixed label instead of a
        ' station name.
        If weatherStationName Is Nothing Then
            AddParameterToList("WeatherStationName", RM.GetString("CoolingSummaryReport_WeatherStationNameCustom"))
        Else
            Dim ti As TextInfo = CultureInfo.CurrentCulture.TextInfo
            ' ToTitleCase leaves all-capital words unchanged, hence ToLower first. For example,
            ' LONDON HEATHROW becomes London Heathrow.
            AddParameterToList("WeatherStationName", $"{ti.ToTitleCase(weatherStationName.ToLower())}")
        End If

    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns Object. Assigning the result to Double relies
    ''' on Option Strict Off.
    ''' </summary>
    Private Function ConvertToDisplayUnits(ByVal unit As TasUnit, ByVal valToConvert As Double)
        If unit Is Nothing Then
            Throw New ArgumentNullException("unit")
        End If
        ' The unit object holds the value it was given, so each call overwrites the previous one.
        ' Read the result before converting again.
        unit.SetSIVal(valToConvert)
        Return unit.GetDisplayVal()
    End Function

End Class

''' <summary>
''' Per-zone accumulator: fixed zone info plus one result per design condition name, with the peak
''' load computed lazily.
''' </summary>
Public Class CoolingSummaryZoneObj

#Region "Properties"

    Private _Area As Double
    Public ReadOnly Property Area As Double
        Get
            Return _Area
        End Get

    End Property

    Private _Volume As Double
    Public ReadOnly Property Volume As Double
        Get
            Return _Volume
        End Get
    End Property


    Private _Reported As Boolean
    Public ReadOnly Property Reported As Boolean
        Get
            Return _Reported
        End Get
    End Property

    Private _Name As String
    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property

    Private _SizingFactor As Double
    Public ReadOnly Property SizingFactor As Double
        Get
            Return _SizingFactor
        End Get
    End Property

    Private CoolingLoadsDict As New Dictionary(Of String, CoolingSummaryZoneResultObj)

    ''' <summary>
    ''' Double.MinValue marks the peak as not yet calculated. With no results the peak stays
    ''' Double.MinValue and is recalculated on every read.
    ''' </summary>
    Private peakCoolingLoad As Double = Double.MinValue
    Public ReadOnly Property PeakCoolingLoadFromDesignConditions As Double
        Get
            If peakCoolingLoad = Double.MinValue Then
                ' Calculate Peak Cooling Load
                CalculatePeakCoolingLoad()
            End If
            Return peakCoolingLoad
        End Get
    End Property

    ''' <summary>
    ''' Peak Cooling Load Derived From Design Conditions With Sizing Factor.
    ''' </summary>
    ''' <value>The cooling load derived from design conditions with sizing factor.</value>
    Public ReadOnly Property PeakCoolingLoadFromDesignConditionsWithSizingFactor As Double
        Get
            ' Example: a peak of 12.0 with a sizing factor of 1.1 gives 13.2.
            Return PeakCoolingLoadFromDesignConditions * SizingFactor
        End Get
    End Property

    ''' <summary>
    ''' Peak Cooling Load Per Area Derived From Design Conditions With Sizing Factor.
    ''' </summary>
    ''' <value>The cooling load derived from design conditions with sizing factor.</value>
    Public ReadOnly Property PeakCoolingLoadPerAreaFromDesignConditionsWithSizingFactor As Double
        Get
            If peakCoolingLoad = Double.MinValue Then
                ' Calculate Peak Cooling Load
                CalculatePeakCoolingLoad()
            End If
            ' Area is positive by construction. Example: a peak of 12000 over an area of 100 with
            ' a factor of 1.25 gives 150.
            Return (peakCoolingLoad / Area) * SizingFactor
        End Get
    End Property

    ''' <summary>
    ''' Peak Cooling Load Per Volume Derived From Design Conditions With Sizing Factor.
    ''' </summary>
    ''' <value>Peak cooling load derived from design conditions with sizing factor.</value>
    Public ReadOnly Property PeakCoolingLoadPerVolumeFromDesignConditionsWithSizingFactor As Double
        Get
            If peakCoolingLoad = Double.MinValue Then
                ' Calculate Peak Cooling Load
                CalculatePeakCoolingLoad()
            End If
            ' Volume is positive by construction, so the division cannot be by zero.
            Return (peakCoolingLoad / Volume) * SizingFactor
        End Get
    End Property

    Private _ReportOrderInt As Integer
    Public ReadOnly Property ReportOrderInt As Integer
        Get
            Return _ReportOrderInt
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Initializes the CoolingSummaryZoneObj with the zone name, its area, volume, its reported attribute as well as the sizing factor.
    ''' </summary>
    ''' <param name="zoneName">Name of the zone.</param>
    ''' <param name="zoneArea">The area of the zone (ft^2 ((int Globals.areaUnits)) ).</param>
    ''' <param name="zoneVolume">The volume of the zone (ft^3 ((int Globals.volumeUnits)) ).</param>
    ''' <param name="zoneReported">If the zone is enabled to report.</param>
    ''' <param name="zoneSizingFactor">The size factor of the zone.</param>
    Public Sub New(zoneName As String, zoneArea As Double, zoneVolume As Double, zoneReported As Boolean, zoneSizingFactor As Double, zoneOrderInt As Integer)

        ' Checks run in order: area, volume, sizing factor, name. Only a negative sizing factor is
        ' rejected, and zero is accepted.
        If zoneArea <= 0 Then
            Throw New ArgumentException("zoneArea cannot be smaller than or equal to zero!")
        ElseIf zoneVolume <= 0 Then
            Throw New ArgumentException("zoneVolume cannot be smaller than or equal to zero!")
        ElseIf zoneSizingFactor < 0 Then
            Throw New ArgumentException("zoneSizingFactor cannot be smaller than or equal to zero!")
        ElseIf zoneName Is Nothing Then
            Throw New ArgumentNullException("zoneName")
        End If

        _Name = zoneName

        _Area = zoneArea

        _Volume = zoneVolume

        _Reported = zoneReported

        _SizingFactor = zoneSizingFactor

        _ReportOrderInt = zoneOrderInt

    End Sub

    Private Sub CalculatePeakCoolingLoad()
        For Each zoneRes In CoolingLoadsDict.Values
            ' Strict less-than: on a tie the earlier result's value stands, which gives the same
            ' number either way.
            If peakCoolingLoad < zoneRes.CoolingLoad Then
                peakCoolingLoad = zoneRes.CoolingLoad
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the new design condition cooling result for the zone.
    ''' </summary>
    ''' <param name="resultObj">The object containing the newly added result.</param>
    Public Sub AddNewDesignConditionCoolingResult(resultObj As CoolingSummaryZoneResultObj)
        If resultObj Is Nothing Then
            Throw New ArgumentNullException("resultObj")
        ElseIf CoolingLoadsDict.ContainsKey(resultObj.DesignCondition) Then
            Throw New Exception("A Design Condition with this name has already been added!")
        End If

        ' If peak cooling is to be stored and exported in the future, then reset as it might've changed!
        peakCoolingLoad = Double.MinValue

        CoolingLoadsDict.Add(resultObj.DesignCondition, resultObj)
    End Sub

    ''' <summary>
    ''' Gets all cooling results as a list.
    ''' </summary>
    ''' <returns>List of CoolingSummaryZoneResultObj.</returns>
    Public Function GetAllCoolingResults() As List(Of CoolingSummaryZoneResultObj)
        ' Returns a new list, so changes to it do not touch the stored results.
        Return CoolingLoadsDict.Values.ToList()
    End Function
End Class

''' <summary>
''' One report row: a zone's values for one design condition. Zone-level properties forward to the
''' parent, so all rows for a zone show the same peak and sizing values.
''' </summary>
Public Class CoolingSummaryZoneResultObj

#Region "Properties"

    Private _DesignCondition As String
    Public ReadOnly Property DesignCondition() As String
        Get
            Return _DesignCondition
        End Get
    End Property

    Private _CoolingLoad As Double
    Public ReadOnly Property CoolingLoad As Double
        Get
            Return _CoolingLoad
        End Get
    End Property

    Private _ExternalTemp As Double
    Public ReadOnly Property ExternalTemp As Double
        Get
            Return _ExternalTemp
        End Get
    End Property

    Private _SolarGain As Double
    Public ReadOnly Property SolarGain As Double
        Get
            Return _SolarGain
        End Get
    End Property


    Private _ParentZoneDataObject As CoolingSummaryZoneObj
    ''' <summary>
    ''' Object that will contain the existing (inherited) information of zone it belongs to.
    ''' </summary>
    ''' <value>The zone object.</value>
    Public Property ParentZoneDataObject() As CoolingSummaryZoneObj
        Get
            Return _ParentZoneDataObject
        End Get
        Set(value As CoolingSummaryZoneObj)
            _ParentZoneDataObject = value
        End Set
    End Property

    Public ReadOnly Property Area() As Double
        Get
            ' The forwarding properties read ParentZoneDataObject on every call. Setting it to
            ' Nothing after construction makes them throw.
            Return ParentZoneDataObject.Area
        End Get
    End Property
    Public ReadOnly Property Volume() As Double
        Get
            Return ParentZoneDataObject.Volume
        End Get
    End Property
    Public ReadOnly Property Reported() As Boolean
        Get
            Return ParentZoneDataObject.Reported
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return ParentZoneDataObject.Name
        End Get
    End Property
    Public ReadOnly Property SizingFactor() As Double
        Get
            Return ParentZoneDataObject.SizingFactor
        End Get
    End Property

    Public ReadOnly Property PeakCoolingLoadFromDesignConditions() As Double
        Get
            Return ParentZoneDataObject.PeakCoolingLoadFromDesignConditions
        End Get
    End Property
    Public ReadOnly Property PeakCoolingLoadFromDesignConditionsWithSizingFactor() As Double
        Get
            Return ParentZoneDataObject.PeakCoolingLoadFromDesignConditionsWithSizingFactor
        End Get
    End Property
    Public ReadOnly Property PeakCoolingLoadPerAreaFromDesignConditionsWithSizingFactor() As Double
        Get
            Return ParentZoneDataObject.PeakCoolingLoadPerAreaFromDesignConditionsWithSizingFactor
        End Get
    End Property
    Public ReadOnly Property PeakCoolingLoadPerVolumeFromDesignConditionsWithSizingFactor() As Double
        Get
            Return ParentZoneDataObject.PeakCoolingLoadPerVolumeFromDesignConditionsWithSizingFactor
        End Get
    End Property

    Public ReadOnly Property ReportOrderInt() As Double
        Get
            Return ParentZoneDataObject.ReportOrderInt
        End Get
    End Property
#End Region

    Public Sub New(parentObject As CoolingSummaryZoneObj, designConditionName As String, theCoolingLoad As Double, theExternalTemp As Double, theSolarGain As Double)
        ' The condition name is checked before the parent, so a call with both null reports the
        ' name.
        If designConditionName Is Nothing Then
            Throw New ArgumentException("DesignConditionName cannot be null!")
        ElseIf parentObject Is Nothing Then
            Throw New ArgumentException("ParentObject cannot be null!")
        End If
        _DesignCondition = designConditionName
        _CoolingLoad = theCoolingLoad
        ParentZoneDataObject = parentObject
        _ExternalTemp = theExternalTemp
        _SolarGain = theSolarGain
    End Sub

End Class
