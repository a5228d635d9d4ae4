' Stand-in for the host's TBD type library: the rest of Building as the PCM builders use it.
Partial Public Class Building
    ''' <summary>Removes every building element whose markDelete is set.</summary>
    Public Sub DeleteMarkedBuildingElements()
        elementsField.RemoveAll(Function(be) be.markDelete)
    End Sub
End Class
