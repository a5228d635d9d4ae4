' Stand-in for the host's TSD type library: the building file the results were simulated from (for 040).
Partial Public Class SimulationData
    Public Property buildingPath As String = ""
End Class
