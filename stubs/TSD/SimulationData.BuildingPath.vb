' Stand-in for the host's TSD type library: the path of the building (TBD) file the results were simulated from (for 005).
Partial Public Class SimulationData
    Public Property buildingPath As String = ""
End Class
