' Stand-in for the host's TBD type library: a cooling design day's interface, under the name 004 casts to.
Public Interface ICoolingDesignDay
    ReadOnly Property name As String
End Interface
