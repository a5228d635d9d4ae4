' Stand-in for the host's TPD type library: a group of system components (e.g. repeated zones).
Partial Public Class ComponentGroup
    Implements IComponentGroup

    Public Property Multiplicity As Integer = 1

    ''' <summary>The group stands count times: its first members are copied until the group holds count sets of them.</summary>
    Public Sub SetMultiplicity(count As Integer)
        Dim size = Children.Count \ Math.Max(Multiplicity, 1)
        Dim firstSet = Children.Take(size).ToList()
        Children.RemoveRange(size, Children.Count - size)
        For i = 2 To count
            For Each member In firstSet
                Dim copy = CType(Activator.CreateInstance(member.GetType()), TPDComponentBase)
                For Each p In member.GetType().GetProperties().Where(Function(x) x.CanRead AndAlso x.CanWrite AndAlso x.GetIndexParameters().Length = 0 AndAlso x.Name <> "GUID" AndAlso (x.PropertyType.IsValueType OrElse x.PropertyType Is GetType(String)))
                    p.SetValue(copy, p.GetValue(member, Nothing), Nothing)
                Next
                AddChild(copy)
            Next
        Next
        Multiplicity = count
    End Sub

    Private Function IComponentGroup_GetComponent(index As Integer) As SystemComponent Implements IComponentGroup.GetComponent
        Return Me.GetComponent(index)
    End Function

    Private Sub IComponentGroup_SetMultiplicity(count As Integer) Implements IComponentGroup.SetMultiplicity
        Me.SetMultiplicity(count)
    End Sub
End Class
