' Stand-in for the host's TBD type library: the shaded proportion of one zone surface in one hour.
<DataContract(IsReference:=True)>
Public Class SurfaceShade
    <DataMember> Public Property hour As Integer
    <DataMember> Public Property proportion As Single
    <DataMember> Public Property surface As zoneSurface
End Class
