' Stand-in for the host's TBD type library: finds or makes the profile of one kind in a gain or thermostat (internal helper).
Friend Module ProfileList
    Function [Get](list As List(Of profile), kind As Integer) As profile
        Dim p As profile = list.FirstOrDefault(Function(x) x.Kind = kind)
        If p Is Nothing Then
            p = New profile() With {.Kind = kind}
            list.Add(p)
        End If
        Return p
    End Function
End Module
