' Stand-in for the host's TBD type library: an aperture type (opening profile and the day types it applies to).
<DataContract(IsReference:=True)>
Public Class ApertureType
    <DataMember> Public Property name As String = ""
    <DataMember> Private profileField As New profile()
    <DataMember> Private dayTypesField As New List(Of dayType)

    Public Function GetProfile() As profile
        Return profileField
    End Function

    Public Sub SetDayType(dt As dayType, applies As Boolean)
        dayTypesField.Remove(dt)
        If applies Then dayTypesField.Add(dt)
    End Sub
End Class
