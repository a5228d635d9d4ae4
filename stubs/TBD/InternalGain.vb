' Stand-in for the host's TBD type library: the internal gains of an internal condition, one profile per gain kind.
<DataContract(IsReference:=True)>
Public Class InternalGain
    <DataMember> Private nameField As String = ""
    <DataMember> Private targetIlluminanceField As Single
    <DataMember> Private personGainField As Single
    <DataMember> Private profilesField As New List(Of profile)

    Public Property name As String
        Get
            Return nameField
        End Get
        Set(value As String)
            nameField = value
        End Set
    End Property

    Public Property targetIlluminance As Single
        Get
            Return targetIlluminanceField
        End Get
        Set(value As Single)
            targetIlluminanceField = value
        End Set
    End Property

    Public Property personGain As Single
        Get
            Return personGainField
        End Get
        Set(value As Single)
            personGainField = value
        End Set
    End Property

    ''' <summary>The profile of one gain kind (Profiles code); made on first use.</summary>
    Public Function GetProfile(kind As Integer) As profile
        Return ProfileList.Get(profilesField, kind)
    End Function

    Friend Function Copy() As InternalGain
        Dim c As New InternalGain()
        c.nameField = nameField
        c.targetIlluminanceField = targetIlluminanceField
        c.personGainField = personGainField
        c.profilesField = profilesField.Select(Function(p) p.Copy()).ToList()
        Return c
    End Function

    <DataMember> Public freshAirRate As Single
    <DataMember> Public domesticHotWater As Single
    <DataMember> Public lightingViewCoefficient As Single
    <DataMember> Public occupantViewCoefficient As Single
    <DataMember> Public equipmentViewCoefficient As Single
End Class
