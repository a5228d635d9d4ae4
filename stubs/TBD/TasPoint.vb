' Stand-in for the host's TBD type library: a point.
<DataContract(IsReference:=True)>
Public Class TasPoint
    <DataMember> Public Property x As Single
    <DataMember> Public Property y As Single
    <DataMember> Public Property z As Single
End Class
