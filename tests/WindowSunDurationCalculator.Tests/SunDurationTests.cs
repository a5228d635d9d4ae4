/*
 * Tests the window sun duration analysis on a made-up case. The weather year has the same global
 * and diffuse radiation every hour, and the TAS3D model has one zone with one window on each of
 * two opposite walls. Once WeatherAnalysis has finished its task, SunnyTimeAnalysis runs over 21
 * June at hourly steps. Its results are checked per window, then exported through ExcelExporter
 * and read back with SpreadsheetLight. The last test uses WeatherAnalysis alone to count sunny
 * hours by season and by radiation.
 */
using System;
using System.Linq;
using System.Threading;
using WindowSunDurationCalculator.Analysis;
using WindowSunDurationCalculator.Report;
using Xunit;

namespace WindowSunDurationCalculator.Tests
{
    public class SunDurationTests
    {
        /// <summary>A year with the same global and diffuse radiation every hour; site 52 N, 0 E, UT.</summary>
        static GALDAVIA.WeatherYear Weather(float global, float diffuse)
        {
            var y = new GALDAVIA.WeatherYear { name = "Test", latitude = 52, longitude = 0, timeZone = 0 };
            for (int d = 1; d <= 365; d++)
            {
                // weatherDays takes day numbers starting at 1, and the hourly indexer takes hours
                // 1 to 24.
                var day = y.weatherDays(d);
                // Assigning to the indexer sets the global value for hour h; diffuse radiation is
                // set through its own setter.
                for (int h = 1; h <= 24; h++) { day[h] = global; day.set_diffuseRadiation(h, diffuse); }
            }
            return y;
        }

        /// <summary>A room with a 2 m2 window facing south and one facing north.</summary>
        static TAS3D.T3DDocument Model()
        {
            var t3d = new TAS3D.T3DDocument();
            t3d.Create();
            var b = t3d.Building;
            var office = b.AddZoneSet("Ground", "", 0).AddZone(); office.name = "Office";
            var wall = b.AddElement("Wall", 0, 0.3);
            var glazing = b.AddWindow("Glazing", 0, 0, 1, 2, 1);
            var imp = t3d.CreateIDFImport();
            // The first wall lies in the plane y = 0 and runs from x 0 to 4. Its opening spans x 1
            // to 3 and z 1 to 2, which gives 2 m by 1 m.
            imp.AddSurface(office, wall, false, false, Pts(0, 0, 0, 4, 0, 0, 4, 0, 3, 0, 0, 3));
            imp.AddOpening(glazing, Pts(1, 0, 1, 3, 0, 1, 3, 0, 2, 1, 0, 2));
            // The second wall lies at y = 5 and lists its corners in the opposite x order to the
            // first wall.
            imp.AddSurface(office, wall, false, false, Pts(4, 5, 0, 0, 5, 0, 0, 5, 3, 4, 5, 3));
            imp.AddOpening(glazing, Pts(3, 5, 1, 1, 5, 1, 1, 5, 2, 3, 5, 2));
            imp.CreateImportedModel();
            return t3d;
        }

        /// <summary>
        /// Turns a flat list of x, y, z triples into a 3 by n array with one column per point. For
        /// example, Pts(0,0,0, 4,0,0) gives the columns (0,0,0) and (4,0,0). Values left over after
        /// the last full triple are dropped by the integer division.
        /// </summary>
        static double[,] Pts(params double[] v)
        {
            var c = new double[3, v.Length / 3];
            for (int i = 0; i < v.Length / 3; i++) { c[0, i] = v[3 * i]; c[1, i] = v[3 * i + 1]; c[2, i] = v[3 * i + 2]; }
            return c;
        }

        /// <summary>The analysis of 21 June, hourly, for the model's zone as the wizard runs it.</summary>
        static SunnyTimeAnalysis Analyse()
        {
            var doc = Model();
            // The zones and windows as Tas3DModelInfoExtractor reads them (it can't run here: it ends on the WPF dispatcher).
            var zone = new Model.TasZone(doc.Building.GetZone(1));
            foreach (string winRef in new[] { "1.1.1", "1.2.1" })
            {
                TAS3D.Zone z; TAS3D.window w; double area, orientation; object v;
                doc.GetWindowData(winRef, out z, out w, out area, out orientation, out v);
                // Area, orientation, level, height and transparency come from the model's window
                // data, and the zone name from the zone the window belongs to.
                zone.Windows.Add(new Model.TasWindow(winRef, w.name, area, orientation, 90, w.level, w.height, w.transparent, z.name));
            }
            var weather = new WeatherAnalysis(Weather(600, 100));
            // The weather analysis runs as a task, which must finish before SunnyTimeAnalysis
            // reads from it.
            weather.WeatherAnalysisTask.Wait();
            var analysis = new SunnyTimeAnalysis(doc);
            // Analyses the one zone on 21 June with a one-hour step; Wait blocks until the
            // analysis is done.
            analysis.Analyse(weather, false, new[] { zone }, new DateTime(2005, 6, 21), TimeSpan.FromHours(1), new CancellationTokenSource()).Wait();
            return analysis;
        }

        [Fact]
        public void WindowsOfTheModelGetTheirSunnyTimesOfTheDay()
        {
            var analysis = Analyse();
            Assert.False(analysis.IsErrored, analysis.LastError);
            // Results is keyed by time, and each entry holds one result per analysed zone, so
            // Single takes the only zone.
            var noon = analysis.Results[new DateTime(2005, 6, 21, 12, 0, 0)].Single().Windows;
            // An orientation of 180 picks the window facing south and 0 the one facing north, each
            // matched to within one degree.
            Assert.True(noon.Single(w => Math.Abs(w.window.Orientation - 180) < 1).Sunny);
            Assert.False(noon.Single(w => Math.Abs(w.window.Orientation) < 1).Sunny);
            // Hours when the sun is down are left out of Results rather than stored as not sunny.
            Assert.DoesNotContain(new DateTime(2005, 6, 21, 1, 0, 0), analysis.Results.Keys); // sun below the horizon
        }

        [Fact]
        public void ResultsAreExportedToASpreadsheet()
        {
            var results = Analyse().Results;
            // Gathers every hourly window result, groups them by window reference, and builds one
            // rptWindowResult per window with the one-hour step.
            var windows = results.Values.SelectMany(z => z.SelectMany(r => r.Windows)).GroupBy(w => w.window.Reference)
                .Select(g => new rptWindowResult(g.ToList(), TimeSpan.FromHours(1))).ToList();
            // The zone report takes, for each time, the single zone result stored there.
            var zones = new[] { new rptZoneResult(results.ToDictionary(r => r.Key, r => r.Value.Single())) };
            string path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid() + ".xlsx");

            Export.ExcelExporter.WriteToSpreadsheet(path, windows, zones);

            var xlsx = new SpreadsheetLight.SLDocument(path);
            Assert.Equal(new[] { "Zone Results", "Window Results" }, xlsx.GetSheetNames());
            xlsx.SelectWorksheet("Window Results");
            // Row 1 is the header, with Sunny Hours in column 9. Rows 2 and 3 hold the two
            // windows, keyed by the reference in column 1.
            Assert.Equal("Sunny Hours", xlsx.GetCellValueAsString(1, 9));
            var sunny = Enumerable.Range(2, 2).ToDictionary(r => xlsx.GetCellValueAsString(r, 1), r => double.Parse(xlsx.GetCellValueAsString(r, 9), System.Globalization.CultureInfo.InvariantCulture));
            // The exclusive or holds only when exactly one of the two windows has sunny hours.
            Assert.True(sunny["1.1.1"] > 0 ^ sunny["1.2.1"] > 0); // one of the two faces the sun
        }

        [Fact]
        public void SunnyHoursFollowTheSunAndTheRadiation()
        {
            var clear = new WeatherAnalysis(Weather(600, 100));
            clear.WeatherAnalysisTask.Wait();
            // Sunny hours are counted in five-minute steps.
            double june = clear.CountSunnyHoursOnDay(new DateTime(2005, 6, 21), TimeSpan.FromMinutes(5));
            double december = clear.CountSunnyHoursOnDay(new DateTime(2005, 12, 21), TimeSpan.FromMinutes(5));
            // Every hour has the same clear-sky radiation, so the counts follow the length of the
            // day at 52 N, which is longer in June than in December.
            Assert.InRange(june, 14, 18);
            Assert.InRange(december, 5, 9);
            Assert.Equal(49, clear.SunnyHours.Count); // days 32 to 80

            var overcast = new WeatherAnalysis(Weather(100, 100));
            overcast.WeatherAnalysisTask.Wait();
            // When global radiation equals diffuse every hour, no hour counts as sunny.
            Assert.Equal(0, overcast.CountSunnyHoursOnDay(new DateTime(2005, 6, 21), TimeSpan.FromMinutes(5)));
            // A seven-minute step is rejected, while the five-minute step above is accepted. Only
            // the type name of the exception is compared.
            var error = Assert.ThrowsAny<Exception>(() => clear.CountSunnyHoursOnDay(new DateTime(2005, 6, 21), TimeSpan.FromMinutes(7)));
            Assert.Equal("InvalidArgumentException", error.GetType().Name);
        }
    }
}
