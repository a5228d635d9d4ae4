' Stand-in for the host's TBD type library: the rest of room as the PCM builders use it.
Partial Public Class room
    <DataMember> Public Property description As String = ""
End Class
