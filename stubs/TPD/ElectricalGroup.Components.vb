' Stand-in for the host's TPD type library: the rest of ElectricalGroup as 030 uses it (its components).
Partial Public Class ElectricalGroup
    ''' <summary>The components set to this group as electrical group 1 or 2 (anywhere in the document), 1-based.</summary>
    Public Function GetComponentCount() As Integer
        Return ElectricalMembers().Count
    End Function

    Public Function GetComponent(index As Integer) As Object
        Return ElectricalMembers().ElementAtOrDefault(index - 1)
    End Function

    Private Function ElectricalMembers() As List(Of TPDComponentBase)
        Return Members("ElectricalGroup1").Concat(Members("ElectricalGroup2")).Distinct().ToList()
    End Function
End Class
