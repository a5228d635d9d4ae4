''' <summary>
''' A pane or frame construction met on a window, with its U and g values from the TBD.
''' </summary>
Public Class clsGlazingElement
    Public Property Name As String = ""
    Public Property UValue As Single = 0
    Public Property GValue As Single = 0
End Class
