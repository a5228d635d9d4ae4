''' <summary>
''' Carries a string-keyed weather-year dictionary and a weather-source flag.
''' </summary>
Public Class frmMainPanelArgs
    Public weatherFileDict As New Dictionary(Of String, GALDAVIA.WeatherYear)
    Public usingAshraeAsWeatherDataSource As Boolean = False
End Class
