using System.Windows.Forms;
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
    }
}
