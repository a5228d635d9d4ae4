' Stand-in for the host's TBD type library: the surface shading of one day (a proportion per surface and hour).
<DataContract(IsReference:=True)>
Public Class DaysShade
    <DataMember> Public Property day As Integer
    <DataMember> Private shadesField As New List(Of SurfaceShade)

    ''' <summary>A new surface shade for hour (0 to 23).</summary>
    Public Function AddSurfaceShade(hour As Integer) As SurfaceShade
        Dim s As New SurfaceShade() With {.hour = hour}
        shadesField.Add(s)
        Return s
    End Function
End Class
