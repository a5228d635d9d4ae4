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
        ' every value (the other files' too: activityID, hot water ...), each profile copied
        Dim c As InternalGain = CType(MemberwiseClone(), InternalGain)
        c.profilesField = profilesField.Select(Function(p) p.Copy()).ToList()
        Return c
    End Function

    <DataMember> Public Property freshAirRate As Single
    <DataMember> Public Property lightingRadProp As Single
    <DataMember> Public Property occupantRadProp As Single
    <DataMember> Public Property equipmentRadProp As Single
End Class
