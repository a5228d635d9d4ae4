' Stand-in for the host's TSD type library: the rest of ZoneData as 030's peak-gain calls need it.
Partial Public Class ZoneData
    ''' <summary>The hourly sum of the series of the given result types (missing series count as 0).</summary>
    Friend Function HourlySum(resultTypes As Short()) As Single()
        Dim sum As Single() = New Single(-1) {}
        For Each t In resultTypes
            Dim s As Single() = Nothing
            If Not _series.TryGetValue(t, s) Then Continue For
            If sum.Length < s.Length Then Array.Resize(sum, s.Length)
            For h = 0 To s.Length - 1
                sum(h) += s(h)
            Next
        Next
        Return sum
    End Function

    ''' <summary>Peak gains of zones (one column per zone: row 0 its GUID, row 1 the peak of its summed result types) or of zone groups
    ''' ("key:zoneGUID:zoneGUID...", one column per group: row 0 the key, row 1 the peak of the hourly sum over its zones).</summary>
    Friend Shared Function PeakGains(zones As List(Of ZoneData), groups As String(), resultTypes As Short()) As Object(,)
        If groups Is Nothing Then groups = zones.Select(Function(z) z.zoneGUID & ":" & z.zoneGUID).ToArray()
        Dim result(1, groups.Length - 1) As Object
        For g = 0 To groups.Length - 1
            Dim parts = groups(g).Split(":"c)
            Dim total As Single() = New Single(-1) {}
            For Each z In zones.Where(Function(x) parts.Skip(1).Contains(x.zoneGUID))
                Dim s = z.HourlySum(resultTypes)
                If total.Length < s.Length Then Array.Resize(total, s.Length)
                For h = 0 To s.Length - 1
                    total(h) += s(h)
                Next
            Next
            result(0, g) = parts(0)
            result(1, g) = If(total.Length = 0, 0.0F, total.Max())
        Next
        Return result
    End Function
End Class
