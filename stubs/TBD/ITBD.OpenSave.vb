' Stand-in for the host's TBD type library: the building document interface, open and save (as 015 calls them).
Partial Public Interface ITBD
    Function open(path As String) As Boolean
    Function save() As Boolean
End Interface
