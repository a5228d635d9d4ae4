' Stand-in for the host's TBD type library: a named group of zones.
<DataContract(IsReference:=True)>
Public Class ZoneGroup
    <DataMember> Public name As String = ""
    <DataMember> Private zonesField As New List(Of zone)
    Public Function GetZone(index As Integer) As zone
        If index < 0 OrElse index >= zonesField.Count Then Return Nothing
        Return zonesField(index)
    End Function
    Public Sub InsertZone(z As zone)
        zonesField.Add(z)
    End Sub
End Class
