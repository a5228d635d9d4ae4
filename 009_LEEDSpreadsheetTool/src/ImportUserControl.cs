/*
 * A wizard page that collects an .npo input path, a source workbook path, a destination .xlsm
 * path, a LEED version and a unit system, then runs the import on a background task.
 * importButton_Click checks the paths and any overwrite, saves the source path under the selected
 * version's user setting, and starts runImport through Task.Run. runImport reads the inputs on the
 * UI thread, disables the inputs and the wizard buttons, and calls TasImportController.fullImport
 * with this control so progress comes back through UpdateProgress. The run's outcome is stored in
 * completeImport, which Validate reports to the wizard, and the controller is kept for
 * getTasImportController only when the run succeeds.
 */
using EDSL;
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Windows.Forms;

namespace LEEDSpreadsheetTool {
    public class ImportUserControl : PnlBase {
        /// <summary>
        /// Defaults to false and is reset to false at the start of every run, so Validate blocks
        /// the wizard until a run returns true.
        /// </summary>
        private bool completeImport;
        /// <summary>
        /// A new controller is created for each run; after a failed run it is closed and set back
        /// to null.
        /// </summary>
        private TasImportController importController;
        private Wizard wizard;

        private System.ComponentModel.IContainer components = null;
        private TextBox tbNPOFilePath;
        private Button changeFilePath;
        private Label label5;
        private Label progressLabel;
        private Button importButton;
        private ProgressBar progressBar1;
        private Panel panel1;
        private ComboBox cbUnits;
        private ComboBox cbLeedVersion;
        private Label label1;
        private Label unitsLabel;
        private Label label2;
        private Button btnOriginalXLSpath;
        private TextBox tbOriginalXLSpath;
        private Button btnExcelPath;
        private Label label3;
        private TextBox tbNewXLSpath;
        /// <summary>
        /// The inputs that runImport disables while an import is running and re-enables afterwards.
        /// </summary>
        private List<Control> _ctrls = new List<Control>();

        public ImportUserControl(Wizard wizard) {
            this.wizard = wizard;
            InitializeComponent();

            this.tbNPOFilePath.Text = "";
            this.cbUnits.SelectedIndex = 0;
            // Moving from no selection to index 0 raises comboBox2_SelectedIndexChanged, which
            // fills the source path from v2009pathGuess and calls GuessNewPath.
            this.cbLeedVersion.SelectedIndex = 0;

            // Overwrites whatever the version handler just filled in with the stored 2009 setting
            // as it is.
            tbOriginalXLSpath.Text = Properties.Settings.Default.v2009path;

            var args = Environment.GetCommandLineArgs();
            // args[0] is the executable, so a single extra argument is taken as the .npo path. The
            // version is still 2009 here, so C:\jobs\Office.npo gives C:\jobs\Office LEED
            // v2009.xlsm.
            if (args.Length == 2) {
                tbNPOFilePath.Text = args[1];
                GuessNewPath();
            }

            _ctrls.Add(tbNPOFilePath);
            _ctrls.Add(tbOriginalXLSpath);
            _ctrls.Add(tbNewXLSpath);
            _ctrls.Add(btnExcelPath);
            _ctrls.Add(btnOriginalXLSpath);
            _ctrls.Add(cbUnits);
            _ctrls.Add(importButton);
            _ctrls.Add(changeFilePath);
            _ctrls.Add(cbLeedVersion);
            _ctrls.Add(cbUnits);
        }

        private void changeFilePath_Click(object sender, EventArgs e) {
            var ofd = new OpenFileDialog();

            string dir = "";
            if (!string.IsNullOrEmpty(this.tbNPOFilePath.Text)) {
                // GetDirectoryName throws on malformed paths; the error is swallowed and the
                // dialog falls back to C:\.
                try {
                    dir = Path.GetDirectoryName(this.tbNPOFilePath.Text);
                }
                catch { }
            }
            if (string.IsNullOrEmpty(dir)) {
                ofd.InitialDirectory = "C:\\";
            }
            else {
                ofd.InitialDirectory = dir;
            }
            ofd.Title = "Select File";
            ofd.CheckFileExists = true;
            ofd.CheckPathExists = true;
            ofd.Filter = "Tas 90.1 studio files (*.npo)|*.npo|All files (*.*)|*.*";
            ofd.FilterIndex = 1;
            ofd.RestoreDirectory = true;
            ofd.ReadOnlyChecked = true;
            if (ofd.ShowDialog() == DialogResult.OK) {
                string path = ofd.FileName;
                this.tbNPOFilePath.Text = path;
                GuessNewPath();
            }
        }

        /// <summary>
        /// Called by fullImport from the worker thread. Invoke is synchronous, so the worker waits
        /// until the bar and label are repainted. progVal must lie within the bar's
        /// Minimum..Maximum, or setting Value throws.
        /// </summary>
        public void UpdateProgress(int progVal, string message) {
            Action progAction = () => {
                this.progressBar1.Value = progVal;
                this.progressLabel.Text = message;
                this.Refresh();
            };

            if (this.progressBar1.InvokeRequired) {
                this.Invoke(new MethodInvoker(() => { progAction(); }));
            }
            else {
                progAction();
            }
        }

        /// <summary>
        /// Runs on a thread-pool thread started by importButton_Click.
        /// </summary>
        public void runImport() {
            string npoPath = null;
            int unitType = 0;
            int leedVersion = 0;
            string xlsPath = null;
            Action prepWork = () => {
                foreach (var ctrl in this._ctrls) {
                    ctrl.Enabled = false;
                }
                this.wizard.wizardForm1.LockControls();
                npoPath = this.tbNPOFilePath.Text;
                unitType = this.cbUnits.SelectedIndex;
                leedVersion = this.cbLeedVersion.SelectedIndex;
                xlsPath = this.tbNewXLSpath.Text;
            };
            // Invoke blocks until prepWork has finished, so the captured locals are filled before
            // the controller is built from them.
            if (this.importButton.InvokeRequired) {
                this.Invoke(new MethodInvoker(() => { prepWork(); }));
            }
            else {
                prepWork();
            }

            // unitType and leedVersion are the raw combo indices: 0 is SI or 2009, and 1 is IP or
            // v4.
            importController = new TasImportController(npoPath, unitType, leedVersion, xlsPath);
            
            completeImport = false;
            // If fullImport throws, the import is treated as failed and the controls and the
            // wizard are unlocked below.
            try {
                completeImport = importController.fullImport(this);
            }
            catch (Exception ex) {
                completeImport = false;
                UpdateProgress(0, ex.Message);
            }

            // Dropping the controller makes getTasImportController return null, and the next
            // attempt starts with a new one.
            if (!completeImport) {
                importController.CloseAll();
                importController = null;
            }

            this.wizard.wizardForm1.UnlockControls();
            // The inputs are re-enabled only on this cross-thread path. On failure the bar goes
            // back to 0, but the error text stays in the label.
            if (this.importButton.InvokeRequired) {
                this.Invoke(new MethodInvoker(() => {
                    foreach (var ctrl in this._ctrls) {
                        ctrl.Enabled = true;
                    }
                    if (!completeImport) {
                        this.progressBar1.Value = 0;
                    }
                }));
            }
        }

        public string getTextBox1Text() {
            return this.tbNPOFilePath.Text;
        }

        public void setTextBox1Text(string stringIn) {
            this.tbNPOFilePath.Text = stringIn;
        }

        private async void importButton_Click(object sender, EventArgs e) {
            // This runs before any check, so an empty destination becomes ".xlsm", and
            // "report.xls" becomes "report.xls.xlsm".
            if(Path.GetExtension(this.tbNewXLSpath.Text).ToUpperInvariant() != ".XLSM") {
                this.tbNewXLSpath.Text += ".xlsm";
            }

            if (string.IsNullOrEmpty(this.tbNPOFilePath.Text)) {
                MessageBox.Show("No NPO file specified.");
                return;
            }
            if (!File.Exists(this.tbNPOFilePath.Text)) {
                MessageBox.Show("Specified NPO file does not exist.");
                return;
            }



            if (string.IsNullOrEmpty(this.tbOriginalXLSpath.Text)) {
                MessageBox.Show("No Excel file specified.");
                return;
            }
            if (!File.Exists(this.tbOriginalXLSpath.Text)) {
                MessageBox.Show("Specified Excel file does not exist.");
                return;
            }



            // The overwrite is confirmed first, and only then is the file tested for a lock held
            // by another process.
            if (File.Exists(this.tbNewXLSpath.Text)) {
                var response = MessageBox.Show($"A file already exists at {this.tbNewXLSpath.Text}. Overwrite?", "Overwrite target file?", MessageBoxButtons.YesNo);
                if (response != DialogResult.Yes) {
                    return;
                }

                if(FileIsLocked(this.tbNewXLSpath.Text)) {
                    MessageBox.Show($"The file at {this.tbNewXLSpath.Text} is currently in use and cannot be replaced.", "Cannot continue");
                    return;
                }
            }

            // For a bare name such as "report.xlsm", GetDirectoryName returns "", Directory.Exists
            // is false, and the import is refused.
            if (!Directory.Exists(Path.GetDirectoryName(this.tbNewXLSpath.Text))) {
                MessageBox.Show($"The destination \"{this.tbNewXLSpath.Text}\" targets a folder that does not exist.", "Cannot continue");
                return;
            }



            // The path is saved under index 1 as v4path and under any other index as v2009path. It
            // is persisted before the import, so it is kept even if the import fails.
            if (this.cbLeedVersion.SelectedIndex == 1) {
                Properties.Settings.Default.v4path = this.tbOriginalXLSpath.Text;
            }
            else {
                Properties.Settings.Default.v2009path = this.tbOriginalXLSpath.Text;
            }
            Properties.Settings.Default.Save();

            // Awaiting keeps the UI responsive. An exception raised in runImport outside
            // fullImport is rethrown here on the UI thread.
            await System.Threading.Tasks.Task.Run(() => { this.runImport(); });
        }

        /// <returns>True if file is locked, false if not.</returns>
        private bool FileIsLocked(string filepath) {
            // File.Open with only a mode asks for read/write access with no sharing, so any other
            // open handle makes it fail. Any IOException counts as locked, including a file
            // deleted in the meantime. Other exception types propagate.
            FileStream stream = null;
            try {
                stream = File.Open(filepath, System.IO.FileMode.Open);
                return false;
            }
            catch (IOException) {
                return true;
            }
            finally {
                if (stream != null)
                    stream.Close();
            }
        }


        public override bool Validate() {
            // Check to see if importer returned false.
            // This is how we can prevent the next button
            // from being available when something fails.
            return completeImport;
        }

        /// <summary>
        /// Returns null before the first run and after a failed one.
        /// </summary>
        public TasImportController getTasImportController() {
            return this.importController;
        }

        /// <summary>
        /// The dialog opens in the .npo file's folder, not the folder of the current source path.
        /// </summary>
        private void btnOriginalXLSpath_Click(object sender, EventArgs e) {
            var ofd = new OpenFileDialog();

            string dir = "";
            if (!string.IsNullOrEmpty(this.tbNPOFilePath.Text)) {
                try {
                    dir = Path.GetDirectoryName(this.tbNPOFilePath.Text);
                }
                catch { }
            }
            if (string.IsNullOrEmpty(dir)) {
                ofd.InitialDirectory = "C:\\";
            }
            else {
                ofd.InitialDirectory = dir;
            }
            ofd.Title = "Select File";
            ofd.CheckFileExists = true;
            ofd.CheckPathExists = true;
            ofd.Filter = "Excel Files (*.xlsm)|*.xlsm|All files (*.*)|*.*";
            ofd.FilterIndex = 1;
            ofd.RestoreDirectory = true;
            ofd.ReadOnlyChecked = true;
            if (ofd.ShowDialog() == DialogResult.OK) {
                string path = ofd.FileName;
                this.tbOriginalXLSpath.Text = path;
            }
        }

        /// <summary>
        /// Index 0 means LEED 2009. Changing the version replaces the source path with that
        /// version's guess and swaps the version tag in the destination.
        /// </summary>
        private void comboBox2_SelectedIndexChanged(object sender, EventArgs e) {
            if (this.cbLeedVersion.SelectedIndex == 0) {
                this.tbOriginalXLSpath.Text = v2009pathGuess();
            }
            else {
                this.tbOriginalXLSpath.Text = v4pathGuess();
            }
            GuessNewPath();
        }

        /// <summary>
        /// A non-empty stored v4path wins. Otherwise it returns the first file in the registry's
        /// TasFiles folder whose full path contains "v4" and whose extension contains ".xls" (which
        /// matches .xls, .xlsx or .xlsm). It falls back to the empty or null setting.
        /// </summary>
        private string v4pathGuess() {
            var old = Properties.Settings.Default.v4path;
            if(string.IsNullOrEmpty(old)) {
                // GetValue returns null when the key is missing and "" when only the value is
                // missing; both skip the scan.
                var path = (string)Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\\Software\\EDSL\\TasManager\\TasFiles", "Path", "");
                if(!string.IsNullOrEmpty(path) && Directory.Exists(path)) {
                    var files = Directory.GetFiles(path);
                    foreach (var file in files) {
                        if(file.Contains("v4") && Path.GetExtension(file).ToLowerInvariant().Contains(".xls")) {
                            return file;
                        }
                    }
                }
            }
            return old;
        }

        /// <summary>
        /// Same lookup as v4pathGuess, using the v2009path setting and the "v2009" marker.
        /// </summary>
        private string v2009pathGuess() {
            var old = Properties.Settings.Default.v2009path;
            if (string.IsNullOrEmpty(old)) {
                var path = (string)Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\\Software\\EDSL\\TasManager\\TasFiles", "Path", "");
                if (!string.IsNullOrEmpty(path) && Directory.Exists(path)) {
                    var files = Directory.GetFiles(path);
                    foreach (var file in files) {
                        if (file.Contains("v2009") && Path.GetExtension(file).ToLowerInvariant().Contains(".xls")) {
                            return file;
                        }
                    }
                }
            }
            return old;
        }

        private void GuessNewPath() {
            // An existing destination is only retagged: "Office LEED v4.xlsm" becomes "Office LEED
            // v2009.xlsm" and back again. Names without those exact case-sensitive endings are
            // left unchanged.
            if (!string.IsNullOrEmpty(this.tbNewXLSpath.Text)) {
                if (this.cbLeedVersion.SelectedIndex == 0) {
                    this.tbNewXLSpath.Text = this.tbNewXLSpath.Text.Replace("v4.xlsm", "v2009.xlsm");
                }
                else {
                    this.tbNewXLSpath.Text = this.tbNewXLSpath.Text.Replace("v2009.xlsm", "v4.xlsm");
                }

                return;
            }

            if (string.IsNullOrEmpty(this.tbNPOFilePath.Text)) {
                return;
            }

            // A bare .npo name gives an empty folder, so the result is a relative name such as
            // "Office LEED v4.xlsm".
            var directoryName = Path.GetDirectoryName(this.tbNPOFilePath.Text);
            var fileName = Path.GetFileNameWithoutExtension(this.tbNPOFilePath.Text);

            string leedTag;
            if(this.cbLeedVersion.SelectedIndex == 0) {
                leedTag = " LEED v2009";
            }
            else {
                leedTag = " LEED v4";
            }

            fileName = $"{fileName}{leedTag}.xlsm";
            this.tbNewXLSpath.Text = Path.Combine(directoryName, fileName);
        }

        private void button1_Click(object sender, EventArgs e) {
            var sfd = new SaveFileDialog();

            string dir = "";
            if (!string.IsNullOrEmpty(this.tbNPOFilePath.Text)) {
                try {
                    dir = Path.GetDirectoryName(this.tbNPOFilePath.Text);
                }
                catch { }
            }
            if (string.IsNullOrEmpty(dir)) {
                sfd.InitialDirectory = "C:\\";
            }
            else {
                sfd.InitialDirectory = dir;
            }

            sfd.Title = "Choose a destination for the new file";
            sfd.Filter = "Excel Files (*.xlsm)|*.xlsm|All files (*.*)|*.*";
            sfd.FilterIndex = 1;
            sfd.RestoreDirectory = true;
            
            if (sfd.ShowDialog() == DialogResult.OK) {
                string path = sfd.FileName;
                // An extension other than .xlsm is appended to, not replaced: "plan.xls" becomes
                // "plan.xls.xlsm".
                if (Path.GetExtension(path).ToUpperInvariant() != ".XLSM") {
                    path += ".xlsm";
                }
                this.tbNewXLSpath.Text = path;
            }
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnExcelPath = new System.Windows.Forms.Button();
            this.label3 = new System.Windows.Forms.Label();
            this.tbNewXLSpath = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.btnOriginalXLSpath = new System.Windows.Forms.Button();
            this.tbOriginalXLSpath = new System.Windows.Forms.TextBox();
            this.cbLeedVersion = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.unitsLabel = new System.Windows.Forms.Label();
            this.cbUnits = new System.Windows.Forms.ComboBox();
            this.progressBar1 = new System.Windows.Forms.ProgressBar();
            this.label5 = new System.Windows.Forms.Label();
            this.progressLabel = new System.Windows.Forms.Label();
            this.changeFilePath = new System.Windows.Forms.Button();
            this.importButton = new System.Windows.Forms.Button();
            this.tbNPOFilePath = new System.Windows.Forms.TextBox();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.btnExcelPath);
            this.panel1.Controls.Add(this.label3);
            this.panel1.Controls.Add(this.tbNewXLSpath);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.btnOriginalXLSpath);
            this.panel1.Controls.Add(this.tbOriginalXLSpath);
            this.panel1.Controls.Add(this.cbLeedVersion);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.unitsLabel);
            this.panel1.Controls.Add(this.cbUnits);
            this.panel1.Controls.Add(this.progressBar1);
            this.panel1.Controls.Add(this.label5);
            this.panel1.Controls.Add(this.progressLabel);
            this.panel1.Controls.Add(this.changeFilePath);
            this.panel1.Controls.Add(this.importButton);
            this.panel1.Controls.Add(this.tbNPOFilePath);
            this.panel1.Location = new System.Drawing.Point(33, 30);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(475, 269);
            this.panel1.TabIndex = 27;
            // 
            // btnExcelPath
            // 
            this.btnExcelPath.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnExcelPath.Location = new System.Drawing.Point(446, 149);
            this.btnExcelPath.Name = "button1";
            this.btnExcelPath.Size = new System.Drawing.Size(24, 23);
            this.btnExcelPath.TabIndex = 36;
            this.btnExcelPath.Text = "...";
            this.btnExcelPath.UseVisualStyleBackColor = true;
            this.btnExcelPath.Click += new System.EventHandler(this.button1_Click);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(32, 133);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(121, 13);
            this.label3.TabIndex = 35;
            this.label3.Text = "Create new Excel file at:";
            // 
            // tbNewXLSpath
            // 
            this.tbNewXLSpath.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbNewXLSpath.Location = new System.Drawing.Point(18, 152);
            this.tbNewXLSpath.Name = "tbNewXLSpath";
            this.tbNewXLSpath.Size = new System.Drawing.Size(422, 20);
            this.tbNewXLSpath.TabIndex = 34;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(32, 85);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(143, 13);
            this.label2.TabIndex = 33;
            this.label2.Text = "Excel File Path (Original File):";
            // 
            // btnOriginalXLSpath
            // 
            this.btnOriginalXLSpath.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOriginalXLSpath.Location = new System.Drawing.Point(446, 101);
            this.btnOriginalXLSpath.Name = "btnOriginalXLSpath";
            this.btnOriginalXLSpath.Size = new System.Drawing.Size(24, 23);
            this.btnOriginalXLSpath.TabIndex = 32;
            this.btnOriginalXLSpath.Text = "...";
            this.btnOriginalXLSpath.UseVisualStyleBackColor = true;
            this.btnOriginalXLSpath.Click += new System.EventHandler(this.btnOriginalXLSpath_Click);
            // 
            // tbOriginalXLSpath
            // 
            this.tbOriginalXLSpath.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbOriginalXLSpath.Location = new System.Drawing.Point(18, 104);
            this.tbOriginalXLSpath.Name = "tbOriginalXLSpath";
            this.tbOriginalXLSpath.Size = new System.Drawing.Size(422, 20);
            this.tbOriginalXLSpath.TabIndex = 31;
            // 
            // cbLeedVersion
            // 
            this.cbLeedVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbLeedVersion.FormattingEnabled = true;
            this.cbLeedVersion.Items.AddRange(new object[] {
            "Leed 2009",
            "Leed V4"});
            this.cbLeedVersion.Location = new System.Drawing.Point(108, 54);
            this.cbLeedVersion.Name = "comboBox2";
            this.cbLeedVersion.Size = new System.Drawing.Size(87, 21);
            this.cbLeedVersion.TabIndex = 30;
            this.cbLeedVersion.SelectedIndexChanged += new System.EventHandler(this.comboBox2_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(29, 57);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(73, 13);
            this.label1.TabIndex = 29;
            this.label1.Text = "LEED Version";
            // 
            // unitsLabel
            // 
            this.unitsLabel.AutoSize = true;
            this.unitsLabel.Location = new System.Drawing.Point(284, 57);
            this.unitsLabel.Name = "unitsLabel";
            this.unitsLabel.Size = new System.Drawing.Size(31, 13);
            this.unitsLabel.TabIndex = 28;
            this.unitsLabel.Text = "Units";
            // 
            // cbUnits
            // 
            this.cbUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbUnits.FormattingEnabled = true;
            this.cbUnits.Items.AddRange(new object[] {
            "SI Units (Metric)",
            "IP Units (US)"});
            this.cbUnits.Location = new System.Drawing.Point(321, 54);
            this.cbUnits.Name = "comboBox1";
            this.cbUnits.Size = new System.Drawing.Size(119, 21);
            this.cbUnits.TabIndex = 27;
            // 
            // progressBar1
            // 
            this.progressBar1.Location = new System.Drawing.Point(24, 207);
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Size = new System.Drawing.Size(323, 27);
            this.progressBar1.TabIndex = 25;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(29, 10);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(75, 13);
            this.label5.TabIndex = 21;
            this.label5.Text = ".npo File Path:";
            // 
            // progressLabel
            // 
            this.progressLabel.AutoSize = true;
            this.progressLabel.Location = new System.Drawing.Point(21, 191);
            this.progressLabel.Name = "progressLabel";
            this.progressLabel.Size = new System.Drawing.Size(51, 13);
            this.progressLabel.TabIndex = 26;
            this.progressLabel.Text = "Progress:";
            // 
            // changeFilePath
            // 
            this.changeFilePath.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.changeFilePath.Location = new System.Drawing.Point(446, 25);
            this.changeFilePath.Name = "changeFilePath";
            this.changeFilePath.Size = new System.Drawing.Size(24, 23);
            this.changeFilePath.TabIndex = 20;
            this.changeFilePath.Text = "...";
            this.changeFilePath.UseVisualStyleBackColor = true;
            this.changeFilePath.Click += new System.EventHandler(this.changeFilePath_Click);
            // 
            // importButton
            // 
            this.importButton.Location = new System.Drawing.Point(354, 207);
            this.importButton.Name = "importButton";
            this.importButton.Size = new System.Drawing.Size(86, 27);
            this.importButton.TabIndex = 24;
            this.importButton.Text = "Import Data";
            this.importButton.UseVisualStyleBackColor = true;
            this.importButton.Click += new System.EventHandler(this.importButton_Click);
            // 
            // tbNPOFilePath
            // 
            this.tbNPOFilePath.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbNPOFilePath.Location = new System.Drawing.Point(18, 28);
            this.tbNPOFilePath.Name = "textBox1";
            this.tbNPOFilePath.Size = new System.Drawing.Size(422, 20);
            this.tbNPOFilePath.TabIndex = 19;
            // 
            // ImportUserControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel1);
            this.Name = "ImportUserControl";
            this.Size = new System.Drawing.Size(532, 444);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
