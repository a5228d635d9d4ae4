/*
 * Builds one results file with the wizard and reads it back through the results viewer's reports.
 * SimulatedResultsFile is an xUnit class fixture, so its simulation runs once and its output paths
 * are shared by every test in ResultsViewerTests. Each test loads that file into the static
 * results document, and Dispose force-closes the document so the next test starts from a closed
 * one. Reports are loaded through ctrlRptView and checked either through their data sources or
 * through a rendered Excel output searched as text.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using DaylightAnalysis;
using DaylightAnalysisResults.ctrls;
using DaylightAnalysisResults.ctrls.SettingCtrls;
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.ReportCode;
using DaylightAnalysisWizard.WizardControls;
using Microsoft.Reporting.WinForms;
using Xunit;

namespace DaylightAnalysisWizard.Tests
{
    /// <summary>A results file written by the wizard with every calculation on (APSH on a weather year made with the
    /// stand-in's API); the tests open it in the results document and load the viewer's report pages.</summary>
    public class SimulatedResultsFile
    {
        /// <summary>
        /// Path is the results file and EfzCsv the EFZ export written by the same run; both are
        /// taken from the wizard's output paths once the run has finished.
        /// </summary>
        public readonly string Path, EfzCsv;

        public SimulatedResultsFile()
        {
            string dir;
            // as in a program of its own: a new results document
            DAResultDocument.ForceClose();
            WizardIO io = Wizard.Open(out dir);
            // the walls' one element is of the null type, as 028 types a construction both external and internal walls use
            io.ExistingT3D.nativeT3DDocument.Building.GetElement(1).BEType = 17;
            // A 240 minute interval keeps the overshadowing calculation short.
            UserSettings.get().PO_Interval_Minutes = 240;
            var weather = new GALDAVIA.Document();
            weather.create(System.IO.Path.Combine(dir, "weather.galdavia"));
            var year = weather.weatherRoot.AddWeatherYear();
            // The year's name, location and year are set so the reports have weather to show; the
            // zone report test expects the name London TRY.
            year.name = "London TRY"; year.latitude = 52; year.longitude = 0; year.year = 2005;
            for (int d = 1; d <= 365; d++)
                for (int h = 1; h <= 24; h++) { year.weatherDays(d)[h] = 300; year.weatherDays(d).set_diffuseRadiation(h, 100); }
            io.WeatherYear = new WeatherYear(year);
            weather.close();
            new ctrlCalculationSettings().EnterForward();
            // Every calculation is switched on for each pair, so the results file holds all six
            // result sets that the theory below loads.
            foreach (var pair in io.ZonePairs)
                pair.Settings.DFON = pair.Settings.DDON = pair.Settings.EFZON = pair.Settings.VSCON = pair.Settings.POON = pair.Settings.APSHON = true;
            using (var form = new Form())
            {
                var page = new ctrlSaveSimulate();
                bool finishOffered = false;
                page.ButtonChangeRequestEvent += (s, e) => finishOffered |= (e.Buttons & EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Finish) != 0;
                form.Controls.Add(page);
                form.Show();
                Wizard.AnswerDialogs(form, delegate
                {
                    page.EnterForward();
                    Wizard.PumpUntil(() => !Wizard.Get<Thread>(page, "backgroundThread").IsAlive, 60);
                    Wizard.Call(page, "btnSimulate_Click", null, EventArgs.Empty);
                    Wizard.PumpUntil(() => finishOffered, 120);
                });
            }
            Path = io.OutputPaths.PathResultsFile;
            EfzCsv = io.OutputPaths.PathEFZ;
        }
    }

    [Collection("Wizard")]
    public class ResultsViewerTests : IClassFixture<SimulatedResultsFile>, IDisposable
    {
        readonly string path, efzCsv;

        /// <summary>
        /// xUnit injects the fixture instance, and only its two paths are kept.
        /// </summary>
        public ResultsViewerTests(SimulatedResultsFile file) { path = file.Path; efzCsv = file.EfzCsv; }

        /// <summary>
        /// The results document is static and stays open after Load, so it is closed after each
        /// test before the next one loads the file.
        /// </summary>
        public void Dispose() { DAResultDocument.ForceClose(); }

        /// <summary>
        /// Asserts that LoadReport succeeded with the view's own zone data, then returns the single
        /// control named reportViewer2; Single throws if the name matches no control or more than
        /// one.
        /// </summary>
        static ReportViewer Load(ctrlRptView view)
        {
            BackgroundWorker none = null;
            Assert.True(view.LoadReport(new LoadReportArgs(ref none, view.AssociatedZoneData)));
            return (ReportViewer)view.Controls.Find("reportViewer2", true).Single();
        }

        [Theory]
        [InlineData(CalculationType.APSH, "DaylightAnalysisResults_data_winResAPSH")]       // a row a window
        [InlineData(CalculationType.VSC, "DaylightAnalysisResults_data_resVSC")]
        [InlineData(CalculationType.DaylightFactor, "DaylightAnalysisResults_data_resDaylightFactor")]   // a row a room
        [InlineData(CalculationType.DaylightDistribution, "DaylightAnalysisResults_data_resDaylightDistribution")]
        [InlineData(CalculationType.EFZ, "DaylightAnalysisResults_data_resEFZ")]
        [InlineData(CalculationType.PermenantOvershadowing, "DaylightAnalysisResults_data_resPO")]
        public void EachCalculationsReport_OfTheWizardsResultsFile_HasItsTwoRows(CalculationType type, string source)
        {
            DAResultDocument.data.Load(path);
            ReportViewer viewer = Load(new ctrlRptView(type));
            // DataSources is indexed by name, and its Value is cast to IList to count rows; each
            // source must list two entries, whether it counts rooms or windows.
            Assert.Equal(2, ((IList)viewer.LocalReport.DataSources[source].Value).Count);
        }

        [Fact]
        public void EFZReport_OfTheWizardsResultsFile_ShowsTheLitAreasOfTheWizardsEFZCsv()
        {
            DAResultDocument.data.Load(path);
            ReportViewer viewer = Load(new ctrlRptView(CalculationType.EFZ));
            // Each CSV line after the header is split on commas, and its columns 2, 5 and 6 are
            // set against each row's RoomReference and its existing and proposed lit areas. Both
            // sides become "room: existing / proposed" strings and are sorted, so row order does
            // not matter. Parsing through double makes the CSV text format the same way as the
            // report's numbers.
            var rows = ((IList)viewer.LocalReport.DataSources["DaylightAnalysisResults_data_resEFZ"].Value).Cast<resEFZ>();
            // the lit areas are read first, as the report's columns come
            Assert.Equal(File.ReadAllLines(efzCsv).Skip(1).Select(l => l.Split(',')).Select(c => c[2] + ": " + double.Parse(c[5]) + " / " + double.Parse(c[6])).OrderBy(s => s),
                rows.Select(r => r.RoomReference + ": " + r.LitAreaExisting + " / " + r.LitAreaProposed).OrderBy(s => s));
        }

        [Fact]
        public void ZoneReport_GathersTheZonesResultsOfEachCalculation()
        {
            DAResultDocument.data.Load(path);
            // The single-zone report takes its zone from the loaded document; the Excel render is
            // searched as UTF-8 text for name,value pairs and for each subreport's bracketed name
            // and data source prefix.
            ReportViewer viewer = Load(new ctrlRptView(MiscReportTypes.SingleZoneReport, DAResultDocument.data.ZoneData["Office"]));
            string text = System.Text.Encoding.UTF8.GetString(viewer.LocalReport.Render("EXCEL"));
            Assert.Contains("ZoneName,Daylight Results Summary: Office", text);
            foreach (string sub in new[] { "DaylightFactor", "DaylightDistribution", "PermenantOvershadowing", "EFZ", "APSH", "VSC" })
                Assert.Contains("[" + sub + ": DaylightAnalysisResults_data_", text);
            Assert.Contains("APSH_WeatherName,London TRY", text);
        }

        [Fact]
        public void ZoneData_OfTheWizardsResultsFile_HoldsThePlanLinesOfTheOfficesWallsAndGlazing()
        {
            DAResultDocument.data.Load(path);
            // plan turns each line into "low-high at y", using the smaller and larger x so that a
            // line's direction does not matter, and sorts the strings; the office's walls and
            // windows both run along x at y 0 and y 5.
            Func<System.Collections.Generic.IEnumerable<wrTasLine>, string[]> plan = lines => lines.Select(l => Math.Min(l.x0, l.x1) + "-" + Math.Max(l.x0, l.x1) + " at " + l.y0).OrderBy(s => s).ToArray();
            Assert.Equal(new[] { "0-4 at 0", "0-4 at 5" }, plan(DAResultDocument.data.ZoneData["Office"].Walls));
            Assert.Equal(new[] { "1-3 at 0", "1-3 at 5" }, plan(DAResultDocument.data.ZoneData["Office"].WindowLines));
        }

        [Fact]
        public void ReportSettings_LeftOnTheirPage_AreTheReportsParameters()
        {
            DAResultDocument.data.Load(path);
            var page = new ctrlSettingsASPH();
            ((CheckBox)page.Controls.Find("chkHideTotalRow", true).Single()).Checked = false;
            // pageDeactivated stores the page's settings, as leaving the page would, before the
            // APSH report is loaded; the assertions read the resulting parameters back as
            // name,value text.
            page.pageDeactivated();
            ReportViewer viewer = Load(new ctrlRptView(CalculationType.APSH));
            string text = System.Text.Encoding.UTF8.GetString(viewer.LocalReport.Render("EXCEL"));
            Assert.Contains("HideRowSummary,True", text);
            Assert.Contains("TotalProbSunnyHours,4187", text);
        }
    }
}
