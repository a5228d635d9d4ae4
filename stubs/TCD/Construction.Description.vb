' Stand-in for the host's TCD type library (constructions database): the rest of Construction as 030 uses it.
Partial Public Class Construction
    <DataMember> Public Property description As String = ""
End Class
