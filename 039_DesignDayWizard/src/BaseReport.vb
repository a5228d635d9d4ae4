Option Strict Off
Imports Microsoft.Reporting.WinForms
Imports TasConv
Imports TSD

''' <summary>
''' Shared plumbing: parameter and data-source lists for the RDLC, read-only access to the TSD file,
''' and TasConv unit objects for display conversion.
''' </summary>
Public MustInherit Class BaseReport
    Implements IReportGen

    ''' <summary>
    ''' The name of the weather station where the weather data has been imported from.
    ''' May be null if custom import has been performed!
    ''' </summary>
    Protected weatherStationName As String = Nothing

    ''' <summary>
    ''' Filepath to the TSD file where zone data are exported to.
    ''' </summary>
    Protected TSDFilepath As String = Nothing

    ''' <summary>
    ''' Handle to the TSD COM component that handles the export to the simulation's TSD file.
    ''' </summary>
    Protected theTSD As TSDDocument = Nothing

    ''' <summary>
    ''' These stay Nothing until InitTasConvTasUnits runs, and become Nothing again after
    ''' ClearTasConvTasUnits.
    ''' </summary>
    Protected TuTemp As TasUnit = Nothing
    Protected TuRad As TasUnit = Nothing
    Protected TuSpeed As TasUnit = Nothing
    Protected TuHeatGainBTU As TasUnit = Nothing
    Protected TuArea As TasUnit = Nothing
    Protected TuVolume As TasUnit = Nothing
    Protected TuBTU As TasUnit = Nothing
    Protected TuPower As TasUnit = Nothing
    Protected TuPowerPerArea As TasUnit = Nothing
    Protected TuVent As TasUnit = Nothing

    Public MustOverride Sub GenerateReportData(ByVal progress As IProgress(Of Integer)) Implements IReportGen.GenerateReportData

    Public MustOverride ReadOnly Property ReportName As String Implements IReportGen.ReportName

    Public MustOverride ReadOnly Property ReportEmbeddedResource As String Implements IReportGen.ReportEmbeddedResource

    ''' <summary>
    ''' PARAMETERS to pass to the RDLC Report
    ''' </summary>
    Private ReadOnly _m_ParametersList As List(Of ReportParameter) = New List(Of ReportParameter)()
    ''' <summary>
    ''' Returns the live list, not a copy. Entries only accumulate, because nothing here clears
    ''' them.
    ''' </summary>
    Public ReadOnly Property ParametersList As List(Of ReportParameter) Implements IReportGen.ParametersList
        Get
            Return _m_ParametersList
        End Get
    End Property

    ''' <summary>
    ''' DATA SOURCES to pass to the RDLC Report
    ''' </summary>
    Private ReadOnly _m_DataSourceList As List(Of ReportDataSource) = New List(Of ReportDataSource)()
    Public ReadOnly Property DataSourceList As List(Of ReportDataSource) Implements IReportGen.DataSourceList
        Get
            Return _m_DataSourceList
        End Get
    End Property

    ''' <summary>
    ''' Adds a parameter to the list of parameters.
    ''' </summary>
    ''' <param name="name">Name of the par.</param>
    ''' <param name="value">Value of the par.</param>
    Protected Sub AddParameterToList(ByVal name As String, ByVal value As String)
        _m_ParametersList.Add(New ReportParameter(name, value))
    End Sub

    Protected Sub AddDataSourceToList(ByVal ds As ReportDataSource)
        _m_DataSourceList.Add(ds)
    End Sub

    ''' <summary>
    ''' weatherStationName may be Nothing, which marks a custom weather import. Only the TSD path is
    ''' required.
    ''' </summary>
    Protected Sub New(theTsdFilepath As String, theWeatherStation As String)
        If theTsdFilepath Is Nothing Then
            Throw New ArgumentException("The TSD filepath cannot be null!")
        End If
        TSDFilepath = theTsdFilepath

        weatherStationName = theWeatherStation
    End Sub

    Dim _simData As SimulationData

    ''' <summary>
    ''' The first access opens the TSD file read-only and caches SimulationData. Later reads reuse
    ''' the cached object without touching the file.
    ''' </summary>
    Protected ReadOnly Property SimData As SimulationData
        Get
            If _simData Is Nothing Then
                OpenTSDFileReadOnly()
                _simData = CType(theTSD, ITSD).SimulationData
            End If
            Return _simData
        End Get
    End Property

    Private Sub OpenTSDFileReadOnly()

        If theTSD Is Nothing Then
            theTSD = New TSDDocument
        End If

        ' A file that cannot be opened read-only raises a plain Exception rather than returning
        ' partial data.
        If Not CType(theTSD, ITSD).openReadOnly(TSDFilepath) Then
            Throw New Exception("Could not open TSD file read only.")
        End If
    End Sub

    Protected Sub CloseTSDFile()
        ' Releases the COM document and drops the handle, so the next open creates a fresh
        ' TSDDocument.
        EDSL.Controls.FileAccess.ClearCOMObject(theTSD)
        theTSD = Nothing
    End Sub

    Protected Sub InitTasConvTasUnits()
        TuTemp = New TasConv.TasUnit
        TuRad = New TasConv.TasUnit
        TuSpeed = New TasConv.TasUnit
        TuHeatGainBTU = New TasConv.TasUnit
        TuArea = New TasConv.TasUnit
        TuVolume = New TasConv.TasUnit
        TuBTU = New TasConv.TasUnit
        TuPower = New TasConv.TasUnit
        TuPowerPerArea = New TasConv.TasUnit
        TuVent = New TasConv.TasUnit

        ' TuBTU and TuPower share one setting, as do TuHeatGainBTU and TuPowerPerArea, so each
        ' pair converts and labels identically.
        TuTemp.Init(0, UnitTypes.Temparature)
        TuRad.Init(0, UnitTypes.Radiation)
        TuSpeed.Init(0, UnitTypes.Wind_Speed)
        TuHeatGainBTU.Init(0, 72)
        TuArea.Init(0, 81)
        TuVolume.Init(0, 82)
        TuBTU.Init(0, 53)
        TuPower.Init(0, 53)
        TuPowerPerArea.Init(0, 72)
        TuVent.Init(0, 212)
    End Sub

    ''' <summary>
    ''' This only drops the references. Any later GetUnitString or ConvertToDisplayUnits call fails,
    ''' so captions must be built before this runs.
    ''' </summary>
    Protected Sub ClearTasConvTasUnits()
        TuTemp = Nothing
        TuRad = Nothing
        TuSpeed = Nothing
        TuHeatGainBTU = Nothing
        TuArea = Nothing
        TuVolume = Nothing
        TuBTU = Nothing
        TuPower = Nothing
        TuPowerPerArea = Nothing
        TuVent = Nothing
    End Sub

End Class
