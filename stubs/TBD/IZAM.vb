' Stand-in for the host's TBD type library: an inter-zone air movement (its name and the zones it feeds).
<DataContract(IsReference:=True)>
Public Class IZAM
    <DataMember> Public Property name As String = ""
    <DataMember> Private targetsField As New List(Of zone)

    ''' <summary>0-based over the target zones; Nothing past the last one.</summary>
    Public Function GetTargetZone(index As Integer) As zone
        If targetsField Is Nothing OrElse index < 0 OrElse index >= targetsField.Count Then Return Nothing
        Return targetsField(index)
    End Function

    Friend Sub NoteTarget(z As zone, assign As Boolean)
        If targetsField Is Nothing Then targetsField = New List(Of zone)
        If assign Then
            If Not targetsField.Contains(z) Then targetsField.Add(z)
        Else
            targetsField.Remove(z)
        End If
    End Sub
End Class
