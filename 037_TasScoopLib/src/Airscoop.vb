Imports MP.Karvonite

''' <summary>
''' One turret design: Model and Porting index the free-area table, Favourable holds one flag per
''' wind direction (8, 45 degrees apart).
''' </summary>
Public Class Airscoop
    Public Property AirscoopGUID As String
    Public Property AirscoopName As String
    Public Property Height As Single
    Public Property Model As Integer
    Public Property Porting As Integer
    Public Property NorthAngle As Single
    Public Property Favourable As Boolean() = New Boolean(7) {}
End Class
