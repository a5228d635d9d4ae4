' Stand-in for the host's TBD type library: internal conditions taken from the TIC database.
Partial Public Class Building
    ''' <summary>Adds a copy of the condition a TIC document handed over (TIC Document.ToGlobalMem).</summary>
    Public Function AddInternalConditionFromGlobal(globalMem As Object) As InternalCondition
        Return AddIC(CType(globalMem, InternalCondition))
    End Function
End Class
