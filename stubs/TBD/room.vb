' Stand-in for the host's TBD type library: a room of a zone and its room surfaces.
<DataContract(IsReference:=True)>
Public Class room
    <DataMember> Public Property name As String = ""
    <DataMember> Public Property floorArea As Single
    <DataMember> Public Property volume As Single
    <DataMember> Private surfacesField As New List(Of RoomSurface)

    Public Function AddSurface() As RoomSurface
        Dim s As New RoomSurface()
        surfacesField.Add(s)
        Return s
    End Function

    Public Function GetSurface(index As Integer) As RoomSurface
        If index < 0 OrElse index >= surfacesField.Count Then Return Nothing
        Return surfacesField(index)
    End Function
End Class
