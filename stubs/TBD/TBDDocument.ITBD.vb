' Stand-in for the host's TBD type library: a building document, kept in memory and saved to its file as plain XML.
Partial Public Class TBDDocument
    Implements ITBD

    Private Function ITBD_openReadOnly(path As String) As Boolean Implements ITBD.openReadOnly
        Return openReadOnly(path)
    End Function

    Private Function ITBD_simulate(firstDay As Integer, lastDay As Integer, arg3 As Integer, arg4 As Integer, arg5 As Integer,
                                   arg6 As Integer, resultsPath As String, arg8 As Integer, hwnd As Integer) As Integer Implements ITBD.simulate
        Return simulate(firstDay, lastDay, arg3, arg4, arg5, arg6, resultsPath, arg8, hwnd)
    End Function

    ''' <summary>The stand-in's simulate finishes before it returns, so there is nothing left to cancel.</summary>
    Public Sub cancelSimulationNow() Implements ITBD.cancelSimulationNow
    End Sub
End Class
