' Stand-in for the host's TBD type library: the rest of Building as 030 uses it (inter-zone air movements, shade days, removing an internal condition).
Partial Public Class Building
    <DataMember> Private izamsField As New List(Of IZAM)

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetIZAM(index As Integer) As IZAM
        If izamsField Is Nothing OrElse index < 0 OrElse index >= izamsField.Count Then Return Nothing
        Return izamsField(index)
    End Function

    Public Function AddIZAM() As IZAM
        If izamsField Is Nothing Then izamsField = New List(Of IZAM)
        Dim i As New IZAM()
        izamsField.Add(i)
        Return i
    End Function

    ''' <summary>The day numbers of the building's shade days, indexed 1 to 365 (-1 where there is none).</summary>
    Public Function GetShadeDays() As Object
        Dim days(365) As Integer
        For k = 1 To 365
            days(k) = -1
        Next
        For k = 0 To Math.Min(daysShadesField.Count, 365) - 1
            days(k + 1) = daysShadesField(k).day
        Next
        Return days
    End Function

    ''' <summary>Removes the internal condition at index (0-based) and unassigns it from its zones.</summary>
    Public Sub RemoveIC(index As Integer)
        Dim ic = GetIC(index)
        If ic Is Nothing Then Return
        Do Until ic.GetZone(0) Is Nothing
            ic.GetZone(0).AssignIC(ic, False)
        Loop
        icsField.RemoveAt(index)
    End Sub
End Class
