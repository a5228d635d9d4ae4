' Stand-in for the host's TPD type library: a group of system components (e.g. repeated zones).
Public Class ComponentGroup
    Inherits TPDComponentBase
    Implements SystemComponent

    Public Function GetComponentCount() As Integer
        Return Components().Count()
    End Function

    Public Function GetComponent(index As Integer) As SystemComponent
        Return Components().ElementAtOrDefault(index - 1)
    End Function

    ''' <summary>First the ducts that cross the group's edge (into it, out of it), shared by its copies; then its members.</summary>
    Private Function Components() As IEnumerable(Of SystemComponent)
        Dim crossing = If(Owner Is Nothing, New List(Of Duct)(), Owner.Connections.OfType(Of Duct)().Where(Function(d) Children.Contains(d.Upstream) Xor Children.Contains(d.Downstream)))
        Return crossing.Cast(Of SystemComponent)().Concat(Children.OfType(Of SystemComponent)())
    End Function

    ' ---- stand-in's own API ----
    Public Function AddComponent(Of T As {TPDComponentBase, SystemComponent})(component As T) As T
        Return AddChild(component)
    End Function
End Class
