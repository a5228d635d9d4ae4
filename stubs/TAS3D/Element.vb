' Stand-in for the host's TAS3D 3D model library: a building element (a wall, floor, roof ... type with its width).
Public Class Element
    Public Property name As String = ""
    Public Property description As String = ""
    Public Property colour As UInteger
    Public Property width As Double
    Public Property BEType As Integer
    Public Property ground As Boolean
    Public Property ghost As Boolean
End Class
