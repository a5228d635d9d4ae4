/*
 * Checks that a room found only in the proposed model still makes the calculation page demand a
 * weather year when APSH is on for it. The proposed file is edited through the native model API
 * and reopened, so Store and Plant each exist in one model only. Every pair's APSH is then
 * switched off, leaving Plant's as the only switch that asks for weather.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DaylightAnalysis;
using DaylightAnalysisWizard.WizardControls;
using Xunit;

namespace DaylightAnalysisWizard.Tests
{
    [Collection("Wizard")]
    public class OneModelRoomApshTests
    {
        /// <summary>The proposed model names its store "Plant", so Store and Plant are each in one model only.</summary>
        [Fact]
        public void ApshOnForARoomOfOneModelOnlyWithoutWeatherBlocksThePage()
        {
            string dir;
            WizardIO io = Wizard.Open(out dir);
            string proposed = Path.Combine(dir, "proposed.t3d");
            var t3d = new TAS3D.T3DDocument();
            t3d.Open(proposed);
            // GetZone(2) is the zone that the summary calls the store; renaming it breaks its
            // pairing with the existing model.
            t3d.Building.GetZone(2).name = "Plant";
            t3d.Save();
            t3d.Close();
            io.openT3D(proposed, T3DType.Proposed);

            var page = new ctrlCalculationSettings();
            page.EnterForward();
            foreach (ZonePair p in io.ZonePairs) p.Settings.APSHON = false;
            Assert.True(io.ZoneSingles.Single(z => z.Name == "Plant").Settings.APSHON);
            using (var host = new Form())
            {
                bool valid = true;
                Assert.Contains("No Weather Set", Wizard.AnswerDialogs(host, () => valid = page.isValid()));
                Assert.False(valid);
            }
        }
    }
}
