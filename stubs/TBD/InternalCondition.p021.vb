' Stand-in for the host's TBD type library: the rest of InternalCondition as the PCM builders use it.
Partial Public Class InternalCondition
    <DataMember> Public Property includeSolarInMRT As Integer
End Class
