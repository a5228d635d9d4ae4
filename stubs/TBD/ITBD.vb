' Stand-in for the host's TBD type library: the document interface.
Public Interface ITBD
    ReadOnly Property Building As Building
End Interface
