' Stand-in for the host's TBD type library: the heating or cooling emitter of an internal condition.
<DataContract(IsReference:=True)>
Public Class Emitter
    <DataMember> Private nameField As String = ""
    <DataMember> Private radiantProportionField As Single

    Public Property name As String
        Get
            Return nameField
        End Get
        Set(value As String)
            nameField = value
        End Set
    End Property

    Public Property radiantProportion As Single
        Get
            Return radiantProportionField
        End Get
        Set(value As Single)
            radiantProportionField = value
        End Set
    End Property

    Friend Function Copy() As Emitter
        Return CType(MemberwiseClone(), Emitter)
    End Function

    <DataMember> Public viewCoefficient As Single
End Class
