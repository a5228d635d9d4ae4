''' <summary>
''' One glazed surface of a zone as read from the TBD: its building element, orientation sector,
''' area, height and the U and g values of its construction.
''' </summary>
Public Class clsJ2Element
    Public Property BEName As String
    Public Property BEGUID As String
    Public Property Sector As Integer
    Public Property Area As Single
    Public Property Height As Single
    Public Property UValue As Single
    Public Property GValue As Single
End Class
