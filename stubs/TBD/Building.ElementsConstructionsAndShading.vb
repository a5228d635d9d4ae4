' Stand-in for the host's TBD type library: the rest of Building as 025 uses it (element count, shading data, a new empty construction).
Partial Public Class Building
    Public Function GetBECount() As Integer
        Return elementsField.Count
    End Function

    ''' <summary>Drops the calculated shading of every day.</summary>
    Public Sub ClearShadingData()
        daysShadesField.Clear()
    End Sub

    Public Function AddConstruction() As Construction
        Return AddConstruction(Nothing)
    End Function

    ''' <summary>Removes the building elements and constructions of that name; surfaces keep no removed element.</summary>
    Friend Sub DeleteByName(objName As String)
        For Each be In elementsField.Where(Function(e) e.name = objName).ToList()
            elementsField.Remove(be)
        Next
        For Each c In constructionsField.Where(Function(x) x.name = objName).ToList()
            constructionsField.Remove(c)
            For Each be In elementsField.Where(Function(e) e.GetConstruction() Is c)
                be.AssignConstruction(Nothing)
            Next
        Next
    End Sub
End Class
