Partial Public Class clsSGVertexHolder

    ''' <summary>
    ''' Appends one vertex after the last.
    ''' </summary>
    Public Sub AddVertex(x As Single, y As Single, z As Single)
        AbsorbCoords(NumVerts, x, y, z)
    End Sub

    ''' <summary>
    ''' Writes the three coordinates of vertex Index through Coord, so an index past the end grows
    ''' the holder.
    ''' </summary>
    Public Sub AbsorbCoords(Index As Long, x As Single, y As Single, z As Single)
        Coord(Index, 0) = x
        Coord(Index, 1) = y
        Coord(Index, 2) = z
    End Sub

End Class
