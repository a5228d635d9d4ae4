' Stand-in for the host's TPD type library: the document interface.
Public Interface ITPD
    ReadOnly Property EnergyCentre As EnergyCentre
End Interface
