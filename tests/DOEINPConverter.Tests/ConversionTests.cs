/*
 * Runs the INP import the way the Import button does and checks what it writes. Each test builds a
 * project manager with paths into a fresh temporary folder and calls ImportINPtoTas on the
 * office.inp test file. It then reopens the TBD or Tas3D document written there and checks zones,
 * constructions, location and weather. The Data, NewFolder, Import, OpenTbd and All helpers keep
 * the tests short; BoxSpaceTests also uses Data and NewFolder.
 */
using System;
using System.IO;
using System.Linq;
using DOE_INP_Converter;
using DOE_INP_Converter.Classes;
using Xunit;

namespace DOEINPConverter.Tests
{
    /// <summary>The import job as the Import button runs it: a project manager with the paths, then the import.</summary>
    public class ConversionTests
    {
        /// <summary>
        /// Test inputs are looked up in a Data folder beside the test assembly, so office.inp and
        /// the lib folder must be copied to the build output.
        /// </summary>
        internal static string Data(string name) => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", name);

        internal static string NewFolder()
        {
            // A GUID-named folder per call keeps each test's TBD, T3D and log files apart. The
            // first test's check for no log file depends on this, since it looks only in its own
            // folder.
            string dir = Path.Combine(Path.GetTempPath(), "doeinp-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        /// <summary>
        /// The location array supplies the manual latitude 51.5 and longitude -0.45 that the first
        /// test expects back. EPW reading is switched on just when an epw path is given (epw !=
        /// ""). The weather year wy goes to the project manager's constructor.
        /// </summary>
        static clsProjectManager Import(string dir, bool tbd, bool t3d, GALDAVIA.WeatherYear wy = null, bool galdavia = false, string epw = "")
        {
            var pm = new clsProjectManager(wy) { DoTBD = tbd, DoTas3D = t3d };
            pm.PathINP = Data("office.inp");
            pm.PathTBD = Path.Combine(dir, "office.tbd");
            pm.PathTas3D = Path.Combine(dir, "office.t3d");
            modMain.ImportINPtoTas(pm, Data("lib"), galdavia, new[] { "51.5", "-0.45", "0" }, 0f, true, false, true, false, false, epw != "", epw);
            return pm;
        }

        static TBD.TBDDocument OpenTbd(string path)
        {
            var doc = new TBD.TBDDocument();
            // Asserting that open succeeded makes a missing or unreadable output fail here,
            // instead of later on a null Building.
            Assert.True(doc.open(path));
            return doc;
        }

        /// <summary>
        /// Calls get with a rising index from first until it returns null, and calls it twice for
        /// each item it keeps. Callers pass 0 for TBD zones, surfaces and constructions, and 1 for
        /// materials and Tas3D zones and elements.
        /// </summary>
        static System.Collections.Generic.List<T> All<T>(Func<int, T> get, int first) where T : class
        {
            var list = new System.Collections.Generic.List<T>();
            for (int i = first; get(i) != null; i++) list.Add(get(i));
            return list;
        }

        [Fact]
        public void ImportWithManualLocationWritesZonesConstructionsAndGlazing()
        {
            string dir = NewFolder();
            // Writes only the TBD (DoTBD true, DoTas3D false), from the manual location.
            Import(dir, true, false);

            var b = OpenTbd(Path.Combine(dir, "office.tbd")).Building;
            // The two zones are expected by name and in this order.
            Assert.Equal(new[] { "West Office", "East Office" }, All(b.GetZone, 0).Select(z => z.name));
            Assert.Equal(51.5f, b.latitude);
            Assert.Equal(-0.45f, b.longitude);
            Assert.Contains("office.inp", b.description);

            // Layers run inside to outside: the library's mineral wool, then the file's brick.
            var wall = b.GetConstructionByName("Wall Cons");
            Assert.Equal(new[] { "Mineral Wool (IN01)", "Brick" }, All(wall.get_materials, 1).Select(m => m.name));
            // The first layer's width is 0.0762 m (3 in), checked to four decimal places.
            Assert.Equal(0.0762f, wall.get_materialWidth(1), 4);
            // The glass type by code takes its two panes from the pane library.
            var glazing = All(b.GetConstruction, 0).Where(c => c.type == TBD.ConstructionTypes.ctGlazing).ToList();
            // At least one glazing construction must have exactly two layers whose names contain
            // "Clear 6mm".
            Assert.Contains(glazing, c => All(c.get_materials, 1).Count(m => m.name.Contains("Clear 6mm")) == 2);
            // Nothing went wrong, so no log file.
            Assert.Empty(Directory.GetFiles(dir, "*log.txt"));
        }
    
        [Fact]
        public void ImportWithTas3DWritesModelAndMergesItIntoTbd()
        {
            string dir = NewFolder();
            // Both outputs are written here: the Tas3D model and the TBD made from it.
            var pm = Import(dir, true, true);

            var t3d = new TAS3D.T3DDocument();
            Assert.True(t3d.Open(pm.PathTas3D));
            // Tas3D zones and elements are counted from 1, unlike the TBD zones below.
            Assert.Equal(2, All(t3d.Building.GetZone, 1).Count);
            Assert.Contains(All(t3d.Building.GetElement, 1), e => e.name == "Wall Cons");
            // The TBD made from the model shares its GUID.
            var b = OpenTbd(pm.PathTBD).Building;
            Assert.Equal(pm.GUID3D, b.GUID);
            Assert.Equal(2, All(b.GetZone, 0).Count);
            // East Office is 20 x 20 ft by 10 ft high (113.27 m3), as West Office; its south wall and the window in it face south.
            var east = All(b.GetZone, 0).Single(z => z.name == "East Office");
            // 20 × 20 × 10 ft is 4000 ft³, and 4000 × 0.0283168 gives 113.27 m³ after rounding.
            // Only vertical surfaces with no linked surface are kept, and the expected array
            // allows exactly two of them, both facing 180. Any other unlinked vertical surface in
            // East Office fails the comparison.
            Assert.Equal(new[] { 113.27, 180, 180 }, new[] { Math.Round(east.volume, 2) }.Concat(
                All(east.GetSurface, 0).Where(s => Math.Round(s.inclination) == 90 && s.linkSurface == null).Select(s => Math.Round((double)s.orientation))));
        }

        [Fact]
        public void ImportTakesWeatherYearChosenFromGaldavia()
        {
            string dir = NewFolder();
            var wdb = new GALDAVIA.Document();
            // Builds a new weather document holding one year with its own location and one known
            // value: 4.5 as day 1, hour 1's dry bulb. Each of these must reappear in the TBD.
            wdb.create(Path.Combine(dir, "weather.galdavia"));
            var wy = wdb.weatherRoot.AddChildFolder().AddWeatherYear();
            wy.name = "Leeds 2005";
            wy.latitude = 53.8f;
            wy.longitude = -1.55f;
            wy.weatherDays(1).set_dryBulb(1, 4.5f);

            // As the weather-year combo does: the year is found by name in the document.
            var chosen = modWeather.FindWeatherYearFromName(wdb.weatherRoot, "Leeds 2005");
            // The manual latitude 51.5 is still passed, yet 53.8 is expected, so the chosen
            // weather year's location must win over the manual one.
            Import(dir, true, false, chosen, galdavia: true);

            var b = OpenTbd(Path.Combine(dir, "office.tbd")).Building;
            Assert.Equal(53.8f, b.latitude);
            Assert.Equal("Leeds 2005", b.GetWeatherYear().name);
            Assert.Equal(4.5f, b.GetWeatherYear().weatherDays(1).get_dryBulb(1));
        }

        [Fact]
        public void ImportReadsWeatherFromEpw()
        {
            string dir = NewFolder();
            string epw = Path.Combine(dir, "site.epw");
            using (var w = new StreamWriter(epw))
            {
                // In this LOCATION line the seventh field (52.2) is the latitude and the eighth
                // (0.12) the longitude. The test expects 52.2 to replace the manual 51.5.
                w.WriteLine("LOCATION,Site,,GBR,Test,0,52.2,0.12,0,20");
                w.WriteLine("DESIGN CONDITIONS,0");
                w.WriteLine("TYPICAL/EXTREME PERIODS,0");
                w.WriteLine("GROUND TEMPERATURES,0");
                w.WriteLine("HOLIDAYS/DAYLIGHT SAVINGS,No,0,0,0");
                w.WriteLine("COMMENTS 1,Test year");
                w.WriteLine("COMMENTS 2,");
                w.WriteLine("DATA PERIODS,1,1,Data,Sunday, 1/ 1,12/31");
                // Writes 8760 hourly rows, all dated 1 January, with dry bulb h % 24, so each day
                // runs 0 to 23. Total sky cover is 7 and opaque sky cover is 5.
                for (int h = 0; h < 8760; h++)
                    w.WriteLine("2001,1,1,1,60,x," + (h % 24) + ",5,80,101325,0,0,300,100,0,40,0,0,0,0,180,3,7,5,20,300,9,999999999,0,0,0,0,0,0,0");
            }
            Import(dir, true, false, epw: epw);

            var b = OpenTbd(Path.Combine(dir, "office.tbd")).Building;
            Assert.Equal(52.2f, b.latitude);
            var year = b.GetWeatherYear();
            // The year is expected to be named after the EPW file and to take 2001 from the data
            // rows.
            Assert.Equal("site.epw", year.name);
            Assert.Equal(2001, year.year);
            // The GROUND TEMPERATURES line lists no depths, and the expected 11.5 equals the mean
            // dry bulb: (0 + 1 + … + 23) / 24 = 11.5.
            Assert.Equal(11.5f, year.groundTemperature);
            // Day 2, hour 24 is row h = 47, and 47 % 24 = 23. This holds only if hours are taken
            // in file order, since every row carries the same date.
            Assert.Equal(23f, year.weatherDays(2).get_dryBulb(24));
            // Total sky cover 7 tenths is expected as cloud cover 0.7; opaque cover 5 would give
            // 0.5.
            Assert.Equal(0.7f, year.weatherDays(1).get_cloudCover(1), 4);
        }
    }
}
