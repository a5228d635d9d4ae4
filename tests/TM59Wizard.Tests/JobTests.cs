/*
 * Covers the wizard's jobs end to end, each test making the flat in its own temporary folder and
 * driving the pages through the Harness helpers. Results are read back from the saved files, or
 * from the static MainTBD and DataStorage state the run leaves behind. The gains test goes through
 * the PluginHost program; the others start TM59WizardApp through RunPlugin, which answers every
 * message box. Each job needs the pages before it: options follow gains, simulation follows
 * options, and reports follow simulation.
 */
using System.IO;
using System.Linq;
using TM59Wizard.Data;
using Xunit;
using static TM59Wizard.Tests.Harness;

namespace TM59Wizard.Tests
{
    /// <summary>Each job of the wizard once, from the plug-in's start on a flat made here, its result read back.</summary>
    public class JobTests
    {
        /// <summary>
        /// xUnit makes a new instance for each test, so every test gets a fresh folder.
        /// </summary>
        private readonly string dir = NewFolder();
        private string TbdPath => Path.Combine(dir, "flat.tbd");
        private string RunFolder => Path.Combine(dir, "TM59Runs", "Run 1");

        [Fact]
        public void GainsGrid_ThroughPluginHost_RoomTypesSetTheZonesProfilesAndAreSavedAsT59()
        {
            MakeTbd(TbdPath).close();
            var main = System.Reflection.Assembly.Load("PluginHost").GetType("PluginHost.Program").GetMethod("Main");
            // Main is given the plug-in assembly's location, the type to create, the model path
            // and the method to call on it, in that order.
            string[] args = { typeof(RunAsDll.TM59WizardApp).Assembly.Location, "TM59Wizard.RunAsDll.TM59WizardApp", TbdPath, "RunTM59Wizard" };
            var msgs = RunUi(() => main.Invoke(null, new object[] { args }), ThroughGains);

            Assert.Empty(msgs);
            // The grid is saved beside the model in TM59Runs, named after the model with the T59
            // extension.
            string t59 = Path.Combine(dir, "TM59Runs", "flat.T59");
            var saved = new unvell.ReoGrid.ReoGridControl();
            saved.Load(t59, unvell.ReoGrid.IO.FileFormat.Excel2007);
            Assert.Equal(new[] { "Zones", "Occupancy", "Equipment", "Thermostats", "Schedules" }, saved.Worksheets.Select(w => w.Name));
            var zones = saved.Worksheets[0];
            int r = ZoneRow(zones, "Bedroom 1");
            Assert.Equal(new object[] { "Double Bedroom", "Double Bedroom Occ", "Bedroom Gains", "Evenings", "No Heating", "No Cooling" },
                new[] { 3, 4, 5, 10, 11, 12 }.Select(c => zones[r, c]));
            // ZoneRow stops at the first row whose column 0 is empty, so this holds whether
            // Outside is left out or its row is blank.
            Assert.Null(zones[ZoneRow(zones, "Outside"), 0]);
            ZoneData bedroom = MainTBD.ZoneDataDict.Values.Single(z => z.ZoneName == "Bedroom 1");
            Assert.Equal(RoomType.DoubleBedroom, bedroom.RoomType);
            // ObtainProfile is indexed from 0 for hour 1, so index 8 is the hour 08-09, where the
            // double bedroom's occupancy is 2.
            Assert.Equal(2f, bedroom.OccupancyProfile.ObtainProfile[8]);
        }

        [Fact]
        public void Options_ListsTheNearbyWeatherYearsAndKeepsTheChoices()
        {
            var doc = MakeTbd(TbdPath);
            SetWeatherDatabase(MakeGaldavia(dir));
            string[] listed = null;
            RunPlugin(doc, TbdPath, host =>
            {
                ThroughGains(host);
                listed = Field<System.Windows.Forms.ListBox>(host.wizardControls[2], "lstWeatherFiles").Items.Cast<string>().ToArray();
                ThroughOptions(host, "Near DSY");
            });

            // Far 2020 lies a full degree north and is not offered; both near years are, including
            // the one in the DSY sub-folder.
            Assert.Equal(new[] { "Near DSY", "Near 2020" }, listed);
            Assert.Equal(new[] { "Near DSY" }, DataStorage.optionsArgs.selectedWeatherfiles);
            Assert.True(DataStorage.optionsArgs.removeBlinds);
            // Neither value was touched on the page, so these are its defaults.
            Assert.True(DataStorage.optionsArgs.produceReports);
            Assert.Equal("Cat II", DataStorage.optionsArgs.buildingCat);
        }

        [Fact]
        public void CreateAndSimulate_WritesTheBaseOneRunPerWeatherYearANoBlindsVariantAndTheirResults()
        {
            var doc = MakeTbd(TbdPath);
            SetWeatherDatabase(MakeGaldavia(dir));
            RunPlugin(doc, TbdPath, host =>
            {
                ThroughGains(host);
                ThroughOptions(host, "Near 2020", "Near DSY");
                CreateAndSimulate(host);
                Assert.Equal(new[] { "TBD File", "Simulation Stage", "Start Time", "End Time" }, Field<EDSL.Controls.Tree.TreeViewAdv>(host.wizardControls[3], "tvwProgress").Columns.Select(c => c.Header));
            });

            // Two years give two runs, each with a no-blinds twin, plus the base copy and
            // flat.xlsx.
            Assert.Equal(new[] { "flat.xlsx", "flat_Near 2020.tbd", "flat_Near 2020.tsd", "flat_Near 2020_noBlinds.tbd", "flat_Near 2020_noBlinds.tsd",
                                 "flat_Near DSY.tbd", "flat_Near DSY.tsd", "flat_Near DSY_noBlinds.tbd", "flat_Near DSY_noBlinds.tsd", "flat_base.tbd" },
                Directory.GetFiles(RunFolder).Select(Path.GetFileName).OrderBy(n => n, System.StringComparer.Ordinal));

            var run = new TBD.TBDDocument();
            run.open(Path.Combine(RunFolder, "flat_Near DSY_noBlinds.tbd"));
            TBD.zone bedroom = run.Building.GetZoneByName("Bedroom 1");
            Assert.Equal("TM59 - Bedroom 1", bedroom.GetIC(0).name);
            Assert.Null(bedroom.GetIC(1));
            // 55 divided by the bedroom's floor area of 12 gives about 4.5833, checked to four
            // places.
            Assert.Equal(55f / 12, bedroom.GetIC(0).GetInternalGain().GetProfile(11).factor, 4);
            Assert.Equal("Near DSY", run.Building.GetWeatherYear().name);
            TBD.Construction window = run.Building.GetBuildingElement(0).GetConstruction();
            Assert.Equal("Window (blinds removed)", window.name);
            // The blind at layer 1 and the gap behind it are gone, so the pane moves up to layer
            // 1.
            Assert.Equal("Pane", window.get_materials(1).name);

            var tsd = new TSD.TSDDocument();
            Assert.True(tsd.open(Path.Combine(RunFolder, "flat_Near DSY.tsd")));
            Assert.Equal(3, tsd.SimulationData.GetBuildingData().zoneCount);
            // Every hour of Near DSY was set to 25, so this day-200 value shows that the run used
            // that year.
            Assert.Equal(25f, ((System.Array)tsd.SimulationData.GetBuildingData().GetZoneData(1).GetDailyZoneResult(200, 1)).GetValue(1));
        }

        [Fact]
        public void Reports_ShowTheTM59ReportOfTheFirstResults()
        {
            var doc = MakeTbd(TbdPath);
            SetWeatherDatabase(MakeGaldavia(dir));
            Microsoft.Reporting.WinForms.LocalReport report = null;
            RunPlugin(doc, TbdPath, host =>
            {
                ThroughGains(host);
                ThroughOptions(host, "Near 2020");
                CreateAndSimulate(host);
                Wizard(host).PerformNext();
                var pnlMain = Field<CYDAFEN.ReportGenerator.pnlMain>(host.wizardControls[4], "pnlMain1");
                // The report loads after the page shows, so the test pumps messages until a data
                // source appears.
                WaitFor(() => pnlMain.ReportViewer.LocalReport.DataSources.Count > 0);
                report = pnlMain.ReportViewer.LocalReport;
            });

            var rows = ((System.Collections.IEnumerable)report.DataSources[0].Value).Cast<CYDAFEN.ReportGenerator.pnlDomOverheat.ZoneItem>().ToList();
            // Each room use comes out as the report's short label, and both zones report natural
            // ventilation.
            Assert.Equal(new[] { "Bedroom 1|Bedroom|Nat Vent", "Living 2|LR Kitchen|Nat Vent" },
                rows.Select(z => z.name + "|" + z.roomUse + "|" + z.systemType).OrderBy(s => s));
            Assert.Contains("flat_Near 2020.tsd", System.Text.Encoding.UTF8.GetString(report.Render("TXT")));
        }
    }
}
