using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using TasUserPeer;

namespace cbdmResultsViewer.Tests
{
	/// <summary>
	/// Makes a zone file with 041's own saver and a weather file with the GALDAVIA stand-in's API, and drives frmMain
	/// as a user would: its handlers are called while a timer answers the dialogs they open.
	/// </summary>
	static class Harness
	{
		const BindingFlags Flags = BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance;
		public static readonly int[] Days = { 356, 22, 52, 82, 112, 142, 172 };

		public static string NewDir()
		{
			return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "cbdm-" + Guid.NewGuid().ToString("N"))).FullName;
		}

		/// <summary>
		/// school.tcbdm: zones "Hall" and "Class", two points each with sampled daylight factors 0.005 and 0.02 from
		/// 9 to 16 h (0.001 at 12 h) on every sample day, saved with weather "London TRY" and maps of 100. Under the
		/// weather below that gives 150 and 600 lux (30 lux at 12 h).
		/// </summary>
		public static string MakeTcbdm(string dir)
		{
			var zones = new List<CBDMZone>();
			foreach (var name in new[] { "Hall", "Class" })
			{
				var z = new NormalCBDMZone(Days) { Name = name, GUID = Guid.NewGuid().ToString(), Diffuse = new double[] { 0.02, 0.05 } };
				z.Coordinates = new[] { new double[] { 1, 2 }, new double[] { 3, 4 }, new double[] { 0.85, 0.85 } };
				foreach (var d in Days)
					for (int h = 9; h <= 16; h++)
						z.setSamplePointResults(d, h, h == 12 ? new double[] { 0.001, 0.001 } : new double[] { 0.005, 0.02 });
				zones.Add(z);
			}
			var wzd = new WizardData { MapDirectEff = 100, MapDiffuseEff = 100, InterpolationIntervalMinutes = 60 };
			wzd.Weather.Name = "London TRY";
			wzd.Weather.Longitude = -0.1f;
			wzd.Weather.Latitude = 51.5f;
			CBDMDataSaver.SaveData(new CBDMDataSaveArgs(zones, dir, wzd, "school.tcbdm"));
			return Path.Combine(dir, "school.tcbdm");
		}

		/// <summary>
		/// weather.galdavia: "London TRY" and "Cardiff TRY" (in a child folder) near the zones' site, "Sydney" far
		/// away; global radiation 300 and diffuse 100 W/m² every hour (beam twice the diffuse: sampled factors only).
		/// </summary>
		public static string MakeWeather(string dir)
		{
			var file = Path.Combine(dir, "weather.galdavia");
			var doc = new GALDAVIA.Document();
			doc.create(file);
			foreach (var (name, lon, lat) in new[] { ("Sydney", 151.2f, -33.9f), ("London TRY", -0.1f, 51.5f), ("Cardiff TRY", -0.12f, 51.48f) })
			{
				var wy = name == "Cardiff TRY" ? doc.weatherRoot.AddChildFolder().AddWeatherYear() : doc.weatherRoot.AddWeatherYear();
				wy.name = name;
				wy.longitude = lon;
				wy.latitude = lat;
				wy.year = 2005;
				for (int d = 1; d <= 365; d++)
				{
					var day = wy.weatherDays(d);
					for (int h = 1; h <= 24; h++)
					{
						day[h] = 300;
						day.set_diffuseRadiation(h, 100);
					}
				}
			}
			doc.save();
			doc.close();
			return file;
		}

		public static object Get(object o, string name)
		{
			var t = o.GetType();
			var f = t.GetField(name, Flags);
			return f != null ? f.GetValue(o) : t.GetProperty(name, Flags).GetValue(o);
		}

		public static T Ctl<T>(Form form, string name) where T : Control
		{
			return (T)form.Controls.Find(name, true).Single();
		}

		public static IEnumerable<Control> AllControls(Control c)
		{
			return c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(AllControls(x)));
		}

		/// <summary>
		/// Pumps messages until done() or 120 s, while a timer hands every other visible window to answer
		/// (a file dialog: typed file name accepted; anything else: answer(form) returns true when it handled it,
		/// else it is closed as a message).
		/// </summary>
		public static void Pump(Form main, Func<bool> done, string fileName = null, Func<Form, bool> answer = null, List<string> messages = null)
		{
			var timer = new System.Windows.Forms.Timer { Interval = 150 };
			timer.Tick += (s, e) =>
			{
				foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
				{
					if (f == main || !f.Visible) continue;
					var combo = AllControls(f).OfType<ComboBox>().FirstOrDefault(c => c.DropDownStyle == ComboBoxStyle.DropDown);
					if (combo != null && f.AcceptButton != null)
					{
						combo.Text = fileName;
						f.AcceptButton.PerformClick();
					}
					else if (answer == null || !answer(f))
					{
						if (f is frmGenericProgress) continue;
						messages?.Add(f.Text + ": " + string.Join(" ", AllControls(f).Select(c => c.Text)));
						f.Close();
					}
				}
			};
			timer.Start();
			try
			{
				var until = DateTime.Now.AddSeconds(120);
				while (!done() && DateTime.Now < until)
				{
					Application.DoEvents();
					Thread.Sleep(10);
				}
			}
			finally
			{
				timer.Stop();
			}
		}

		/// <summary>
		/// Calls a handler of the form (it may open dialogs, answered as in Pump) and pumps until done().
		/// </summary>
		public static void Run(Form form, string handler, Func<bool> done, string fileName = null, Func<Form, bool> answer = null, List<string> messages = null)
		{
			Exception error = null;
			bool returned = false;
			form.BeginInvoke(new Action(() =>
			{
				try { form.GetType().GetMethod(handler, Flags).Invoke(form, new object[] { null, EventArgs.Empty }); }
				catch (Exception ex) { error = ex; }
				returned = true;
			}));
			Pump(form, () => error != null || (returned && done()), fileName, answer, messages);
			if (error != null) throw error;
		}

		/// <summary>
		/// Starts the viewer as the program does with a zone file on its command line, picks weather
		/// year "London TRY" from weatherFile and selects the first zone (monthly chart).
		/// </summary>
		public static frmMain Start(string tcbdm, string weatherFile)
		{
			var form = new frmMain(new[] { tcbdm });
			form.Show();
			Pump(form, () => form.Enabled, weatherFile, f => PickYear(f, "London TRY"));
			SelectZone(form, 0);
			return form;
		}

		public static bool PickYear(Form f, string name)
		{
			if (!(f is frmSelectWeather)) return false;
			var list = Ctl<ListBox>(f, "lstYears");
			list.SelectedItem = list.Items.Cast<wrWeatherYear>().Single(w => w.Name == name);
			f.AcceptButton.PerformClick();
			return true;
		}

		public static wrCBDMZone SelectZone(frmMain form, int index)
		{
			var zones = Ctl<ComboBox>(form, "cbxZones");
			var chart = Ctl<Gigasoft.ProEssentials.Pesgo>(form, "chart");
			zones.SelectedIndex = index;
			Wait(form);
			return (wrCBDMZone)zones.SelectedItem;
		}

		/// <summary>Waits for the UDI calculation that a selection, scale, threshold or filter change started.</summary>
		public static void Wait(frmMain form)
		{
			var chart = Ctl<Gigasoft.ProEssentials.Pesgo>(form, "chart");
			for (int i = 0; i < 5; i++) { Application.DoEvents(); Thread.Sleep(20); }
			Pump(form, () => chart.Enabled);
			for (int i = 0; i < 20; i++) { Application.DoEvents(); Thread.Sleep(10); }
		}
	}
}
