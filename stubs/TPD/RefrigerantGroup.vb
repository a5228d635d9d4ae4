' Stand-in for the host's TPD type library: refrigerant group (plant component joining DX coils and units to their outdoor unit).
Public Class RefrigerantGroup
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Function GetComponentCount() As Integer
        Return Links.Count
    End Function

    Public Function GetComponent(index As Integer) As SystemComponent
        If index < 1 OrElse index > Links.Count Then Return Nothing
        Return TryCast(Links(index - 1), SystemComponent)
    End Function

    ' ---- stand-in's own API ----
    ''' <summary>Puts a DX coil or DX coil unit (owned by a system) on this group.</summary>
    Public Sub AddComponent(component As SystemComponent)
        Links.Add(CType(component, TPDComponentBase))
    End Sub
End Class
