' Stand-in for the host's TPD type library: the results-set interface.
Public Interface ITSDData
    Property TSDPath As String
    Property TBDPath As String
End Interface
