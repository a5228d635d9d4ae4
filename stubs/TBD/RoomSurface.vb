' Stand-in for the host's TBD type library: a room surface (area, the zone surface it belongs to, its parent surface for an opening, its perimeter).
<DataContract(IsReference:=True)>
Public Class RoomSurface
    <DataMember> Public Property area As Single
    <DataMember> Public Property parentSurface As RoomSurface
    <DataMember> Private zoneSurfaceField As zoneSurface
    <DataMember> Private perimeterField As Perimeter

    Public Property zoneSurface As zoneSurface
        Get
            Return zoneSurfaceField
        End Get
        Set(value As zoneSurface)
            If zoneSurfaceField IsNot Nothing Then zoneSurfaceField.roomSurfaces.Remove(Me)
            zoneSurfaceField = value
            If value IsNot Nothing Then value.roomSurfaces.Add(Me)
        End Set
    End Property

    Public Function CreatePerimeter() As Perimeter
        perimeterField = New Perimeter()
        Return perimeterField
    End Function

    ''' <summary>Nothing until CreatePerimeter.</summary>
    Public Function GetPerimeter() As Perimeter
        Return perimeterField
    End Function
End Class
