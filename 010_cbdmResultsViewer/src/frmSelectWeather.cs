/*
 * Opens the weather document read-only, flattens its folder tree into the list box, and preselects
 * the first year whose isNear accepts the given coordinates, or none. OK stores the choice in
 * SelectedWeather only when a row is selected. Cancel closes the form through its DialogResult.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace cbdmResultsViewer
{
	/// <summary>
	/// Lists the weather years of a GALDAVIA file, with the first one near the given location selected.
	/// </summary>
	public class frmSelectWeather : Form
	{
		private ListBox lstYears;
		private Button btnOK;
		private Button btnCancel;

		public wrWeatherYear SelectedWeather { get; private set; }

		public frmSelectWeather(string galdaviaPath, float longitude, float latitude)
		{
			InitializeComponent();
			GALDAVIA.Document doc = new GALDAVIA.Document();
			if (!doc.openReadOnly(galdaviaPath))
			{
				MessageBox.Show("Couldn't open galdavia file: " + galdaviaPath);
				// When the file can't be opened the list stays empty, so OK does nothing and only
				// Cancel closes the dialog.
				return;
			}
			lstYears.Items.AddRange(getWeatherYears(doc.weatherRoot).ToArray());
			lstYears.SelectedItem = lstYears.Items.Cast<wrWeatherYear>().FirstOrDefault(wy => wy.isNear(longitude, latitude));
		}

		/// <summary>
		/// Every weather year of the folder and, after them, of its child folders (both numbered from 1).
		/// </summary>
		public static List<wrWeatherYear> getWeatherYears(GALDAVIA.WeatherFolder folder)
		{
			var years = new List<wrWeatherYear>();
			// Both loops stop at the first null index, counting from 1. This folder's years come
			// first, then each child folder's years, depth first.
			for (int i = 1; folder.weatherYears(i) != null; i++)
			{
				years.Add(new wrWeatherYear(folder.weatherYears(i)));
			}
			for (int i = 1; folder.childFolders(i) != null; i++)
			{
				years.AddRange(getWeatherYears(folder.childFolders(i)));
			}
			return years;
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			if (lstYears.SelectedItem == null)
			{
				return;
			}
			SelectedWeather = (wrWeatherYear)lstYears.SelectedItem;
			SelectedWeather.DetachCom();
			DialogResult = DialogResult.OK;
		}

		private void InitializeComponent()
		{
			lstYears = new ListBox { Name = "lstYears", Location = new Point(12, 12), Size = new Size(260, 160) };
			btnOK = new Button { Name = "btnOK", Text = "OK", Location = new Point(116, 180), Size = new Size(75, 23) };
			btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(197, 180), Size = new Size(75, 23) };
			btnOK.Click += btnOK_Click;
			Controls.Add(lstYears);
			Controls.Add(btnOK);
			Controls.Add(btnCancel);
			AcceptButton = btnOK;
			CancelButton = btnCancel;
			ClientSize = new Size(284, 215);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "frmSelectWeather";
			Text = "Select Weather";
		}
	}
}
