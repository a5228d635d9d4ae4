/*
 * Checks how per-zone calculation settings are derived and grouped into runs. CalculationSettings
 * built from a zone take their switches from the zone's tags and external flag, and their values
 * from the user defaults. A tag override with a matching room use replaces the default values,
 * until the settings are marked overridden. GenerateDaylightCalcPairs groups pairs and single
 * zones into runs that share equal settings, each with an existing and a proposed side. Tests that
 * change the shared user defaults clear them in finally blocks so that later tests see none.
 */
using System.Collections.Generic;
using System.Linq;
using DaylightAnalysis;
using DaylightAnalysis.Tests;
using Xunit;

namespace DaylightAnalysisWizard.Tests
{
    [Collection("Wizard")]
    public class RuleTests
    {
        /// <summary>Office tagged RU_Atrium and BR_X_DF_OFF, Store external.</summary>
        static T3DDocument TaggedModel()
        {
            // The second zone, Store, is marked external through the native API and saved before
            // the file is opened as a T3DDocument.
            string path = Model.Make();
            var native = new TAS3D.T3DDocument();
            native.Open(path);
            native.Building.GetZone(2).external = true;
            native.Save();
            native.Close();
            T3DDocument doc = T3DDocument.open(path, T3DType.Existing);
            // The tags are set on the opened document only; the room use matches the override
            // added in the first test, and the building name BR_X_DF_OFF goes with DFON being
            // false for Office.
            doc.getZone("Office").RoomUse = "RU_Atrium";
            doc.getZone("Office").BuildingName = "BR_X_DF_OFF";
            return doc;
        }

        [Fact]
        public void ZoneSwitchesAndSettingsFollowTagsOverridesAndTheExternalFlagUntilEdited()
        {
            T3DDocument doc = TaggedModel();
            zoneCalcSettings dd = UserSettings.get().DaylightDistribution;
            // The shared defaults are cleared of overrides first, and the one added here is
            // removed in finally, so that other tests do not inherit it.
            dd.TagOverrides.Clear();
            dd.addTagOverride("RU_Atrium", new DaylightSettings { WorkingPlaneHeight = 0.3f, DisplayGridSize = 0.2f, AreaMarginFromWalls = 0.05f });
            try
            {
                var office = new CalculationSettings(doc.getZone("Office"));
                // For Office the tags leave the daylight factor off and overshadowing stays off,
                // while the RU_Atrium override gives distribution a 0.3 working plane; the
                // daylight factor settings still come from the plain defaults.
                Assert.False(office.DFON);
                Assert.True(office.DDON && office.EFZON && office.VSCON && office.APSHON);
                Assert.False(office.POON);
                Assert.Equal(0.3f, office.DaylightDistributionSettings.WorkingPlaneHeight);
                Assert.Equal(UserSettings.get().AverageDaylightFactor.WorkingPlaneHeight, office.DaylightFactorSettings.WorkingPlaneHeight);

                var store = new CalculationSettings(doc.getZone("Store"));
                // Store is external, so every calculation except overshadowing is off, and without
                // a room use it gets the distribution defaults unchanged.
                Assert.False(store.DFON || store.DDON || store.EFZON || store.VSCON || store.APSHON);
                Assert.True(store.POON);
                Assert.Equal(dd.WorkingPlaneHeight, store.DaylightDistributionSettings.WorkingPlaneHeight);

                // After the edits, settingsOverridden keeps autoDaylightSettings from reapplying
                // tags and overrides, so the 1.1 height and the DFON switch survive the call.
                office.DaylightDistributionSettings.WorkingPlaneHeight = 1.1f;
                office.DFON = true;
                office.settingsOverridden = true;
                office.autoDaylightSettings(doc.getZone("Office"), false);
                Assert.Equal(1.1f, office.DaylightDistributionSettings.WorkingPlaneHeight);
                Assert.True(office.DFON);
            }
            finally
            {
                dd.removeTagOverride("RU_Atrium");
            }
        }

        [Fact]
        public void TagOverridesAreAddedAndRemovedOnFreshSettings()
        {
            // A settings object fresh from setToDefaults accepts an override keyed by room use,
            // and removing a key from a new, empty object leaves it empty without failing.
            var apsh = new zoneCalcSettings();
            apsh.setToDefaults(CalculationTypes.AnnualProbableSunlightHours);
            apsh.addTagOverride("RU_Atrium", new DaylightSettings { WorkingPlaneHeight = 0.3f });
            Assert.Equal(0.3f, apsh.TagOverrides["RU_Atrium"].WorkingPlaneHeight);

            var vsc = new zoneCalcSettings();
            vsc.removeTagOverride("RU_Atrium");
            Assert.Empty(vsc.TagOverrides);
        }

        [Fact]
        public void AnOverrideAddedToOneZonesSettingsDoesNotReachTheDefaultsOrOtherZones()
        {
            T3DDocument doc = TaggedModel();
            zoneCalcSettings dd = UserSettings.get().DaylightDistribution;
            dd.TagOverrides.Clear();
            try
            {
                var office = new CalculationSettings(doc.getZone("Office"));
                ((zoneCalcSettings)office.DaylightDistributionSettings).addTagOverride("RU_Atrium", new DaylightSettings { WorkingPlaneHeight = 0.3f });

                Assert.Empty(dd.TagOverrides);
                Assert.Equal(dd.WorkingPlaneHeight, new CalculationSettings(doc.getZone("Office")).DaylightDistributionSettings.WorkingPlaneHeight);
            }
            finally
            {
                dd.TagOverrides.Clear();
            }
        }

        [Fact]
        public void CalculationsOfEqualSettingsShareOneRunAndEachZoneGoesToItsModelsSide()
        {
            // Two copies of the same model serve as existing and proposed; Office is a pair, and
            // Store is a single on the proposed side.
            T3DDocument existing = T3DDocument.open(Model.Make(), T3DType.Existing);
            T3DDocument proposed = T3DDocument.open(Model.Make(), T3DType.Proposed);
            var office = new ZonePair(existing.getZone("Office"), proposed.getZone("Office"));
            var store = new ZoneSingle(proposed.getZone("Store"), T3DType.Proposed);
            // With EFZ off for Office, and distribution and EFZ off for Store, two runs remain:
            // the sun-and-sky daylight factor run, with Office on both sides and Store on the
            // proposed side only, and a distribution run for Office alone.
            office.Settings.EFZON = false;
            store.Settings.DDON = false;
            store.Settings.EFZON = false;

            List<DaylightCalcPair> runs = DaylightCalcPair.GenerateDaylightCalcPairs(new List<IZoneTreeViewRepresentation> { office, store });

            Assert.Equal(2, runs.Count);
            DaylightCalcPair df = runs.Single(r => r.Existing.SunAndSky == TAS3D.DaylightSunSky.t3dSunAndSky);
            Assert.Equal(new[] { "Office" }, df.Existing.Zones.Values.Select(z => z.Name));
            Assert.Equal(new[] { "Office", "Store" }, df.Proposed.Zones.Values.Select(z => z.Name).OrderBy(n => n));
            // CalcTypes is keyed by zone GUID, and Store's entry in the daylight factor run lists
            // only DaylightFactor.
            Assert.Equal(CalculationTypes.DaylightFactor, Assert.Single(df.Proposed.CalcTypes[proposed.getZone("Store").GUID]));
            DaylightCalcPair dd = runs.Single(r => r != df);
            // The distribution run carries the area margin of its settings, 0.1 here.
            Assert.Equal(0.1f, dd.Existing.AreaMarginFromWalls);
            Assert.Equal(CalculationTypes.DaylightDistribution, Assert.Single(dd.Existing.CalcTypes[existing.getZone("Office").GUID]));
            Assert.DoesNotContain(dd.Proposed.Zones.Values, z => z.Name == "Store");
        }
    }
}
