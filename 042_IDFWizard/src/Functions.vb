''' <summary>
''' Copies a GALDAVIA weather year into a TBD building. The building takes the weather year's
''' latitude, longitude and time zone, and a newly added TBD weather year takes its site fields.
''' Each call adds one more weather year to the building.
''' </summary>
Public Class Functions

    Public Shared Sub CopyWeatherToTBD(myBuilding As TBD.Building, theWeatherYear As GALDAVIA.WeatherYear)

        'transfer the weather year(s)
        Dim myWeatherYear As TBD.WeatherYear = myBuilding.AddWeatherYear
        myBuilding.latitude = theWeatherYear.latitude
        myBuilding.longitude = theWeatherYear.longitude
        myBuilding.timeZone = theWeatherYear.timeZone

        With myWeatherYear
            .altitude = theWeatherYear.altitude
            .description = theWeatherYear.description
            .groundTemperature = theWeatherYear.groundTemperature
            .latitude = theWeatherYear.latitude
            .longitude = theWeatherYear.longitude
            .name = theWeatherYear.name
            .timeZone = theWeatherYear.timeZone
            .year = theWeatherYear.year
            ' Annual parameters are copied one by one, by index 0 through 6, and each keeps the
            ' same index on both sides.
            For WID As Long = 0 To 6
                .SetAnnualParameter(theWeatherYear.GetAnnualParameter(WID), WID)
            Next
        End With

    End Sub


End Class
