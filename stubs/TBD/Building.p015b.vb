' Stand-in for the host's TBD type library: the rest of Building as 015 uses it (IZAMs, the days that hold surface shading).
Partial Public Class Building
    <DataMember> Private izamsField As List(Of IZAM)

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetIZAM(index As Integer) As IZAM
        If izamsField Is Nothing OrElse index < 0 OrElse index >= izamsField.Count Then Return Nothing
        Return izamsField(index)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddIZAM() As IZAM
        If izamsField Is Nothing Then izamsField = New List(Of IZAM)
        Dim z As New IZAM()
        izamsField.Add(z)
        Return z
    End Function

    ''' <summary>Entries 1 to 365, one a day of the year: the day's number where the building holds its surface shading, else -1.</summary>
    Public Function GetShadeDays() As Object
        Dim days(365) As Integer
        For d = 0 To 365
            days(d) = -1
        Next
        For Each s In daysShadesField
            If s.day >= 1 AndAlso s.day <= 365 Then days(s.day) = s.day
        Next
        Return days
    End Function
End Class
