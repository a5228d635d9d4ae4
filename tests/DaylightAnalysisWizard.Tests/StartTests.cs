using System;
using System.Threading;
using System.Windows.Forms;
using DaylightAnalysis;
using DaylightAnalysisWizard.WizardControls;
using EDSL.Controls.Wizard;
using Xunit;

namespace DaylightAnalysisWizard.Tests
{
    [Collection("Wizard")]
    public class StartTests
    {
        [Fact]
        public void TheWizardStartsOnItsWelcomePageAndNextLeadsThroughTheModelAndTagPages()
        {
            string dir;
            Wizard.Open(out dir);
            // the last run shut down cleanly, so no clean-up starts beside this test
            Microsoft.Win32.Registry.SetValue(@"HKEY_CURRENT_USER\SOFTWARE\EDSL\DaylightWizard", "CleanShutdown", 1);
            using (var main = new WizardMain())
            {
                main.Show();
                var wizard = Wizard.Get<WizardForm>(main, "wizardForm");
                Assert.Equal(0, wizard.PageIndex);
                wizard.PerformNext();
                Assert.Equal(1, wizard.PageIndex);
                Assert.NotEqual((WizardForm.TWizardsButtons)0, wizard.WizardButtons & WizardForm.TWizardsButtons.Next);
                wizard.PerformNext();
                Assert.Equal(2, wizard.PageIndex);
                main.Close();
            }
        }

        /// <summary>016 closes itself in its Next handler when Next is pressed on the last page (after save and simulate).</summary>
        [Fact]
        public void NextOnTheLastPageAfterSimulatingClosesTheWizard()
        {
            string dir;
            WizardIO io = Wizard.Open(out dir);
            Microsoft.Win32.Registry.SetValue(@"HKEY_CURRENT_USER\SOFTWARE\EDSL\DaylightWizard", "CleanShutdown", 1);
            using (var main = new WizardMain())
            {
                main.Show();
                var wizard = Wizard.Get<WizardForm>(main, "wizardForm");
                var page = Wizard.Get<ctrlSaveSimulate>(main, "ctrlSaveSimulate");
                Wizard.AnswerDialogs(main, delegate
                {
                    for (int i = 0; i < 5; i++)
                    {
                        // no weather year: APSH is switched off for every room on the switches page before leaving it
                        if (i == 4) foreach (ZonePair p in io.ZonePairs) p.Settings.APSHON = false;
                        wizard.PerformNext();
                    }
                    Assert.Equal(wizard.Pages.Count - 1, wizard.PageIndex);
                    Wizard.PumpUntil(() => !Wizard.Get<Thread>(page, "backgroundThread").IsAlive, 60);
                    Wizard.Call(page, "btnSimulate_Click", null, EventArgs.Empty);
                    Wizard.PumpUntil(() => (wizard.WizardButtons & WizardForm.TWizardsButtons.Finish) != 0, 120);
                    Assert.NotEqual((WizardForm.TWizardsButtons)0, wizard.WizardButtons & WizardForm.TWizardsButtons.Next);
                    wizard.PerformNext();
                });
                Assert.True(main.IsDisposed);
            }
            DaylightAnalysisResults.data.DAResultDocument.ForceClose(); // the results document stays open in the process
        }
    }
}
