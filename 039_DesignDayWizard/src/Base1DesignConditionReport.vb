' Abstract base for reports about one design condition. The constructor throws ArgumentException
' on a null building, TSD path or weather day, then stores them with the condition and station
' name for subclasses. ReportName sets the shared culture field before returning the condition's
' full-text name.
Imports System.Globalization
Imports DesignDayWizard.Data.ASHRAE.ASHRAEEnums

Public MustInherit Class Base1DesignConditionReport
    Inherits BaseReport
    Implements IReportGen

    Protected building As TBD.Building = Nothing

    Protected designCondition As DesignConditionType

    Protected weatherData As WeatherDayForGraphs = Nothing

    Protected currentCulture As CultureInfo = Nothing

    Protected Sub New(ByVal theBuilding As TBD.Building, theTsdFilepath As String, ByVal designConditionType As DesignConditionType, ByVal theWeatherData As WeatherDayForGraphs, ByVal theWeatherStation As String)
        ' The base constructor runs first, so a null TSD path already throws there, before the
        ' building is checked.
        MyBase.New(theTsdFilepath, theWeatherStation)

        If theBuilding Is Nothing Then
            Throw New ArgumentException("The building parameter cannot be null!")
        End If
        building = theBuilding

        If theTsdFilepath Is Nothing Then
            Throw New ArgumentException("The TSD filepath cannot be null!")
        End If
        TSDFilepath = theTsdFilepath

        If theWeatherData Is Nothing Then
            Throw New ArgumentException("The weatherData parameter cannot be null!")
        End If
        weatherData = theWeatherData

        designCondition = designConditionType
        weatherStationName = theWeatherStation
    End Sub

    Public Overloads Overrides ReadOnly Property ReportName As String
        Get
            ' currentCulture stays Nothing until ReportName has been read at least once, and each
            ' read replaces it.
            currentCulture = CultureInfo.CreateSpecificCulture(RMCultureString)

            ' Design Condition is formatted as Summer Design Day. etc...
            Return DesignDayWizard.Data.ASHRAE.ASHRAEEnums.ToFullString(designCondition)
        End Get
    End Property

End Class
