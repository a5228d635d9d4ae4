/*
 * Runs the full simulation for a room that exists only in the proposed model, with APSH on, and
 * checks that the results document records the weather year used. The proposed model's first zone
 * is renamed, so Office and Extension each exist in one model. A weather year with constant
 * radiation is created and assigned. Every other APSH and EFZ switch is turned off before the save
 * and simulate page runs on a shown form. The results document is a process-wide static, so it is
 * force-closed before and after.
 */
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
    public class ProposedOnlyApshTests
    {
        /// <summary>The proposed model names its office "Extension", and APSH is on for that room alone.</summary>
        [Fact]
        public void ApshOfARoomOfTheProposedModelOnlyGoesIntoTheResultsFile()
        {
            string dir;
            // as in a program of its own: a new results document
            DaylightAnalysisResults.data.DAResultDocument.ForceClose();
            WizardIO io = Wizard.Open(out dir);
            string proposed = Path.Combine(dir, "proposed.t3d");
            var t3d = new TAS3D.T3DDocument();
            t3d.Open(proposed);
            t3d.Building.GetZone(1).name = "Extension";
            t3d.Save();
            t3d.Close();
            io.openT3D(proposed, T3DType.Proposed);
            var doc = new GALDAVIA.Document();
            doc.create(Path.Combine(dir, "weather.galdavia"));
            var sunny = doc.weatherRoot.AddWeatherYear();
            sunny.name = "Sunny";
            for (int d = 1; d <= 365; d++)
                for (int h = 1; h <= 24; h++) { sunny.weatherDays(d)[h] = 800; sunny.weatherDays(d).set_diffuseRadiation(h, 100); }
            io.WeatherYear = new WeatherYear(sunny);

            new ctrlCalculationSettings().EnterForward();
            foreach (ZonePair p in io.ZonePairs) p.Settings.APSHON = false;
            io.ZoneSingles.Single(z => z.Name == "Office").Settings.APSHON = false;
            foreach (ZoneSingle z in io.ZoneSingles) z.Settings.EFZON = false;   // EFZ needs a room in both models
            // After the switches above, Extension is the only room still asking for APSH.
            Assert.True(io.ZoneSingles.Single(z => z.Name == "Extension").Settings.APSHON);

            using (var form = new Form())
            {
                var page = new ctrlSaveSimulate();
                bool finishOffered = false;
                // finishOffered latches true once any button change request includes Finish; the
                // second pump below waits for it as the sign that the run is over.
                page.ButtonChangeRequestEvent += (s, e) => finishOffered |= (e.Buttons & EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Finish) != 0;
                form.Controls.Add(page);
                form.Show();
                Wizard.AnswerDialogs(form, delegate
                {
                    page.EnterForward();
                    // Entering the page starts a background thread, and simulate is clicked only
                    // after that thread ends; each wait pumps messages with a limit, 60 and then
                    // 120.
                    Wizard.PumpUntil(() => !Wizard.Get<Thread>(page, "backgroundThread").IsAlive, 60);
                    Wizard.Call(page, "btnSimulate_Click", null, EventArgs.Empty);
                    Wizard.PumpUntil(() => finishOffered, 120);
                });
                // The private results extraction job must end without error before the results
                // document is read.
                Assert.False(Wizard.Get<jobject>(page, "resultsExtractionJob").IsError);
            }
            Assert.Equal("Sunny", ((resAPSHSet)DAResultDocument.data.getResultSet(CalculationType.APSH)).Weather.Name);
            DAResultDocument.ForceClose(); // the results document stays open in the process
        }
    }
}
