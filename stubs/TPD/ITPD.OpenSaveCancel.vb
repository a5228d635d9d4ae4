' Stand-in for the host's TPD type library: the document interface.
Partial Public Interface ITPD
    Function Open(path As String) As Boolean
    Function Save() As Boolean
    Sub SetCancelSimulation()
End Interface
