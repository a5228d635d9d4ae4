/*
 * Drives the wizard's pages and jobs directly, without a wizard form, against models opened by a
 * shared helper. Each test builds a page, calls EnterForward to fill it from the shared WizardIO
 * singleton, and changes controls or private fields through reflection. It then checks isValid and
 * the state written to the models, the user settings file or the registry. Dialogs that a page
 * raises are answered on a host form, and one string is returned per dialog, so a failed
 * validation can be checked by its message. Being in the Wizard collection keeps these tests from
 * running in parallel with others that use the same singletons.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DaylightAnalysis;
using DaylightAnalysisWizard.WizardControls;
using Microsoft.Win32;
using Xunit;

namespace DaylightAnalysisWizard.Tests
{
    [Collection("Wizard")]
    public class JobTests
    {
        [Fact]
        public void ExistingAndProposedModelsOpenedPassTheFirstPageAndOneAloneDoesNot()
        {
            string dir;
            WizardIO io = Wizard.Open(out dir);
            Assert.Equal(T3DType.Existing, io.ExistingT3D.ModelType);
            Assert.Equal(Path.Combine(dir, "proposed.t3d"), io.ProposedT3D.FilePath);
            Assert.True(new ctrlSelectT3Ds().isValid());

            // Clearing the private singleton field through reflection makes the next
            // WizardIO.get() build a fresh instance, so only the existing model is open for the
            // second half.
            typeof(WizardIO).GetField("WizardIOSingleton", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
            WizardIO.get().openT3D(Path.Combine(dir, "existing.t3d"), T3DType.Existing);
            using (var host = new Form())
            {
                bool valid = true;
                // isValid runs inside AnswerDialogs so that a dialog it raises is dismissed
                // instead of blocking the test; valid starts as true, so the assertion would fail
                // if the callback never ran.
                List<string> dialogs = Wizard.AnswerDialogs(host, () => valid = new ctrlSelectT3Ds().isValid());
                Assert.False(valid);
                Assert.Equal(new[] { "Error" }, dialogs);
            }
        }

        [Fact]
        public void ATagDroppedOnAZoneIsSetInBothModelsAndSavedWhenThePageIsLeft()
        {
            string dir;
            WizardIO io = Wizard.Open(out dir);
            var page = new ctrlTags();
            page.EnterForward();
            // zoneNodes is a private dictionary keyed by zone name, reached through reflection so
            // that a tag can be set on a node directly.
            var nodes = Wizard.Get<Dictionary<string, zoneNode>>(page, "zoneNodes");
            Assert.Equal(new[] { "Office", "Store" }, nodes.Keys.OrderBy(k => k));
            nodes["Office"].setTag(new ZoneTag("BR_Block A"));
            // The test name says the tag is saved when the page is left, and isValid stands for
            // leaving it here; the loop below reopens both files from disk to confirm the save.
            Assert.True(page.isValid());

            foreach (string file in new[] { "existing.t3d", "proposed.t3d" })
            {
                T3DDocument doc = T3DDocument.open(Path.Combine(dir, file), T3DType.Existing);
                Assert.Equal("BR_Block A", doc.getZone("Office").BuildingName);
                // Store was never tagged, so its BuildingName must stay null in both models; this
                // shows the tag reached one zone only.
                Assert.Null(doc.getZone("Store").BuildingName);
                doc.close(false);
            }
        }

        [Fact]
        public void TheDefaultSettingsPageStoresValidValuesInTheUserSettingsFileAndRefusesOthers()
        {
            var page = new ctrlDefaultSettings();
            page.EnterForward();
            // grid is a private two-dimensional array of text boxes; going by the assertions,
            // [0,0] feeds the average daylight factor working plane height and [1,1] the daylight
            // distribution display grid size.
            var grid = Wizard.Get<TextBox[,]>(page, "grid");
            grid[0, 0].Text = "0.7";
            grid[1, 1].Text = "0.3";
            Assert.True(page.isValid());
            UserSettings settings = UserSettings.get();
            Assert.Equal(0.7f, settings.AverageDaylightFactor.WorkingPlaneHeight);
            // The file path is rebuilt under the roaming application data folder so the saved file
            // can be read apart from the in-memory singleton.
            string file = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "EDSL", "TAS", "DaylightAnalysisWizard", "UserSettings.xml");
            // The private static loadFromFile is called through reflection to parse the file into
            // a separate instance, which proves the values reached disk and not only memory.
            var loaded = (UserSettings)typeof(UserSettings).GetMethod("loadFromFile", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new object[] { file });
            Assert.Equal(0.7f, loaded.AverageDaylightFactor.WorkingPlaneHeight);
            Assert.Equal(0.3f, loaded.DaylightDistribution.DisplayGridSize);

            // An overshadowing start hour of 19 is refused, so the page fails validation and the
            // 0.8 typed alongside it is not stored; the last assertion checks that the singleton
            // still holds 0.7.
            Wizard.Get<TextBox>(page, "txtPOStartHour").Text = "19";
            grid[0, 0].Text = "0.8";
            using (var host = new Form())
            {
                bool valid = true;
                Wizard.AnswerDialogs(host, () => valid = page.isValid());
                Assert.False(valid);
            }
            Assert.Equal(0.7f, settings.AverageDaylightFactor.WorkingPlaneHeight);
        }

        [Fact]
        public void CalculationsAreSwitchedPerRoomAndApshWithoutWeatherBlocksThePage()
        {
            string dir;
            WizardIO io = Wizard.Open(out dir);
            var page = new ctrlCalculationSettings();
            page.EnterForward();
            Assert.Equal(new[] { "Office", "Store" }, io.ZonePairs.Select(p => p.Name).OrderBy(n => n));
            CalculationSettings office = io.ZonePairs.Single(p => p.Name == "Office").Settings;
            Assert.True(office.DFON && office.DDON && office.EFZON && office.VSCON && office.APSHON);
            Assert.False(office.POON);

            using (var host = new Form())
            {
                bool valid = true;
                Assert.Contains("No Weather Set", Wizard.AnswerDialogs(host, () => valid = page.isValid()));
                Assert.False(valid);
            }

            // tvInputs is the page's zone tree; selecting Office aims the context menu toggles at
            // that room, which Store's unchanged APSHON confirms at the end.
            var tree = Wizard.Get<EDSL.Controls.Tree.TreeViewAdv>(page, "tvInputs");
            // The node's tag is matched by its Name property through reflection, so the lookup
            // does not depend on the tag's concrete type.
            tree.AllNodes.First(n => (string)n.Tag.GetType().GetProperty("Name").GetValue(n.Tag) == "Office").IsSelected = true;
            foreach (string calc in new[] { "annualProbableSunlightHours", "daylightFactor", "permanentOvershadowing" })
            {
                // The private refreshContextMenu runs before each toggle, as it would when the
                // menu opens; the item's private click handler is then called with the menu item
                // as sender, and going by the assertions each call flips one switch.
                Wizard.Call(page, "refreshContextMenu");
                Wizard.Call(page, calc + "_btnOnOff", Wizard.Get<ToolStripMenuItem>(page, calc + "ToolStripMenuItem"), EventArgs.Empty);
            }
            Assert.False(office.APSHON);
            Assert.False(office.DFON);
            Assert.True(office.POON);
            Assert.True(io.ZonePairs.Single(p => p.Name == "Store").Settings.APSHON);
        }

        [Fact]
        public void AnOvershadowingRunWhoseStepFailsFinishesWithAnError()
        {
            string dir;
            WizardIO io = Wizard.Open(out dir);
            // An interval of 240 minutes keeps the overshadowing run to a few time steps, so it
            // can finish within the 20 second wait.
            UserSettings.get().PO_Interval_Minutes = 240;
            var settings = new DaylightCalculationSettings(UserSettings.get().PermanentOvershadowing);
            settings.addZone(io.ExistingT3D.getZone("Office"), CalculationTypes.permanentOvershadowing);
            // The job type is reached by name from the wizard assembly and built with Activator
            // from the existing model and the settings.
            Type type = typeof(WizardIO).Assembly.GetType("DaylightAnalysisWizard.job_objects.jobjectPermOversh");
            // Both passes share one model and one settings object; Assert.Equal(second, IsError)
            // expects success on the first pass and an error on the second.
            foreach (bool second in new[] { false, true })
            {
                // the second run's first step fails: the zone already holds a grid for 06:00
                var job = (jobject)Activator.CreateInstance(type, io.ExistingT3D, settings);
                job.start();
                // SpinUntil returns false after 20 seconds, so a job that hangs fails the test
                // instead of blocking it.
                Assert.True(System.Threading.SpinWait.SpinUntil(() => job.IsFinished, 20000));
                Assert.Equal(second, job.IsError);
            }
        }

        [Fact]
        public void LeftoverModelCopiesAreDeletedAfterAnUncleanShutdownOnly()
        {
            // manager is the private static singleton; setting it to null before each pass makes
            // get() construct a new watcher, which reads the CleanShutdown value afresh.
            FieldInfo manager = typeof(UnexpectedShutdownManager).GetField("manager", BindingFlags.NonPublic | BindingFlags.Static);
            // The value 1 marks a clean previous shutdown and 0 an unclean one; a new .t3dWZD file
            // in the temp folder plays the leftover copy and must survive only in the clean case.
            foreach (int clean in new[] { 1, 0 })
            {
                Registry.SetValue(@"HKEY_CURRENT_USER\SOFTWARE\EDSL\DaylightWizard", "CleanShutdown", clean);
                string leftover = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".t3dWZD");
                File.WriteAllText(leftover, "");
                manager.SetValue(null, null);
                UnexpectedShutdownManager watcher = UnexpectedShutdownManager.get();
                var deleter = Wizard.Get<System.Threading.Thread>(watcher, "deleterThread");
                // The deleter thread is joined only when present, for up to 10 seconds, since it
                // may be null when no cleanup starts.
                if (deleter != null) deleter.Join(10000);
                Assert.Equal(clean == 1, File.Exists(leftover));
                // While a watcher is alive the value reads 0, so a crash before Terminate would
                // count as unclean on the next start; Terminate writes 1 back.
                Assert.Equal(0, Registry.GetValue(@"HKEY_CURRENT_USER\SOFTWARE\EDSL\DaylightWizard", "CleanShutdown", null));
                watcher.Terminate();
                Assert.Equal(1, Registry.GetValue(@"HKEY_CURRENT_USER\SOFTWARE\EDSL\DaylightWizard", "CleanShutdown", null));
                // Terminate has already run, and SuppressFinalize keeps the runtime from later
                // calling the watcher's finalizer.
                GC.SuppressFinalize(watcher);
                File.Delete(leftover);
            }
        }
    }
}
