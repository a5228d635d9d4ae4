using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using NPOData;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace LEEDSpreadsheetTool.Tests
{
    /// <summary>
    /// The documents a 90.1 studio project links (made with the stand-ins' own API), the project (.npo) itself,
    /// and the wizard driven as a user drives it, any message box closed and its text kept.
    /// </summary>
    internal static class Inputs
    {
        internal const string ZoneGuid = "{Z0000000-0000-0000-0000-000000000001}";
        internal const string Zone2Guid = "{Z0000000-0000-0000-0000-000000000002}";

        internal static string NewDir()
        {
            return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "leed-" + Guid.NewGuid().ToString("N"))).FullName;
        }

        /// <summary>The shipped 2009 template, as the program's output folder holds it.</summary>
        internal static string Template()
        {
            return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Templates", "LEED v2009 template.xlsx");
        }

        private static TBD.Construction Construction(TBD.Building b, string name, float width, float conductivity)
        {
            var c = b.AddConstruction(null);
            c.name = name;
            var m = c.AddMaterial();
            m.name = name + " layer"; m.type = 2; m.width = width; m.conductivity = conductivity;
            return c;
        }

        private static TBD.buildingElement Element(TBD.Building b, string name, TBD.BuildingElementType type, TBD.Construction c)
        {
            var be = b.AddBuildingElement();
            be.name = name; be.BEType = (int)type;
            be.AssignConstruction(c);
            return be;
        }

        private static void Surface(TBD.zone z, TBD.buildingElement be, float inclination, float orientation, float area,
            TBD.SurfaceType type = TBD.SurfaceType.tbdExposed)
        {
            var s = z.AddSurface();
            s.buildingElement = be; s.type = type;
            s.inclination = inclination; s.orientation = orientation; s.area = area;
        }

        /// <summary>A TBD: weather "Test year"; elements roof (0), south wall, window (glazing, 10 m2) and slab;
        /// zone "Office" of 100 m2 with the wall (30 m2, its first surface), the slab (internal), the window and the roof (100 m2); a second zone "Store"
        /// of 50 m2 when asked; one internal condition "Office IC" on every day, heating 21, cooling 24.</summary>
        internal static string MakeTbd(string file, bool twoZones = false)
        {
            var doc = new TBD.TBDDocument();
            doc.create(file);
            var b = doc.Building;
            b.AddWeatherYear().name = "Test year";
            Element(b, "Roof", TBD.BuildingElementType.ROOFELEMENT, Construction(b, "Roof con", 0.2f, 0.04f));
            var wall = Element(b, "Ext wall", TBD.BuildingElementType.EXTERNALWALL, Construction(b, "Wall con", 0.1f, 0.05f));
            var glass = Construction(b, "Glass con", 0.01f, 1f);
            glass.type = TBD.ConstructionTypes.tcdTransparentConstruction;
            var win = Element(b, "Window-pane", TBD.BuildingElementType.GLAZING, glass);
            var slab = Element(b, "Slab", TBD.BuildingElementType.SLABONGRADE, Construction(b, "Slab con", 0.15f, 1.5f));
            var ic = b.AddIC(null);
            ic.name = "Office IC";
            ic.SetDayType(b.GetCalendar().get_dayTypes(1), true);
            var heat = ic.GetThermostat().GetProfile(1);
            heat.type = TBD.ProfileTypes.Constant; heat.value = 21;
            var cool = ic.GetThermostat().GetProfile(2);
            cool.type = TBD.ProfileTypes.Constant; cool.value = 24;
            var z = b.AddZone();
            z.name = "Office"; z.GUID = ZoneGuid; z.floorArea = 100;
            Surface(z, wall, 90, 180, 30);
            Surface(z, slab, 180, 0, 100, TBD.SurfaceType.stLink);
            Surface(z, win, 90, 180, 10);
            Surface(z, b.GetBuildingElement(0), 0, 0, 100);
            z.AssignIC(ic, true);
            if (twoZones)
            {
                var z2 = b.AddZone();
                z2.name = "Store"; z2.GUID = Zone2Guid; z2.floorArea = 50;
                z2.AssignIC(ic, true);
            }
            doc.save(); doc.close();
            return file;
        }

        private static float[] Hours(Func<int, float> value)
        {
            return Enumerable.Range(0, 8760).Select(value).ToArray();
        }

        /// <summary>A TSD: per zone lighting 1000 W and office equipment 500 W from 8 to 18 h (3650 full-load hours),
        /// hall equipment none, fans on the same 10 hours a day.</summary>
        internal static string MakeTsd(string file, bool twoZones = false)
        {
            var doc = new TSD.TSDDocument();
            doc.create(file);
            var bd = doc.SimulationData.GetBuildingData();
            foreach (var z in twoZones ? new[] { ZoneGuid, Zone2Guid } : new[] { ZoneGuid })
            {
                var zd = bd.AddZoneData(z == ZoneGuid ? "Office" : "Store", z, z == ZoneGuid ? 100 : 50);
                Func<int, bool> on = h => h % 24 >= 8 && h % 24 < 18;
                zd.SetHourlyZoneResult((int)TSD.ZONERESULT_INDICIES.ZRI_LIGHTGAINS, Hours(h => on(h) ? 1000 : 0));
                zd.SetHourlyZoneResult((int)TSD.ZONERESULT_INDICIES.ZRI_GIBGainsOfficeEquip, Hours(h => on(h) ? 500 : 0));
                zd.SetHourlyZoneResult((int)TSD.ZONERESULT_INDICIES.ZRI_FanEnergy, Hours(h => on(h) ? 50 : 0));
            }
            doc.save(); doc.close();
            return file;
        }

        /// <summary>Annual consumptions in the energy centre: lighting, heating (kWh), fans, each spread evenly.</summary>
        private static void Consumption(TPD.EnergyCentre ec, float lighting, float heating, float fans)
        {
            ec.AddResultCategory(TPD.tpdResultCategory.tpdResultCategoryLighting, "Lighting").SetResultsData(1, Hours(h => lighting / 8760));
            ec.AddResultCategory(TPD.tpdResultCategory.tpdResultCategoryHeating, "Heating").SetResultsData(1, Hours(h => heating / 8760));
            ec.AddResultCategory(TPD.tpdResultCategory.tpdResultCategoryFans, "Fans").SetResultsData(1, Hours(h => fans / 8760));
        }

        /// <summary>The proposed TPD: a hot water group serving the office (peak 8, average 2), consumptions.</summary>
        internal static string MakeProposedTpd(string file)
        {
            var doc = new TPD.TPDDocClass();
            doc.Create(file);
            var pr = doc.EnergyCentre.AddPlantRoom("Plant");
            var dhw = pr.AddComponent(new TPD.DHWGroup { Name = "DHW" });
            dhw.SetResultsData(4, Hours(h => h % 4 == 0 ? 8 : 0));
            dhw.AddComponent(new TPD.DHWDemand { Name = "Office DHW" }).AddZoneLoad("Office", ZoneGuid);
            Consumption(doc.EnergyCentre, 8760, 17584, 1000);
            doc.Save();
            return file;
        }

        /// <summary>A baseline TPD: with the airside and plant choices of the baseline tools in its data store (a
        /// system 5 VAV system "AHU-1", a boiler of 200 kW on gas) when full, else its consumptions only.</summary>
        internal static string MakeBaselineTpd(string file, float lighting, bool full, int systemType = 5)
        {
            var doc = new TPD.TPDDocClass();
            doc.Create(file);
            var pr = doc.EnergyCentre.AddPlantRoom("Plant");
            if (full)
            {
                var sys = pr.AddSystem("AHU-1");
                var opt = sys.AddComponent(new TPD.Optimiser { Name = "Optimiser" });
                opt.MinFreshAirRate.Value = 1200;
                sys.AddComponent(new TPD.Exchanger { Name = "Exchanger" });
                var supply = sys.AddComponent(new TPD.Fan { Name = "Supply fan" });
                supply.DesignFlowRate.Value = 2400;
                var grp = sys.AddComponent(new TPD.ComponentGroup { Name = "Zones" });
                grp.AddComponent(new TPD.Damper { Name = "Supply damper" });
                grp.AddComponent(new TPD.SystemZone { Name = "Office" });
                var boiler = pr.AddComponent(new TPD.MultiBoiler { Name = "Boiler" });
                boiler.Duty.Value = 200000;
                boiler.GetBoilerEfficiency(1).Value = 0.8;
                var store = doc.EnergyCentre.DataStore;
                store.SetInt("AshraeSystemType" + sys.GUID, systemType);
                store.SetInt("AshraeFanHPOption" + sys.GUID, 1);
                store.SetInt("AshraeFanEfficiencyMethod" + sys.GUID, 5);
                store.SetInt("AshraeExchRegsVersion" + sys.GUID, 2013);
                store.SetInt("AshraeExchClimateZone" + sys.GUID, 41);
                store.SetInt("AshraeExchMethod" + sys.GUID, 2);
                store.SetInt("AshraeRegsVersion" + boiler.GUID, 2013);
                store.SetInt("AshraeHeatingType" + boiler.GUID, 1);
            }
            Consumption(doc.EnergyCentre, lighting, 20000, 1200);
            doc.Save();
            return file;
        }

        /// <summary>A project as 90.1 studio saves it: climate zone 5A, office building, space-by-space lighting
        /// (2007 types: office enclosed, the second zone active storage), the zones conditioned, and every file
        /// of the proposed model and the four baselines.</summary>
        internal static string MakeProject(string dir, bool twoZones = false)
        {
            FileDetails.ProjectDirectory = dir;
            string P(string name) => Path.Combine(dir, name);
            MakeTbd(P("proposed.tbd"), twoZones);
            MakeTsd(P("proposed.tsd"), twoZones);
            MakeProposedTpd(P("proposed.tpd"));
            MakeTbd(P("baseline0.tbd"), twoZones);
            MakeBaselineTpd(P("baseline0.tpd"), 9000, true);
            float lighting = 9100;
            foreach (var angle in new[] { "90", "180", "270" })
            {
                MakeTbd(P("baseline" + angle + ".tbd"), twoZones);
                MakeBaselineTpd(P("baseline" + angle + ".tpd"), lighting, false);
                lighting += 100;
            }
            foreach (var angle in new[] { "0", "90", "180", "270" })
                MakeTsd(P("baseline" + angle + ".tsd"), twoZones);

            var npo = P("Tower.npo");
            var p = new Project();
            p.myProject = p;
            p.SetFullProjectPath(npo);
            p.NewProject(npo);
            p.ClimateZone = ClimateZone.CZ5A;
            foreach (var ext in new[] { ".tbd", ".tsd", ".tpd" })
            {
                p.ProposedFiles.Add(new FileDetails(P("proposed" + ext)));
                p.Baseline0Files.Add(new FileDetails(P("baseline0" + ext)));
                p.Baseline90Files.Add(new FileDetails(P("baseline90" + ext)));
                p.Baseline180Files.Add(new FileDetails(P("baseline180" + ext)));
                p.Baseline270Files.Add(new FileDetails(P("baseline270" + ext)));
            }
            p.WzdGeometry.Building.Zones.Add(new Zone { Name = "Office", GUID = ZoneGuid, SpaceType = SpaceType.Conditioned });
            if (twoZones) p.WzdGeometry.Building.Zones.Add(new Zone { Name = "Store", GUID = Zone2Guid, SpaceType = SpaceType.Unconditioned });
            p.WzdLighting.Method = LightingMethod.SpaceBySpaceMethod;
            p.WzdLighting.Building.BuildingType = LightingBuildingType.Office;
            var lz = new LightingZone { Name = "Office", GUID = ZoneGuid };
            lz.SpaceType.spaceType2007 = LightingSpaceType.Office_Enclosed;
            p.WzdLighting.Zones.Add(lz);
            if (twoZones)
            {
                var lz2 = new LightingZone { Name = "Store", GUID = Zone2Guid };
                lz2.SpaceType.spaceType2007 = LightingSpaceType.StorageActive_Default;
                p.WzdLighting.Zones.Add(lz2);
            }
            p.SaveProject(true);
            p.CloseProject();
            return npo;
        }

        internal static T Field<T>(object o, string name)
        {
            return (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);
        }

        /// <summary>Runs job while pumping messages; any window other than the wizard (a message box) is closed and
        /// its text kept.</summary>
        internal static void Run(Action job, List<string> messages)
        {
            var timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                foreach (var f in Application.OpenForms.Cast<Form>().Where(f => !(f is Wizard)).ToList())
                {
                    var texts = f.GetType().GetFields(BindingFlags.NonPublic | BindingFlags.Instance)
                        .Where(fi => fi.FieldType == typeof(string)).Select(fi => (string)fi.GetValue(f));
                    messages.Add(f.Text + ": " + string.Join(" ", texts));
                    f.Close();
                }
            };
            timer.Start();
            try { job(); }
            finally { timer.Stop(); }
        }

        /// <summary>Pumps messages until done says so (at most a minute).</summary>
        internal static void Wait(Func<bool> done)
        {
            var until = DateTime.Now.AddMinutes(1);
            while (!done() && DateTime.Now < until)
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
            Assert.True(done(), "timed out");
        }

        /// <summary>The wizard on its import page with the project, the template and the new workbook's path typed
        /// in, and Import Data pressed; returns when the import has ended.</summary>
        internal static Wizard Import(string npo, string newWorkbook, List<string> messages, int units = 0, int version = 0, string template = null)
        {
            var wizard = new Wizard();
            wizard.Show();
            wizard.wizardForm1.PerformNext();
            var iuc = (ImportUserControl)wizard.wizardControls[1];
            Field<ComboBox>(iuc, "cbLeedVersion").SelectedIndex = version;
            Field<ComboBox>(iuc, "cbUnits").SelectedIndex = units;
            Field<TextBox>(iuc, "tbNPOFilePath").Text = npo;
            Field<TextBox>(iuc, "tbOriginalXLSpath").Text = template ?? Template();
            Field<TextBox>(iuc, "tbNewXLSpath").Text = newWorkbook;
            var button = Field<Button>(iuc, "importButton");
            Run(() =>
            {
                button.PerformClick();
                Wait(() => !button.Enabled);
                Wait(() => button.Enabled);
            }, messages);
            return wizard;
        }

        /// <summary>Next on the output page (every output ticked): the workbook is written, saved and closed.</summary>
        internal static void Write(Wizard wizard, List<string> messages)
        {
            wizard.wizardForm1.PerformNext();
            Run(() => wizard.wizardForm1.PerformNext(), messages);
        }
    }
}
