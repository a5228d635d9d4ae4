/*
 * Builds an options page of the wizard that asks for a weather database file, lists the weather
 * file names read from it for multi-selection, and collects report settings. The constructor sets
 * localised texts and defaults, then loads the last database path from the current user's
 * registry. Any change to the path text reloads the list through HelperGALDAVIA, whether the
 * change comes from the constructor, the browse button or a failed load clearing it. Validate
 * checks that a path and at least one weather file are chosen, then copies every choice into a
 * fresh DataStorage.optionsArgs.
 */
#region Using_Directives
using CYDAFEN.ReportGenerator;
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using TM59Wizard.Data;
using TM59Wizard.Other;
#endregion

namespace TM59Wizard.Panels
{
    public class pnlOptions : pnlBase
    {
        #region Form_Initialisation

        /// <summary>
        /// Stays false until the constructor ends, so a registry path that fails to load is cleared
        /// without a message box.
        /// </summary>
        private bool finishedInit = false;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private GroupBox grpFileCreate;
        private GroupBox grpReportOps;
        private TableLayoutPanel tableLayoutPanel2;
        private CheckBox chkBlinds;
        private System.Windows.Forms.Label lblWeatherDatabase;
        private System.Windows.Forms.TextBox txtWeatherFilepath;
        private System.Windows.Forms.Button btnOpen;
        private System.Windows.Forms.OpenFileDialog FileOpenDialogGALDAVIA;
        private ListBox lstWeatherFiles;
        private TableLayoutPanel tableLayoutPanel3;
        private Label lblBuildingCat;
        private CheckBox chkProduceReports;
        private ComboBox cmbBuildingCat;
        private CheckBox chkWeatherData;
        public pnlOptions()
        {
            InitializeComponent();

            grpFileCreate.Text = RM.GetString("pnlOptions_grpFileCreate");
            grpReportOps.Text = RM.GetString("pnlOptions_grpReportOps");
            lblWeatherDatabase.Text = RM.GetString("pnlOptions_lblWeatherDatabase");
            chkBlinds.Text = RM.GetString("pnlOptions_chkBlinds");


            lblBuildingCat.Text = RM.GetString("pnlOptions_lblBuildingCat");

            cmbBuildingCat.Items.Add(RM.GetString("pnlOptions_cmbBuildingCat_CatI"));
            cmbBuildingCat.Items.Add(RM.GetString("pnlOptions_cmbBuildingCat_CatII"));
            // Index 1 selects the second of the two entries just added as the default category.
            cmbBuildingCat.SelectedIndex = 1;



            chkProduceReports.Text = RM.GetString("pnlOptions_chkProduceReports");
            // Changing Checked from its initial false raises chkProduceReports_CheckedChanged,
            // which enables the two report-only controls.
            chkProduceReports.Checked = true;

            chkWeatherData.Checked = false;
            chkWeatherData.Text = RM.GetString("pnlOptions_chkWeatherData");


            try
            {
                // CreateSubKey opens the key or creates it if absent, and GetValue falls back to
                // an empty string when the value is missing. Assigning a non-empty path raises
                // txtWeatherFilepath_TextChanged, which loads the list while finishedInit is still
                // false.
                string tempGALDAVIAFilepath = (string)Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\CYDAFEN\\TBD\\Paths").GetValue("WeatherFile", "");
                if (tempGALDAVIAFilepath != null)
                {
                    txtWeatherFilepath.Text = tempGALDAVIAFilepath;
                }
            }
            catch
            {
                txtWeatherFilepath.Text = "";
            }

            finishedInit = true;
        }
        #endregion

        #region Validation
        /// <summary>
        /// Returns false after an error box when either check fails, leaving
        /// DataStorage.optionsArgs untouched.
        /// </summary>
        public override bool Validate()
        {
            if (txtWeatherFilepath.Text == "")
            {
                MessageBox.Show(RM.GetString("pnlOptions_SelectAValidGALDAVIAFile"), RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
            if (lstWeatherFiles.SelectedItems.Count == 0)
            {
                MessageBox.Show(RM.GetString("pnlOptions_SelectAWeatherFile"), RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }

            // A new instance starts with an empty selectedWeatherfiles list, so validating again
            // does not add duplicate names.
            DataStorage.optionsArgs = new pnlOptionsArgs();
            DataStorage.optionsArgs.removeBlinds = chkBlinds.Checked;
            DataStorage.optionsArgs.produceReports = chkProduceReports.Checked;
            DataStorage.optionsArgs.buildingCatIndex = cmbBuildingCat.SelectedIndex;
            // SelectedItem is set because the constructor selects index 1 and the DropDownList
            // style allows only listed entries.
            DataStorage.optionsArgs.buildingCat = cmbBuildingCat.SelectedItem.ToString();
            DataStorage.optionsArgs.reportWeatherData = chkWeatherData.Checked;
            foreach (string item in lstWeatherFiles.SelectedItems)
            {
                DataStorage.optionsArgs.selectedWeatherfiles.Add(item);

            }


            return true;


        }
        #endregion

        #region Events


        private void btnOpen_Click(object sender, EventArgs e)
        {
            string tempFilePath;
            try
            {
                // Any registry failure leaves an empty initial directory, so the dialog opens in
                // its own default folder.
                tempFilePath = (string)Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\CYDAFEN\\TASManager\\Directories").GetValue("Databases", "");
            }
            catch (Exception)
            {
                tempFilePath = "";
            }


            // Clears the designer's placeholder name so it does not appear in the dialog's file
            // name box.
            FileOpenDialogGALDAVIA.FileName = null;
            FileOpenDialogGALDAVIA.InitialDirectory = tempFilePath;
            FileOpenDialogGALDAVIA.Filter = "GALDAVIA files (*.GALDAVIA)|*.galdavia";
            FileOpenDialogGALDAVIA.Multiselect = false;

            FileOpenDialogGALDAVIA.Title = RM.GetString("pnlOptions_OpenFileDialogGALDAVIA_Title");

            if (FileOpenDialogGALDAVIA.ShowDialog() == DialogResult.OK)
            {
                // The new path raises TextChanged and reloads the list; re-picking the same path
                // changes nothing, so the current selection is kept.
                txtWeatherFilepath.Text = FileOpenDialogGALDAVIA.FileName;

            }

        }

        private void txtWeatherFilepath_TextChanged(object sender, EventArgs e)
        {

            // Cleared first so names from an earlier database never remain, even when the new path
            // is empty or fails to load.
            lstWeatherFiles.Items.Clear();
            if (txtWeatherFilepath.Text == "")
            {
                return;
            }

            try
            {
                // The loaded helper is kept in DataStorage as well as being used to fill the list.
                DataStorage.galdaviaData = new HelperGALDAVIA(txtWeatherFilepath.Text);
                foreach (string item in DataStorage.galdaviaData.WeatherFileNames)
                {
                    lstWeatherFiles.Items.Add(item);
                }
            }
            catch (Exception ex)
            {
                if (finishedInit)
                {
                    MessageBox.Show(ex.Message.ToString(), RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                // Clearing the path raises this handler again, which returns at the empty check
                // and leaves the list empty, so Validate will reject the page.
                txtWeatherFilepath.Text = "";

            }

        }
        #endregion

        /// <summary>
        /// Only enables or disables the controls; Validate still copies their values when reports
        /// are off.
        /// </summary>
        private void chkProduceReports_CheckedChanged(object sender, EventArgs e)
        {
            if (chkProduceReports.Checked==false)
            {
                cmbBuildingCat.Enabled = false;
                chkWeatherData.Enabled = false;
            }

            else
            {
                cmbBuildingCat.Enabled = true;
                chkWeatherData.Enabled = true;
            }
        }

        #region Component Designer generated code
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Wires the TextChanged and CheckedChanged handlers, so the constructor's later text and
        /// Checked assignments already run them.
        /// </summary>
        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.grpFileCreate = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.chkBlinds = new System.Windows.Forms.CheckBox();
            this.lblWeatherDatabase = new System.Windows.Forms.Label();
            this.txtWeatherFilepath = new System.Windows.Forms.TextBox();
            this.btnOpen = new System.Windows.Forms.Button();
            this.lstWeatherFiles = new System.Windows.Forms.ListBox();
            this.grpReportOps = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.lblBuildingCat = new System.Windows.Forms.Label();
            this.cmbBuildingCat = new System.Windows.Forms.ComboBox();
            this.chkProduceReports = new System.Windows.Forms.CheckBox();
            this.chkWeatherData = new System.Windows.Forms.CheckBox();
            this.FileOpenDialogGALDAVIA = new System.Windows.Forms.OpenFileDialog();
            this.tableLayoutPanel1.SuspendLayout();
            this.grpFileCreate.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.grpReportOps.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 3;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 700F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.Controls.Add(this.grpFileCreate, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.grpReportOps, 1, 1);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(712, 519);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // grpFileCreate
            // 
            this.grpFileCreate.Controls.Add(this.tableLayoutPanel2);
            this.grpFileCreate.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grpFileCreate.Location = new System.Drawing.Point(9, 3);
            this.grpFileCreate.Name = "grpFileCreate";
            this.grpFileCreate.Size = new System.Drawing.Size(694, 253);
            this.grpFileCreate.TabIndex = 0;
            this.grpFileCreate.TabStop = false;
            this.grpFileCreate.Text = "File Creation";
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 3;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel2.Controls.Add(this.chkBlinds, 0, 2);
            this.tableLayoutPanel2.Controls.Add(this.lblWeatherDatabase, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.txtWeatherFilepath, 1, 0);
            this.tableLayoutPanel2.Controls.Add(this.btnOpen, 2, 0);
            this.tableLayoutPanel2.Controls.Add(this.lstWeatherFiles, 0, 1);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel2.Location = new System.Drawing.Point(3, 16);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 3;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(688, 234);
            this.tableLayoutPanel2.TabIndex = 0;
            // 
            // chkBlinds
            // 
            this.chkBlinds.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.chkBlinds.AutoSize = true;
            this.tableLayoutPanel2.SetColumnSpan(this.chkBlinds, 3);
            this.chkBlinds.Location = new System.Drawing.Point(3, 210);
            this.chkBlinds.Name = "chkBlinds";
            this.chkBlinds.Size = new System.Drawing.Size(421, 17);
            this.chkBlinds.TabIndex = 0;
            this.chkBlinds.Text = "Produce additional iterations with any internal or external blinds removed from mo" +
    "del.";
            this.chkBlinds.UseVisualStyleBackColor = true;
            // 
            // lblWeatherDatabase
            // 
            this.lblWeatherDatabase.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lblWeatherDatabase.AutoSize = true;
            this.lblWeatherDatabase.Location = new System.Drawing.Point(3, 6);
            this.lblWeatherDatabase.Name = "lblWeatherDatabase";
            this.lblWeatherDatabase.Size = new System.Drawing.Size(100, 13);
            this.lblWeatherDatabase.TabIndex = 1;
            this.lblWeatherDatabase.Text = "Weather Database:";
            // 
            // txtWeatherFilepath
            // 
            this.txtWeatherFilepath.Dock = System.Windows.Forms.DockStyle.Fill;
            this.txtWeatherFilepath.Location = new System.Drawing.Point(113, 3);
            this.txtWeatherFilepath.Name = "txtWeatherFilepath";
            this.txtWeatherFilepath.ReadOnly = true;
            this.txtWeatherFilepath.Size = new System.Drawing.Size(522, 20);
            this.txtWeatherFilepath.TabIndex = 2;
            this.txtWeatherFilepath.TextChanged += new System.EventHandler(this.txtWeatherFilepath_TextChanged);
            // 
            // btnOpen
            // 
            this.btnOpen.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnOpen.Location = new System.Drawing.Point(641, 3);
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Size = new System.Drawing.Size(44, 19);
            this.btnOpen.TabIndex = 3;
            this.btnOpen.Text = "...";
            this.btnOpen.UseVisualStyleBackColor = true;
            this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);
            // 
            // lstWeatherFiles
            // 
            this.tableLayoutPanel2.SetColumnSpan(this.lstWeatherFiles, 3);
            this.lstWeatherFiles.ColumnWidth = 200;
            this.lstWeatherFiles.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstWeatherFiles.FormattingEnabled = true;
            this.lstWeatherFiles.Location = new System.Drawing.Point(3, 28);
            this.lstWeatherFiles.MultiColumn = true;
            this.lstWeatherFiles.Name = "lstWeatherFiles";
            this.lstWeatherFiles.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            this.lstWeatherFiles.Size = new System.Drawing.Size(682, 173);
            this.lstWeatherFiles.TabIndex = 4;
            // 
            // grpReportOps
            // 
            this.grpReportOps.Controls.Add(this.tableLayoutPanel3);
            this.grpReportOps.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grpReportOps.Location = new System.Drawing.Point(9, 262);
            this.grpReportOps.Name = "grpReportOps";
            this.grpReportOps.Size = new System.Drawing.Size(694, 254);
            this.grpReportOps.TabIndex = 1;
            this.grpReportOps.TabStop = false;
            this.grpReportOps.Text = "Report Options";
            // 
            // tableLayoutPanel3
            // 
            this.tableLayoutPanel3.ColumnCount = 3;
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 105F));
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150F));
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel3.Controls.Add(this.lblBuildingCat, 0, 2);
            this.tableLayoutPanel3.Controls.Add(this.cmbBuildingCat, 1, 2);
            this.tableLayoutPanel3.Controls.Add(this.chkProduceReports, 0, 0);
            this.tableLayoutPanel3.Controls.Add(this.chkWeatherData, 0, 1);
            this.tableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel3.Location = new System.Drawing.Point(3, 16);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            this.tableLayoutPanel3.RowCount = 4;
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel3.Size = new System.Drawing.Size(688, 235);
            this.tableLayoutPanel3.TabIndex = 0;
            // 
            // lblBuildingCat
            // 
            this.lblBuildingCat.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lblBuildingCat.AutoSize = true;
            this.lblBuildingCat.Location = new System.Drawing.Point(3, 56);
            this.lblBuildingCat.Name = "lblBuildingCat";
            this.lblBuildingCat.Size = new System.Drawing.Size(92, 13);
            this.lblBuildingCat.TabIndex = 0;
            this.lblBuildingCat.Text = "Building Category:";
            // 
            // cmbBuildingCat
            // 
            this.cmbBuildingCat.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cmbBuildingCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbBuildingCat.FormattingEnabled = true;
            this.cmbBuildingCat.Location = new System.Drawing.Point(108, 53);
            this.cmbBuildingCat.Name = "cmbBuildingCat";
            this.cmbBuildingCat.Size = new System.Drawing.Size(144, 21);
            this.cmbBuildingCat.TabIndex = 3;
            // 
            // chkProduceReports
            // 
            this.chkProduceReports.AutoSize = true;
            this.tableLayoutPanel3.SetColumnSpan(this.chkProduceReports, 2);
            this.chkProduceReports.Location = new System.Drawing.Point(3, 3);
            this.chkProduceReports.Name = "chkProduceReports";
            this.chkProduceReports.Size = new System.Drawing.Size(106, 17);
            this.chkProduceReports.TabIndex = 2;
            this.chkProduceReports.Text = "Produce Reports";
            this.chkProduceReports.UseVisualStyleBackColor = true;
            this.chkProduceReports.CheckedChanged += new System.EventHandler(this.chkProduceReports_CheckedChanged);
            // 
            // chkWeatherData
            // 
            this.chkWeatherData.AutoSize = true;
            this.tableLayoutPanel3.SetColumnSpan(this.chkWeatherData, 2);
            this.chkWeatherData.Location = new System.Drawing.Point(3, 28);
            this.chkWeatherData.Name = "chkWeatherData";
            this.chkWeatherData.Size = new System.Drawing.Size(173, 17);
            this.chkWeatherData.TabIndex = 4;
            this.chkWeatherData.Text = "Report Adaptive Weather Data";
            this.chkWeatherData.UseVisualStyleBackColor = true;
            // 
            // FileOpenDialogGALDAVIA
            // 
            this.FileOpenDialogGALDAVIA.FileName = "openFileDialog1";
            // 
            // pnlOptions
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "pnlOptions";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.grpFileCreate.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.grpReportOps.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
