' Stand-in for the host's TSD type library: peak zone and zone-group gains of the building results (as 015 reads them).
Partial Public Class BuildingData
    Public Function GetPeakZoneGains(types As Short()) As Object
        Return ZoneData.PeakZoneGains(Zones, types)
    End Function

    Public Function GetPeakZoneGroupGains(groupNames As Object, types As Short()) As Object
        Return ZoneData.PeakZoneGroupGains(Zones, CType(groupNames, String()), types)
    End Function
End Class
