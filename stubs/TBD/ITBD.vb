' Stand-in for the host's TBD type library: the building document interface (building, open, simulate, cancel).
Public Interface ITBD
    ReadOnly Property Building As Building
    Function openReadOnly(path As String) As Boolean
    Function simulate(firstDay As Integer, lastDay As Integer, arg3 As Integer, arg4 As Integer, arg5 As Integer,
                      arg6 As Integer, resultsPath As String, arg8 As Integer, hwnd As Integer) As Integer
    Sub cancelSimulationNow()
End Interface
