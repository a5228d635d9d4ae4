' Stand-in for the host's TBD type library: the rest of TBDDocument as 025 uses it.
Partial Public Class TBDDocument
    ''' <summary>Deletes every building element and construction named objName.</summary>
    Public Sub DeleteObjectByName(objName As String)
        buildingField.DeleteByName(objName)
    End Sub
End Class
