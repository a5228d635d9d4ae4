' Stand-in for the host's TSD type library: one zone's results, asked for by a ZONERESULT_INDICIES name.
Partial Public Class ZoneData
    Public Function GetDailyZoneResult(day As Integer, resultType As ZONERESULT_INDICIES) As Object
        Return GetDailyZoneResult(day, CInt(resultType))
    End Function
End Class
