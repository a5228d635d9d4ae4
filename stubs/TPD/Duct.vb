' Stand-in for the host's TPD type library: an air duct between two system components.
Public Class Duct
    Inherits TPDConnectionBase
    Implements SystemComponent

    Public Function GetUpstreamComponent() As SystemComponent
        Return TryCast(Upstream, SystemComponent)
    End Function

    Public Function GetDownstreamComponent() As SystemComponent
        Return TryCast(Downstream, SystemComponent)
    End Function
End Class
