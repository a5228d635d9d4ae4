' Stand-in for the host's TSD type library: the rest of DesignData as 030 uses it (peak zone and zone-group gains of the design day).
Partial Public Class DesignData
    Public Function GetPeakZoneGains(resultTypes As Short()) As Object(,)
        Return ZoneData.PeakGains(Zones, Nothing, resultTypes)
    End Function

    Public Function GetPeakZoneGroupGains(groups As String(), resultTypes As Short()) As Object(,)
        Return ZoneData.PeakGains(Zones, groups, resultTypes)
    End Function
End Class
