/*
 * Preloads three numeric boxes with the given thresholds and exposes their current values as whole
 * lux. UserCancelled starts true and only OK clears it, so callers should check it before reading
 * the values.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace cbdmResultsViewer
{
	/// <summary>
	/// Asks for the acceptable, target and excessive illuminance (lux) of the UDI bands.
	/// </summary>
	public class frmThresholds : Form
	{
		private NumericUpDown nudAcceptable;
		private NumericUpDown nudTarget;
		private NumericUpDown nudExcessive;
		private Button btnOK;
		private Button btnCancel;

		public bool UserCancelled { get; private set; } = true;
		public int AcceptableLux { get { return (int)nudAcceptable.Value; } }
		public int TargetLux { get { return (int)nudTarget.Value; } }
		public int ExcessiveLux { get { return (int)nudExcessive.Value; } }

		public frmThresholds(int acceptableLux, int targetLux, int excessiveLux)
		{
			InitializeComponent();
			// A threshold below 0 or above the 1,000,000 maximum would make NumericUpDown throw
			// here.
			nudAcceptable.Value = acceptableLux;
			nudTarget.Value = targetLux;
			nudExcessive.Value = excessiveLux;
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			UserCancelled = false;
			DialogResult = DialogResult.OK;
		}

		private NumericUpDown addRow(string label, int row)
		{
			Controls.Add(new Label { Text = label, Location = new Point(12, 15 + row * 28), AutoSize = true });
			// The control name comes from the label's first word, so "Acceptable (lux)" gives
			// nudAcceptable.
			var nud = new NumericUpDown { Name = "nud" + label.Split(' ')[0], Maximum = 1000000, Location = new Point(130, 12 + row * 28), Size = new Size(90, 20) };
			Controls.Add(nud);
			return nud;
		}

		private void InitializeComponent()
		{
			nudAcceptable = addRow("Acceptable (lux)", 0);
			nudTarget = addRow("Target (lux)", 1);
			nudExcessive = addRow("Excessive (lux)", 2);
			btnOK = new Button { Name = "btnOK", Text = "OK", Location = new Point(64, 100), Size = new Size(75, 23) };
			btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(145, 100), Size = new Size(75, 23) };
			btnOK.Click += btnOK_Click;
			Controls.Add(btnOK);
			Controls.Add(btnCancel);
			AcceptButton = btnOK;
			CancelButton = btnCancel;
			ClientSize = new Size(234, 135);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "frmThresholds";
			Text = "Thresholds";
		}
	}
}
