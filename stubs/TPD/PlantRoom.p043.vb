' Stand-in for the host's TPD type library: the plant room's extended simulate call, as 043 makes it (the same run as Simulate; the pollutant and the other settings change nothing here).
Partial Public Class PlantRoom
    Public Function SimulateEx(firstHour As Integer, lastHour As Integer, arg3 As Integer, externalPollutant As Double,
                               arg5 As Double, arg6 As Integer, arg7 As Integer, hwnd As IntPtr) As Integer
        Return Simulate(firstHour, lastHour, hwnd.ToInt32())
    End Function
End Class
