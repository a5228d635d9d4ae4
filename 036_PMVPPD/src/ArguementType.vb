''' <summary>
''' The inputs handed to the background calculation (bw1.RunWorkerAsync), copied from the form's controls.
''' </summary>
Public Class ArguementType
    Public zoneLoadsDict As Dictionary(Of String, ZoneLoads)
    Public extWork As Double
    Public metRate As Double
    Public lowerAirVel As Double
    Public upperAirVel As Double
    Public lowerClo As Double
    Public upperClo As Double
    Public SavePath As String
    Public filepath As String
    Public outputHourly As Boolean
    Public outputGraphs As Boolean
    Public startDay As Integer
    Public endDay As Integer
    Public pmvIntervalIsPoint5 As Boolean
End Class
