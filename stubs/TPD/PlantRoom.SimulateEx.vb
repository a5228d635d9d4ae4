' Stand-in for the host's TPD type library: the plant room simulation with the further arguments 004 passes.
Partial Public Class PlantRoom
    ''' <summary>
    ''' As Simulate (no physics: zero hourly series, progress messages to hwnd); the pollutant level and the
    ''' further options change nothing in a simulation without physics.
    ''' </summary>
    Public Function SimulateEx(firstHour As Integer, lastHour As Integer, arg3 As Integer, externalPollutant As Double,
                               arg5 As Integer, arg6 As Integer, arg7 As Integer, hwnd As IntPtr) As Integer
        Return Simulate(firstHour, lastHour, hwnd.ToInt32())
    End Function
End Class
