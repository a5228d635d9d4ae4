' Stand-in for the host's TBD type library: a heating design day's interface, under the name 004 casts to.
Public Interface IHeatingDesignDay
    ReadOnly Property name As String
End Interface
