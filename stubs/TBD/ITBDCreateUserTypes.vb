' Stand-in for the host's TBD type library: the enumerations the type library declares for its callers.
Public Interface ITBDCreateUserTypes
    ''' <summary>Annual (non-hourly) parameters of a weather year (WeatherYear.SetAnnualParameter).</summary>
    Enum eIWeatherYearAnnual
        Lum
        [Long]
        Lat
        daysOfYear
        monthsOfYear
        daysOfMonth
        WindOrientations
    End Enum
End Interface
