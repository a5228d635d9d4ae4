/*
 * Lets the user edit an AnalysisPeriod in place: a two-column grid lists each time point with a 1
 * or 0 flag, and pickers and an up-down set start, end and interval. The grid is read-only, so
 * flags change only through key presses, which write cell values that Grid_CellValueChanged copies
 * into the period. Changing start, end or interval writes back to the period, which rebuilds its
 * points with every flag set to included, then refreshes the allowed intervals and rebuilds the
 * grid. GetHourlyArray returns that same period object.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Security;
using System.Security.Permissions;

namespace cbdmResultsViewer
{
	public partial class frmDisplayHours : Form
	{
		private AnalysisPeriod _array;

		/// <summary>
		/// Grid handlers are wired before any rows exist; Enter arrives through EnterKeyPress from
		/// the custom grid and is handled like a carriage-return key press.
		/// </summary>
		private frmDisplayHours()
		{
			InitializeComponent();
			setUserInteraction();
			grid.CellValueChanged += Grid_CellValueChanged;
			grid.KeyPress += Grid_KeyPress;
			grid.EnterKeyPress += (object sender, KeyPressEventArgs e) => Grid_KeyPress(sender, e);
		}

		public frmDisplayHours(AnalysisPeriod array)
			: this()
		{
			// With a null period the form stays empty and no picker events are subscribed.
			if (array == null) return;
			this._array = array;
			InitUI(array);

			populateTable(array);

			// UI events are subscribed after InitUI, so setting the initial picker and up-down
			// values does not trigger a rebuild.
			subscribeUIEvents();

			updateIntervalUI(_array.AllowedIntervals);

		}

		private void InitUI(AnalysisPeriod array)
		{
			this.dtStartTime.Value = new DateTime(2005, 1, 1, array.StartTime.Hours, array.StartTime.Minutes, array.StartTime.Seconds);
			this.dtEndTime.Value = new DateTime(2005, 1, 1, array.EndTime.Hours, array.EndTime.Minutes, array.EndTime.Seconds);
			this.dudTimeStep.Text = array.IntervalMinutes.ToString();

			// The pickers are limited to the daylight simulation hours; the fixed date only
			// carries the time of day.
			this.dtStartTime.MinDate = new DateTime(2005, 1, 1, array.FirstDaylightSimulationHour, 0, 0);
			this.dtEndTime.MaxDate = new DateTime(2005, 1, 1, array.LastDaylightSimulationHour, 0, 0);

		}

		private void subscribeUIEvents()
		{
			dtStartTime.ValueChanged += dt_Time_Changed;
			dtEndTime.ValueChanged += dt_Time_Changed;
			dudTimeStep.SelectedItemChanged += dudTimeStep_SelectedItemChanged;
		}

		private void Grid_CellValueChanged(object sender, DataGridViewCellEventArgs e)
		{

			// Column 0 holds the time strings written by makeTable, so changes there are ignored.
			if (e.ColumnIndex == 0) return;

			// The row index maps to a time as start plus row times interval, matching the row
			// order built by makeTable.
			TimeSpan time = _array.StartTime.Add(new TimeSpan(0, _array.IntervalMinutes * e.RowIndex, 0));
			string val = grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();
			// Any value other than 1 or 0 is reset to 1 and the point is marked included.
			if (val == "1" || val == "0")
				_array.SetHour(time, stringToBool(val));
			else
			{
				grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = 1;
				_array.SetHour(time, true);
			}
		}

		private void makeTable(AnalysisPeriod array)
		{
			grid.Rows.Clear();
			grid.Columns.Clear();
			DataGridViewColumn col1 = new DataGridViewTextBoxColumn();
			DataGridViewColumn col2 = new DataGridViewTextBoxColumn();
			grid.Columns.Add(col1);
			grid.Columns.Add(col2);
			for (int count = 0; count < array.TotalPoints; count++)
			{
				grid.Rows.Add(new DataGridViewRow());
				DataGridViewCell cell = grid.Rows[count].Cells[0];
				TimeSpan time = array.StartTime;
				time = time.Add(new TimeSpan(0, count * array.IntervalMinutes, 0));
				cell.Value = time.ToString();
			}
		}

		private void setUserInteraction()
		{
			grid.ReadOnly = true;
			grid.AllowUserToAddRows = false;
		}

		private void populateTable(AnalysisPeriod array)
		{

			// Only the minute components are compared: for 08:15 to 10:45 the difference is 30, so
			// an interval of 20 leaves 10 and the grid is hidden and disabled, though its rows are
			// still built.
			if (Math.Abs(array.EndTime.Minutes - array.StartTime.Minutes) % (array.IntervalMinutes) != 0)
			{
				grid.Visible = false;
				grid.Enabled = false;
			}
			else
			{
				if(!grid.Enabled)
				{
					grid.Enabled = true;
					grid.Visible = true;
				}
			}

			// Rebuilding the table recreates the two columns, and values are written only to
			// columns 0 and 1.
			makeTable(array);

			for (int count = 0; count < array.TotalPoints; count++)
			{
				TimeSpan time = array.StartTime.Add(new TimeSpan(0, array.IntervalMinutes * count, 0));
				grid.Rows[count].Cells[1].Value = boolToString(_array.IsIncluded(time));
			}

		}


		private string boolToString(bool b)
		{
			if (b == true)
				return "1";
			else
				return "0";
		}

		private bool stringToBool(string str)
		{
			if (str == "1")
				return true;
			else if (str == "0")
				return false;
			else
				throw new Exception("Not a bool.");
		}

		public AnalysisPeriod GetHourlyArray()
		{
			return _array;
		}

		private void Grid_KeyPress(object sender, KeyPressEventArgs e)
		{

			// Return toggles the selection; 'a' or '1' includes it and '`' or '0' excludes it.
			if(e.KeyChar == '\r')
			{
				toggleSelection();
			} 
			if(e.KeyChar =='a' || e.KeyChar == '1')
			{
				setSelectionTrue();
			}
			if(e.KeyChar == '`' || e.KeyChar == '0')
			{
				setSelectionFalse();
			}
		}

		private void toggleSelection()
		{
			foreach (DataGridViewCell c in grid.SelectedCells)
			{
				// Cells in column 0 hold time strings, so time cells in the selection are skipped.
				if (c.ColumnIndex == 0) continue;
				c.Value = boolToString(!this.stringToBool((string)c.Value));
			}
		}

		private void setSelectionTrue()
		{
			foreach (var c in grid.SelectedCells)
			{
				((DataGridViewCell)c).Value = boolToString(true);
			}
		}

		private void setSelectionFalse()
		{
			foreach (var c in grid.SelectedCells)
			{
				((DataGridViewCell)c).Value = boolToString(false);
			}
		}

		private void dt_Time_Changed(object sender, EventArgs e)
		{

			// Each picker is bounded by the other's value, so start cannot move past end.
			this.dtEndTime.MinDate = this.dtStartTime.Value;
			this.dtStartTime.MaxDate = this.dtEndTime.Value;
			
			TimeSpan startTime = new TimeSpan(dtStartTime.Value.Hour, dtStartTime.Value.Minute, dtStartTime.Value.Second);
			TimeSpan endTime = new TimeSpan(dtEndTime.Value.Hour, dtEndTime.Value.Minute, dtEndTime.Value.Second);

			// Rejected ranges leave the period with its previous times.
			if (endTime <= startTime) return;

			if (endTime > new TimeSpan(_array.LastDaylightSimulationHour, 0, 0)) return;
			if (startTime < new TimeSpan(_array.FirstDaylightSimulationHour, 0, 0)) return;

			// The intervals are computed from the new start and end, after they are assigned.
			_array.StartTime = startTime;
			_array.EndTime = endTime;

			updateIntervalUI(_array.AllowedIntervals);

			populateTable(_array);

		}

		private void updateIntervalUI(List<int> allowedIntervals)
		{

			dudTimeStep.Items.Clear();
			dudTimeStep.Items.AddRange(allowedIntervals);

			if (!allowedIntervals.Contains(int.Parse(dudTimeStep.Text)))
			{
				// The list is sorted ascending, so the largest allowed interval is chosen; for a
				// 30-minute difference the list is 1, 2, 3, 5, 6, 10, 15, 30 and 30 is used.
				int lastInterval = allowedIntervals.Last();
				dudTimeStep.Text = lastInterval.ToString();
				this._array.IntervalMinutes = lastInterval;
			}
		}

		private void dudTimeStep_SelectedItemChanged(object sender, EventArgs e)
		{

			int newIntervalMinutes = 0;
			bool validEntry = int.TryParse(dudTimeStep.Text, out newIntervalMinutes);
			// Text that is not a number is replaced with the current interval.
			if (!validEntry)
			{
				dudTimeStep.Text = _array.IntervalMinutes.ToString();
				return;
			}

			_array.IntervalMinutes = newIntervalMinutes;
			// Reusing the time-change handler recomputes the allowed intervals and rebuilds the
			// grid for the new interval; if the current times fail its checks, the grid is not
			// rebuilt.
			dt_Time_Changed(null, null);

		}
	}

}
