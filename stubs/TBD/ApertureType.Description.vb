' Stand-in for the host's TBD type library: an aperture type's description (for 024).
Partial Public Class ApertureType
    <DataMember> Public Property description As String = ""
End Class
