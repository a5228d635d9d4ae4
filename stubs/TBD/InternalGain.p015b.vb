' Stand-in for the host's TBD type library: the NCM activity of the internal gain (as 015 reads it).
Partial Public Class InternalGain
    <DataMember> Public Property activityID As Integer
End Class
