' Stand-in for the host's TBD type library: the rest of InternalGain as 030 uses it (the activity it was made for).
Partial Public Class InternalGain
    <DataMember> Public Property activityID As Integer
End Class
