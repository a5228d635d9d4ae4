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

    Public Property FlowTemperature As Double
    Public Property Fluid As New Fluid

    ''' <summary>The pipe's flow temperature (one value for every index).</summary>
    Public Function GetTemp(index As Integer) As Double
        Return FlowTemperature
    End Function

    Public Function GetFluid() As Fluid
        Return Fluid
    End Function
End Class
