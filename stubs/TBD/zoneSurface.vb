' Stand-in for the host's TBD type library: a surface of a zone (its element, geometry figures, type, link to the surface on the other side, its room surfaces).
<DataContract(IsReference:=True)>
Public Class zoneSurface
    <DataMember> Public Property GUID As String = System.Guid.NewGuid().ToString("B").ToUpperInvariant()
    <DataMember> Public Property zone As zone
    Private buildingElementField As buildingElement
    <DataMember> Public Property buildingElement As buildingElement
        Get
            Return buildingElementField
        End Get
        Set(value As buildingElement)
            If buildingElementField IsNot Nothing Then buildingElementField.Track(Me, False)
            buildingElementField = value
            If value IsNot Nothing Then value.Track(Me, True)
        End Set
    End Property
    <DataMember> Public Property type As SurfaceType
    <DataMember> Public Property area As Single
    <DataMember> Public Property altitude As Single
    <DataMember> Public Property altitudeRange As Single
    <DataMember> Public Property inclination As Single
    <DataMember> Public Property orientation As Single
    <DataMember> Public Property planHydraulicDiameter As Single
    <DataMember> Public Property reversed As Boolean
    <DataMember> Public Property linkSurface As zoneSurface
    <DataMember> Friend roomSurfaces As New List(Of RoomSurface)

    ''' <summary>The room surfaces made from this surface, 0-based; Nothing past the last one.</summary>
    Public Function GetRoomSurface(index As Integer) As RoomSurface
        If index < 0 OrElse index >= roomSurfaces.Count Then Return Nothing
        Return roomSurfaces(index)
    End Function
End Class
