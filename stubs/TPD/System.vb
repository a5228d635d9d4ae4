' Stand-in for the host's TPD type library: an air-side system (components, zones, groups, ducts).
Public Class System
    Inherits TPDComponentBase

    Public Function GetComponentCount() As Integer
        Return Children.OfType(Of SystemComponent)().Count()
    End Function

    Public Function GetComponent(index As Integer) As SystemComponent
        Return Children.OfType(Of SystemComponent)().ElementAtOrDefault(index - 1)
    End Function

    ''' <summary>0 when nothing in the system holds results (not simulated), else the number of series held.</summary>
    Public Function GetSimulationData() As Integer
        Dim count As Integer = 0
        Dim stack As New Stack(Of TPDComponentBase)
        stack.Push(Me)
        While stack.Count > 0
            Dim c = stack.Pop()
            count += c.Series.Count
            For Each child In c.Children.Concat(c.Connections)
                stack.Push(child)
            Next
        End While
        Return count
    End Function

    ' ---- stand-in's own API ----
    Public Function AddComponent(Of T As {TPDComponentBase, SystemComponent})(component As T) As T
        Return AddChild(component)
    End Function

    ''' <summary>A duct from one component's output port to another's input port (components anywhere in this system).</summary>
    Public Function AddDuct(upstream As SystemComponent, upstreamPort As Integer, downstream As SystemComponent, downstreamPort As Integer) As Duct
        Dim d As New Duct With {.Upstream = CType(upstream, TPDComponentBase), .UpstreamPort = upstreamPort, .Downstream = CType(downstream, TPDComponentBase), .DownstreamPort = downstreamPort, .Owner = Me}
        Connections.Add(d)
        Return d
    End Function

    ''' <summary>The system's ducts, 1-based; Nothing past the last.</summary>
    Public Function GetDuct(index As Integer) As Duct
        Return Connections.OfType(Of Duct)().ElementAtOrDefault(index - 1)
    End Function
End Class
