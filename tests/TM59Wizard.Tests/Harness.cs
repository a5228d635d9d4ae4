using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

// The wizard keeps its document and run state in static classes: one test at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace TM59Wizard.Tests
{
    /// <summary>Makes input documents with the stand-ins' API and drives the wizard as a user would.</summary>
    static class Harness
    {
        public const float Lat = 51.5f, Lng = -0.1f;

        public static string NewFolder()
        {
            string dir = Path.Combine(Path.GetTempPath(), "tm59_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        /// <summary>A flat: two rooms, an external zone, a lighting schedule, a window with an internal blind and a weather year.</summary>
        public static TBD.TBDDocument MakeTbd(string path)
        {
            var doc = new TBD.TBDDocument();
            doc.create(path);
            TBD.Building b = doc.Building;
            TBD.WeatherYear wy = b.AddWeatherYear();
            wy.name = "Site";
            wy.latitude = Lat;
            wy.longitude = Lng;
            AddZone(b, "Bedroom 1", 12, 30);
            AddZone(b, "Living 2", 20, 50);
            AddZone(b, "Outside", 0, 0).external = 1;
            TBD.schedule sch = b.AddSchedule();
            sch.name = "Evenings";
            for (int h = 18; h <= 23; h++) sch[h] = 1;
            TBD.Construction glazing = b.AddConstruction(null);
            glazing.name = "Window";
            glazing.type = TBD.ConstructionTypes.tcdTransparentConstruction;
            glazing.AddMaterial().isBlind = true;
            glazing.AddMaterial().name = "Gap";
            glazing.AddMaterial().name = "Pane";
            TBD.buildingElement be = b.AddBuildingElement();
            be.name = "Bedroom window";
            be.AssignConstruction(glazing);
            doc.save();
            return doc;
        }

        public static TBD.zone AddZone(TBD.Building b, string name, float area, float volume)
        {
            TBD.zone z = b.AddZone();
            z.name = name;
            z.floorArea = area;
            z.volume = volume;
            return z;
        }

        /// <summary>A weather database with two years near the flat (one in a sub-folder) and one far away.</summary>
        public static string MakeGaldavia(string dir)
        {
            string path = Path.Combine(dir, "weather.galdavia");
            var doc = new GALDAVIA.Document();
            doc.create(path);
            AddYear(doc.weatherRoot, "Near 2020", Lat + 0.1f, Lng - 0.1f, 20);
            AddYear(doc.weatherRoot, "Far 2020", Lat + 1f, Lng, 5);
            GALDAVIA.WeatherFolder sub = doc.weatherRoot.AddChildFolder();
            sub.name = "DSY";
            AddYear(sub, "Near DSY", Lat, Lng, 25);
            doc.save();
            doc.close();
            return path;
        }

        static void AddYear(GALDAVIA.WeatherFolder folder, string name, float lat, float lng, float dryBulb)
        {
            GALDAVIA.WeatherYear y = folder.AddWeatherYear();
            y.name = name;
            y.latitude = lat;
            y.longitude = lng;
            for (int d = 1; d <= 365; d++)
                for (int h = 1; h <= 24; h++)
                    y.weatherDays(d).set_dryBulb(h, dryBulb);
        }

        /// <summary>The weather database the options page opens with (the host's last one), as the host keeps it.</summary>
        public static void SetWeatherDatabase(string path)
        {
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\CYDAFEN\TBD\Paths").SetValue("WeatherFile", path);
        }

        public static T Field<T>(object obj, string name)
        {
            return (T)obj.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(obj);
        }

        public static object Call(object obj, string name, params object[] args)
        {
            return obj.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).Invoke(obj, args);
        }

        /// <summary>Pumps messages until the condition holds (or fails after a time).</summary>
        public static void WaitFor(Func<bool> condition, int seconds = 60)
        {
            DateTime end = DateTime.Now.AddSeconds(seconds);
            while (!condition())
            {
                if (DateTime.Now > end) throw new TimeoutException("the wizard did not get there");
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
        }

        /// <summary>
        /// Runs the plug-in's start on the document; once the wizard is up, act runs on it and the wizard is closed.
        /// Every message box is answered and its text collected.
        /// </summary>
        public static List<string> RunPlugin(TBD.TBDDocument doc, string path, Action<frmHost> act)
        {
            return RunUi(() =>
            {
                var app = new RunAsDll.TM59WizardApp();
                app.SetPointer(doc, path);
                app.RunTM59Wizard();
            }, act);
        }

        public static List<string> RunUi(Action start, Action<frmHost> act)
        {
            var messages = new List<string>();
            bool done = false;
            Exception failure = null;
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (f is frmHost) continue;
                    if (f.GetType().Name.Contains("MessageBox"))
                        messages.Add((string)f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(f));
                    f.DialogResult = DialogResult.OK;
                    f.Close();
                }
                frmHost host = Application.OpenForms.OfType<frmHost>().FirstOrDefault();
                if (!done && host != null && host.Visible)
                {
                    done = true;
                    // run outside the tick, so that the timer goes on answering the dialogs the action opens
                    host.BeginInvoke(new MethodInvoker(() =>
                    {
                        try { act(host); }
                        catch (Exception ex) { failure = ex; }
                        if (host.Visible) host.Close();
                    }));
                }
            };
            timer.Start();
            start();
            timer.Stop();
            if (failure != null) throw new Exception("the action failed: " + failure.Message + " (messages: " + string.Join(" | ", messages) + ")", failure);
            return messages;
        }

        // ---- the wizard's pages, as a user goes through them ----

        public static EDSL.Controls.Wizard.WizardForm Wizard(frmHost host) { return Field<EDSL.Controls.Wizard.WizardForm>(host, "wzdTM59"); }

        public static unvell.ReoGrid.ReoGridControl Grid(frmHost host) { return Field<unvell.ReoGrid.ReoGridControl>(host.wizardControls[1], "reoGridControl1"); }

        /// <summary>The zones sheet row of a zone, by its name (column 1).</summary>
        public static int ZoneRow(unvell.ReoGrid.Worksheet zones, string name)
        {
            int r = 0;
            while (zones[r, 0] != null && (string)zones[r, 1] != name) r++;
            return r;
        }

        /// <summary>Welcome, then the gains grid with a room type chosen for each room, then on to the options.</summary>
        public static void ThroughGains(frmHost host)
        {
            var wzd = Wizard(host);
            wzd.PerformNext();
            unvell.ReoGrid.Worksheet zones = Grid(host).Worksheets[0];
            zones[ZoneRow(zones, "Bedroom 1"), 3] = "Double Bedroom";
            zones[ZoneRow(zones, "Living 2"), 3] = "2 Bed Apt Living Room Kitchen";
            wzd.PerformNext();
        }

        /// <summary>The options page: the named weather years, blinds removed as a variant, then on.</summary>
        public static void ThroughOptions(frmHost host, params string[] years)
        {
            var list = Field<ListBox>(host.wizardControls[2], "lstWeatherFiles");
            foreach (string y in years) list.SelectedItems.Add(y);
            Field<CheckBox>(host.wizardControls[2], "chkBlinds").Checked = true;
            Wizard(host).PerformNext();
        }

        /// <summary>Start on the creation page, and wait until every simulation has reported its end.</summary>
        public static void CreateAndSimulate(frmHost host)
        {
            Field<Button>(host.wizardControls[3], "btnStart").PerformClick();
            WaitFor(() => Data.DataStorage.simulateList.Count > 0 && Data.DataStorage.simulationsComplete >= Data.DataStorage.simulateList.Count
                          && Field<Button>(Wizard(host), "btnNext").Enabled);
        }
    }
}
