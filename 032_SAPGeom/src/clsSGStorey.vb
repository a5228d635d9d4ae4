''' <summary>
''' Holds one storey's name, indices (defaulting to -1), floor area, volume, mean ceiling height and
''' export flag.
''' </summary>
Public Class clsSGStorey

    Property Name As String
    Property SubIndex As Integer = -1
    Property FloorArea As Single = 0
    Property Volume As Single
    Property MeanCeilHt As Single = 0
    Property VerticalIndex As Integer = -1
    Property MarkExported As Boolean = False

End Class
