' Stand-in for the host's TPD type library: the energy centre's key/value store (absent keys read as 0 / "").
Partial Public Class DataStore
    Implements IAdditionalDataStore

    Private Sub IAdditionalDataStore_SetInt(key As String, value As Integer) Implements IAdditionalDataStore.SetInt
        Me.SetInt(key, value)
    End Sub
End Class
