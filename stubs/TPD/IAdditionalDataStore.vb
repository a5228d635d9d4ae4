' Stand-in for the host's TPD type library: the interface of DataStore (members as the callers use them).
Public Interface IAdditionalDataStore
    Sub SetInt(key As String, value As Integer)
End Interface
