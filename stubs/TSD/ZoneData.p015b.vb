' Stand-in for the host's TSD type library: peak zone and zone-group gains over the hourly series (as 015 reads them).
Partial Public Class ZoneData
    ''' <summary>The hourly sum of the given result types (hour 1 first).</summary>
    Friend Function SummedSeries(types As Short()) As Double()
        Dim n = 0
        For Each t In types
            Dim s As Single() = Nothing
            If _series.TryGetValue(t, s) Then n = Math.Max(n, s.Length)
        Next
        Dim sum(n - 1) As Double
        For Each t In types
            Dim s As Single() = Nothing
            If _series.TryGetValue(t, s) Then
                For h = 0 To s.Length - 1
                    sum(h) += s(h)
                Next
            End If
        Next
        Return sum
    End Function

    ''' <summary>Row 0 each zone's GUID, row 1 its peak hourly sum of the types.</summary>
    Friend Shared Function PeakZoneGains(zones As List(Of ZoneData), types As Short()) As Object(,)
        Dim result(1, zones.Count - 1) As Object
        For i = 0 To zones.Count - 1
            Dim s = zones(i).SummedSeries(types)
            result(0, i) = zones(i).zoneGUID
            result(1, i) = If(s.Length = 0, 0.0, s.Max())
        Next
        Return result
    End Function

    ''' <summary>Each group named "system:zoneGUID:zoneGUID...": row 0 the name, row 1 the peak hourly sum of the types over its zones.</summary>
    Friend Shared Function PeakZoneGroupGains(zones As List(Of ZoneData), groupNames As String(), types As Short()) As Object(,)
        Dim result(1, groupNames.Length - 1) As Object
        For i = 0 To groupNames.Length - 1
            Dim guids = groupNames(i).Split(":"c).Skip(1).ToList()
            Dim total As Double() = New Double() {}
            For Each z In zones.Where(Function(x) guids.Contains(x.zoneGUID))
                Dim s = z.SummedSeries(types)
                If s.Length > total.Length Then Array.Resize(total, s.Length)
                For h = 0 To s.Length - 1
                    total(h) += s(h)
                Next
            Next
            result(0, i) = groupNames(i)
            result(1, i) = If(total.Length = 0, 0.0, total.Max())
        Next
        Return result
    End Function
End Class
