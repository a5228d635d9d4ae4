namespace cbdmResultsViewer
{
    using System;
	partial class frmMain
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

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

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.dpStart = new System.Windows.Forms.DateTimePicker();
			this.dpEnd = new System.Windows.Forms.DateTimePicker();
			this.label3 = new System.Windows.Forms.Label();
			this.cbxZones = new System.Windows.Forms.ComboBox();
			this.btnDisplayHours = new System.Windows.Forms.Button();
			this.cbxUDIs = new System.Windows.Forms.CheckBox();
			this.cbxUDIa = new System.Windows.Forms.CheckBox();
			this.cbxUDIt = new System.Windows.Forms.CheckBox();
			this.cbxUDIe = new System.Windows.Forms.CheckBox();
			this.btnThresholds = new System.Windows.Forms.Button();
			this.btnWeather = new System.Windows.Forms.Button();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.rbMonthly = new System.Windows.Forms.RadioButton();
			this.rbWeekly = new System.Windows.Forms.RadioButton();
			this.rbDaily = new System.Windows.Forms.RadioButton();
			this.rbAuto = new System.Windows.Forms.RadioButton();
			this.chart = new Gigasoft.ProEssentials.Pesgo();
			this.cmRightClickChart = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.resetZoomToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.btnAnalyse = new System.Windows.Forms.Button();
			this.btnExport = new System.Windows.Forms.Button();
			this.statusStrip1 = new System.Windows.Forms.StatusStrip();
			this.pbar = new System.Windows.Forms.ToolStripProgressBar();
			this.pbarlabel = new System.Windows.Forms.ToolStripStatusLabel();
			this.groupBox1.SuspendLayout();
			this.cmRightClickChart.SuspendLayout();
			this.statusStrip1.SuspendLayout();
			this.SuspendLayout();
			// 
			// splitter1
			// 
			this.splitter1.Cursor = System.Windows.Forms.Cursors.HSplit;
			this.splitter1.Dock = System.Windows.Forms.DockStyle.Top;
			this.splitter1.Location = new System.Drawing.Point(0, 0);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(954, 68);
			this.splitter1.TabIndex = 0;
			this.splitter1.TabStop = false;
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(16, 13);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(32, 13);
			this.label1.TabIndex = 1;
			this.label1.Text = "Start:";
			// 
			// label2
			// 
			this.label2.AutoSize = true;
			this.label2.Location = new System.Drawing.Point(19, 39);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(29, 13);
			this.label2.TabIndex = 1;
			this.label2.Text = "End:";
			// 
			// dpStart
			// 
			this.dpStart.CustomFormat = "dd MMMM yyyy";
			this.dpStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			this.dpStart.Location = new System.Drawing.Point(51, 10);
			this.dpStart.MaxDate = new System.DateTime(2005, 12, 31, 0, 0, 0, 0);
			this.dpStart.MinDate = new System.DateTime(2005, 1, 1, 0, 0, 0, 0);
			this.dpStart.Name = "dpStart";
			this.dpStart.Size = new System.Drawing.Size(103, 20);
			this.dpStart.TabIndex = 2;
			this.dpStart.Value = new System.DateTime(2005, 1, 1, 0, 0, 0, 0);
			this.dpStart.ValueChanged += new System.EventHandler(this.dateTime_ValueChanged);
			// 
			// dpEnd
			// 
			this.dpEnd.CustomFormat = "dd MMMM yyyy";
			this.dpEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			this.dpEnd.Location = new System.Drawing.Point(51, 36);
			this.dpEnd.MaxDate = new System.DateTime(2005, 12, 31, 0, 0, 0, 0);
			this.dpEnd.MinDate = new System.DateTime(2005, 1, 1, 0, 0, 0, 0);
			this.dpEnd.Name = "dpEnd";
			this.dpEnd.Size = new System.Drawing.Size(103, 20);
			this.dpEnd.TabIndex = 2;
			this.dpEnd.Value = new System.DateTime(2005, 12, 31, 0, 0, 0, 0);
			this.dpEnd.ValueChanged += new System.EventHandler(this.dateTime_ValueChanged);
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Location = new System.Drawing.Point(169, 13);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(35, 13);
			this.label3.TabIndex = 1;
			this.label3.Text = "Zone:";
			// 
			// cbxZones
			// 
			this.cbxZones.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxZones.FormattingEnabled = true;
			this.cbxZones.Location = new System.Drawing.Point(210, 10);
			this.cbxZones.Name = "cbxZones";
			this.cbxZones.Size = new System.Drawing.Size(273, 21);
			this.cbxZones.TabIndex = 3;
			this.cbxZones.SelectedIndexChanged += new System.EventHandler(this.cbxZones_SelectedIndexChanged);
			// 
			// btnDisplayHours
			// 
			this.btnDisplayHours.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnDisplayHours.Location = new System.Drawing.Point(814, 12);
			this.btnDisplayHours.Name = "btnDisplayHours";
			this.btnDisplayHours.Size = new System.Drawing.Size(102, 23);
			this.btnDisplayHours.TabIndex = 5;
			this.btnDisplayHours.Text = "Displayed Hours";
			this.btnDisplayHours.UseVisualStyleBackColor = true;
			this.btnDisplayHours.Click += new System.EventHandler(this.btnDisplayHours_Click);
			// 
			// cbxUDIs
			// 
			this.cbxUDIs.AutoSize = true;
			this.cbxUDIs.Checked = true;
			this.cbxUDIs.CheckState = System.Windows.Forms.CheckState.Checked;
			this.cbxUDIs.Location = new System.Drawing.Point(517, 13);
			this.cbxUDIs.Name = "cbxUDIs";
			this.cbxUDIs.Size = new System.Drawing.Size(50, 17);
			this.cbxUDIs.TabIndex = 6;
			this.cbxUDIs.Text = "UDIs";
			this.cbxUDIs.UseVisualStyleBackColor = true;
			this.cbxUDIs.CheckedChanged += new System.EventHandler(this.cbxUDI_CheckedChanged);
			// 
			// cbxUDIa
			// 
			this.cbxUDIa.AutoSize = true;
			this.cbxUDIa.Checked = true;
			this.cbxUDIa.CheckState = System.Windows.Forms.CheckState.Checked;
			this.cbxUDIa.Location = new System.Drawing.Point(517, 35);
			this.cbxUDIa.Name = "cbxUDIa";
			this.cbxUDIa.Size = new System.Drawing.Size(51, 17);
			this.cbxUDIa.TabIndex = 6;
			this.cbxUDIa.Text = "UDIa";
			this.cbxUDIa.UseVisualStyleBackColor = true;
			this.cbxUDIa.CheckedChanged += new System.EventHandler(this.cbxUDI_CheckedChanged);
			// 
			// cbxUDIt
			// 
			this.cbxUDIt.AutoSize = true;
			this.cbxUDIt.Location = new System.Drawing.Point(574, 14);
			this.cbxUDIt.Name = "cbxUDIt";
			this.cbxUDIt.Size = new System.Drawing.Size(48, 17);
			this.cbxUDIt.TabIndex = 6;
			this.cbxUDIt.Text = "UDIt";
			this.cbxUDIt.UseVisualStyleBackColor = true;
			this.cbxUDIt.CheckedChanged += new System.EventHandler(this.cbxUDI_CheckedChanged);
			// 
			// cbxUDIe
			// 
			this.cbxUDIe.AutoSize = true;
			this.cbxUDIe.Checked = true;
			this.cbxUDIe.CheckState = System.Windows.Forms.CheckState.Checked;
			this.cbxUDIe.Location = new System.Drawing.Point(574, 35);
			this.cbxUDIe.Name = "cbxUDIe";
			this.cbxUDIe.Size = new System.Drawing.Size(51, 17);
			this.cbxUDIe.TabIndex = 6;
			this.cbxUDIe.Text = "UDIe";
			this.cbxUDIe.UseVisualStyleBackColor = true;
			this.cbxUDIe.CheckedChanged += new System.EventHandler(this.cbxUDI_CheckedChanged);
			// 
			// btnThresholds
			// 
			this.btnThresholds.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnThresholds.Location = new System.Drawing.Point(733, 12);
			this.btnThresholds.Name = "btnThresholds";
			this.btnThresholds.Size = new System.Drawing.Size(77, 23);
			this.btnThresholds.TabIndex = 5;
			this.btnThresholds.Text = "Thresholds";
			this.btnThresholds.UseVisualStyleBackColor = true;
			this.btnThresholds.Click += new System.EventHandler(this.btnThresholds_Click);
			// 
			// btnWeather
			// 
			this.btnWeather.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnWeather.Location = new System.Drawing.Point(653, 12);
			this.btnWeather.Name = "btnWeather";
			this.btnWeather.Size = new System.Drawing.Size(77, 23);
			this.btnWeather.TabIndex = 5;
			this.btnWeather.Text = "Weather";
			this.btnWeather.UseVisualStyleBackColor = true;
			this.btnWeather.Click += new System.EventHandler(this.btnWeather_Click);
			// 
			// groupBox1
			// 
			this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.groupBox1.Controls.Add(this.rbMonthly);
			this.groupBox1.Controls.Add(this.rbWeekly);
			this.groupBox1.Controls.Add(this.rbDaily);
			this.groupBox1.Location = new System.Drawing.Point(653, 39);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(263, 39);
			this.groupBox1.TabIndex = 7;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Average Mode";
			// 
			// rbMonthly
			// 
			this.rbMonthly.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.rbMonthly.AutoSize = true;
			this.rbMonthly.Checked = true;
			this.rbMonthly.Location = new System.Drawing.Point(163, 16);
			this.rbMonthly.Name = "rbMonthly";
			this.rbMonthly.Size = new System.Drawing.Size(62, 17);
			this.rbMonthly.TabIndex = 0;
			this.rbMonthly.TabStop = true;
			this.rbMonthly.Text = "Monthly";
			this.rbMonthly.UseVisualStyleBackColor = true;
			this.rbMonthly.CheckedChanged += new System.EventHandler(this.rbAverageMode_CheckedChanged);
			// 
			// rbWeekly
			// 
			this.rbWeekly.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.rbWeekly.AutoSize = true;
			this.rbWeekly.Location = new System.Drawing.Point(96, 16);
			this.rbWeekly.Name = "rbWeekly";
			this.rbWeekly.Size = new System.Drawing.Size(61, 17);
			this.rbWeekly.TabIndex = 0;
			this.rbWeekly.Text = "Weekly";
			this.rbWeekly.UseVisualStyleBackColor = true;
			this.rbWeekly.CheckedChanged += new System.EventHandler(this.rbAverageMode_CheckedChanged);
			// 
			// rbDaily
			// 
			this.rbDaily.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.rbDaily.AutoSize = true;
			this.rbDaily.Location = new System.Drawing.Point(22, 16);
			this.rbDaily.Name = "rbDaily";
			this.rbDaily.Size = new System.Drawing.Size(55, 17);
			this.rbDaily.TabIndex = 0;
			this.rbDaily.Text = "Hourly";
			this.rbDaily.UseVisualStyleBackColor = true;
			this.rbDaily.CheckedChanged += new System.EventHandler(this.rbAverageMode_CheckedChanged);
			// 
			// rbAuto
			// 
			this.rbAuto.AutoSize = true;
			this.rbAuto.Location = new System.Drawing.Point(864, 84);
			this.rbAuto.Name = "rbAuto";
			this.rbAuto.Size = new System.Drawing.Size(47, 17);
			this.rbAuto.TabIndex = 0;
			this.rbAuto.Text = "Auto";
			this.rbAuto.UseVisualStyleBackColor = true;
			this.rbAuto.Visible = false;
			this.rbAuto.CheckedChanged += new System.EventHandler(this.rbAverageMode_CheckedChanged);
			// 
			// chart
			// 
			this.chart.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.chart.Location = new System.Drawing.Point(0, 78);
			this.chart.Name = "chart";
			this.chart.Size = new System.Drawing.Size(942, 608);
			this.chart.TabIndex = 8;
			this.chart.Text = "pesgo1";
			// 
			// cmRightClickChart
			// 
			this.cmRightClickChart.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.resetZoomToolStripMenuItem});
			this.cmRightClickChart.Name = "cmRightClickChart";
			this.cmRightClickChart.Size = new System.Drawing.Size(138, 26);
			// 
			// resetZoomToolStripMenuItem
			// 
			this.resetZoomToolStripMenuItem.Name = "resetZoomToolStripMenuItem";
			this.resetZoomToolStripMenuItem.Size = new System.Drawing.Size(137, 22);
			this.resetZoomToolStripMenuItem.Text = "Reset Zoom";
			this.resetZoomToolStripMenuItem.Click += new System.EventHandler(this.resetZoomToolStripMenuItem_Click);
			// 
			// btnAnalyse
			// 
			this.btnAnalyse.Location = new System.Drawing.Point(406, 36);
			this.btnAnalyse.Name = "btnAnalyse";
			this.btnAnalyse.Size = new System.Drawing.Size(77, 23);
			this.btnAnalyse.TabIndex = 5;
			this.btnAnalyse.Text = "Analyse";
			this.btnAnalyse.UseVisualStyleBackColor = true;
			this.btnAnalyse.Click += new System.EventHandler(this.btnAnalyse_Click);
			// 
			// btnExport
			// 
			this.btnExport.Location = new System.Drawing.Point(323, 36);
			this.btnExport.Name = "btnExport";
			this.btnExport.Size = new System.Drawing.Size(77, 23);
			this.btnExport.TabIndex = 5;
			this.btnExport.Text = "Export";
			this.btnExport.UseVisualStyleBackColor = true;
			this.btnExport.Click += new System.EventHandler(this.btnExport_Click);
			// 
			// statusStrip1
			// 
			this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.pbar,
            this.pbarlabel});
			this.statusStrip1.Location = new System.Drawing.Point(0, 689);
			this.statusStrip1.Name = "statusStrip1";
			this.statusStrip1.Size = new System.Drawing.Size(954, 22);
			this.statusStrip1.TabIndex = 9;
			this.statusStrip1.Text = "statusStrip1";
			// 
			// pbar
			// 
			this.pbar.Name = "pbar";
			this.pbar.Size = new System.Drawing.Size(100, 16);
			this.pbar.Visible = false;
			// 
			// pbarlabel
			// 
			this.pbarlabel.Name = "pbarlabel";
			this.pbarlabel.Size = new System.Drawing.Size(118, 17);
			this.pbarlabel.Text = "toolStripStatusLabel1";
			this.pbarlabel.Visible = false;
			// 
			// frmMain
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(954, 711);
			this.Controls.Add(this.statusStrip1);
			this.Controls.Add(this.chart);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.rbAuto);
			this.Controls.Add(this.cbxUDIe);
			this.Controls.Add(this.cbxUDIt);
			this.Controls.Add(this.cbxUDIa);
			this.Controls.Add(this.cbxUDIs);
			this.Controls.Add(this.btnExport);
			this.Controls.Add(this.btnAnalyse);
			this.Controls.Add(this.btnWeather);
			this.Controls.Add(this.btnThresholds);
			this.Controls.Add(this.btnDisplayHours);
			this.Controls.Add(this.cbxZones);
			this.Controls.Add(this.dpEnd);
			this.Controls.Add(this.dpStart);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.splitter1);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MinimumSize = new System.Drawing.Size(939, 744);
			this.Name = "frmMain";
			this.Text = "CBDM Results Viewer";
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.cmRightClickChart.ResumeLayout(false);
			this.statusStrip1.ResumeLayout(false);
			this.statusStrip1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.DateTimePicker dpStart;
		private System.Windows.Forms.DateTimePicker dpEnd;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.ComboBox cbxZones;
		private System.Windows.Forms.Button btnDisplayHours;
		private System.Windows.Forms.CheckBox cbxUDIs;
		private System.Windows.Forms.CheckBox cbxUDIa;
		private System.Windows.Forms.CheckBox cbxUDIt;
		private System.Windows.Forms.CheckBox cbxUDIe;
		private System.Windows.Forms.Button btnThresholds;
		private System.Windows.Forms.Button btnWeather;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.RadioButton rbMonthly;
		private System.Windows.Forms.RadioButton rbWeekly;
		private System.Windows.Forms.RadioButton rbDaily;
		private System.Windows.Forms.RadioButton rbAuto;
		private Gigasoft.ProEssentials.Pesgo chart;
		private System.Windows.Forms.ContextMenuStrip cmRightClickChart;
		private System.Windows.Forms.ToolStripMenuItem resetZoomToolStripMenuItem;
		private System.Windows.Forms.Button btnAnalyse;
		private System.Windows.Forms.Button btnExport;
		private System.Windows.Forms.StatusStrip statusStrip1;
		private System.Windows.Forms.ToolStripProgressBar pbar;
		private System.Windows.Forms.ToolStripStatusLabel pbarlabel;
    }
}
