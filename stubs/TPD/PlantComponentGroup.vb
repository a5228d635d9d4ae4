' Stand-in for the host's TPD type library: PlantComponentGroup (plant component).
Public Class PlantComponentGroup
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Function GetComponentCount() As Integer
        Return Children.OfType(Of PlantComponent)().Count()
    End Function

    Public Function GetComponent(index As Integer) As PlantComponent
        Return Children.OfType(Of PlantComponent)().ElementAtOrDefault(index - 1)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddComponent(Of T As {TPDComponentBase, PlantComponent})(component As T) As T
        Return AddChild(component)
    End Function
End Class
