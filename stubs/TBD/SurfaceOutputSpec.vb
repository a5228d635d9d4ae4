' Stand-in for the host's TBD type library: a surface output specification (the surfaces it covers and whether their solar gain and dry-bulb temperature are put out, -1 for yes).
<DataContract(IsReference:=True)>
Public Class SurfaceOutputSpec
    <DataMember> Public Property name As String = ""
    <DataMember> Public Property solarGain As Integer
    <DataMember> Public Property dryBulbTemp As Integer
    <DataMember> Private surfacesField As New List(Of zoneSurface)

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetSurface(index As Integer) As zoneSurface
        If surfacesField Is Nothing OrElse index < 0 OrElse index >= surfacesField.Count Then Return Nothing
        Return surfacesField(index)
    End Function

    ' ---- stand-in's own API ----
    Public Sub AddSurface(surface As zoneSurface)
        If surfacesField Is Nothing Then surfacesField = New List(Of zoneSurface)
        surfacesField.Add(surface)
    End Sub
End Class
