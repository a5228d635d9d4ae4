' Stand-in for the host's TBD type library: the rest of Construction as the PCM builders use it (description, U-value of the default kind).
Partial Public Class Construction
    <DataMember> Public Property description As String = ""

    Public Function GetUValue() As Single
        Return GetUValue(0)
    End Function
End Class
