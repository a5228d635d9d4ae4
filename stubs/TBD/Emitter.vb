' Stand-in for the host's TBD type library: the heating or cooling emitter of an internal condition.
<DataContract(IsReference:=True)>
Public Class Emitter
    <DataMember> Public radiantProportion As Single
    <DataMember> Public viewCoefficient As Single
End Class
