/*
 * Lets the user browse daylighting results per zone: data is loaded when the window is first
 * shown, and the file handler's DataChanged event fills the zone list. Picking a zone runs that
 * zone's annual metric calculation on a background task, which can be cancelled with Escape or on
 * close, and then draws four stacked bar series. The date pickers and the chart's horizontal zoom
 * are kept in sync in both directions. When the averaging scale changes, the calculation reruns.
 * Most buttons end by calling cbxZones_SelectedIndexChanged directly to recompute for the selected
 * zone. Shared state is _data, the current task and its token source, and the current scale.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Gigasoft.ProEssentials.Enums;
using TasUserPeer;

namespace cbdmResultsViewer
{
	public partial class frmMain : Form
	{
		#region Local Variables
		/// <summary>
		/// Created in initLocalClasses; its DataChanged event is what fills the zone list.
		/// </summary>
		FileHandling _fileHandler = null;
		/// <summary>
		/// Stays null until a file loads, which is why most handlers check it before reading
		/// WizardData, WeatherData or HourFilter.
		/// </summary>
		ViewerData _data = null;
		/// <summary>
		/// Guards the three chart zoom and scroll subscriptions so each handler is attached at most
		/// once. It also lets dateTime_ValueChanged detach them while it sets the zoom itself.
		/// </summary>
		bool _subscribedZoomScrollEvents = false;
		/// <summary>
		/// When true and no path argument is given, the Shown handler loads the three fixed values
		/// below without prompting.
		/// </summary>
		bool _testMode = false;
		string _pathCBDM = @"C:\Users\testuser\desktop\interval.tcbdm";
		string _pathWeather = @"C:\tmp\cibseweather2005.galdavia";
		string _weatherYearName = "London TRY";

		private TimeScale _currentScale = TimeScale.Monthly;
		/// <summary>
		/// The setter sets all three radio buttons back to regular, then bolds the one matching the
		/// value, so the bold label marks the scale being drawn. It never changes which button is
		/// Checked.
		/// </summary>
		private TimeScale _CurrentScale
		{
			get { return _currentScale; }
			set
			{
				rbDaily.Font = new Font(rbDaily.Font, FontStyle.Regular);
				rbMonthly.Font = new Font(rbDaily.Font, FontStyle.Regular);
				rbWeekly.Font = new Font(rbDaily.Font, FontStyle.Regular);

				switch (value)
				{
					case TimeScale.Daily:
						rbDaily.Font = new Font(rbDaily.Font, FontStyle.Bold);
						break;
					case TimeScale.Monthly:
						rbMonthly.Font = new Font(rbMonthly.Font, FontStyle.Bold);
						break;
					case TimeScale.Weekly:
						rbWeekly.Font = new Font(rbWeekly.Font, FontStyle.Bold);
						break;
				}

				_currentScale = value;
			}
		}

		/// <summary>
		/// Time of the last progress bar refresh in DateTime ticks, compared in updateProgress to
		/// limit the refresh rate.
		/// </summary>
		long _lastProgressUpdate = 0;

		/// <summary>
		/// Number of progress callbacks in the current run; it is reset to 1 before each
		/// calculation starts.
		/// </summary>
		private int _progressCount = 1;
		#endregion

		/// <summary>
		/// Replaced before each calculation, because a cancelled source cannot be reused.
		/// </summary>
		CancellationTokenSource _udiUpdateTokenSource = new CancellationTokenSource();
		/// <summary>
		/// Starts as an already completed task, so the first wait loop in
		/// cbxZones_SelectedIndexChanged ends at once.
		/// </summary>
		Task _udiUpdateTask = Task.FromResult(0);

		#region Constructors
		/// <summary>
		/// InitializeComponent must run first because every setup step reads the designer's
		/// controls, and _fileHandler must exist before the Shown handler uses it.
		/// </summary>
		public frmMain()
		{
			InitializeComponent();
			setupInitialChartView();
			setupInitialFormView();
			subscribeChartEvents();
			initLocalClasses();
			enableCustomRightClick();
		}

		/// <summary>
		/// Loading is done in a Shown handler, so it runs once the window is on screen rather than
		/// inside the constructor.
		/// </summary>
		public frmMain(string[] args)
			: this()
		{
			Shown += async (object e, EventArgs s) =>
			{
				// The form stays disabled until data is loaded. If the user cancels the file prompt,
				// it is never enabled. Set here, not before the window exists: Mono never re-enables
				// a main window that was created disabled.
				Enabled = false;

				string doubleClickFilePath = null;

				// Only the first argument is read, as a file path.
				if (args.Length != 0)
				{
					doubleClickFilePath = args[0];
				}

				// There are three branches: with no path and no test mode, prompt the user; with a
				// path, load it; with test mode, use the fixed paths. A given path wins over test
				// mode.
				if (!_testMode && doubleClickFilePath == null)
				{
					_data = _fileHandler.PromptUserSelectFileAndLoadData();
					if (_data != null)
					{
						Enabled = true;
					}
				}
				else if (doubleClickFilePath != null)
				{
					// Sanity checks
					if (!File.Exists(doubleClickFilePath))
					{
						MessageBox.Show($"Cannot find file: {doubleClickFilePath}");
						return;
					}

					// The load runs on the thread pool. The weather prompt after the await runs
					// back on the UI thread.
					_data = await Task.Run(() => _fileHandler.LoadData(doubleClickFilePath));
					// Pick weather file
					_data = _fileHandler.PromptWeather(_data, UserSettings.Default);
					Enabled = true;
				}
				else if (_testMode)
				{
					_data = _fileHandler.LoadData(_pathCBDM, _pathWeather, _weatherYearName);
					Enabled = true;
				}
			};
		}
		#endregion
		#region Called by other functions
		/// <summary>
		/// Progress comes from the call count, not the argument: on the 183rd call, Day/365*100 =
		/// 50.14, which rounds to 50. The result is clamped to 0–100.
		/// </summary>
		private void updateProgress(int day)
		{
			int Day = _progressCount++;
			int progress = (int)Math.Round((Day / (365 * 1.0)) * 100, 0);

			if (progress > 100) { progress = 100; }
			if (progress < 0) { progress = 0; }

			// Rate limit progress update to no more than once per 250 ms
			if (_lastProgressUpdate + 2500000 < DateTime.Now.Ticks)
			{
				// A tick is 100 ns, so 2,500,000 ticks give the 250 ms window. Calls inside the
				// window are dropped unless progress reached 100, so the bar is still hidden at
				// the end.
				_lastProgressUpdate = DateTime.Now.Ticks ;
			}
			else if (progress != 100)
			{
				return;
			}
		
			// The callback may fire on the calculation thread, so the controls are changed through
			// SafeInvoke.
			this.SafeInvoke(() =>
						   {
							   // At 100 the bar and label hide; otherwise they are shown on the
							   // first update that gets through.
							   if (progress == 100)
							   {
								   pbar.Enabled = false;
								   pbar.Visible = false;
								   pbarlabel.Visible = false;
							   }
							   else if (!pbarlabel.Visible)
							   {
								   pbar.Enabled = true;
								   pbar.Visible = true;
								   pbarlabel.Visible = true;
							   }
							   pbar.Value = progress;
							   pbarlabel.Text = $"Day {Day}. Press ESC to cancel.";
						   });
		}

		private void subscribeChartEvents()
		{
			subscribeZoomScrollEvents();
			chart.MouseClick += chartMouseClickEventHandler;
			FormClosing += FrmMain_FormClosing;
			// KeyPreview makes the form receive Escape before the focused control does.
			KeyPreview = true;
			KeyDown += FrmMain_KeyPress;
		}

		private void FrmMain_KeyPress(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				// This cancels the token the running calculation was given; the task still runs
				// until the calculation checks the token.
				_udiUpdateTokenSource.Cancel();
				pbarlabel.Text = "Cancelled.";
			}
		}

		private void FrmMain_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Closing cancels any running calculation so it stops working on the zone.
			if (_udiUpdateTokenSource.Token.CanBeCanceled)
			{
				_udiUpdateTokenSource.Cancel();
			}
		}

		/// <summary>
		/// Safe to call more than once; the flag stops duplicate subscriptions, which would run
		/// chartZoomScrollChanged twice per event.
		/// </summary>
		private void subscribeZoomScrollEvents()
		{
			if (_subscribedZoomScrollEvents)
			{
				return;
			}

			_subscribedZoomScrollEvents = true;
			chart.PeZoomIn += chartZoomScrollChanged;
			chart.PeZoomOut += chartZoomScrollChanged;
			chart.PeHorzScroll += chartZoomScrollChanged;
		}

		private void unsubscribeZoomScrollEvents()
		{
			if (!_subscribedZoomScrollEvents)
			{
				return;
			}
			_subscribedZoomScrollEvents = false;
			chart.PeZoomIn -= chartZoomScrollChanged;
			chart.PeZoomOut -= chartZoomScrollChanged;
			chart.PeHorzScroll -= chartZoomScrollChanged;
		}

		private void initLocalClasses()
		{
			_fileHandler = new FileHandling();
			_fileHandler.DataChanged += DataChangedEventHandler;
		}

		/// <summary>
		/// The four subsets are filled by updateGraph in this index order: UDIs, UDIa, UDIe, UDIt.
		/// The Y axis is fixed to 0–100.
		/// </summary>
		private void setupInitialChartView()
		{

			// General
			chart.PePlot.Allow.StackedData = true;
			chart.PePlot.Method = SGraphPlottingMethod.StackedBars;
			chart.PeString.MainTitle = "CBDM Results";
			chart.PeString.SubTitle = "";
			chart.PeString.YAxisLabel = "UDI %";
			chart.PeString.XAxisLabel = "";
            chart.PeGrid.Option.YearLabelType = YearLabelType.Year_of_20th_or_21st_Century;
            fixYAxis(0, 100);
			chart.PeData.X.Clear();
			chart.PeData.Y.Clear();
			chart.PeColor.YAxis = Color.FromArgb(0x01, 0xF5, 0x66, 0x00); // Orange colour. Alpha = 1.
			chart.PeFont.Label.Bold = true;
			chart.PeUserInterface.Scrollbar.MouseDraggingX = true;
			chart.PeUserInterface.Scrollbar.MouseDraggingY = true;
			chart.PeSpecial.DpiX = 600;
			chart.PeSpecial.DpiY = 600;
			chart.PeConfigure.RenderEngine = RenderEngine.GDIPlus;
			chart.PeConfigure.AntiAliasGraphics = true;
			chart.PeConfigure.AntiAliasText = true;
			chart.PeUserInterface.Allow.Customization = false; // Right-click to Customize
			chart.PeData.DateTimeMode = true; // X Axis has dates
            chart.PeData.UsingXDataii = true; // Use X.Xii for X axis instead of letting it be a uniform range space over time.
            chart.PeData.Precision = DataPrecision.TwoDecimals;
			chart.PeUserInterface.Allow.Zooming = AllowZooming.Horizontal;
			chart.PeUserInterface.Scrollbar.ScrollingHorzZoom = true;
			// Subsets
			chart.PeData.Subsets = 4;
			chart.PeString.SubsetLabels[0] = "Supplementary";
			chart.PeString.SubsetLabels[1] = "Acceptable";
			chart.PeString.SubsetLabels[2] = "Excessive";
			chart.PeString.SubsetLabels[3] = "Target";
		}

		private void enableCustomRightClick()
		{
			// The library's own menu is hidden so a right-click opens cmRightClickChart through
			// chartMouseClickEventHandler.
			chart.PeUserInterface.Menu.Show = false;
		}

		private void setupInitialFormView()
		{
			// This replaces the designer format so the year is hidden; the pickers stay bounded to
			// 2005 by the designer.
			dpStart.Format = DateTimePickerFormat.Custom;
			dpStart.CustomFormat = "dd MMMM";
			dpEnd.Format = DateTimePickerFormat.Custom;
			dpEnd.CustomFormat = "dd MMMM";
		}

		/// <summary>
		/// A fixed min/max keeps the bar height scale the same across zones and scales.
		/// </summary>
		private void fixYAxis(int lower, int upper)
		{
			chart.PeGrid.Configure.ManualScaleControlY = ManualScaleControl.MinMax;
			chart.PeGrid.Configure.ManualMinY = lower;
			chart.PeGrid.Configure.ManualMaxY = upper;
		}
		#endregion

		#region Event Handling
		private void DataChangedEventHandler(object sender, ViewerData data)
		{
			// A null payload leaves the current zone list as it is.
			if (data == null)
			{
				return;
			}

			updateZoneSelectionList(data);
		}
		private void updateZoneSelectionList(ViewerData data)
		{
			cbxZones.Items.Clear();
			foreach (NormalCBDMZone zone in data.ZoneData)
			{
				// Each zone is wrapped in wrCBDMZone, the type every handler casts SelectedItem
				// to.
				cbxZones.Items.Add(new wrCBDMZone(zone));
			}
		}
		#endregion

		/// <summary>
		/// Besides firing on selection, this is called with null arguments by other handlers to
		/// recompute the selected zone. It builds arguments from _data, waits out any earlier run,
		/// runs the calculation on a background task, then redraws.
		/// </summary>
		private async void cbxZones_SelectedIndexChanged(object sender, EventArgs e)
		{
			wrCBDMZone zone = (wrCBDMZone)cbxZones.SelectedItem;

			if (zone == null || _data?.WeatherData == null)
			{
				return;
			}

			// Make sure our filter is populated
			_data.HourFilter = _data.HourFilter ?? new AnalysisPeriod(zone.StartHour, zone.EndHour, _data.WizardData.InterpolationIntervalMinutes);

			// The illuminance levels are cast to int, so fractional values are truncated.
			CalcAnnualMetricArgs calcArgs = new CalcAnnualMetricArgs();
			calcArgs.AcceptableLux = (int)_data.WizardData.AcceptableIlluminanceLevel;
			calcArgs.TargetLux = (int)_data.WizardData.TargetIlluminanceLevel;
			calcArgs.ExcessiveLux = (int)_data.WizardData.ExcessiveIlluminanceLevel;
			calcArgs.MapDirect = (int)_data.WizardData.MapDirectEff;
			calcArgs.MapDiffuse = (int)_data.WizardData.MapDiffuseEff;
			calcArgs.DiffuseRadiation = _data.WeatherData.DiffuseRadiation;
			calcArgs.GlobalRadiation = _data.WeatherData.GlobalRadiation;
			calcArgs.AnalysisPeriod = _data.HourFilter;
			var scale = getTimeScale();
			calcArgs.TimeSpan = scale;
			_CurrentScale = scale;

			// Cancel any calculation still running and wait for it to finish before starting this one.
			while (!_udiUpdateTask.IsCompleted)
			{
				// ContinueWith lets the await finish even if the old task faulted or was
				// cancelled. The loop checks the field again afterwards.
				_udiUpdateTokenSource.Cancel();
				await _udiUpdateTask.ContinueWith(t => { });
			}

			// The counter is reset before subscribing, so progress for this run counts from day 1.
			_progressCount = 1;
			zone.ProgressUpdate += updateProgress; // Start progress updates
			_udiUpdateTokenSource = new CancellationTokenSource();
			CancellationToken token = _udiUpdateTokenSource.Token;

			using (new HourGlass())
			{
				chart.Enabled = false; // Disable the chart while the calculations happen
			    // Calculation exceptions are caught inside the task and written to the console.
			    _udiUpdateTask = Task.Run(() =>
			    {
			        try
			        {
			            DateTime StartTime = DateTime.Now;
			            zone.CalculateAnnualMetrics(calcArgs, token);
			            Console.WriteLine($"Took {DateTime.Now.Subtract(StartTime).TotalMinutes} mins with {calcArgs.AnalysisPeriod.IntervalMinutes} mins intervals.");
			        }
			        catch (AggregateException ae)
			        {
			            Console.WriteLine("Aggregate Exception: " + ae.Message);
			        }
			        catch (Exception ex)
			        {
			            Console.WriteLine("Exception: " + ex.Message);
			        }
			    }, token);
			    await _udiUpdateTask;
			    chart.Enabled = true; // Re-enable
			}
			// Unsubscribing stops this handler from being attached twice if the zone is calculated
			// again. The graph is redrawn even after a cancelled run.
			zone.ProgressUpdate -= updateProgress; // Unsubscribe at the end
			updateGraph(zone);
		}

		private TimeScale getTimeScale()
		{
			// Auto picks the scale from the picker span: under 30 days is Daily, under 180 is
			// Weekly, otherwise Monthly. For example, 1 Jan to 15 Mar is 73 days, which gives
			// Weekly. The designer hides rbAuto.
			if (rbAuto.Checked)
			{
				TimeSpan span = dpEnd.Value.Subtract(dpStart.Value);
				if (span < new TimeSpan(30, 0, 0, 0, 0))
				{
					return TimeScale.Daily;
				}

				if (span < new TimeSpan(180, 0, 0, 0, 0))
				{
					return TimeScale.Weekly;
				}

				return TimeScale.Monthly;
			}

			if (rbDaily.Checked)
			{
				return TimeScale.Daily;
			}

			if (rbWeekly.Checked)
			{
				return TimeScale.Weekly;
			}

			if (rbMonthly.Checked)
			{
				return TimeScale.Monthly;
			}

			throw new InvalidOperationException("No time scale selected.");
		}

		/// <summary>
		/// The point count comes from UDIa, and the other series are read with the same index, so
		/// they must have at least that many points. Unchecked series keep the cleared values.
		/// </summary>
		private void updateGraph(wrCBDMZone zone)
		{
			if (zone?.UDIa == null)
			{
				return;
			}

			int points = zone.UDIa.xdata.Count();
			chart.PeData.Subsets = 4;
			chart.PeData.Points = points;
			chart.PeData.Xii.Clear();
			chart.PeData.Y.Clear();
			for (int i = 0; i < points; i++)
			{
				if (cbxUDIs.Checked)
				{
					chart.PeData.Xii[0, i] = zone.UDIs.xdata[i];
				}

				if (cbxUDIa.Checked)
				{
					chart.PeData.Xii[1, i] = zone.UDIa.xdata[i];
				}

				if (cbxUDIe.Checked)
				{
					chart.PeData.Xii[2, i] = zone.UDIe.xdata[i];
				}

				if (cbxUDIt.Checked)
				{
					chart.PeData.Xii[3, i] = zone.UDIt.xdata[i];
				}

				if (cbxUDIs.Checked)
				{
					chart.PeData.Y[0, i] = zone.UDIs.ydata[i];
				}

				if (cbxUDIa.Checked)
				{
					chart.PeData.Y[1, i] = zone.UDIa.ydata[i];

				}

				if (cbxUDIe.Checked)
				{
					chart.PeData.Y[2, i] = zone.UDIe.ydata[i];
				}

				if (cbxUDIt.Checked)
				{
					chart.PeData.Y[3, i] = zone.UDIt.ydata[i];
				}
			}

			switch (_CurrentScale)
			{
				case TimeScale.Daily:
					// Needed for spacing lines between bars
					chart.PePlot.Option.BarWidth = 0.023;
					chart.PePlot.Option.FixedSpmWidth = true;
					break;
				case TimeScale.Weekly:
					chart.PePlot.Option.FixedSpmWidth = false;
					chart.PePlot.Option.BarWidth = 5;
					break;
				case TimeScale.Monthly:
					chart.PePlot.Option.FixedSpmWidth = false;
					chart.PePlot.Option.BarWidth = 13;
					break;
				default:
					throw new ArgumentOutOfRangeException(nameof(_CurrentScale));
			}

			// Invalidate plus ReinitializeResetImage makes the chart rebuild from the new data and
			// bar settings.
			chart.Invalidate();
			chart.PeFunction.ReinitializeResetImage();
		}

		/// <summary>
		/// Redraws from the already calculated series without running the calculation again.
		/// </summary>
		private void cbxUDI_CheckedChanged(object sender, EventArgs e)
		{
			if (cbxZones.SelectedItem == null)
			{
				return;
			}
			updateGraph((wrCBDMZone)cbxZones.SelectedItem);
		}

		/// <summary>
		/// Detaching the handler around the assignment stops a programmatic change from running
		/// dateTime_ValueChanged again.
		/// </summary>
		private void setDateTimeWithoutTriggeringChangedEvent(DateTimePicker picker, DateTime value)
		{
			picker.ValueChanged -= dateTime_ValueChanged;
			picker.Value = value;
			picker.ValueChanged += dateTime_ValueChanged;
		}

		private void dateTime_ValueChanged(object sender, EventArgs e)
		{
			// Start is kept no later than end by copying one value onto the other.
			if (dpEnd.Value < dpStart.Value)
			{
				setDateTimeWithoutTriggeringChangedEvent(dpStart, dpEnd.Value);
			}

			if (dpStart.Value > dpEnd.Value)
			{
				setDateTimeWithoutTriggeringChangedEvent(dpEnd, dpStart.Value);
			}

			// Detached so that setting the zoom here does not fire chartZoomScrollChanged and
			// write back to the pickers.
			unsubscribeZoomScrollEvents();

			chart.PeGrid.Zoom.Mode = true;
			// minX is the start day at midnight. maxX adds 24h, 60m and 60s less the time of day,
			// so an end of 31 Mar 00:00:00 gives 1 Apr 01:01:00.
			DateTime minX = dpStart.Value.Subtract(new TimeSpan(dpStart.Value.Hour, dpStart.Value.Minute, dpStart.Value.Second));
			DateTime maxX = dpEnd.Value.Add(new TimeSpan(24 - dpEnd.Value.Hour, 60 - dpEnd.Value.Minute, 60 - dpEnd.Value.Second));
			chart.PeGrid.Zoom.MinX = minX.ToOADate(); // X axis is in OA Date format
			chart.PeGrid.Zoom.MaxX = maxX.ToOADate();
			subscribeZoomScrollEvents();

			// Update the time scale
			if (_CurrentScale != getTimeScale())
			{
				_CurrentScale = getTimeScale();
				cbxZones_SelectedIndexChanged(null, null);
			}
		}

		private void rbAverageMode_CheckedChanged(object sender, EventArgs e)
		{
			// CheckedChanged fires for both the button turned off and the one turned on, so only
			// the newly checked one triggers a recalculation.
			if (((RadioButton)sender).Checked)
			{
				var zone = (wrCBDMZone)cbxZones.SelectedItem;
				cbxZones_SelectedIndexChanged(null, null);
			}
		}

		/// <summary>
		/// Syncs chart zoom or scroll back into the pickers. Values are clamped to the pickers'
		/// MinDate/MaxDate, because setting Value outside that range throws.
		/// </summary>
		private void chartZoomScrollChanged(object sender, EventArgs e)
		{
			DateTime minX = DateTime.FromOADate(chart.PeGrid.Zoom.MinX);
			DateTime maxX = DateTime.FromOADate(chart.PeGrid.Zoom.MaxX);
			if (minX < dpStart.MinDate)
			{
				minX = dpStart.MinDate;
			}

			if (minX > dpStart.MaxDate)
			{
				minX = dpStart.MaxDate;
			}

			if (maxX < dpEnd.MinDate)
			{
				maxX = dpEnd.MinDate;
			}

			if (maxX > dpEnd.MaxDate)
			{
				maxX = dpEnd.MaxDate;
			}
			setDateTimeWithoutTriggeringChangedEvent(dpStart, minX);
			setDateTimeWithoutTriggeringChangedEvent(dpEnd, maxX);

			// Update the time scale
			if (_CurrentScale != getTimeScale())
			{
				_CurrentScale = getTimeScale();
				cbxZones_SelectedIndexChanged(null, null);
			}
		}

		private void chartMouseClickEventHandler(object sender, MouseEventArgs e)
		{
			if (e.Button != MouseButtons.Right)
			{
				return;
			}

			// The click position is relative to the chart, so the chart's Left/Top are added to
			// place the menu in form coordinates.
			cmRightClickChart.Show(this, new Point(e.X + ((Control)sender).Left, e.Y + ((Control)sender).Top));
		}

		private void resetZoomToolStripMenuItem_Click(object sender, EventArgs e)
		{
			Console.WriteLine(dpStart.MaxDate.ToString());
			// The pickers go back to their full range without firing events, and the chart zoom is
			// turned off.
			setDateTimeWithoutTriggeringChangedEvent(dpStart, dpStart.MinDate);
			setDateTimeWithoutTriggeringChangedEvent(dpEnd, dpEnd.MaxDate);
			chart.PeGrid.Zoom.Mode = false;
			chart.Invalidate();
		}

		private void btnWeather_Click(object sender, EventArgs e)
		{
			UserSettings userSettings = UserSettings.Default;
			// Passed by ref, so the file handler may replace the settings object. A recalculation
			// follows only when a zone is selected.
			_data = _fileHandler.PromptLoadWeatherData(_data, ref userSettings);
			if (cbxZones.SelectedItem == null)
			{
				return;
			}
			cbxZones_SelectedIndexChanged(null, null);
		}

		private void btnThresholds_Click(object sender, EventArgs e)
		{
			if (_data == null)
			{
				return;
			}
			frmThresholds dialog = new frmThresholds((int)_data.WizardData.AcceptableIlluminanceLevel, (int)_data.WizardData.TargetIlluminanceLevel, (int)_data.WizardData.ExcessiveIlluminanceLevel);
			dialog.StartPosition = FormStartPosition.CenterParent;
			dialog.ShowDialog();
			// Check if we have to make changes
			if (!dialog.UserCancelled)
			{
				_data.WizardData.AcceptableIlluminanceLevel = dialog.AcceptableLux;
				_data.WizardData.TargetIlluminanceLevel = dialog.TargetLux;
				_data.WizardData.ExcessiveIlluminanceLevel = dialog.ExcessiveLux;
				// Trigger update
				cbxZones_SelectedIndexChanged(null, null);
			}
		}

		private void btnDisplayHours_Click(object sender, EventArgs e)
		{
			frmDisplayHours dialog = new frmDisplayHours(_data.HourFilter);
			dialog.StartPosition = FormStartPosition.CenterParent;
			dialog.ShowDialog();
			// The filter is replaced by the dialog's result, then the selected zone is
			// recalculated.
			_data.HourFilter = dialog.GetHourlyArray();
			cbxZones_SelectedIndexChanged(null, null);
		}

		private void btnAnalyse_Click(object sender, EventArgs e)
		{
			var zone = (wrCBDMZone)cbxZones.SelectedItem;

			if (zone == null || _data?.WeatherData == null)
			{
				return;
			}
			// The button is disabled while the modal analysis window is open; the window gets
			// every listed zone as well as the selected one.
			btnAnalyse.Enabled = false;
			new frmLuxAnalysis(zone, _data, cbxZones.Items.Cast<wrCBDMZone>().ToList()) {StartPosition = FormStartPosition.CenterParent}.ShowDialog();
			btnAnalyse.Enabled = true;
		}

		private async void btnExport_Click(object sender, EventArgs e)
		{
			if (_data == null || _data?.WeatherData == null)
			{
				return;
			}

			var sfd = new SaveFileDialog();
			sfd.Filter = "Excel Files (*.xlsx)|*.xlsx";
			sfd.InitialDirectory = Path.GetDirectoryName(_data.FilePath);

			if (sfd.ShowDialog() != DialogResult.OK)
			{
				return;
			}
			DataExporter exporter = new DataExporter(_data, cbxZones.Items.Cast<wrCBDMZone>().ToList());
			frmGenericProgress dialog = new frmGenericProgress(exporter);
			dialog.StartPosition = FormStartPosition.CenterParent;
			dialog.SetTitle("Export Annual Data");
			// The export runs on the thread pool while the progress dialog is shown modally with
			// the exporter. Errors are shown in a message box from the worker thread.
			Task.Run(() =>
					 {
						 try
						 {
							 exporter.Export(sfd.FileName, 2, _data.HourFilter);
						 }
						 catch (Exception ex)
						 {
							 MessageBox.Show("Could not export data." + "Error was: " + ex.Message,
											 "Export Failed",
											 MessageBoxButtons.OK,
											 MessageBoxIcon.Error);
						 }
					 });
			dialog.ShowDialog();
			// ForceClose runs only if the dialog was not already closed and disposed.
			if (dialog != null && !dialog.IsDisposed)
			{
				dialog.ForceClose();
			}
		}
	}
}
