' Stand-in for the host's TBD type library: a polygon of points.
<DataContract(IsReference:=True)>
Public Class Polygon
    <DataMember> Private pointsField As New List(Of TasPoint)

    Public Sub AddCoordinate(x As Single, y As Single, z As Single)
        pointsField.Add(New TasPoint With {.x = x, .y = y, .z = z})
    End Sub

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetPoint(index As Integer) As TasPoint
        If index < 0 OrElse index >= pointsField.Count Then Return Nothing
        Return pointsField(index)
    End Function
End Class
