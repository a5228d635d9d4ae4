''' <summary>
''' The illuminance and daylight factor of one grid point at one time.
''' </summary>
Public Class HourlyPointResult
    Public Property Lux As Double
    Public Property DaylightFactor As Double
End Class
