' Stand-in for the host's TSD type library: the results document seen through its interface ITSD (for 039).
Partial Public Class TSDDocument
    Implements ITSD

    Private ReadOnly Property ITSD_SimulationData As SimulationData Implements ITSD.SimulationData
        Get
            Return SimulationData
        End Get
    End Property

    Private Function ITSD_openReadOnly(path As String) As Boolean Implements ITSD.openReadOnly
        Return openReadOnly(path)
    End Function
End Class
