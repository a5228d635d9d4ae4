''' <summary>The import's optional inputs: an EPW weather file and an EnergyPlus shading CSV.</summary>
Public Class ImportOptionTests

    <Fact>
    Public Sub EpwWeatherFileBecomesTheTbdWeatherYear()
        Dim dir = NewFolder()
        Dim epw As New Text.StringBuilder
        ' The LOCATION row's last four fields (52.25, -1.5, 1.0, 80.0) are expected back as the
        ' building's latitude, longitude and time zone and the weather year's altitude.
        epw.AppendLine("LOCATION,Testtown,-,GBR,Test,000001,52.25,-1.5,1.0,80.0")
        epw.AppendLine("DESIGN CONDITIONS,0")
        epw.AppendLine("TYPICAL/EXTREME PERIODS,0")
        epw.AppendLine("GROUND TEMPERATURES,0")
        epw.AppendLine("HOLIDAYS/DAYLIGHT SAVINGS,No,0,0,0")
        ' The text after "COMMENTS 1," is expected as the weather year's description.
        epw.AppendLine("COMMENTS 1,Made by the test")
        epw.AppendLine("COMMENTS 2,")
        ' A single data period from 1/1 to 12/31 matches the 8760 hourly rows written below, 365
        ' days of 24.
        epw.AppendLine("DATA PERIODS,1,1,Data,Sunday,1/1,12/31")
        ' h counts hours of the year from 0 and hr = h Mod 24 + 1 is the hour of the day from 1 to
        ' 24: h = 0 is day 1 hour 1 (even, 5 degrees) and h = 8759 is day 365 hour 24 (odd, 15
        ' degrees), the two dry-bulb values asserted.
        For h = 0 To 8759
            ' dry bulb 5 or 15 (mean 10), humidity 80, global/diffuse radiation by hour, wind 270 deg at 4 m/s, sky cover 5 tenths
            Dim hr = h Mod 24 + 1
            ' Global radiation is hr x 10 and diffuse is hr, so hour 13 of day 2 gives the 130 and
            ' 13 asserted. Sky cover 5 tenths is expected as cloud cover 0.5.
            epw.AppendLine($"2001,1,1,{hr},60,?,{If(h Mod 2 = 0, 5, 15)},2,80,101325,0,0,300,{hr * 10},0,{hr},0,0,0,0,270,4,5,5,9999")
        Next
        Dim epwPath = Path.Combine(dir, "test.epw")
        File.WriteAllText(epwPath, epw.ToString())

        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim pm As New clsProjectManager(False, True) With {.Options = ImportOptions()}
        ' The EPW is read only with WeatherEPW on and FilePathEPW naming the file, both set before
        ' Import.
        pm.Options.WeatherEPW = True
        pm.Options.FilePathEPW = epwPath
        pm.Import(WriteIdf(dir), tbdPath, Path.Combine(dir, "model.t3d"), Nothing)

        Dim b = OpenTbd(tbdPath).Building
        Assert.Equal(52.25F, b.latitude)
        Assert.Equal(-1.5F, b.longitude)
        Assert.Equal(1.0F, b.timeZone)
        Dim wy = b.GetWeatherYear()
        ' The weather year takes the file name without its folder.
        Assert.Equal("test.epw", wy.name)
        Assert.Equal("Made by the test", wy.description)
        Assert.Equal(80.0F, wy.altitude)
        Assert.Equal(2001, wy.year)
        ' 10 is the mean of the alternating 5 and 15 dry-bulb values.
        Assert.Equal(10.0F, wy.groundTemperature)
        Assert.Equal(5.0F, wy.weatherDays(1).dryBulb(1))
        Assert.Equal(15.0F, wy.weatherDays(365).dryBulb(24))
        Assert.Equal(130.0F, wy.weatherDays(2).globalRadiation(13))
        Assert.Equal(13.0F, wy.weatherDays(2).diffuseRadiation(13))
        Assert.Equal(0.5F, wy.weatherDays(100).cloudCover(5))
        Assert.Equal(4.0F, wy.weatherDays(100).windSpeed(5))
        Assert.Equal(270.0F, wy.weatherDays(100).windDirection(5))
        Assert.Equal(80.0F, wy.weatherDays(100).humidity(5))
    End Sub

    ''' <summary>Rows at half past the hour give that hour's proportion; other rows are skipped; only outdoor surfaces are shaded.</summary>
    <Fact>
    Public Sub ShadingCsvProportionsGoOnTheOutdoorSurfaces()
        Dim dir = NewFolder()
        Dim csv As New Text.StringBuilder
        csv.AppendLine("Surface Name,A_S,B_S,")
        ' The on-the-hour row's 0.9 values must not reach the model; day 1 hour 13 is expected to
        ' hold 0.25 from the 13:30 row.
        csv.AppendLine(" 01/01 13:00,0.9,0.9,")
        csv.AppendLine(" 01/01 13:30,0.25,0.5,")
        ' "02/03" is month/day: 31 days of January + 3 = day 34, and 08:30 falls in hour 8.
        csv.AppendLine(" 02/03 08:30,0.75,0.5,")
        Dim csvPath = Path.Combine(dir, "shading.csv")
        File.WriteAllText(csvPath, csv.ToString())

        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim pm As New clsProjectManager(False, True) With {.Options = ImportOptions()}
        pm.Options.SurfaceShadingEP = True
        pm.Options.FilePathSurfaceShadingCSV = csvPath
        pm.Import(WriteIdf(dir), tbdPath, Path.Combine(dir, "model.t3d"), Nothing)

        Dim shades = SavedShades(tbdPath)
        ' A_S is outdoors, B_S links to zone A: only A_S is shaded, on day 1 and day 34 (3 Feb), 24 hours each
        Assert.Equal({1, 34}, shades.Select(Function(s) s.Day).Distinct().ToArray())
        ' 2 days x 24 hours = 48 shades, all on A_S; hours without a row hold 0, as hour 12 of day
        ' 1 shows.
        Assert.Equal(48, shades.Count)
        Assert.Equal(0.25F, shades.Single(Function(s) s.Day = 1 AndAlso s.Hour = 13).Proportion)
        Assert.Equal(0.75F, shades.Single(Function(s) s.Day = 34 AndAlso s.Hour = 8).Proportion)
        Assert.Equal(0.0F, shades.Single(Function(s) s.Day = 1 AndAlso s.Hour = 12).Proportion)
    End Sub

    ''' <summary>The day shades as saved in the stand-in's XML document (day, hour, proportion per surface shade).</summary>
    Private Shared Function SavedShades(tbdPath As String) As List(Of (Day As Integer, Hour As Integer, Proportion As Single))
        ' The saved .tbd is read as XML, so its elements can be matched by local name whatever
        ' their namespace.
        Dim x = Xml.Linq.XDocument.Load(tbdPath)
        Dim res As New List(Of (Day As Integer, Hour As Integer, Proportion As Single))
        For Each ds In x.Descendants().Where(Function(e) e.Name.LocalName = "DaysShade")
            ' The day number comes from the first child named "day" or starting "_day"; First
            ' throws if a DaysShade has neither.
            Dim day = CInt(ds.Elements().First(Function(e) e.Name.LocalName.StartsWith("_day") OrElse e.Name.LocalName = "day").Value)
            For Each ss In ds.Descendants().Where(Function(e) e.Name.LocalName = "SurfaceShade")
                ' v returns the first child whose local name contains n, so "hour" and
                ' "proportion" find those fields.
                Dim v = Function(n As String) ss.Elements().First(Function(e) e.Name.LocalName.Contains(n)).Value
                ' The invariant culture keeps "0.25" parsing as a decimal on any machine culture.
                res.Add((day, CInt(v("hour")), Single.Parse(v("proportion"), Globalization.CultureInfo.InvariantCulture)))
            Next
        Next
        Return res
    End Function
End Class
