/*
 * Opens the hour filter dialog on a 9 to 16 h hourly period and drives its grid and start picker
 * directly, checking that each change reaches the period object the dialog was given.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace cbdmResultsViewer.Tests
{
	/// <summary>
	/// The hour filter dialog as the viewer opens it, on a period of 9 to 16 h at hourly steps.
	/// </summary>
	public class DisplayHoursTests
	{
		[Fact]
		public void Enter_OnAWholeRowSelected_TogglesItsHourAndKeepsItsTime()
		{
			var period = new AnalysisPeriod(9, 16, 60);
			using (var form = new frmDisplayHours(period))
			{
				form.Show();
				var grid = Harness.Ctl<DataGridView>(form, "grid");
				grid.ClearSelection();
				grid.Rows[3].Cells[0].Selected = true;   // 12:00
				grid.Rows[3].Cells[1].Selected = true;
				// ProcessCmdKey is protected, so Return is sent by reflection; on the selected
				// noon row it excludes that hour but leaves its time cell as it was.
				grid.GetType().GetMethod("ProcessCmdKey", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(grid, new object[] { new Message(), Keys.Return });
				Assert.False(period.IsIncluded(new TimeSpan(12, 0, 0)));
				Assert.Equal("12:00:00", grid.Rows[3].Cells[0].Value);
			}
		}

		[Fact]
		public void StartTime_MovedToHalfPast_StepsByTheHalfHourAndShowsTwoColumns()
		{
			var period = new AnalysisPeriod(9, 16, 60);
			using (var form = new frmDisplayHours(period))
			{
				form.Show();
				Harness.Ctl<DateTimePicker>(form, "dtStartTime").Value = new DateTime(2005, 1, 1, 9, 30, 0);
				var grid = Harness.Ctl<DataGridView>(form, "grid");
				// From 9:30 to 16:00 is 390 minutes, which hourly steps do not divide, so the step
				// becomes 30 minutes: 390 / 30 = 13 steps plus the end row gives 14.
				Assert.Equal(30, period.IntervalMinutes);
				Assert.True(grid.Visible);
				Assert.Equal(2, grid.Columns.Count);
				Assert.Equal(14, grid.Rows.Count);   // 09:30 to 16:00
			}
		}
	}
}
