''' <summary>Small inputs written by the tests: a two-zone .idf with constructions, materials and schedules.</summary>
Friend Module TestData

    ''' <summary>
    ''' Each call makes a fresh folder under the temp path, named with a GUID in its 32-digit "N"
    ''' form, so a test's model.idf, lights.csv or model.tbd never meets another test's files.
    ''' </summary>
    Function NewFolder() As String
        Dim d = Path.Combine(Path.GetTempPath(), "idfw-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' Builds the six BuildingSurface:Detailed lines of one box, named name_ plus Floor, Roof, S,
    ''' E, W or N. x0 and y0 are in the zone's own coordinates, so both WriteIdf calls pass 0, 0 and
    ''' the zone origins place the boxes.
    ''' </summary>
    Private Function Box(name As String, zone As String, x0 As Double, y0 As Double, other As String, otherSurface As String) As String
        ' a 3 x 3 x 3 m box; its north wall (y = y0 + 3) faces the other zone when other is given
        Dim x1 = x0 + 3, y1 = y0 + 3
        ' Invariant formatting keeps the decimal point a full stop on any machine, because a comma
        ' separator would split one coordinate into two IDF fields.
        Dim f = Function(v As Double) v.ToString(Globalization.CultureInfo.InvariantCulture)
        Dim s As New Text.StringBuilder
        ' Writes one four-vertex surface, so pts must hold twelve numbers; only an Outdoors
        ' boundary gives SunExposed and WindExposed, while Ground and Surface give NoSun and
        ' NoWind.
        Dim surf = Sub(n As String, kind As String, cons As String, obc As String, obj As String, pts As String)
                       s.AppendLine($"BuildingSurface:Detailed,{name}_{n},{kind},{cons},{zone},{obc},{obj},{If(obc = "Outdoors", "SunExposed", "NoSun")},{If(obc = "Outdoors", "WindExposed", "NoWind")},autocalculate,4,{pts};")
                   End Sub
        ' Corners run anticlockwise seen from outside, starting upper left. The floor is seen from
        ' below, so its order (3,3), (3,0), (0,0), (0,3) looks clockwise from above, while the
        ' roof's looks anticlockwise.
        surf("Floor", "Floor", "Floor", "Ground", "", $"{f(x1)},{f(y1)},0,{f(x1)},{f(y0)},0,{f(x0)},{f(y0)},0,{f(x0)},{f(y1)},0")
        surf("Roof", "Roof", "Wall", "Outdoors", "", $"{f(x1)},{f(y0)},3,{f(x1)},{f(y1)},3,{f(x0)},{f(y1)},3,{f(x0)},{f(y0)},3")
        surf("S", "Wall", "Wall", "Outdoors", "", $"{f(x0)},{f(y0)},3,{f(x0)},{f(y0)},0,{f(x1)},{f(y0)},0,{f(x1)},{f(y0)},3")
        surf("E", "Wall", "Wall", "Outdoors", "", $"{f(x1)},{f(y0)},3,{f(x1)},{f(y0)},0,{f(x1)},{f(y1)},0,{f(x1)},{f(y1)},3")
        surf("W", "Wall", "Wall", "Outdoors", "", $"{f(x0)},{f(y1)},3,{f(x0)},{f(y1)},0,{f(x0)},{f(y0)},0,{f(x0)},{f(y0)},3")
        ' Only whether other is Nothing is tested; otherSurface then names the surface the north
        ' wall is linked to.
        If other Is Nothing Then
            surf("N", "Wall", "Wall", "Outdoors", "", $"{f(x1)},{f(y1)},3,{f(x1)},{f(y1)},0,{f(x0)},{f(y1)},0,{f(x0)},{f(y1)},3")
        Else
            surf("N", "Wall", "Wall", "Surface", otherSurface, $"{f(x1)},{f(y1)},3,{f(x1)},{f(y1)},0,{f(x0)},{f(y1)},0,{f(x0)},{f(y1)},3")
        End If
        Return s.ToString()
    End Function

    ''' <summary>Writes model.idf (and lights.csv for its Schedule:File) into folder; returns the .idf path.
    ''' windows: a 6/13/6 mm pane unit in ZoneA's south wall and a simple glazing window (U simpleU) in ZoneB's east wall.</summary>
    Function WriteIdf(folder As String, Optional windows As Boolean = False, Optional simpleU As String = "2.8") As String
        ' lights.csv holds a header row, then 8760 hourly values: 1 for hours 8 to 17 of each day,
        ' 0.25 otherwise. So h = 32 (08:00 on day 2) gives 1 and h = 18 gives 0.25.
        Dim csv As New Text.StringBuilder("Lights" & vbCrLf)
        For h = 0 To 8759
            csv.AppendLine(If(h Mod 24 >= 8 AndAlso h Mod 24 < 18, "1", "0.25"))
        Next
        File.WriteAllText(Path.Combine(folder, "lights.csv"), csv.ToString())
        ' With Relative coordinates, ZoneB's origin at y = 3 puts its box north of ZoneA's, so A_N
        ' and B_S share a plane. The Replace makes B_S a wall linked to A_N, but it must match
        ' surf's text exactly, or it changes nothing and B_S stays outdoors.
        Dim idf = "Version,9.4;" & vbCrLf &
            "Building,Test Building,0,Suburbs,0.04,0.4,FullExterior,25,6;" & vbCrLf &
            "GlobalGeometryRules,UpperLeftCorner,Counterclockwise,Relative;" & vbCrLf &
            "ScheduleTypeLimits,Fraction,0,1,Continuous;" & vbCrLf &
            "ScheduleTypeLimits,Temperature,-60,200,Continuous;" & vbCrLf &
            "Material,Brick,Rough,0.1,0.89,1920,790,0.9,0.7,0.7;" & vbCrLf &
            "Material,Insulation,Rough,0.05,0.04,30,1400,0.9,0.7,0.7;" & vbCrLf &
            "Construction,Wall,Brick,Insulation;" & vbCrLf &
            "Construction,Floor,Brick;" & vbCrLf &
            "Zone,ZoneA,0,0,0,0,1,1,3,autocalculate,autocalculate;" & vbCrLf &
            "Zone,ZoneB,0,0,3,0,1,1,3,autocalculate,autocalculate;" & vbCrLf &
            Box("A", "ZoneA", 0, 0, "ZoneB", "B_S") &
            Box("B", "ZoneB", 0, 0, Nothing, Nothing).Replace("B_S,Wall,Wall,ZoneB,Outdoors,,SunExposed,WindExposed", "B_S,Wall,Wall,ZoneB,Surface,A_N,NoSun,NoWind") &
            "Schedule:Compact,Occupancy,Fraction,Through: 12/31,For: Weekdays,Until: 09:00,0,Until: 17:00,1,Until: 24:00,0,For: AllOtherDays,Until: 24:00,0;" & vbCrLf &
            "Schedule:Compact,Heating,Temperature,Through: 12/31,For: AllDays,Until: 07:00,12,Until: 22:00,21,Until: 24:00,12;" & vbCrLf &
            "Schedule:Compact,Cooling,Temperature,Through: 12/31,For: AllDays,Until: 24:00,25;" & vbCrLf &
            "Schedule:Constant,AlwaysFour,,4;" & vbCrLf &
            "Schedule:Constant,ActivityLevel,,120;" & vbCrLf &
            "Schedule:File,LightSched,Fraction,lights.csv,1,1,8760,Comma,No,60;" & vbCrLf &
            "People,ZoneA People,ZoneA,Occupancy,People,2,,,0.3,autocalculate,ActivityLevel;" & vbCrLf &
            "Lights,ZoneA Lights,ZoneA,LightSched,Watts/Area,,10,,0,0.2,0.2,0;" & vbCrLf &
            "ThermostatSetpoint:DualSetpoint,Dual,Heating,Cooling;" & vbCrLf &
            "ZoneControl:Thermostat,ZoneA Thermostat,ZoneA,AlwaysFour,ThermostatSetpoint:DualSetpoint,Dual;" & vbCrLf
        ' Each window is 2 m wide and 1 m high, at z 1 to 2: A_Win spans x 0.5 to 2.5 on A_S, and
        ' B_Win spans y 0.5 to 2.5 on B_E. simpleU is inserted as text, so it needs a full-stop
        ' decimal.
        If windows Then idf &=
            "WindowMaterial:Glazing,Clear6,SpectralAverage,,0.006,0.775,0.071,0.071,0.881,0.08,0.08,0,0.84,0.84,0.9;" & vbCrLf &
            "WindowMaterial:Gas,Air13,Air,0.013;" & vbCrLf &
            $"WindowMaterial:SimpleGlazingSystem,SimpleGlz,{simpleU},0.6,0.7;" & vbCrLf &
            "Construction,DoubleGlazing,Clear6,Air13,Clear6;" & vbCrLf &
            "Construction,SimpleWindow,SimpleGlz;" & vbCrLf &
            "FenestrationSurface:Detailed,A_Win,Window,DoubleGlazing,A_S,,autocalculate,,1,4,0.5,0,2,0.5,0,1,2.5,0,1,2.5,0,2;" & vbCrLf &
            "FenestrationSurface:Detailed,B_Win,Window,SimpleWindow,B_E,,autocalculate,,1,4,3,0.5,2,3,0.5,1,3,2.5,1,3,2.5,2;" & vbCrLf
        Dim p = Path.Combine(folder, "model.idf")
        File.WriteAllText(p, idf)
        Return p
    End Function

    ''' <summary>Writes storeys.idf: zone Ground (z 0 to 3) and zone Upper (z 3 to 5.5) on the same L-shaped plan (a 6 x 6 m
    ''' square less its 4 x 4 m corner x, y > 2), Ground's ceiling being Upper's floor, and a 2 x 1 m double-glazed window with
    ''' a 0.05 m frame in Ground's south wall. Corners run anticlockwise seen from outside; returns the .idf path.</summary>
    Function WriteStoreysIdf(folder As String) As String
        ' The L-shaped plan's corners in anticlockwise order seen from above; its area is 36 - 16
        ' = 20 m2.
        Dim plan = {{0, 0}, {6, 0}, {6, 2}, {2, 2}, {2, 6}, {0, 6}}
        ' Joins the six corners at height z. down reverses them (index 5 - i) so floors run
        ' anticlockwise from below; for example, ring("0", True) starts 0,6,0,2,6,0.
        Dim ring = Function(z As String, down As Boolean) String.Join(",", Enumerable.Range(0, 6).Select(Function(i) If(down, 5 - i, i)).Select(Function(i) $"{plan(i, 0)},{plan(i, 1)},{z}"))
        ' G_Ceiling and U_Floor share the ring at z = 3 in opposite orders, each naming the other
        ' as its Surface boundary; Upper's origin z is 0, so heights are absolute.
        Dim s As New Text.StringBuilder("Version,9.4;" & vbCrLf & "GlobalGeometryRules,UpperLeftCorner,Counterclockwise,Relative;" & vbCrLf &
            "Material,Brick,Rough,0.1,0.89,1920,790,0.9,0.7,0.7;" & vbCrLf & "Construction,Wall,Brick;" & vbCrLf & "Construction,Floor,Brick;" & vbCrLf &
            "WindowMaterial:Glazing,Clear6,SpectralAverage,,0.006,0.775,0.071,0.071,0.881,0.08,0.08,0,0.84,0.84,0.9;" & vbCrLf &
            "WindowMaterial:Gas,Air13,Air,0.013;" & vbCrLf & "Construction,DoubleGlazing,Clear6,Air13,Clear6;" & vbCrLf &
            "WindowProperty:FrameAndDivider,Frm,0.05,0,0,5,1,0.6,0.6,0.9;" & vbCrLf &
            "Zone,Ground,0,0,0,0,1,1,3,autocalculate,autocalculate;" & vbCrLf & "Zone,Upper,0,0,0,0,1,1,2.5,autocalculate,autocalculate;" & vbCrLf &
            $"BuildingSurface:Detailed,G_Floor,Floor,Floor,Ground,Ground,,NoSun,NoWind,autocalculate,6,{ring("0", True)};" & vbCrLf &
            $"BuildingSurface:Detailed,G_Ceiling,Ceiling,Floor,Ground,Surface,U_Floor,NoSun,NoWind,autocalculate,6,{ring("3", False)};" & vbCrLf &
            $"BuildingSurface:Detailed,U_Floor,Floor,Floor,Upper,Surface,G_Ceiling,NoSun,NoWind,autocalculate,6,{ring("3", True)};" & vbCrLf &
            $"BuildingSurface:Detailed,U_Roof,Roof,Wall,Upper,Outdoors,,SunExposed,WindExposed,autocalculate,6,{ring("5.5", False)};" & vbCrLf)
        ' Each storey gets one outside wall per plan edge, from corner i to i + 1, with Mod 6
        ' closing the last edge to corner 0. Vertices top a, bottom a, bottom b, top b run
        ' anticlockwise from outside; G_W0 is the south wall.
        For Each st In {New With {.zone = "Ground", .n = "G", .z0 = "0", .z1 = "3"}, New With {.zone = "Upper", .n = "U", .z0 = "3", .z1 = "5.5"}}
            For i = 0 To 5
                Dim a = $"{plan(i, 0)},{plan(i, 1)}", b = $"{plan((i + 1) Mod 6, 0)},{plan((i + 1) Mod 6, 1)}"
                s.AppendLine($"BuildingSurface:Detailed,{st.n}_W{i},Wall,Wall,{st.zone},Outdoors,,SunExposed,WindExposed,autocalculate,4,{a},{st.z1},{a},{st.z0},{b},{st.z0},{b},{st.z1};")
            Next
        Next
        ' The window covers x 1 to 3 and z 1 to 2 on G_W0, the 2 x 1 m pane, and names Frm as its
        ' frame.
        s.AppendLine("FenestrationSurface:Detailed,G_Win,Window,DoubleGlazing,G_W0,,autocalculate,Frm,1,4,1,0,2,1,0,1,3,0,1,3,0,2;")
        Dim p = Path.Combine(folder, "storeys.idf")
        File.WriteAllText(p, s.ToString())
        Return p
    End Function

    Function ImportOptions() As clsOptions
        Return New clsOptions With {.Automation = True, .InternalConditions = True, .UnusedConstructions = True,
                                    .GroupICs = True, .Latitude = 51.5F, .Longitude = -0.1F, .TimeZone = 0}
    End Function

    Function OpenTbd(p As String) As TBD.TBDDocument
        Dim d As New TBD.TBDDocument
        Assert.True(d.openReadOnly(p))
        Return d
    End Function

    ''' <summary>
    ''' Asks for zone index l.Count until GetZone returns Nothing, so zones come in index order and
    ''' a building without zones gives an empty list.
    ''' </summary>
    Function Zones(b As TBD.Building) As List(Of TBD.zone)
        Dim l As New List(Of TBD.zone)
        Do While b.GetZone(l.Count) IsNot Nothing
            l.Add(b.GetZone(l.Count))
        Loop
        Return l
    End Function
End Module
