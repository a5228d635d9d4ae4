''' <summary>
''' A zone's illuminance at one time step of one day (hour and minute): the average over its grid points, with the
''' lowest and highest point.
''' </summary>
Public Class MinutelyZoneResult
    Public Property Day As Integer
    Public Property Hour As Integer
    Public Property Minute As Integer
    Public Property AverageLux As Double
    Public Property AverageDaylightFactor As Double
    Public Property MinimumLux As Double
    Public Property MaximumLux As Double
End Class
