' Stand-in for the host's TBD type library: an inter-zone air movement of the building and the zones it serves.
<DataContract(IsReference:=True)>
Public Class IZAM
    <DataMember> Public Property name As String = ""
    <DataMember> Private targetsField As New List(Of zone)

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetTargetZone(index As Integer) As zone
        If targetsField Is Nothing OrElse index < 0 OrElse index >= targetsField.Count Then Return Nothing
        Return targetsField(index)
    End Function

    Friend Function SetTarget(z As zone, assign As Boolean) As Integer
        If targetsField Is Nothing Then targetsField = New List(Of zone)
        If assign Then
            If targetsField.Contains(z) Then Return 0
            targetsField.Add(z)
            Return 1
        End If
        Return If(targetsField.Remove(z), 1, 0)
    End Function
End Class
