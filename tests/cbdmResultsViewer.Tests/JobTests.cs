/*
 * Drives the viewer through Harness. Each test starts the viewer on a fresh temp folder holding
 * the generated zone and weather files, works one control or handler, and waits for the chart to
 * be enabled again. It then reads the form's private _data or the chart's arrays. Answer callbacks
 * return false for windows they do not handle, so Harness closes those as messages. Each test
 * disposes the form in finally.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using cbdmResultsViewer.Report;
using Gigasoft.ProEssentials;
using SpreadsheetLight;
using Xunit;
using static cbdmResultsViewer.Tests.Harness;

namespace cbdmResultsViewer.Tests
{
	/// <summary>
	/// Each job of the viewer, run from its start (a zone file on the command line) on a zone file and a weather
	/// file made here. Hours 9 to 16 are simulated; at 12 h both points are dark (30 lux), else 150 and 600 lux:
	/// per time step 100 % UDIa, or 100 % UDIs at 12 h, so a month averages 87.5 % UDIa and 12.5 % UDIs.
	/// </summary>
	public class JobTests
	{
		/// <summary>
		/// ViewerData is read by reflection from a private field; its weather year, wizard
		/// settings, map cache and hour filter are what the asserts check.
		/// </summary>
		static ViewerData Data(frmMain f) { return (ViewerData)Get(f, "_data"); }
		static Pesgo Chart(frmMain f) { return Ctl<Pesgo>(f, "chart"); }

		static frmMain StartNew(out string dir)
		{
			dir = NewDir();
			return Start(MakeTcbdm(dir), MakeWeather(dir));
		}

		[Fact]
		public void Open_ZoneFileOnTheCommandLine_ListsItsZonesTakesItsWeatherMapAndChartsMonthlyUDI()
		{
			var form = StartNew(out _);
			try
			{
				var data = Data(form);
				Assert.Equal(new[] { "Hall", "Class" }, Ctl<ComboBox>(form, "cbxZones").Items.Cast<object>().Select(z => z.ToString()));
				Assert.Equal("London TRY", data.WeatherData.Name);
				Assert.Equal(100.0, data.WizardData.MapDirectEff);   // the file's own weather: its map, no calibration
				// Monthly chart: series 0 is UDIs and series 1 is UDIa, and each point's x is the
				// month's first day as an OLE date, so index 1 is 1 February.
				Assert.Equal(12, Chart(form).PeData.Points);
				Assert.Equal(12.5f, Chart(form).PeData.Y[0, 0], 3);   // UDIs, January
				Assert.Equal(87.5f, Chart(form).PeData.Y[1, 11], 3);  // UDIa, December
				Assert.Equal(new DateTime(2005, 2, 1).ToOADate(), Chart(form).PeData.Xii[1, 1]);
			}
			finally { form.Dispose(); }
		}

		[Fact]
		public void Open_RunAsTheProgramRunsIt_LeavesTheLoadedWindowTakingInput()
		{
			var dir = NewDir();
			var weather = MakeWeather(dir);
			var form = new frmMain(new[] { MakeTcbdm(dir) });
			bool? takesInput = null;
			form.Load += (s, e) => form.BeginInvoke(new Action(() =>
			{
				// The pump runs from a call posted in Load, so the weather dialogs are answered
				// inside Application.Run's own loop; if that call never runs, takesInput stays
				// null and the assert fails.
				Pump(form, () => form.Enabled && Get(form, "_data") != null, weather, f => PickYear(f, "London TRY"));
				// what the windowing layer holds for the window: false there drops every click and key
				var xplat = typeof(Form).Assembly.GetType("System.Windows.Forms.XplatUI");
				takesInput = (bool)xplat.GetMethod("IsEnabled", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).Invoke(null, new object[] { form.Handle });
				form.Close();
			}));
			Application.Run(form);
			Assert.True(takesInput);
		}

		[Fact]
		public void Weather_PickingAnotherYear_CalibratesItsMapOnceAndRecalculates()
		{
			var form = StartNew(out string dir);
			try
			{
				var data = Data(form);
				// Cardiff TRY is not the year saved with the zone file, so the map of 100 is
				// replaced by a calibrated one, cached under the year's name and used for both
				// direct and diffuse.
				Run(form, "btnWeather_Click", () => Chart(form).Enabled, Path.Combine(dir, "weather.galdavia"), f => PickYear(f, "Cardiff TRY"));
				Wait(form);
				Assert.Equal("Cardiff TRY", data.WeatherData.Name);
				Assert.True(data.WeatherMapCache.ContainsMap("Cardiff TRY"));
				Assert.Equal(data.WeatherMapCache.GetMap("Cardiff TRY"), data.WizardData.MapDirectEff);
				Assert.Equal(data.WizardData.MapDirectEff, data.WizardData.MapDiffuseEff);
				Assert.NotEqual(100.0, data.WizardData.MapDirectEff);
				Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f is frmGenericProgress && f.Visible);
			}
			finally { form.Dispose(); }
		}

		[Theory]
		[InlineData("rbDaily", 8761, 8, 100f, 11, 0f)]       // 1 Jan 9 h: all acceptable; 12 h: none
		[InlineData("rbWeekly", 53, 1, 87.5f, 20, 87.5f)]
		public void Chart_DailyAndWeeklyScales_AverageUDIaOverTheirPeriods(string button, int points, int i, float udia, int j, float udia2)
		{
			var form = StartNew(out _);
			try
			{
				Ctl<RadioButton>(form, button).Checked = true;
				Wait(form);
				var chart = Chart(form);
				Assert.Equal(points, chart.PeData.Points);
				Assert.Equal(udia, chart.PeData.Y[1, i], 3);
				Assert.Equal(udia2, chart.PeData.Y[1, j], 3);
			}
			finally { form.Dispose(); }
		}

		[Fact]
		public void HourFilter_ExcludingNoon_DropsItsStepsFromTheUDI()
		{
			var form = StartNew(out _);
			try
			{
				Run(form, "btnDisplayHours_Click", () => Chart(form).Enabled, answer: f =>
				{
					if (!(f is frmDisplayHours)) return false;
					var grid = Ctl<DataGridView>(f, "grid");
					var row = grid.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells[0].Value == "12:00:00");
					grid.ClearSelection();
					row.Cells[1].Selected = true;
					// OnKeyPress is protected on the grid's base class and is called by
					// reflection; '0' on the noon row's second cell excludes 12 h.
					grid.GetType().BaseType.GetMethod("OnKeyPress", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(grid, new object[] { new KeyPressEventArgs('0') });
					f.Close();
					return true;
				});
				Wait(form);
				Assert.False(Data(form).HourFilter.IsIncluded(new TimeSpan(12, 0, 0)));
				// With noon gone, every remaining step has both points at 150 and 600 lux: January
				// is 0 % UDIs and 100 % UDIa.
				Assert.Equal(0f, Chart(form).PeData.Y[0, 0], 3);
				Assert.Equal(100f, Chart(form).PeData.Y[1, 0], 3);
			}
			finally { form.Dispose(); }
		}

		[Fact]
		public void Thresholds_RaisingTheAcceptableLevel_MovesTheDimPointToUDIs()
		{
			var form = StartNew(out _);
			try
			{
				Run(form, "btnThresholds_Click", () => Chart(form).Enabled, answer: f =>
				{
					if (!(f is frmThresholds)) return false;
					Ctl<NumericUpDown>(f, "nudAcceptable").Value = 200;
					f.AcceptButton.PerformClick();
					return true;
				});
				Wait(form);
				// At 200 lux, each of the seven non-noon steps is half UDIs and half UDIa, and
				// noon is all UDIs: 12.5 + 7/8 × 50 = 56.25 % UDIs and 43.75 % UDIa.
				Assert.Equal(200.0, Data(form).WizardData.AcceptableIlluminanceLevel);
				Assert.Equal(12.5f + 87.5f / 2, Chart(form).PeData.Y[0, 0], 3);   // 150 lux is now supplementary
				Assert.Equal(87.5f / 2, Chart(form).PeData.Y[1, 0], 3);
			}
			finally { form.Dispose(); }
		}

		[Fact]
		public void Analyse_ReportsADIAndMDIForEachZone()
		{
			var form = StartNew(out _);
			try
			{
				List<ReportTableRow> rows = null;
				string text = null;
				bool asked = false;
				// The run ends once the report text is captured and the analysis dialog is gone;
				// the OK click is posted, so it runs after this timer tick returns.
				Run(form, "btnAnalyse_Click", () => text != null && !Application.OpenForms.OfType<frmLuxAnalysis>().Any(), answer: f =>
				{
					if (f is frmLuxAnalysis && !asked)
					{
						asked = true;
						Ctl<NumericUpDown>(f, "nudADILux").Value = 300;
						Ctl<NumericUpDown>(f, "nudADIHours").Value = 2000;
						Ctl<NumericUpDown>(f, "nudMDILux").Value = 100;
						Ctl<CheckBox>(f, "cbxAllZones").Checked = true;
						f.BeginInvoke(new Action(() => f.AcceptButton.PerformClick()));
						return true;
					}
					if (f is frmReport)
					{
						// The report form can appear before its binding source holds the rows;
						// returning true without closing lets a later tick try again.
						rows = ((BindingSource)Get(f, "ReportTableRowBindingSource")).DataSource as List<ReportTableRow>;
						if (rows == null) return true;
						var viewer = (Microsoft.Reporting.WinForms.ReportViewer)Get(f, "rptViewer");
						text = System.Text.Encoding.UTF8.GetString(viewer.LocalReport.Render("EXCEL"));
						f.Close();
						return true;
					}
					// A later analysis dialog is left open rather than closed as a message until
					// the report text is in.
					return f is frmLuxAnalysis && text == null;
				});
				// the bright point is lit above 300 lux in all 7 averaged hours (9-16 h) of every day: 2555 > 2000;
				// the dim one in none: ADI 50 %. The dimmest point stays above 100 lux except 11-13 h: 5 h a day.
				Assert.Equal(new[] { "Hall", "Class" }, rows.Select(r => r.ZoneName));
				Assert.All(rows, r => Assert.Equal(50.0, r.ADI_Result));
				Assert.All(rows, r => Assert.Equal(5 * 365, r.MDI_Result_Hours));
				Assert.Contains("ADI_Lux,300", text);
				Assert.Contains("Hall,50,1825", text);
				// The ADI lux entered in the dialog is kept in the user settings.
				Assert.Equal(300, UserSettings.Default.ADILux);
			}
			finally { form.Dispose(); }
		}

		[Fact]
		public void Export_WritesASheetPerZoneWithEachStepsAverageMinimumAndMaximum()
		{
			var form = StartNew(out string dir);
			try
			{
				var file = Path.Combine(dir, "annual.xlsx");
				// The save dialog is answered with annual.xlsx; the run is done once no progress
				// window is visible.
				Run(form, "btnExport_Click", () => !Application.OpenForms.OfType<frmGenericProgress>().Any(f => f.Visible), file);
				var doc = new SLDocument(file);
				Assert.Equal(new[] { "Hall", "Class" }, doc.GetWorksheetNames());
				doc.SelectWorksheet("Hall");
				Assert.Equal(new[] { "Day", "Hour", "Minute", "Average Lux", "Average Daylight Factor (%)", "Min Lux", "Max Lux" },
					Enumerable.Range(1, 7).Select(c => doc.GetCellValueAsString(1, c)));
				// Row 2 is day 1 at 9 h: (150 + 600) / 2 = 375 lux and (0.005 + 0.02) / 2 = 1.25
				// %. Row 5 is 12 h, where both points read 30 lux.
				Assert.Equal(new[] { 1, 9, 0, 375, 1.25, 150, 600 }, Enumerable.Range(1, 7).Select(c => doc.GetCellValueAsDouble(2, c)));
				Assert.Equal(new[] { 1, 12, 0, 30, 0.1, 30, 30 }, Enumerable.Range(1, 7).Select(c => doc.GetCellValueAsDouble(5, c)));
				// Eight steps a day for 365 days below the header put the last step, day 365 at 16
				// h, in row 1 + 365 × 8 = 2921.
				Assert.Equal(new[] { 365, 16 }, new[] { doc.GetCellValueAsDouble(1 + 365 * 8, 1), doc.GetCellValueAsDouble(1 + 365 * 8, 2) }.Select(v => (int)v));
			}
			finally { form.Dispose(); }
		}
	}
}
