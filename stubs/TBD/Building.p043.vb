' Stand-in for the host's TBD type library: the building's substitute elements, as 043 reads them.
Partial Public Class Building
    <DataMember> Private substituteElementsField As New List(Of SubstituteElement)

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetSubstituteElement(index As Integer) As SubstituteElement
        If substituteElementsField Is Nothing OrElse index < 0 OrElse index >= substituteElementsField.Count Then Return Nothing
        Return substituteElementsField(index)
    End Function
End Class
