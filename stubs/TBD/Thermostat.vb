' Stand-in for the host's TBD type library: the thermostat of an internal condition, one profile per set-point kind.
<DataContract(IsReference:=True)>
Public Class Thermostat
    <DataMember> Private nameField As String = ""
    <DataMember> Private profilesField As New List(Of profile)

    Public Property name As String
        Get
            Return nameField
        End Get
        Set(value As String)
            nameField = value
        End Set
    End Property

    Public Function GetProfile(kind As Integer) As profile
        Return ProfileList.Get(profilesField, kind)
    End Function

    Friend Function Copy() As Thermostat
        Dim c As New Thermostat()
        c.nameField = nameField
        c.profilesField = profilesField.Select(Function(p) p.Copy()).ToList()
        Return c
    End Function
End Class
