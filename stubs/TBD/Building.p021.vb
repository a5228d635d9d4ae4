' Stand-in for the host's TBD type library: the rest of Building as the PCM builders use it.
Partial Public Class Building
    Public Function AddConstruction() As Construction
        Return AddConstruction(Nothing)
    End Function

    ''' <summary>Removes every building element whose markDelete is set.</summary>
    Public Sub DeleteMarkedBuildingElements()
        elementsField.RemoveAll(Function(be) be.markDelete)
    End Sub
End Class
