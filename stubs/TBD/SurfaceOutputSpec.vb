' Stand-in for the host's TBD type library: a surface output specification (the results it asks for, -1 = on, and the zone surfaces it covers).
<DataContract(IsReference:=True)>
Public Class SurfaceOutputSpec
    <DataMember> Public Property name As String = ""
    <DataMember> Public Property solarGain As Integer
    <DataMember> Public Property dryBulbTemp As Integer
    <DataMember> Private surfacesField As New List(Of zoneSurface)

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetSurface(index As Integer) As zoneSurface
        If index < 0 OrElse index >= surfacesField.Count Then Return Nothing
        Return surfacesField(index)
    End Function

    Public Sub AddSurface(surface As zoneSurface)
        surfacesField.Add(surface)
    End Sub
End Class
