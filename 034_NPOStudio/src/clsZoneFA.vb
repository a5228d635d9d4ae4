''' <summary>
''' The fresh-air rate of one zone, read from the proposed systems and written to the baseline ones.
''' </summary>
Public Class clsZoneFA
    Public Property ZoneGUID As String
    Public Property ZoneName As String
    Public Property FARValue As Double
End Class
