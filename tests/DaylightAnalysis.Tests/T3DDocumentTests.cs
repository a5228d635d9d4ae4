/*
 * Checks the daylight model wrapper against models from Model.Make: zone tags saved and read back,
 * windows with their area, orientation and corners, daylight factor, VSC and APSH runs, and the
 * absorbing of results from a copy into its document. Runs are started on a document and awaited
 * through Model.Run, and results are read from each zone's DaylightResults or from its windows.
 * Copies made with getCopy carry their own file path, and absorbResults brings their results back
 * into the document they came from. The last tests check setLuxResults and the CIMO sunny-hour
 * rule in isolation.
 */
using System;
using System.Linq;
using DaylightAnalysis;
using DaylightAnalysis.EventArgs;
using Xunit;

namespace DaylightAnalysis.Tests
{
    public class T3DDocumentTests
    {
        [Fact]
        public void TagsSetOnZonesAreSavedWithTheModelAndReadBack()
        {
            string path = Model.Make();
            T3DDocument doc = T3DDocument.open(path, T3DType.Existing);
            Zone office = doc.getZone("Office");
            // RoomUse is set twice, and Tags later holds only the second value, so a new room use
            // replaces the old tag rather than adding one.
            office.RoomUse = "RU_Kitchen";
            office.RoomUse = "RU_Office";
            office.BuildingName = "BR_Block A";
            // Closing with true saves the tags into the file that is reopened below.
            doc.close(true);

            // The model type read back is the one passed to open, not the one used on the first
            // open.
            doc = T3DDocument.open(path, T3DType.Proposed);
            office = doc.getZone("Office");
            Assert.Equal(T3DType.Proposed, doc.ModelType);
            Assert.Equal(2, doc.Zones.Count);
            Assert.Equal(new[] { "RU_Office", "BR_Block A" }, office.Tags);
            Assert.Equal("RU_Office", office.RoomUse);
            Assert.Equal("BR_Block A", office.BuildingName);
            // FloorName comes from the zone set "Ground"; the floor area is 4 × 5 = 20 m².
            Assert.Equal("Ground", office.FloorName);
            Assert.Equal(20, office.FloorArea, 3);
            Assert.Equal(52, doc.Latitude);
            Assert.Null(doc.getZone("Lobby"));
        }

        [Fact]
        public void WindowsAreReadIntoTheirZonesWithAreaOrientationAndCorners()
        {
            T3DDocument doc = T3DDocument.open(Model.Make(), T3DType.Existing);
            Zone office = doc.getZone("Office");
            Assert.Equal(2, office.Windows.Count);
            var south = new WindowLocation { pointA = new Point3D(1, 0, 1), pointB = new Point3D(3, 0, 1), pointC = new Point3D(3, 0, 2), pointD = new Point3D(1, 0, 2) };
            // The window is matched by its four corners within 0.01 m.
            Window win = office.getWindowViaCoordinates(south, 0.01);
            Assert.NotNull(win);
            Assert.Equal(2, win.Area, 6);
            // The window at y = 0 faces 180 degrees and the one at y = 5 faces 0 degrees.
            Assert.Equal(180, win.Orientation, 6);
            Assert.False(win.isRooflight);
            Assert.Same(office, win.ParentZone);
            Assert.Equal(0, office.Windows.Values.Single(w => w != win).Orientation, 6);
            // Office has windows in two facades; Store, with no windows at all, also counts as lit
            // from a single facade.
            Assert.False(office.litFromSingleFascade);
            Zone store = doc.getZone("Store");
            Assert.Empty(store.Windows);
            Assert.True(store.litFromSingleFascade);
        }

        [Fact]
        public void DaylightFactorRunOnACopyIsAbsorbedIntoTheDocument()
        {
            T3DDocument doc = T3DDocument.open(Model.Make(), T3DType.Existing);
            // The copy gets its own file, so a run on it leaves the opened document's file alone.
            T3DDocument copy = doc.getCopy(T3DType.Existing);
            Assert.NotEqual(doc.FilePath, copy.FilePath);
            var settings = new DaylightCalculationSettings(CalculationTypes.DaylightFactor);
            settings.addZone(copy.getZone("Office"), CalculationTypes.DaylightFactor);

            DaylightEventArgs end = Model.Run(copy, () => copy.startDaylightAnalysis(settings, true));
            Assert.Equal(DaylightEventType.Complete, end.EventType);

            // Results are read from doc after absorbing; the run itself touched only the copy.
            doc.absorbResults(copy);
            LuxGrid grid = doc.getZone("Office").DaylightResults.DaylightFactorGrid;
            Assert.NotNull(grid);
            Assert.True(grid.V.Length > 1);
            Assert.True(grid.V.All(v => v > 0));
            // Z holds the grid height, 0.85 m here.
            Assert.Equal(0.85, grid.Z[0], 3);
            // Only the daylight factor was requested, so no equivalent-first-zone grid exists, and
            // Store, not added to the settings, gets no grid.
            Assert.Null(doc.getZone("Office").DaylightResults.EquivalentFirstZone);
            Assert.Null(doc.getZone("Store").DaylightResults.DaylightFactorGrid);
        }

        [Fact]
        public void VscIsSetOnEveryWindowAndKeptWhenUnsetResultsAreAbsorbed()
        {
            T3DDocument doc = T3DDocument.open(Model.Make(), T3DType.Existing);
            var settings = new DaylightCalculationSettings(CalculationTypes.VerticalSkyComponent);
            settings.addZone(doc.getZone("Office"), CalculationTypes.VerticalSkyComponent);

            Assert.Equal(DaylightEventType.Complete, Model.Run(doc, () => doc.DoVSCCalculationAsync(settings)).EventType);
            Assert.All(doc.getZone("Office").Windows.Values, w => Assert.Equal(39.6, w.VSC));

            // A fresh copy carries no VSC values, and absorbing those null values leaves the 39.6
            // already held by each window unchanged.
            T3DDocument copy = doc.getCopy(T3DType.Existing);
            Assert.Null(copy.getZone("Office").getWindow(0).VSC);
            doc.absorbResults(copy);
            Assert.All(doc.getZone("Office").Windows.Values, w => Assert.Equal(39.6, w.VSC));
        }

        [Fact]
        public void ApshCountsSunnyHoursOnlyWhereTheSunReachesTheWindow()
        {
            // Every hour of the year is given 800 as the indexer value and a diffuse value of 100,
            // the pair the CIMO noon case below treats as sunny.
            var tasYear = new GALDAVIA.WeatherYear { name = "Sunny", year = 2007 };
            for (int d = 1; d <= 365; d++)
                for (int h = 1; h <= 24; h++)
                {
                    tasYear.weatherDays(d)[h] = 800;
                    tasYear.weatherDays(d).set_diffuseRadiation(h, 100);
                }
            T3DDocument doc = T3DDocument.open(Model.Make(), T3DType.Existing);
            var settings = new DaylightCalculationSettings(CalculationTypes.AnnualProbableSunlightHours);
            settings.addZone(doc.getZone("Office"), CalculationTypes.AnnualProbableSunlightHours);

            DaylightEventArgs end = Model.Run(doc, () => doc.doAPSHcalcAsync(new WeatherYear(tasYear), new CIMO(), settings));
            Assert.Equal(DaylightEventType.Complete, end.EventType);
            Window[] wins = doc.getZone("Office").Windows.Values.OrderBy(w => w.Orientation).ToArray();
            // The north window, orientation 0, never sees the sun at this site and counts 0 hours,
            // while the south window counts some, fewer of them in winter.
            Assert.Equal(0, wins[0].APSH.AnnualSunnyHoursCount);
            Assert.True(wins[1].APSH.AnnualSunnyHoursCount > 0);
            Assert.True(wins[1].APSH.WinterSunnyHoursCount < wins[1].APSH.AnnualSunnyHoursCount);
            // Both windows share the same potential total, which stays under the 8760 hours of the
            // year because hours with the sun below the horizon are not counted.
            Assert.Equal(wins[1].APSH.TotalPotentialSunnyHours, wins[0].APSH.TotalPotentialSunnyHours);
            Assert.True(wins[0].APSH.TotalPotentialSunnyHours < 8760);
        }

        [Fact]
        public void ApshWithoutWeatherEndsInAnError()
        {
            T3DDocument doc = T3DDocument.open(Model.Make(), T3DType.Existing);
            var settings = new DaylightCalculationSettings(CalculationTypes.AnnualProbableSunlightHours);
            settings.addZone(doc.getZone("Office"), CalculationTypes.AnnualProbableSunlightHours);
            // A null weather year ends the run with an Error event, and the window's APSH count
            // stays null.
            DaylightEventArgs end = Model.Run(doc, () => doc.doAPSHcalcAsync(null, new CIMO(), settings));
            Assert.Equal(DaylightEventType.Error, end.EventType);
            Assert.Null(doc.getZone("Office").getWindow(0).APSH.AnnualSunnyHoursCount);
        }

        [Fact]
        public void SetLuxResultsStoresOnlyForZonesAndTypesTheSettingsHold()
        {
            T3DDocument doc = T3DDocument.open(Model.Make(), T3DType.Existing);
            var settings = new DaylightCalculationSettings(CalculationTypes.DaylightFactor);
            // The settings are built for DaylightFactor, but Office is added for
            // EquivalentFirstZone; the grid is stored only under that zone's own type.
            settings.addZone(doc.getZone("Office"), CalculationTypes.EquivalentFirstZone);
            var grid = new LuxGrid(new double[] { 1 }, new double[] { 1 }, new double[] { 0.85 }, new double[] { 100 });

            // Store is not in the settings, so nothing is stored for it.
            doc.getZone("Store").DaylightResults.setLuxResults(settings, grid);
            doc.getZone("Office").DaylightResults.setLuxResults(settings, grid);

            Assert.Null(doc.getZone("Store").DaylightResults.EquivalentFirstZone);
            Assert.Same(grid, doc.getZone("Office").DaylightResults.EquivalentFirstZone);
            Assert.Null(doc.getZone("Office").DaylightResults.DaylightFactorGrid);
        }

        /// <summary>
        /// The cases are no radiation at noon, strong sun at midnight, strong sun at noon and weak
        /// sun at noon, all on 21 June at 52 N, 0 E.
        /// </summary>
        [Theory]
        [InlineData(0f, 0f, 12, false)]
        [InlineData(800f, 100f, 0, false)]
        [InlineData(800f, 100f, 12, true)]
        [InlineData(200f, 150f, 12, false)]
        public void CimoCallsAnHourSunnyOnlyWithEnoughDirectSunAboveTheHorizon(float global, float diffuse, int hour, bool sunny)
        {
            Assert.Equal(sunny, new CIMO().isSunny(global, diffuse, new DateTime(2007, 6, 21, hour, 0, 0), 52, 0, 0));
        }
    }
}
