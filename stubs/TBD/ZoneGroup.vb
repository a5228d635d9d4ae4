' Stand-in for the host's TBD type library: a named group of zones.
<DataContract(IsReference:=True)>
Public Class ZoneGroup
    <DataMember> Public Property name As String = ""
    <DataMember> Private zonesField As New List(Of zone)

    Public Sub InsertZone(z As zone)
        If Not zonesField.Contains(z) Then zonesField.Add(z) : z.JoinGroup(Me, True)
    End Sub
End Class
