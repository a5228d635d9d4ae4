Imports MP.Karvonite

''' <summary>
''' A building zone as the setup keeps it, matched to the TBD zone by ZoneGUID.
''' </summary>
Public Class Zone
    Public Property ZoneGUID As String
    Public Property ZoneName As String
    Public Property ZoneDesc As String
    Public Property FloorArea As Single
    Public Property Volume As Single
    Public Property ZoneMaxDimension As Single
    Public Property HasVents As Boolean
    Public Property HasExistingDF As Boolean
    Public Property ExistingDF As Single
End Class
