' Stand-in for the host's TBD type library: the perimeter of a room surface, an outer face polygon and hole polygons.
<DataContract(IsReference:=True)>
Public Class Perimeter
    <DataMember> Private faceField As Polygon
    <DataMember> Private holesField As New List(Of Polygon)

    Public Function CreateFace() As Polygon
        faceField = New Polygon()
        Return faceField
    End Function

    Public Function GetFace() As Polygon
        Return faceField
    End Function

    Public Function AddHole() As Polygon
        Dim h As New Polygon()
        holesField.Add(h)
        Return h
    End Function

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetHole(index As Integer) As Polygon
        If index < 0 OrElse index >= holesField.Count Then Return Nothing
        Return holesField(index)
    End Function
End Class
