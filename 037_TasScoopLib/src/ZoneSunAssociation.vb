Imports MP.Karvonite

''' <summary>
''' One sunscoop in one zone; the names are copies kept for display.
''' </summary>
Public Class ZoneSunAssociation
    Public Property ZoneGUID As String
    Public Property ZoneName As String
    Public Property SunscoopGUID As String
    Public Property SunscoopName As String
End Class
