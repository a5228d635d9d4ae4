' Stand-in for the host's TBD type library: internal conditions taken from the TIC database and removed by index.
Partial Public Class Building
    ''' <summary>Adds a copy of the condition a TIC document handed over (TIC Document.ToGlobalMem).</summary>
    Public Function AddInternalConditionFromGlobal(globalMem As Object) As InternalCondition
        Return AddIC(CType(globalMem, InternalCondition))
    End Function

    ''' <summary>Removes the condition at index (0-based, as GetIC); the later ones move down one.</summary>
    Public Sub RemoveIC(index As Integer)
        If index >= 0 AndAlso index < icsField.Count Then icsField.RemoveAt(index)
    End Sub
End Class
