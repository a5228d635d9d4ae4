' Stand-in for the host's TSD type library: the results document's interface.
Public Interface ITSD
    ReadOnly Property SimulationData As SimulationData
    Function openReadOnly(path As String) As Boolean
End Interface
