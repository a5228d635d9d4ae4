' Stand-in for the host's TBD type library: the rest of buildingElement as 030 uses it (its aperture types by index, its substitute elements).
Partial Public Class buildingElement
    <DataMember> Private substitutesField As New List(Of SubstituteElement)

    ''' <summary>The element's aperture type at index 0; Nothing past it.</summary>
    Public Function GetApertureType(index As Integer) As ApertureType
        If index <> 0 Then Return Nothing
        Return apertureField
    End Function

    Public Sub RemoveApertureType(index As Integer)
        If index = 0 Then apertureField = Nothing
    End Sub

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetSubstituteElement(index As Integer) As SubstituteElement
        If substitutesField Is Nothing OrElse index < 0 OrElse index >= substitutesField.Count Then Return Nothing
        Return substitutesField(index)
    End Function

    Public Function AddSubstituteElement(element As buildingElement) As SubstituteElement
        If substitutesField Is Nothing Then substitutesField = New List(Of SubstituteElement)
        Dim s As New SubstituteElement(element)
        substitutesField.Add(s)
        Return s
    End Function
End Class
