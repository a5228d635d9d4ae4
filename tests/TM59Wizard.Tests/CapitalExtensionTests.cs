/*
 * Drives the plug-in from start through simulation on a flat saved as FLAT.TBD, with one weather
 * year chosen. It then checks the run folder by exact file names: the base copy, plus a .tbd and
 * .tsd pair for the year and for its no-blinds variant, each with the FLAT stem and lower-case
 * extensions.
 */
using System.IO;
using System.Linq;
using Xunit;
using static TM59Wizard.Tests.Harness;

namespace TM59Wizard.Tests
{
    /// <summary>A building file whose extension is in capitals, as the host may name it.</summary>
    public class CapitalExtensionTests
    {
        [Fact]
        public void CreateAndSimulate_OnAFileNamedInCapitals_KeepsTheBaseEachRunAndTheirResultsApart()
        {
            string dir = NewFolder();
            string tbdPath = Path.Combine(dir, "FLAT.TBD");
            var doc = MakeTbd(tbdPath);
            SetWeatherDatabase(MakeGaldavia(dir));
            RunPlugin(doc, tbdPath, host =>
            {
                ThroughGains(host);
                ThroughOptions(host, "Near DSY");
                CreateAndSimulate(host);
            });

            // Ordinal sorting keeps the expected order the same under any culture.
            Assert.Equal(new[] { "FLAT_Near DSY.tbd", "FLAT_Near DSY.tsd", "FLAT_Near DSY_noBlinds.tbd", "FLAT_Near DSY_noBlinds.tsd", "FLAT_base.tbd" },
                Directory.GetFiles(Path.Combine(dir, "TM59Runs", "Run 1"), "FLAT_*").Select(Path.GetFileName).OrderBy(n => n, System.StringComparer.Ordinal));
        }
    }
}
