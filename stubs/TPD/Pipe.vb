' Stand-in for the host's TPD type library: a pipe between two plant components.
Public Class Pipe
    Inherits TPDConnectionBase
    Implements PlantComponent

    Public Function GetUpstreamComponent() As PlantComponent
        Return TryCast(Upstream, PlantComponent)
    End Function

    Public Function GetDownstreamComponent() As PlantComponent
        Return TryCast(Downstream, PlantComponent)
    End Function
End Class
