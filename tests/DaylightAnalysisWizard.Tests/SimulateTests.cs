using System;
using System.IO;
using System.Linq;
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
        public void SimulatingWritesTheCsvOfEachCalculationAndTheResultsFile()
        {
            string dir;
            WizardIO io = Wizard.Open(out dir);
            UserSettings.get().PO_Interval_Minutes = 240;
            var calc = new ctrlCalculationSettings();
            calc.EnterForward();
            // as the page asks: no weather year, so APSH is switched off for every room
            var tree = Wizard.Get<EDSL.Controls.Tree.TreeViewAdv>(calc, "tvInputs");
            foreach (var node in tree.AllNodes) node.IsSelected = true;
            Wizard.Call(calc, "refreshContextMenu");
            Wizard.Call(calc, "annualProbableSunlightHours_btnOnOff", Wizard.Get<ToolStripMenuItem>(calc, "annualProbableSunlightHoursToolStripMenuItem"), EventArgs.Empty);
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
            Assert.Equal(dir, Path.GetDirectoryName(paths.PathDF));
            string[] df = File.ReadAllLines(paths.PathDF);
            Assert.Equal("Building Ref,Floor Ref,Room Ref,Room Use,Room Area (m2),Existing Daylight Factor,Proposed Daylight Factor", df[0]);
            Assert.StartsWith(",Ground,Office,,20,", df[1]);
            Assert.True(File.ReadAllLines(paths.PathDD).Length > 1);
            Assert.True(File.ReadAllLines(paths.PathEFZ).Length > 1);
            Assert.True(File.ReadAllLines(paths.PathVSC).Length > 1);
            Assert.True(File.ReadAllLines(paths.PathPO).Length > 1);
            Assert.False(File.Exists(paths.PathAPSH));

            DAResultDocument.ForceClose();
            DAResultDocument.data.Load(paths.PathResultsFile);
            Assert.NotNull(DAResultDocument.data.getResultSet(CalculationType.DaylightFactor));
            Assert.NotNull(DAResultDocument.data.getResultSet(CalculationType.VSC));
            Assert.True(DAResultDocument.data.ZoneData.ContainsKey("Office"));
        }
    }
}
