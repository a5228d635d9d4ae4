' Stand-in for the host's TPD type library: a group of system components (e.g. repeated zones).
Public Class ComponentGroup
    Inherits TPDComponentBase
    Implements SystemComponent

    Public Function GetComponentCount() As Integer
        Return Children.OfType(Of SystemComponent)().Count()
    End Function

    Public Function GetComponent(index As Integer) As SystemComponent
        Return Children.OfType(Of SystemComponent)().ElementAtOrDefault(index - 1)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddComponent(Of T As {TPDComponentBase, SystemComponent})(component As T) As T
        Return AddChild(component)
    End Function
End Class
