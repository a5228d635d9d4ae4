' Stand-in for the host's TPD type library: a plant room (plant components, pipes and air-side systems).
Public Class PlantRoom
    Inherits TPDComponentBase

    Public Function GetComponentCount() As Integer
        Return Children.OfType(Of PlantComponent)().Count()
    End Function

    Public Function GetComponent(index As Integer) As PlantComponent
        Return Children.OfType(Of PlantComponent)().ElementAtOrDefault(index - 1)
    End Function

    Public Function GetSystemCount() As Integer
        Return Children.OfType(Of System)().Count()
    End Function

    Public Function GetSystem(index As Integer) As System
        Return Children.OfType(Of System)().ElementAtOrDefault(index - 1)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddSystem(name As String) As System
        Return AddChild(New System With {.Name = name})
    End Function

    Public Function AddComponent(Of T As {TPDComponentBase, PlantComponent})(component As T) As T
        Return AddChild(component)
    End Function

    Public Function AddPipe(upstream As PlantComponent, upstreamPort As Integer, downstream As PlantComponent, downstreamPort As Integer) As Pipe
        Dim p As New Pipe With {.Upstream = CType(upstream, TPDComponentBase), .UpstreamPort = upstreamPort, .Downstream = CType(downstream, TPDComponentBase), .DownstreamPort = downstreamPort, .Owner = Me}
        Connections.Add(p)
        Return p
    End Function

    Public Function GetEnergyCentre() As EnergyCentre
        Return TryCast(Owner, EnergyCentre)
    End Function

    ''' <summary>0 when no system or component of the plant room holds results, as System.GetSimulationData.</summary>
    Public Function GetSimulationData() As Integer
        Dim count As Integer = Children.Concat(Connections).Sum(Function(c) c.Series.Count)
        For Each s In Children.OfType(Of System)()
            count += s.GetSimulationData()
        Next
        Return count
    End Function
End Class
