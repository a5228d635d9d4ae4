/*
 * Checks single rules of the TM59 wizard, mostly by loading the flat into the static MainTBD with
 * setTBD and calling ZoneData, HelperTBD, HelperGALDAVIA or the reports panel directly. Page rules
 * are checked by driving the plug-in through RunPlugin. setTBD replaces the zones and profiles the
 * wizard shares, so each test loads its own model before reading them. HelperTBD works on the file
 * at its path, so a test saves any changes it made in code before building one.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using TM59Wizard.Data;
using Xunit;
using static TM59Wizard.Tests.Harness;

namespace TM59Wizard.Tests
{
    /// <summary>The rules the jobs rest on: which zones and profiles are read, how the runs are built, what stops a page.</summary>
    public class RuleTests
    {
        private readonly string dir = NewFolder();
        private string TbdPath => Path.Combine(dir, "flat.tbd");

        [Fact]
        public void ZoneData_LeavesOutExternalZonesAndZonesWithoutOutput_AndAModelWithoutZonesIsRefused()
        {
            var doc = MakeTbd(TbdPath);
            // Added to the open document without saving; AllZonesOutput turning false below shows
            // that setTBD still sees it.
            AddZone(doc.Building, "Store", 5, 10).output = 0;
            MainTBD.setTBD(doc, TbdPath);
            // Outside is external and Store has output switched off, so only the two rooms remain.
            Assert.Equal(new[] { "Bedroom 1", "Living 2" }, MainTBD.ZoneDataDict.Values.Select(z => z.ZoneName));
            Assert.False(MainTBD.AllZonesOutput);
            Assert.Equal(Path.Combine(dir, "TM59Runs", "flat.T59"), MainTBD.ReoGridSavePath);

            var empty = new TBD.TBDDocument();
            empty.create(Path.Combine(dir, "empty.tbd"));
            MainTBD.setTBD(empty, Path.Combine(dir, "empty.tbd"));
            // With no zones, reading ZoneDataDict throws instead of giving an empty dictionary,
            // and that is how such a model is refused.
            Assert.Throws<NullReferenceException>(() => MainTBD.ZoneDataDict);
        }

        [Fact]
        public void Profiles_ModelSchedulesComeInHour1To24AsMagnitudes_AfterTheTM59Defaults()
        {
            var doc = MakeTbd(TbdPath);
            TBD.schedule sch = doc.Building.GetSchedule(0);
            sch[1] = -0.5f;
            sch[24] = 0.25f;
            MainTBD.setTBD(doc, TbdPath);
            Profiles evenings = MainTBD.ProfilesDict["Evenings"];
            Assert.Equal(ProfileType.Schedule, evenings.profileTypeField);
            // Index h is hour h+1. Hour 1's -0.5 comes in as 0.5, hour 2 was never set and reads
            // 0, hour 18 falls in MakeTbd's 18 to 23 loop and reads 1, and hour 24's 0.25 lands at
            // index 23.
            Assert.Equal(new[] { 0.5f, 0f, 1f, 0.25f }, new[] { 0, 1, 17, 23 }.Select(h => evenings.ObtainProfile[h]));
            Assert.Equal(20, MainTBD.ProfilesDict.Count);
            Assert.Equal("Default Lighting Sch", MainTBD.ProfilesDict.Keys.Last());
        }

        [Fact]
        public void TM59ICs_ReplaceTheZonesConditions_WithGainsSpreadOverTheFloorArea()
        {
            var doc = MakeTbd(TbdPath);
            // An existing condition on Bedroom 1, saved so that HelperTBD sees it and
            // UnassignExistingICs has something to remove.
            TBD.InternalCondition old = doc.Building.AddIC(null);
            doc.Building.GetZoneByName("Bedroom 1").AssignIC(old, true);
            doc.save();
            MainTBD.setTBD(doc, TbdPath);
            foreach (ZoneData z in MainTBD.ZoneDataDict.Values) SetUp(z);
            // 24 over the bedroom's floor area of 12 adds 2 to the gains profile checked below.
            MainTBD.ZoneDataDict.Values.First(z => z.ZoneName == "Bedroom 1").PipeWorkHeatLoss = 24;

            // The run unassigns the old conditions, creates the TM59 ones from the ZoneData set up
            // above, and writes them to the file only at Save.
            var run = new HelperTBD(TbdPath, new Control());
            run.UnassignExistingICs();
            run.CreateTM59ICs();
            run.Save();

            var saved = new TBD.TBDDocument();
            saved.open(TbdPath);
            TBD.zone bedroom = saved.Building.GetZoneByName("Bedroom 1");
            Assert.Equal("TM59 - Bedroom 1", bedroom.GetIC(0).name);
            // Only one condition remains, so the old one was unassigned and not kept alongside.
            Assert.Null(bedroom.GetIC(1));
            TBD.InternalGain gain = bedroom.GetIC(0).GetInternalGain();
            // 75 over the floor area of 12 is 6.25.
            Assert.Equal(75f / 12, gain.GetProfile(10).factor, 4);
            Assert.Equal(2f, gain.GetProfile(10)[9]);                        // double bedroom occupancy, 08-09
            Assert.Equal(80f / 12 + 2, gain.GetProfile(12)[9], 4);           // bedroom gains / area + pipework / area
            Assert.Equal(0.15f, gain.GetProfile(7).value);
            // TBD profiles count from 1 (index 9 is 08-09 above), so [1] is the first hour; it
            // holds -50, the No Heating value that also appears in the overlap message below.
            Assert.Equal(-50f, bedroom.GetIC(0).GetThermostat().GetProfile(2)[1]);
            Assert.Null(saved.Building.GetZoneByName("Outside").GetIC(0));
        }

        [Fact]
        public void RemoveBlinds_DropsTheBlindAndItsGapOnTheSideItIs_AndLeavesGhostsAndOpaqueAlone()
        {
            var doc = MakeTbd(TbdPath);
            // A second glazing with its blind on the other side: layers 1 to 4 are inner pane,
            // outer pane, gap and shutter, with the shutter flagged as the blind.
            TBD.Construction outside = doc.Building.AddConstruction(null);
            outside.name = "Shuttered";
            outside.type = TBD.ConstructionTypes.tcdTransparentConstruction;
            foreach (string n in new[] { "Inner pane", "Outer pane", "Gap", "Shutter" }) outside.AddMaterial().name = n;
            outside.get_materials(4).isBlind = true;
            TBD.buildingElement shuttered = doc.Building.AddBuildingElement();
            shuttered.AssignConstruction(outside);
            TBD.buildingElement ghost = doc.Building.AddBuildingElement();
            ghost.ghost = true;
            ghost.AssignConstruction(outside);
            // An opaque wall with a layer flagged as a blind, to check that an opaque construction
            // keeps its name.
            TBD.Construction wall = doc.Building.AddConstruction(null);
            wall.name = "Wall";
            wall.AddMaterial().isBlind = true;
            TBD.buildingElement wallElement = doc.Building.AddBuildingElement();
            wallElement.AssignConstruction(wall);
            doc.save();

            var run = new HelperTBD(TbdPath, new Control());
            run.RemoveBlinds();
            run.Save();

            var saved = new TBD.TBDDocument();
            saved.open(TbdPath);
            TBD.Construction window = saved.Building.GetBuildingElement(0).GetConstruction();
            // In the flat's window the blind is layer 1, so the blind and the gap after it go,
            // leaving only the pane.
            Assert.Equal(new[] { "Pane" }, Layers(window));
            TBD.Construction shutterless = saved.Building.GetBuildingElement(1).GetConstruction();
            Assert.Equal("Shuttered (blinds removed)", shutterless.name);
            // Here the blind is the last layer, so the gap before it goes too, keeping both panes.
            Assert.Equal(new[] { "Inner pane", "Outer pane" }, Layers(shutterless));
            // The ghost still holds the unchanged Shuttered construction, so the stripped one is a
            // renamed copy given to element 1, and the shared construction is left as it was.
            Assert.Equal("Shuttered", saved.Building.GetBuildingElement(2).GetConstruction().name);
            Assert.Equal("Wall", saved.Building.GetBuildingElement(3).GetConstruction().name);
        }

        [Fact]
        public void Weather_OnlyYearsNearTheModelAreOffered_AndAFarYearIsRefused()
        {
            var doc = MakeTbd(TbdPath);
            // Latitude 10 is far from every year in the database, all of which sit near 51.5.
            doc.Building.GetWeatherYear().latitude = 10;
            doc.save();
            MainTBD.setTBD(doc, TbdPath);
            var weather = new HelperGALDAVIA(MakeGaldavia(dir));
            // With no year nearby, listing the years throws a message that names the model's
            // latitude.
            Assert.StartsWith("No weather found near latitude 10,", Assert.Throws<Exception>(() => weather.WeatherFileNames).Message);

            var farYear = new GALDAVIA.WeatherYear { name = "Far", latitude = Lat + 0.2f, longitude = Lng };
            // This opens the saved model, whose latitude is 10. Close, 0.1 degree off, is taken;
            // Far, though near the flat's usual site, is more than 40 degrees off.
            var run = new HelperTBD(Path.Combine(dir, "flat.tbd"), new Control());
            run.changeWeatherData(new GALDAVIA.WeatherYear { name = "Close", latitude = 10.1f, longitude = Lng });
            Assert.Equal("Close", run.WeatherName);
            var other = new HelperTBD(Path.Combine(dir, "flat.tbd"), new Control());
            Assert.Equal("Selected Weather Diff Lat Long", Assert.Throws<Exception>(() => other.changeWeatherData(farYear)).Message);
        }

        [Fact]
        public void ZoneProfiles_MustFitTheirSlot_AndOverlappingThermostatsNameTheFirstHour()
        {
            var doc = MakeTbd(TbdPath);
            MainTBD.setTBD(doc, TbdPath);
            ZoneData zone = MainTBD.ZoneDataDict.Values.First();
            // A profile used for heating elsewhere is refused for lighting, with a message naming
            // both.
            Assert.Equal("Profile No Heating is the wrong type for Lighting",
                Assert.Throws<Exception>(() => zone.setProfile("No Heating", ProfileSelect.Lighting)).Message);

            // Swapping the two puts No Cooling's setpoint in the heating slot and No Heating's in
            // the cooling slot, so heating sits above cooling.
            zone.setProfile("No Cooling", ProfileSelect.Heating);
            zone.setProfile("No Heating", ProfileSelect.Cooling);
            string error;
            Assert.False(zone.checkForOverlappingThermostatProfiles(out error));
            // Hour 1 is the first clash: heating at 150 is above cooling at -50, so the check
            // returns false with this text.
            Assert.Equal("Hour 1, zone Bedroom 1: heating 150 above cooling -50", error);
        }

        [Fact]
        public void Pages_StayWhenTheirInputIsWrong()
        {
            var doc = MakeTbd(TbdPath);
            // An empty weather path makes the options page refuse to go on.
            SetWeatherDatabase("");
            int pageAfterWind = -1, pageAfterOptions = -1;
            var msgs = RunPlugin(doc, TbdPath, host =>
            {
                var wzd = Wizard(host);
                wzd.PerformNext();
                var zones = Grid(host).Worksheets[0];
                // The speed entered as the text 0.05 is below the 0.1 m/s minimum, so the gains
                // page stays.
                zones[ZoneRow(zones, "Living 2"), 15] = "0.05";
                wzd.PerformNext();
                pageAfterWind = wzd.PageIndex;
                // Exactly 0.1 passes, because the rule is at least 0.1.
                zones[ZoneRow(zones, "Living 2"), 15] = 0.1;
                wzd.PerformNext();
                // The first Next reaches options; this one is refused because no valid weather
                // database is set.
                wzd.PerformNext();
                pageAfterOptions = wzd.PageIndex;
            });
            Assert.Equal(1, pageAfterWind);
            Assert.Equal(2, pageAfterOptions);
            Assert.Equal(new[] { "Wind speed for zone Living 2 (row 2) must be at least 0.1 m/s.", "Select A Valid GALDAVIA File" }, msgs);
        }

        [Fact]
        public void WindSpeed_InIPUnits_IsShownInMphAndStoredBackInMetresPerSecond()
        {
            var doc = MakeTbd(TbdPath);
            object shown = null;
            int page = -1;
            ZoneData living = null;
            // System 1 under this key switches the wizard to IP units; the key is deleted in
            // finally so that later tests do not see it.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\CYDAFEN\TasManager\Units").SetValue("System", 1);
            try
            {
                RunPlugin(doc, TbdPath, host =>
                {
                    living = MainTBD.ZoneDataDict.Values.Single(z => z.ZoneName == "Living 2");
                    // Set before the gains page is filled, so the grid shows this value converted.
                    living.WindSpeed = 0.5;
                    var wzd = Wizard(host);
                    wzd.PerformNext();
                    var zones = Grid(host).Worksheets[0];
                    shown = zones[ZoneRow(zones, "Living 2"), 15];
                    wzd.PerformNext();
                    page = wzd.PageIndex;
                });
            }
            finally
            {
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKey(@"Software\CYDAFEN\TasManager\Units");
            }
            // 0.5 m/s is about 1.118 mph, which is 1.12 to two places.
            Assert.Equal(1.12, Convert.ToDouble(shown), 2);
            Assert.Equal(2, page);
            // Leaving the page stores the speed in m/s again, 0.5 to six places.
            Assert.Equal(0.5, living.WindSpeed, 6);
        }

        [Fact]
        public void Report_TellsRoomUsesAndVentilationApart_AndFlagsCustomWindSpeeds()
        {
            var doc = MakeTbd(TbdPath);
            MainTBD.setTBD(doc, TbdPath);
            DataStorage.optionsArgs = new Panels.pnlOptionsArgs { buildingCatIndex = 0, buildingCat = "Cat I" };
            ZoneData[] zones = MainTBD.ZoneDataDict.Values.ToArray();
            zones[0].setRoomType("Other");
            zones[1].ReportCriteria = ReportCriteria.MechVent;
            zones[1].WindSpeed = 0.3;

            var panel = new Panels.pnlReports();
            // createArgs is private, so it is called by reflection and its result is read from the
            // _args field.
            Call(panel, "createArgs");
            var args = Field<CYDAFEN.ReportGenerator.pnlDomOverheatArgClass>(panel, "_args");
            // Bedroom 1, now Other, gives use 2 with natural ventilation 0; Living 2, with
            // MechVent, gives system 1 and its LR Kitchen use 1.
            Assert.Equal(new[] { "2 Other 0", "1 LR Kitchen 1" }, args.model.Values.Select(i => i.roomUseInt + " " + i.roomUse + " " + i.systemTypeInt));
            Assert.True(args.customWindSpeeds);
            Assert.Equal("Cat I", args.selectedCat);
        }

        [Fact]
        public void Program_ASecondRunStartsWithNoSimulationsLeftFromTheFirst()
        {
            var doc = MakeTbd(TbdPath);
            DataStorage.alreadyRun = true;
            DataStorage.simulationNumber = 3;
            DataStorage.simulationsComplete = 3;
            DataStorage.anySimError = true;
            // Starting the plug-in and closing it straight away is enough to reset the counters.
            RunPlugin(doc, TbdPath, host => { });
            Assert.Equal(0, DataStorage.simulationNumber);
            Assert.Equal(0, DataStorage.simulationsComplete);
            Assert.False(DataStorage.anySimError);
        }

        /// <summary>
        /// Gives every zone the same room type and profiles, so that CreateTM59ICs can build a
        /// condition for each zone.
        /// </summary>
        private static void SetUp(ZoneData z)
        {
            z.setRoomType("Double Bedroom", "Double Bedroom Occ", "Bedroom Gains");
            z.setProfile("Default Lighting Sch", ProfileSelect.Lighting);
            z.setProfile("Evenings", ProfileSelect.Ventilation);
            z.setProfile("No Heating", ProfileSelect.Heating);
            z.setProfile("No Cooling", ProfileSelect.Cooling);
        }

        private static string[] Layers(TBD.Construction c)
        {
            // get_materials counts from 1; reading stops at the first null, and at most 10 layers
            // are read.
            return Enumerable.Range(1, 10).Select(i => c.get_materials(i)).TakeWhile(m => m != null).Select(m => m.name).ToArray();
        }
    }
}
