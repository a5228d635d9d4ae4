/*
 * Shows three numeric boxes preloaded from UserSettings. Report, which is also the accept button,
 * first writes the three values back and saves the settings. It then fills a ReportArgs from those
 * values, the description and the data's file path, and opens frmReport modally over this form for
 * the chosen zones.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using cbdmResultsViewer.Report;

namespace cbdmResultsViewer
{
	/// <summary>
	/// Asks for the ADI/MDI criteria (kept in the user settings) and shows the ADI/MDI report of the selected
	/// zone or of all zones.
	/// </summary>
	public class frmLuxAnalysis : Form
	{
		private readonly wrCBDMZone _zone;
		private readonly ViewerData _data;
		private readonly List<wrCBDMZone> _zones;

		private NumericUpDown nudADILux;
		private NumericUpDown nudADIHours;
		private NumericUpDown nudMDILux;
		private TextBox txtDescription;
		private CheckBox cbxAllZones;
		private Button btnReport;

		public frmLuxAnalysis(wrCBDMZone zone, ViewerData data, List<wrCBDMZone> zones)
		{
			InitializeComponent();
			_zone = zone;
			_data = data;
			_zones = zones;
			// NumericUpDown throws when a value is set outside its range, so each stored setting
			// must lie between 0 and the 1,000,000 maximum set in addRow.
			nudADILux.Value = UserSettings.Default.ADILux;
			nudADIHours.Value = UserSettings.Default.ADIHours;
			nudMDILux.Value = UserSettings.Default.MDILux;
		}

		private void btnReport_Click(object sender, EventArgs e)
		{
			UserSettings.Default.ADILux = (int)nudADILux.Value;
			UserSettings.Default.ADIHours = (int)nudADIHours.Value;
			UserSettings.Default.MDILux = (int)nudMDILux.Value;
			UserSettings.Default.Save();

			ReportArgs args = new ReportArgs();
			args.Parameters.RunName = Path.GetFileNameWithoutExtension(_data.FilePath);
			args.Parameters.FilePath = _data.FilePath;
			args.Parameters.ADI_Lux = (int)nudADILux.Value;
			args.Parameters.ADI_Hours = (int)nudADIHours.Value;
			args.Parameters.MDI_Lux = (int)nudMDILux.Value;
			args.Parameters.Description = txtDescription.Text;

			// With All zones ticked, the list given to the constructor is passed unchanged;
			// otherwise a new one-element list wraps the selected zone.
			List<wrCBDMZone> zones = cbxAllZones.Checked ? _zones : new List<wrCBDMZone> { _zone };
			new frmReport(zones, Common.getCalcArgsFromViewerData(_data), args) { StartPosition = FormStartPosition.CenterParent }.ShowDialog(this);
		}

		private NumericUpDown addRow(string name, string label, int row)
		{
			Controls.Add(new Label { Text = label, Location = new Point(12, 15 + row * 28), AutoSize = true });
			// Rows are 28 pixels apart, with the box 3 pixels higher than its label. Maximum is
			// raised to a million because NumericUpDown stops at 100 by default.
			var nud = new NumericUpDown { Name = name, Maximum = 1000000, Location = new Point(170, 12 + row * 28), Size = new Size(90, 20) };
			Controls.Add(nud);
			return nud;
		}

		private void InitializeComponent()
		{
			nudADILux = addRow("nudADILux", "ADI lux", 0);
			nudADIHours = addRow("nudADIHours", "ADI hours (more than)", 1);
			nudMDILux = addRow("nudMDILux", "MDI lux", 2);
			Controls.Add(new Label { Text = "Description", Location = new Point(12, 99), AutoSize = true });
			txtDescription = new TextBox { Name = "txtDescription", Location = new Point(170, 96), Size = new Size(160, 20) };
			cbxAllZones = new CheckBox { Name = "cbxAllZones", Text = "All zones", Location = new Point(12, 124), AutoSize = true };
			btnReport = new Button { Name = "btnReport", Text = "Report", Location = new Point(255, 150), Size = new Size(75, 23) };
			btnReport.Click += btnReport_Click;
			Controls.Add(txtDescription);
			Controls.Add(cbxAllZones);
			Controls.Add(btnReport);
			AcceptButton = btnReport;
			ClientSize = new Size(344, 185);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "frmLuxAnalysis";
			Text = "ADI / MDI Analysis";
		}
	}
}
