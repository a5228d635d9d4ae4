''' <summary>Each job once, through the program's own project manager as its panels join it.</summary>
Public Class JobTests

    <Fact>
    Public Sub ImportIdfWritesTbdWithZonesConstructionsAndConditions()
        Dim dir = NewFolder()
        Dim idf = WriteIdf(dir)
        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim pm As New clsProjectManager(False, True) With {.Options = ImportOptions()}
        pm.Import(idf, tbdPath, Path.Combine(dir, "model.t3d"), Nothing)

        Dim doc = OpenTbd(tbdPath)
        Dim b = doc.Building
        Dim zs = Zones(b)
        Assert.Equal({"ZoneA", "ZoneB"}, zs.Select(Function(z) z.name).ToArray())
        Assert.Equal(9.0F, zs(0).floorArea, 2)
        ' each zone has three 3 m outdoor walls and a ground floor: its own facade and perimeter are 9 m
        Assert.Equal({9.0F, 9.0F, 9.0F, 9.0F}, zs.SelectMany(Function(z) {CSng(Math.Round(z.facadeLength, 3)), CSng(Math.Round(z.exposedPerimeter, 3))}).ToArray())
        Assert.NotNull(b.GetConstructionByName("Wall"))
        Assert.Equal(51.5F, b.latitude)
        Assert.NotNull(zs(0).GetIC(0))
    End Sub

    ''' <summary>A flat 10 x 10 x 0.5 m zone at Z origin 10 in absolute coordinates, with a 2 x 2 m rooflight and a Window object
    ''' 0.2 m up its south wall: the building is 0.5 m high with its surfaces at 10 to 10.5 m, and its roof (over 45% of the
    ''' zone's surface area) is not split, so the rooflight's roof keeps its 4 corners and 100 - 4 = 96 m².</summary>
    <Fact>
    Public Sub FlatZoneAboveTheDatumKeepsItsHeightAndItsRooflightsRoof()
        Dim dir = NewFolder()
        Dim s As New Text.StringBuilder("Version,9.4;" & vbCrLf & "GlobalGeometryRules,UpperLeftCorner,Counterclockwise,Absolute;" & vbCrLf &
            "Material,Brick,Rough,0.1,0.89,1920,790,0.9,0.7,0.7;" & vbCrLf & "Construction,Wall,Brick;" & vbCrLf & "Construction,Floor,Brick;" & vbCrLf &
            "WindowMaterial:SimpleGlazingSystem,SimpleGlz,2.8,0.6,0.7;" & vbCrLf & "Construction,SimpleWindow,SimpleGlz;" & vbCrLf &
            "Zone,Flat,0,0,0,10,1,1,0.5,autocalculate,autocalculate;" & vbCrLf)
        For Each w In {({"S", "0,0,10.5,0,0,10,10,0,10,10,0,10.5"}), ({"E", "10,0,10.5,10,0,10,10,10,10,10,10,10.5"}),
                       ({"N", "10,10,10.5,10,10,10,0,10,10,0,10,10.5"}), ({"W", "0,10,10.5,0,10,10,0,0,10,0,0,10.5"})}
            s.AppendLine($"BuildingSurface:Detailed,F_{w(0)},Wall,Wall,Flat,Outdoors,,SunExposed,WindExposed,autocalculate,4,{w(1)};")
        Next
        s.AppendLine("BuildingSurface:Detailed,F_Floor,Floor,Floor,Flat,Ground,,NoSun,NoWind,autocalculate,4,10,10,10,10,0,10,0,0,10,0,10,10;")
        s.AppendLine("BuildingSurface:Detailed,F_Roof,Roof,Wall,Flat,Outdoors,,SunExposed,WindExposed,autocalculate,4,10,0,10.5,10,10,10.5,0,10,10.5,0,0,10.5;")
        s.AppendLine("FenestrationSurface:Detailed,F_Light,Window,SimpleWindow,F_Roof,,autocalculate,,1,4,8,1,10.5,8,3,10.5,6,3,10.5,6,1,10.5;")
        s.AppendLine("Window,F_Kw,SimpleWindow,F_S,,,1,2,0.2,2,0.2;")
        Dim idf = Path.Combine(dir, "flat.idf")
        File.WriteAllText(idf, s.ToString())
        Dim tbdPath = Path.Combine(dir, "flat.tbd")
        Dim pm As New clsProjectManager(False, True) With {.Options = ImportOptions()}
        pm.Import(idf, tbdPath, Path.Combine(dir, "flat.t3d"), Nothing)
        Dim b = OpenTbd(tbdPath).Building
        Assert.Equal(0.5F, b.maxBuildingAltitude, 3)
        ' every surface of the zone, its rooflight and window included, stands between 10 and 10.5 m
        Dim alts As New List(Of Single)
        Do While b.GetZone(0).GetSurface(alts.Count) IsNot Nothing : alts.Add(b.GetZone(0).GetSurface(alts.Count).altitude) : Loop
        Assert.Equal({10.0F, 10.5F}, {alts.Min(), alts.Max()})
        Dim roof = pm.IDF.FenestrationSurfaces.Single(Function(f) f.Name = "F_Light").ParentSurface(pm)
        Assert.Equal({4.0F, 96.0F}, {CSng(roof.VH.NumVerts), CSng(Math.Round(roof.SurfaceArea, 3))})
    End Sub
End Class

Public Class ExportJobTests
    <Fact>
    Public Sub ExportTbdWritesIdfAndScheduleCsv()
        Dim dir = NewFolder()
        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim imp As New clsProjectManager(False, True) With {.Options = ImportOptions()}
        imp.Import(WriteIdf(dir), tbdPath, Path.Combine(dir, "model.t3d"), Nothing)

        Dim outIdf = Path.Combine(dir, "out.idf")
        Dim pm As New clsProjectManager(False, True) With {.Options = New clsOptions With {.Automation = True, .InternalConditions = True, .UnusedConstructions = True}}
        pm.Export(tbdPath, outIdf)
        Dim text = File.ReadAllText(outIdf)
        Assert.Contains("Zone,", text)
        Assert.Contains("BuildingSurface:Detailed,", text)
        Assert.Contains("Schedule:File,", text)
    End Sub
End Class

Public Class WeatherJobTests
    ''' <summary>The weather-year picker: the years of a GALDAVIA file are listed and the one named is found; the import then copies it into the TBD.</summary>
    <Fact>
    Public Sub GaldaviaYearIsFoundByNameAndCopiedIntoTheTbd()
        Dim dir = NewFolder()
        Dim gPath = Path.Combine(dir, "w.galdavia")
        Dim g As New GALDAVIA.Document
        g.create(gPath)
        Dim sub1 = g.weatherRoot.AddChildFolder()
        Dim y1 = g.weatherRoot.AddWeatherYear() : y1.name = "London" : y1.latitude = 51.5F : y1.groundTemperature = 10
        Dim y2 = sub1.AddWeatherYear() : y2.name = "Leeds" : y2.latitude = 53.8F : y2.timeZone = 0 : y2.groundTemperature = 9
        g.save() : g.close()

        Dim doc As New GALDAVIA.Document
        doc.openReadOnly(gPath)
        Dim years As New Collection
        GetAllWeatherYears(doc.weatherRoot, years)
        Assert.Equal(2, years.Count)
        Dim leeds = FindWeatherYearFromName(doc.weatherRoot, "Leeds")
        Assert.Equal(53.8F, leeds.latitude)

        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim pm As New clsProjectManager(False, True) With {.Options = ImportOptions()}
        pm.Options.WeatherGALDAVIA = True
        pm.Import(WriteIdf(dir), tbdPath, Path.Combine(dir, "model.t3d"), leeds)
        Dim b = OpenTbd(tbdPath).Building
        Assert.Equal(53.8F, b.latitude)
        Assert.Equal(9.0F, b.GetWeatherYear().groundTemperature)
    End Sub
End Class

Public Class Tas3DJobTests
    <Fact>
    Public Sub ImportWithTas3DWritesModelAndMergesItIntoTheTbd()
        Dim dir = NewFolder()
        Dim t3dPath = Path.Combine(dir, "model.t3d")
        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim pm As New clsProjectManager(True, True) With {.Options = ImportOptions()}
        pm.Import(WriteIdf(dir), tbdPath, t3dPath, Nothing)

        Dim t3d As New TAS3D.T3DDocument
        Assert.True(t3d.Open(t3dPath))
        Assert.Equal("ZoneA", t3d.Building.GetZone(1).name)
        Dim b = OpenTbd(tbdPath).Building
        Assert.True(Zones(b).Count >= 2)
        Assert.False(String.IsNullOrEmpty(b.path3DFile))
    End Sub
End Class

Public Class WindowJobTests
    ''' <summary>An IDF with pane and simple glazing through the 3D model: the window types get the glazing's width, the zones
    ''' their floor area and volume from the geometry, and the TBD's windows go back out to an IDF.</summary>
    <Fact>
    Public Sub GlazedIdfThroughTas3DGivesWindowsAreasAndVolumesAndExportsTheWindows()
        Dim dir = NewFolder()
        Dim t3dPath = Path.Combine(dir, "model.t3d")
        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim pm As New clsProjectManager(True, True) With {.Options = ImportOptions()}
        pm.Import(WriteIdf(dir, True), tbdPath, t3dPath, Nothing)

        Dim t3d As New TAS3D.T3DDocument
        Assert.True(t3d.Open(t3dPath))
        Dim widths As New Dictionary(Of String, Double)
        Dim e As TAS3D.Element
        Do While True
            e = t3d.Building.GetElement(widths.Count + 1)
            If e Is Nothing Then Exit Do
            widths(e.name) = e.width
        Loop
        Assert.Equal(0.025, widths("DoubleGlazing"), 4)
        Assert.Equal(0.0, widths("SimpleWindow"), 4)
        Assert.NotNull(t3d.Building.GetWindow(1))
        Dim zs = Zones(OpenTbd(tbdPath).Building)
        Assert.Equal(9.0F, zs(0).floorArea, 2)
        Assert.Equal(27.0F, zs(0).volume, 2)
        Assert.Equal(27.0F, zs(1).GetRoom(0).volume, 2)

        Assert.Equal(2, ExportedWindows(dir, tbdPath))
    End Sub

    ''' <summary>The TBD-only import writes panes and frames with their outdoor wall's surface type, so the export keeps them
    ''' and the daylight factor counts them as external glazing.</summary>
    <Fact>
    Public Sub GlazedIdfThroughTbdOnlyExportsItsWindows()
        Dim dir = NewFolder()
        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim pm As New clsProjectManager(False, True) With {.Options = ImportOptions()}
        pm.Options.DaylightFactorsBRE = True
        pm.Import(WriteIdf(dir, True), tbdPath, Path.Combine(dir, "model.t3d"), Nothing)
        Assert.True(Zones(OpenTbd(tbdPath).Building)(0).daylightFactor > 0)
        Assert.Equal(2, ExportedWindows(dir, tbdPath))
    End Sub

    ''' <summary>Simple glazing is fitted by the emissivities of the gap's faces. U 2.0 is met (within the fit's 0.001) at
    ''' emissivity 0.40. U 1.4 lies under the 1/(0.13 + 2 x 0.006/0.52 + 1/1.965 + 0.04) = 1.425 that the panes and the 12.7 mm
    ''' air gap give with no radiation across it: the coarse passes run the emissivities below 0 without failing, and the
    ''' verifying pass sets them back to 0.01, where hr = 5.14 x 0.01^2/(0.02 - 0.0001) = 0.026 and U = 1.438.</summary>
    <Fact>
    Public Sub SimpleGlazingIsFittedToItsUValue()
        For Each fit In {({2.0, 2.0}), ({1.4, 1.438})}
            Dim dir = NewFolder()
            Dim tbdPath = Path.Combine(dir, "model.tbd")
            Dim pm As New clsProjectManager(False, True) With {.Options = ImportOptions()}
            pm.Import(WriteIdf(dir, True, fit(0).ToString(Globalization.CultureInfo.InvariantCulture)), tbdPath, Path.Combine(dir, "model.t3d"), Nothing)
            Assert.Equal(fit(1), OpenTbd(tbdPath).Building.GetConstructionByName("SimpleWindow").GetUValue(7), 0.001)
        Next
    End Sub

    ''' <summary>IDF -> 3D -> TBD -> IDF with two L-shaped storeys: each zone gets its plan area 6 x 6 - 4 x 4 = 20 m2 (Upper's floor
    ''' is Ground's ceiling) and the volumes 20 x 3 = 60 and 20 x 2.5 = 50 m3; the framed window goes back out with its frame,
    ''' (2.1 x 1.1 - 2 x 1) = 0.31 m2 around a 2 x 1 m pane, so 0.05 m wide; the IDF read back gives the same floor areas.</summary>
    <Fact>
    Public Sub StoreysThroughTas3DKeepAreasVolumesAndTheWindowFrame()
        Dim dir = NewFolder()
        Dim tbdPath = Path.Combine(dir, "storeys.tbd")
        Dim pm As New clsProjectManager(True, True) With {.Options = ImportOptions()}
        pm.Import(WriteStoreysIdf(dir), tbdPath, Path.Combine(dir, "storeys.t3d"), Nothing)
        Dim zs = Zones(OpenTbd(tbdPath).Building)
        Assert.Equal({20.0F, 20.0F}, zs.Select(Function(z) CSng(Math.Round(z.floorArea, 3))).ToArray())
        Assert.Equal({60.0F, 50.0F}, zs.Select(Function(z) CSng(Math.Round(z.volume, 3))).ToArray())

        Dim outIdf = Path.Combine(dir, "out.idf")
        Dim ex As New clsProjectManager(False, True) With {.Options = New clsOptions With {.Automation = True}}
        ex.Export(tbdPath, outIdf)
        Dim objs = File.ReadAllText(outIdf).Split(";"c).Select(Function(o) String.Join(",", o.Split({vbCrLf, vbLf}, StringSplitOptions.None).Select(Function(l) l.Split("!"c)(0).Trim()))).ToList()
        Dim zoneObjs = objs.Where(Function(o) o.Contains("Zone,,")).Select(Function(o) o.Split(","c).Where(Function(f) f <> "").ToArray()).ToList()
        Assert.Equal({"Ground 60 20", "Upper 50 20"}, zoneObjs.Select(Function(f) $"{f(1)} {CSng(f(9))} {CSng(f(10))}").ToArray())
        Dim win = objs.Single(Function(o) o.Contains("FenestrationSurface:Detailed,"))
        Dim frame = objs.Single(Function(o) o.Contains("WindowProperty:FrameAndDivider,")).Split(","c).Where(Function(f) f <> "").ToArray()
        Assert.Contains("," & frame(1) & ",", win)
        Assert.Equal(0.05, CDbl(frame(2)), 3)
        ' read back by the program, each zone counts its own floor only (an inside-out IDF's ceilings and roofs face down)
        Dim back As New clsProjectManager(False, True) With {.Options = ImportOptions()}
        back.Import(outIdf, Path.Combine(dir, "back.tbd"), Path.Combine(dir, "back.t3d"), Nothing)
        Assert.Equal({20.0F, 20.0F}, Zones(OpenTbd(Path.Combine(dir, "back.tbd")).Building).Select(Function(z) CSng(Math.Round(z.floorArea, 3))).ToArray())
    End Sub

    ''' <summary>A Window object stands at its Starting Z on the wall: 0.8 m up, 1.2 m high, so its pane's centre is at 1.4 m.</summary>
    <Fact>
    Public Sub KeywordWindowStandsAtItsStartingHeight()
        Dim dir = NewFolder()
        Dim idf = WriteIdf(dir, True)
        File.AppendAllText(idf, "Window,B_Kw,DoubleGlazing,B_W,,,1,0.5,0.8,1,1.2;" & vbCrLf)
        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim pm As New clsProjectManager(False, True) With {.Options = ImportOptions()}
        pm.Import(idf, tbdPath, Path.Combine(dir, "model.t3d"), Nothing)
        Dim zB = Zones(OpenTbd(tbdPath).Building)(1)
        Dim pane = Enumerable.Range(0, 20).Select(Function(i) zB.GetSurface(i)).Single(Function(zs) zs IsNot Nothing AndAlso zs.buildingElement.name = "DoubleGlazing")
        Assert.Equal(1.4F, pane.altitude, 3)
        Assert.Equal(1.2F, pane.altitudeRange, 3)
    End Sub

    ''' <summary>Panes and frames in a wall between two zones: each side's pane and frame hang on that side's wall, and the
    ''' frame is made once (with its twin), not again from the window on the other side; with thermal bridging those panes take
    ''' the internal alias of their glazing.</summary>
    <Fact>
    Public Sub InterzoneWindowHangsOnEachZonesOwnWallWithOneFrame()
        Dim dir = NewFolder()
        Dim idf = WriteIdf(dir, True)
        File.AppendAllText(idf, "WindowProperty:FrameAndDivider,Frm,0.05,0,0,5,1,0.6,0.6,0.9;" & vbCrLf &
            "FenestrationSurface:Detailed,A_IWin,Window,DoubleGlazing,A_N,B_IWin,autocalculate,Frm,1,4,2.5,3,2,2.5,3,1,0.5,3,1,0.5,3,2;" & vbCrLf &
            "FenestrationSurface:Detailed,B_IWin,Window,DoubleGlazing,B_S,A_IWin,autocalculate,Frm,1,4,0.5,0,2,0.5,0,1,2.5,0,1,2.5,0,2;" & vbCrLf)
        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim pm As New clsProjectManager(False, True) With {.Options = ImportOptions()}
        pm.Import(idf, tbdPath, Path.Combine(dir, "model.t3d"), Nothing)
        Dim names As New List(Of String)
        For Each z In Zones(OpenTbd(tbdPath).Building)
            For Each zs In Enumerable.Range(0, 20).Select(Function(i) z.GetSurface(i)).Where(Function(s) s IsNot Nothing AndAlso s.type = TBD.SurfaceType.tbdLink AndAlso s.buildingElement.name <> "Wall")
                names.Add(zs.buildingElement.name)
                Dim parent = zs.GetRoomSurface(0).parentSurface
                Assert.NotNull(parent)
                Assert.Same(z, parent.zoneSurface.zone)
            Next
        Next
        Assert.Equal({"DoubleGlazing", "DoubleGlazing", "Frm", "Frm"}, names.OrderBy(Function(n) n).ToArray())

        ' with thermal bridging the glazing used outdoors (A_Win) first is split: the interzone panes take its internal alias
        Dim bridged = Path.Combine(dir, "bridged.tbd")
        pm = New clsProjectManager(False, True) With {.Options = ImportOptions()}
        pm.Options.ThermalBridging = True : pm.Options.AdditionalHeatTransfer = 0.5F
        pm.Import(idf, bridged, Path.Combine(dir, "bridged.t3d"), Nothing)
        Dim panes = Zones(OpenTbd(bridged).Building).SelectMany(Function(z) Enumerable.Range(0, 20).Select(Function(i) z.GetSurface(i))).
            Where(Function(zs) zs IsNot Nothing AndAlso zs.buildingElement.name.Contains("DoubleGlazing"))
        Assert.Equal({"Ext: DoubleGlazing 0.5", "Int: DoubleGlazing 0", "Int: DoubleGlazing 0"},
                     panes.Select(Function(zs) zs.buildingElement.name & " " & zs.buildingElement.GetConstruction.additionalHeatTransfer).OrderBy(Function(n) n).ToArray())
    End Sub

    Private Shared Function ExportedWindows(dir As String, tbdPath As String) As Integer
        Dim outIdf = Path.Combine(dir, "out.idf")
        Dim pm As New clsProjectManager(False, True) With {.Options = New clsOptions With {.Automation = True}}
        pm.Export(tbdPath, outIdf)
        Return File.ReadAllText(outIdf).Split({"FenestrationSurface:Detailed,"}, StringSplitOptions.None).Length - 1
    End Function
End Class
