' Stand-in for the host's TPD type library: what ducts and pipes share (their two ends).
Public MustInherit Class TPDConnectionBase
    Inherits TPDComponentBase

    Friend Upstream As TPDComponentBase
    Friend Downstream As TPDComponentBase
    Public Property UpstreamPort As Integer = 1
    Public Property DownstreamPort As Integer = 1
End Class
