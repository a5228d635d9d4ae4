''' <summary>
''' A named group whose zones sit in an untyped VB Collection.
''' </summary>
Public Class ZoneGroup
    Public name As String
    Public zones As New Collection()
End Class
