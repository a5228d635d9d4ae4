Imports MP.Karvonite

''' <summary>
''' One airscoop in one zone; the names are copies kept for display.
''' </summary>
Public Class ZoneAirAssociation
    Public Property ZoneGUID As String
    Public Property ZoneName As String
    Public Property AirscoopGUID As String
    Public Property AirscoopName As String
End Class
