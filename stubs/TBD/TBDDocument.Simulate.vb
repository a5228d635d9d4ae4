' Stand-in for the host's TBD type library: simulate, which does no physics: it writes the results document (TSD) that
' the callers open next, with the building's output zones (name, GUID, floor area, volume, surfaces by building element),
' a zone data group per zone group of the building holding its output zones, and, for each heating and cooling design day, the same zones with plain (zero) 24-hour series; it reports its
' progress to the window handle given, as the host does (message WM_USER + 1: 0 start, 13 per heating and 14 per
' cooling design-day repetition, 3 simulating, 5 when done, 11 when it failed); series 1 of each zone is the weather
' year's dry bulb over the days simulated. With two or more output groups (zone groups of type 2 holding zones) it
' writes one document per group with its output zones, numbered from 1: "model.tsd" becomes "model 1.tsd", "model 2.tsd".

Partial Public Class TBDDocument
    Public Function simulate(firstDay As Integer, lastDay As Integer, checkHours As Integer, outputAll As Integer,
                             designDays As Integer, reserved As Integer, resultsFile As String,
                             outputDesignDays As Integer, progressWindow As Integer) As Boolean
        Dim messages As New List(Of Integer()) From {New Integer() {0, 0}}
        Try
            Dim zones As New List(Of zone)
            Dim i As Integer = 0
            While buildingField.GetZone(i) IsNot Nothing
                If buildingField.GetZone(i).output <> 0 Then zones.Add(buildingField.GetZone(i))
                i += 1
            End While
            ' the output groups (zone groups of type 2 that hold zones): with two or more, one file per group
            Dim files As New Dictionary(Of String, List(Of zone))
            i = 0
            While buildingField.GetZoneGroup(i) IsNot Nothing
                Dim group As ZoneGroup = buildingField.GetZoneGroup(i)
                If group.type = ZoneGroupType.Output AndAlso group.GetZone(0) IsNot Nothing Then
                    Dim members As New List(Of zone)
                    Dim k As Integer = 0
                    While group.GetZone(k) IsNot Nothing
                        members.Add(group.GetZone(k))
                        k += 1
                    End While
                    files.Add(IO.Path.Combine(IO.Path.GetDirectoryName(resultsFile), IO.Path.GetFileNameWithoutExtension(resultsFile) &
                              " " & (files.Count + 1) & IO.Path.GetExtension(resultsFile)), zones.Where(AddressOf members.Contains).ToList())
                End If
                i += 1
            End While
            If files.Count < 2 Then files = New Dictionary(Of String, List(Of zone)) From {{resultsFile, zones}}
            For Each file In files
                WriteResults(file.Key, file.Value, firstDay, lastDay)
            Next
            i = 0
            While buildingField.GetHeatingDesignDay(i) IsNot Nothing
                messages.AddRange(Enumerable.Repeat(New Integer() {13, 0}, buildingField.GetHeatingDesignDay(i).GetDesignDay(0).repetitions))
                i += 1
            End While
            i = 0
            While buildingField.GetCoolingDesignDay(i) IsNot Nothing
                messages.AddRange(Enumerable.Repeat(New Integer() {14, 0}, buildingField.GetCoolingDesignDay(i).GetDesignDay(0).repetitions))
                i += 1
            End While
            messages.Add(New Integer() {3, 100})
            messages.Add(New Integer() {5, 0})
        Catch
            messages.Add(New Integer() {11, 0})
        End Try
        PostAll(progressWindow, messages)
        Return messages.Last()(0) = 5
    End Function

    ''' <summary>Writes one results document at resultsFile with the given output zones.</summary>
    Private Sub WriteResults(resultsFile As String, zones As List(Of zone), firstDay As Integer, lastDay As Integer)
        Dim tsd As New TSD.TSDDocument()
        tsd.create(resultsFile)
        tsd.SimulationData.firstDay = firstDay
        tsd.SimulationData.lastDay = lastDay
        tsd.SimulationData.buildingPath = pathField
        Dim i As Integer
        Dim wy As WeatherYear = buildingField.GetWeatherYear()
        Dim zoneResults As New Dictionary(Of zone, TSD.ZoneData)
        For Each z In zones
            Dim zd As TSD.ZoneData = tsd.SimulationData.GetBuildingData().AddZoneData(z.name, z.GUID, z.floorArea)
            zoneResults(z) = zd
            AddZoneResults(zd, z, 8760)
            ' series 1: the weather year's dry bulb over the days simulated
            Dim dryBulb(8759) As Single
            If wy IsNot Nothing Then
                For h = (firstDay - 1) * 24 To Math.Min(lastDay * 24, 8760) - 1
                    dryBulb(h) = wy.Series(0)(h)
                Next
            End If
            zd.SetHourlyZoneResult(1, dryBulb)
        Next
        ' each zone group of the building, with the results of its output zones
        i = 0
        While buildingField.GetZoneGroup(i) IsNot Nothing
            Dim group As ZoneGroup = buildingField.GetZoneGroup(i)
            Dim groupData As TSD.ZoneDataGroup = tsd.SimulationData.AddZoneDataGroup(group.name)
            Dim k As Integer = 0
            While group.GetZone(k) IsNot Nothing
                If zoneResults.ContainsKey(group.GetZone(k)) Then groupData.AddZoneData(zoneResults(group.GetZone(k)))
                k += 1
            End While
            i += 1
        End While
        i = 0
        While buildingField.GetHeatingDesignDay(i) IsNot Nothing
            Dim dd As HeatingDesignDay = buildingField.GetHeatingDesignDay(i)
            Dim data As TSD.HeatingDesignData = tsd.SimulationData.AddHeatingDesignData(dd.name)
            For Each z In zones
                AddZoneResults(data.AddZoneData(z.name, z.GUID, z.floorArea), z, 24)
            Next
            i += 1
        End While
        i = 0
        While buildingField.GetCoolingDesignDay(i) IsNot Nothing
            Dim dd As CoolingDesignDay = buildingField.GetCoolingDesignDay(i)
            Dim data As TSD.CoolingDesignData = tsd.SimulationData.AddCoolingDesignData(dd.name)
            For Each z In zones
                AddZoneResults(data.AddZoneData(z.name, z.GUID, z.floorArea), z, 24)
            Next
            i += 1
        End While
        tsd.save()
        tsd.close()
    End Sub

    Private Shared Sub AddZoneResults(data As TSD.ZoneData, z As zone, hours As Integer)
        data.volume = z.volume
        For Each kind As Integer In [Enum].GetValues(GetType(TSD.tsdZoneArray))
            data.SetHourlyZoneResult(kind, New Single(hours - 1) {})
        Next
        Dim s As Integer = 0
        While z.GetSurface(s) IsNot Nothing
            Dim surface As zoneSurface = z.GetSurface(s)
            data.AddSurfaceData(If(surface.buildingElement Is Nothing, "", surface.buildingElement.name), surface.area).SetHourlySurfaceResult(9, New Single(hours - 1) {})
            s += 1
        End While
    End Sub
End Class
