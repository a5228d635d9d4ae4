' Stand-in for the host's TPD type library: the components set to an electrical group (as 015 walks them).
Partial Public Class ElectricalGroup
    ''' <summary>The components set to this group as their first or second electrical group (anywhere in the document), 1-based.</summary>
    Public Function GetComponentCount() As Integer
        Return Members("ElectricalGroup1").Union(Members("ElectricalGroup2")).Count()
    End Function

    Public Function GetComponent(index As Integer) As Object
        Return Members("ElectricalGroup1").Union(Members("ElectricalGroup2")).ElementAtOrDefault(index - 1)
    End Function
End Class
