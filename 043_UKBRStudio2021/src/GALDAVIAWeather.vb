' Transfers a weather year from the GALDAVIA object model into an existing TBD weather year
' through one module-level routine. Header fields are assigned directly. Each annual parameter is
' then read from the source by its GALDAVIA enum value and written to the destination under the
' TBD enum value of the same name.
Imports UKBRData2021


Public Module GALDAVIAWeather
    ''' <summary>
    ''' Copies the header fields and seven annual parameters from a GALDAVIA weather year into a TBD
    ''' weather year. Nothing else on the destination is changed.
    ''' </summary>
    Public Sub CopyWeather(source As GALDAVIA.WeatherYear, destination As TBD.WeatherYear)
        destination.name = source.name
        destination.description = source.description
        destination.altitude = source.altitude
        destination.longitude = source.longitude
        destination.latitude = source.latitude
        destination.timeZone = source.timeZone
        destination.year = source.year
        destination.groundTemperature = source.groundTemperature

        ' Annual Variables
        destination.SetAnnualParameter(source.GetAnnualParameter(WeatherYear.annualPars.Lum), TBD.ITBDCreateUserTypes.eIWeatherYearAnnual.Lum)
        destination.SetAnnualParameter(source.GetAnnualParameter(WeatherYear.annualPars.Long), TBD.ITBDCreateUserTypes.eIWeatherYearAnnual.Long)
        destination.SetAnnualParameter(source.GetAnnualParameter(WeatherYear.annualPars.Lat), TBD.ITBDCreateUserTypes.eIWeatherYearAnnual.Lat)
        destination.SetAnnualParameter(source.GetAnnualParameter(WeatherYear.annualPars.daysOfYear), TBD.ITBDCreateUserTypes.eIWeatherYearAnnual.daysOfYear)
        destination.SetAnnualParameter(source.GetAnnualParameter(WeatherYear.annualPars.monthsOfYear), TBD.ITBDCreateUserTypes.eIWeatherYearAnnual.monthsOfYear)
        destination.SetAnnualParameter(source.GetAnnualParameter(WeatherYear.annualPars.daysOfMonth), TBD.ITBDCreateUserTypes.eIWeatherYearAnnual.daysOfMonth)
        destination.SetAnnualParameter(source.GetAnnualParameter(WeatherYear.annualPars.WindOrientations), TBD.ITBDCreateUserTypes.eIWeatherYearAnnual.WindOrientations)
    End Sub


End Module
