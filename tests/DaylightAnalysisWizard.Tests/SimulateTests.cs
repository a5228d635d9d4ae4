/*
 * Walks the wizard from choosing a weather file through a finished simulation, then opens the
 * results in the viewer's main form. A weather document with a Cloudy and a Sunny year is written
 * to the test folder and picked through the settings page's real file dialog. A timer fills in and
 * confirms the dialog while its modal loop runs. The calculation page then validates with APSH on,
 * overshadowing is added for Office, and the save and simulate page runs on a shown form. Finally
 * each CSV is checked for data rows, and the results file is opened as the viewer does at start.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using DaylightAnalysis;
using DaylightAnalysisResults.data;
using DaylightAnalysisWizard.WizardControls;
using Xunit;

namespace DaylightAnalysisWizard.Tests
{
    [Collection("Wizard")]
    public class SimulateTests
    {
        [Fact]
        public void AWeatherYearPickedOnTheSettingsPageLetsApshRunAndSimulatingWritesEveryCsvAndTheResultsFile()
        {
            string dir;
            WizardIO io = Wizard.Open(out dir);
            UserSettings.get().PO_Interval_Minutes = 240;
            // The last weather directory is set to the test folder, and the timer checks that the
            // dialog starts there.
            UserSettings.get().LastGALDAVIADirectory = dir;
            string weather = Path.Combine(dir, "weather.galdavia");
            var doc = new GALDAVIA.Document();
            doc.create(weather);
            var folder = doc.weatherRoot.AddChildFolder();
            // Both years sit in a child folder; Cloudy is added first with no data, and Sunny gets
            // values for every hour of the year.
            folder.AddWeatherYear().name = "Cloudy";
            var sunny = folder.AddWeatherYear();
            sunny.name = "Sunny";
            for (int d = 1; d <= 365; d++)
                for (int h = 1; h <= 24; h++) { sunny.weatherDays(d)[h] = 800; sunny.weatherDays(d).set_diffuseRadiation(h, 100); }
            doc.save();
            doc.close();

            using (var form = new Form())
            {
                var defaults = new ctrlDefaultSettings();
                form.Controls.Add(defaults);
                form.Show();
                defaults.EnterForward();
                var dlg = Wizard.Get<OpenFileDialog>(defaults, "dlgWeather");
                // A Windows Forms timer ticks on the UI thread, so it keeps firing while
                // PerformClick below blocks in the dialog's modal loop; each tick returns until
                // the dialog's form is visible.
                var timer = new System.Windows.Forms.Timer { Interval = 100 };
                timer.Tick += delegate
                {
                    // the dialog's own form, name box and Open button are the base class's
                    Func<string, object> field = name => typeof(FileDialog).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(dlg);
                    var dlgForm = (Form)field("form");
                    if (dlgForm == null || !dlgForm.Visible) return;
                    timer.Stop();
                    // Once the dialog is up, the timer is stopped, the weather file path is typed
                    // into the name box and Open is clicked, which closes the dialog and lets
                    // PerformClick return.
                    Assert.Equal(dir, dlg.InitialDirectory);
                    ((ComboBox)field("fileNameComboBox")).Text = weather;
                    ((Button)field("openSaveButton")).PerformClick();
                };
                timer.Start();
                Wizard.Get<Button>(defaults, "btnWeatherFile").PerformClick();
                // Stopping the timer again covers the case where no tick found the dialog.
                timer.Stop();
                var years = Wizard.Get<ComboBox>(defaults, "cmbWeatherYear");
                // Opening the file selects its first year, Cloudy; setting the combo box index to
                // 1 assigns Sunny to WizardIO at once.
                Assert.Equal("Cloudy", io.WeatherYear.Name);
                years.SelectedIndex = 1;
                Assert.Equal("Sunny", io.WeatherYear.Name);
                Assert.True(defaults.isValid());
            }
            // The directory setting still names the test folder after the file was picked from it.
            Assert.Equal(dir, UserSettings.get().LastGALDAVIADirectory);

            var calc = new ctrlCalculationSettings();
            calc.EnterForward();
            Assert.True(io.ZonePairs.Single(p => p.Name == "Office").Settings.APSHON);
            // With a weather year set, having APSH on no longer blocks the calculation page.
            Assert.True(calc.isValid());
            ZonePair office = io.ZonePairs.Single(p => p.Name == "Office");
            office.Settings.POON = true;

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
                Assert.False(Wizard.Get<jobject>(page, "resultsExtractionJob").IsError);
            }

            outputPaths paths = io.OutputPaths;
            // The output CSVs are written beside the models, in the test folder.
            Assert.Equal(dir, Path.GetDirectoryName(paths.PathDF));
            string[] df = File.ReadAllLines(paths.PathDF);
            // The first data row starts with an empty building ref, the Ground floor, Office, an
            // empty room use and an area of 20; the factors after it are not checked.
            Assert.Equal("Building Ref,Floor Ref,Room Ref,Room Use,Room Area (m2),Existing Daylight Factor,Proposed Daylight Factor", df[0]);
            Assert.StartsWith(",Ground,Office,,20,", df[1]);
            // For the other five exports, only the presence of a row after the header is checked.
            Assert.True(File.ReadAllLines(paths.PathDD).Length > 1);
            Assert.True(File.ReadAllLines(paths.PathEFZ).Length > 1);
            Assert.True(File.ReadAllLines(paths.PathVSC).Length > 1);
            Assert.True(File.ReadAllLines(paths.PathPO).Length > 1);
            Assert.True(File.ReadAllLines(paths.PathAPSH).Length > 1);

            // 026 opens the results file as its start does: every calculation in the navigation, the APSH report loads
            DAResultDocument.ForceClose();
            using (var viewer = new DaylightAnalysisResults.frmMain(paths.PathResultsFile))
            {
                var nav = Wizard.Get<EDSL.Controls.Tree.TreeViewAdv>(viewer, "treevNav");
                var label = nav.NodeControls.OfType<EDSL.Controls.Tree.NodeControls.NodeTextBox>().Single();
                // The navigation tree's second root child holds one node per calculation, six in
                // all; their labels are read through the tree's single text node control.
                Assert.Equal(6, nav.Root.Children[1].Children.Count);
                Assert.Contains("Annual Probable Sunlight Hours", nav.Root.Children[1].Children.Select(n => label.GetValue(n)));
                Assert.Equal("Sunny", ((resAPSHSet)DAResultDocument.data.getResultSet(CalculationType.APSH)).Weather.Name);
                Assert.True(DAResultDocument.data.ZoneData.ContainsKey("Office"));
                BackgroundWorker none = null;
                // The APSH report loads from the document the form opened, with no zone data
                // given.
                Assert.True(new DaylightAnalysisResults.ctrls.ctrlRptView(CalculationType.APSH).LoadReport(new DaylightAnalysisResults.ReportCode.LoadReportArgs(ref none, null)));
            }
        }
    }
}
