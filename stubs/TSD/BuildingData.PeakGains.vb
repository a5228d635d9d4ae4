' Stand-in for the host's TSD type library: the rest of BuildingData as 030 uses it (peak zone and zone-group gains).
Partial Public Class BuildingData
    Public Function GetPeakZoneGains(resultTypes As Short()) As Object(,)
        Return ZoneData.PeakGains(Zones, Nothing, resultTypes)
    End Function

    Public Function GetPeakZoneGroupGains(groups As String(), resultTypes As Short()) As Object(,)
        Return ZoneData.PeakGains(Zones, groups, resultTypes)
    End Function
End Class
