/*
 * Lays out an 11-row table. The first rows hold a 3 by 3 grid of text boxes under a header row,
 * and each later row has one labelled control. EnterForward copies the current user settings into
 * the boxes. isValid parses every box and writes the values to the settings only when all of them
 * pass. Choosing a weather year stores it in the WizardIO storage immediately, not when the page
 * is left.
 */
using System;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using DaylightAnalysis;

namespace DaylightAnalysisWizard.WizardControls
{
    /// <summary>
    /// Wizard page of the user's default settings: working plane height, grid size and area margin of the daylight
    /// factor, distribution and first zone calculations, the first zone sky factor target and method, and the
    /// permanent overshadowing hours and interval. Accepted values are stored in UserSettings. The weather year for
    /// APSH is picked here from a GALDAVIA file.
    /// </summary>
    public class ctrlDefaultSettings : ctrlBase
    {
        private UserSettings settings = UserSettings.get();
        private TableLayoutPanel table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 4, AutoScroll = true };
        /// <summary>
        /// In grid[r, c], r is the calculation (0 daylight factor, 1 distribution, 2 first zone)
        /// and c the value (0 working plane height, 1 grid size, 2 margin). calcSettings and the
        /// loops in EnterForward and isValid rely on this order.
        /// </summary>
        private TextBox[,] grid = new TextBox[3, 3];
        private TextBox txtSkyFactorTarget = new TextBox();
        private ComboBox cmbEFZMethod = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
        private TextBox txtPOStartHour = new TextBox(), txtPOEndHour = new TextBox(), txtPOInterval = new TextBox();
        private WizardIO storage = WizardIO.get();
        private TextBox txtWeatherFile = new TextBox { ReadOnly = true, Width = 200 };
        private Button btnWeatherFile = new Button { Text = "Browse..." };
        /// <summary>
        /// DisplayMember makes the combo box show each WeatherYear by its Name property.
        /// </summary>
        private ComboBox cmbWeatherYear = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, DisplayMember = "Name", Width = 200 };
        private OpenFileDialog dlgWeather = new OpenFileDialog { Title = "Weather File", Filter = "GALDAVIA weather files (*.galdavia)|*.galdavia|All files (*.*)|*.*" };

        public ctrlDefaultSettings()
        {
            string[] heads = { "", "Working plane height (m)", "Grid size (m)", "Area margin from walls (m)" };
            string[] rows = { "Daylight Factor", "Daylight Distribution", "Equivalent First Zone" };
            // Row 0 holds the headings, so the grid takes table rows 1 to 3 and columns 1 to 3,
            // after the label column.
            for (int c = 0; c < 4; c++) table.Controls.Add(new Label { Text = heads[c], AutoSize = true }, c, 0);
            for (int r = 0; r < 3; r++)
            {
                table.Controls.Add(new Label { Text = rows[r], AutoSize = true }, 0, r + 1);
                for (int c = 0; c < 3; c++)
                {
                    grid[r, c] = new TextBox();
                    table.Controls.Add(grid[r, c], c + 1, r + 1);
                }
            }
            // The method list holds the enum's names as strings. EnterForward selects by ToString,
            // and isValid converts back with Enum.Parse.
            cmbEFZMethod.Items.AddRange(Enum.GetNames(typeof(CSVFactory.EFZCalculatioMethod)));
            addRow(4, "EFZ sky factor target", txtSkyFactorTarget);
            addRow(5, "EFZ calculation method", cmbEFZMethod);
            addRow(6, "Overshadowing start hour", txtPOStartHour);
            addRow(7, "Overshadowing end hour", txtPOEndHour);
            addRow(8, "Overshadowing interval (minutes)", txtPOInterval);
            addRow(9, "Weather file (for APSH)", txtWeatherFile);
            // The browse button sits in column 3 of row 9, beside the file box, which spans
            // columns 1 and 2.
            table.Controls.Add(btnWeatherFile, 3, 9);
            addRow(10, "Weather year", cmbWeatherYear);
            table.SetColumnSpan(txtWeatherFile, 2);
            table.SetColumnSpan(cmbWeatherYear, 2);
            btnWeatherFile.Click += btnWeatherFile_Click;
            // Every selection is stored at once, including the automatic pick of the first year
            // after a file is loaded.
            cmbWeatherYear.SelectedIndexChanged += delegate { storage.WeatherYear = (WeatherYear)cmbWeatherYear.SelectedItem; };
            Controls.Add(table);
        }

        /// <summary>
        /// The file dialog starts in the last weather folder and remembers the new one; every year of the file is
        /// offered, the first one picked.
        /// </summary>
        private void btnWeatherFile_Click(object sender, EventArgs e)
        {
            // The folder is remembered before the file is opened, so a file that fails to open
            // still updates it.
            dlgWeather.InitialDirectory = settings.LastGALDAVIADirectory;
            if (dlgWeather.ShowDialog() != DialogResult.OK) return;
            settings.LastGALDAVIADirectory = Path.GetDirectoryName(dlgWeather.FileName);
            GALDAVIA.Document weatherdoc = new GALDAVIA.Document();
            if (!weatherdoc.openReadOnly(dlgWeather.FileName))
            {
                MessageBox.Show("Couldn't open weather.", "Weather File", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            txtWeatherFile.Text = dlgWeather.FileName;
            cmbWeatherYear.Items.Clear();
            addWeatherYears(weatherdoc.weatherRoot);
            // The weather document is closed only after each WeatherYear has been built from it.
            weatherdoc.close();
            // A file with no years leaves nothing selected.
            if (cmbWeatherYear.Items.Count > 0) cmbWeatherYear.SelectedIndex = 0;
        }

        private void addWeatherYears(GALDAVIA.WeatherFolder folder)
        {
            // This folder's years come first, then each child folder's years recursively, with
            // indices from 1 until the first null.
            for (int i = 1; folder.weatherYears(i) != null; i++) cmbWeatherYear.Items.Add(new WeatherYear(folder.weatherYears(i)));
            for (int i = 1; folder.childFolders(i) != null; i++) addWeatherYears(folder.childFolders(i));
        }

        private void addRow(int row, string text, Control control)
        {
            table.Controls.Add(new Label { Text = text, AutoSize = true }, 0, row);
            table.Controls.Add(control, 1, row);
        }

        private DaylightSettings[] calcSettings
        {
            // A new array on each call; its order matches the grid rows.
            get { return new DaylightSettings[] { settings.AverageDaylightFactor, settings.DaylightDistribution, settings.EquivalentFirstZone }; }
        }

        public override void EnterForward()
        {
            DaylightSettings[] s = calcSettings;
            for (int r = 0; r < 3; r++)
            {
                // The invariant culture writes a dot as the decimal separator, matching the
                // invariant parse in isValid, so values round-trip in any locale.
                grid[r, 0].Text = s[r].WorkingPlaneHeight.ToString(CultureInfo.InvariantCulture);
                grid[r, 1].Text = s[r].DisplayGridSize.ToString(CultureInfo.InvariantCulture);
                grid[r, 2].Text = s[r].AreaMarginFromWalls.ToString(CultureInfo.InvariantCulture);
            }
            txtSkyFactorTarget.Text = settings.EquivalentFirstZone.SkyFactorTarget.ToString(CultureInfo.InvariantCulture);
            // The enum name selects the matching string item added in the constructor.
            cmbEFZMethod.SelectedItem = settings.EFZCalculationMethod.ToString();
            txtPOStartHour.Text = settings.PO_StartHour.ToString();
            txtPOEndHour.Text = settings.PO_EndHour.ToString();
            txtPOInterval.Text = settings.PO_Interval_Minutes.ToString();
        }

        /// <summary>Every value must be a positive number (hours 0 to 24, start before end) before the page is left.</summary>
        public override bool isValid()
        {
            float[,] values = new float[3, 3];
            double skyFactor;
            int start, end, interval;
            bool ok = true;
            for (int r = 0; r < 3; r++)
                for (int c = 0; c < 3; c++)
                    ok &= float.TryParse(grid[r, c].Text, NumberStyles.Float, CultureInfo.InvariantCulture, out values[r, c]) && values[r, c] > 0;
            ok &= double.TryParse(txtSkyFactorTarget.Text, NumberStyles.Float, CultureInfo.InvariantCulture, out skyFactor) && skyFactor > 0;
            // & rather than && makes all three parses run, so start, end and interval are all
            // assigned before the range checks; a failed parse leaves its value 0.
            ok &= int.TryParse(txtPOStartHour.Text, out start) & int.TryParse(txtPOEndHour.Text, out end) & int.TryParse(txtPOInterval.Text, out interval);
            // Start must be 0 or more, end 24 or less, start strictly before end, and the interval
            // at least 1. For example, 9 to 15 with 30 passes, but 15 to 9 fails.
            ok = ok && start >= 0 && end <= 24 && start < end && interval > 0;
            if (!ok)
            {
                MessageBox.Show("Please enter positive numbers for every setting, with the overshadowing start hour before the end hour.", "Default Settings", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
            // Nothing has been written before this point, so a rejected page leaves every setting
            // as it was.
            DaylightSettings[] s = calcSettings;
            for (int r = 0; r < 3; r++)
            {
                s[r].WorkingPlaneHeight = values[r, 0];
                s[r].DisplayGridSize = values[r, 1];
                s[r].AreaMarginFromWalls = values[r, 2];
            }
            settings.EquivalentFirstZone.SkyFactorTarget = skyFactor;
            // The stored method is parsed back from the selected name string.
            settings.EFZCalculationMethod = (CSVFactory.EFZCalculatioMethod)Enum.Parse(typeof(CSVFactory.EFZCalculatioMethod), (string)cmbEFZMethod.SelectedItem);
            settings.PO_StartHour = start;
            settings.PO_EndHour = end;
            settings.PO_Interval_Minutes = interval;
            return true;
        }
    }
}
