' Stand-in for the host's TPD type library: what every object of a systems document shares (its component type by name).
Partial Public MustInherit Class TPDComponentBase
    ''' <summary>The component's type name ("MultiBoiler", "DHWGroup" ...): the stand-in's class names are the host's.</summary>
    Public Function GetComponentType() As String
        Return Me.GetType().Name
    End Function
End Class
