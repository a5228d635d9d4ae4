using DaylightAnalysisWizard.WzdEventArgs;

namespace DaylightAnalysisWizard.WizardControls
{
    partial class ctrlSaveSimulate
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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.lstvwSaveFiles = new System.Windows.Forms.ListView();
            this.colFileName = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.colFilePath = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.tvSimulate = new EDSL.Controls.Tree.TreeViewAdv();
            this.colName = new EDSL.Controls.Tree.TreeColumn();
            this.colProgress = new EDSL.Controls.Tree.TreeColumn();
            this.colStartTime = new EDSL.Controls.Tree.TreeColumn();
            this.colEndTime = new EDSL.Controls.Tree.TreeColumn();
            this.colStatus = new EDSL.Controls.Tree.TreeColumn();
            this.colAccuracy = new EDSL.Controls.Tree.TreeColumn();
            this.colTime = new EDSL.Controls.Tree.TreeColumn();
            this.colGridSize = new EDSL.Controls.Tree.TreeColumn();
            this.colAM = new EDSL.Controls.Tree.TreeColumn();
            this.colWPH = new EDSL.Controls.Tree.TreeColumn();
            this.colCloudiness = new EDSL.Controls.Tree.TreeColumn();
            this.colSkyType = new EDSL.Controls.Tree.TreeColumn();
            this.colSkyAndSun = new EDSL.Controls.Tree.TreeColumn();
            this.colUsePanePosition = new EDSL.Controls.Tree.TreeColumn();
            this.nodeName = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeProgress = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeStartTime = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeEndTime = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeStatus = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeAccuracy = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeTime = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeGridSize = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeAreaMargin = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeWorkPlaneHeight = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeCloudiness = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeSkyType = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeSkySun = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeUsePanePosition = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.btnSimulate = new System.Windows.Forms.Button();
            this.tpbar = new DaylightAnalysisWizard.WizardControls.TextProgressBar();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.labelBasePath = new System.Windows.Forms.Label();
            this.buttonBasePath = new System.Windows.Forms.Button();
            this.textBoxBasePath = new System.Windows.Forms.TextBox();
            this.dialogBasePath = new System.Windows.Forms.FolderBrowserDialog();
            this.tableLayoutPanel1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.lstvwSaveFiles, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.groupBox1, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel3, 0, 0);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(3, 3);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 150F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(697, 413);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // lstvwSaveFiles
            // 
            this.lstvwSaveFiles.Activation = System.Windows.Forms.ItemActivation.OneClick;
            this.lstvwSaveFiles.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lstvwSaveFiles.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colFileName,
            this.colFilePath});
            this.lstvwSaveFiles.FullRowSelect = true;
            this.lstvwSaveFiles.Location = new System.Drawing.Point(3, 38);
            this.lstvwSaveFiles.MultiSelect = false;
            this.lstvwSaveFiles.Name = "lstvwSaveFiles";
            this.lstvwSaveFiles.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lstvwSaveFiles.Size = new System.Drawing.Size(691, 144);
            this.lstvwSaveFiles.TabIndex = 1;
            this.lstvwSaveFiles.UseCompatibleStateImageBehavior = false;
            this.lstvwSaveFiles.View = System.Windows.Forms.View.Details;
            // 
            // colFileName
            // 
            this.colFileName.Text = "Output File";
            this.colFileName.Width = 200;
            // 
            // colFilePath
            // 
            this.colFilePath.Text = "Selected File Path";
            this.colFilePath.Width = 485;
            // 
            // groupBox1
            // 
            this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox1.Controls.Add(this.tableLayoutPanel2);
            this.groupBox1.Location = new System.Drawing.Point(3, 188);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(691, 222);
            this.groupBox1.TabIndex = 2;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Simulate...";
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanel2.ColumnCount = 2;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75F));
            this.tableLayoutPanel2.Controls.Add(this.tvSimulate, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.btnSimulate, 1, 1);
            this.tableLayoutPanel2.Controls.Add(this.tpbar, 0, 1);
            this.tableLayoutPanel2.Location = new System.Drawing.Point(6, 19);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 2;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(683, 203);
            this.tableLayoutPanel2.TabIndex = 1;
            // 
            // tvSimulate
            // 
            this.tvSimulate.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tvSimulate.BackColor = System.Drawing.SystemColors.Window;
            this.tvSimulate.Columns.Add(this.colName);
            this.tvSimulate.Columns.Add(this.colProgress);
            this.tvSimulate.Columns.Add(this.colStartTime);
            this.tvSimulate.Columns.Add(this.colEndTime);
            this.tvSimulate.Columns.Add(this.colStatus);
            this.tvSimulate.Columns.Add(this.colAccuracy);
            this.tvSimulate.Columns.Add(this.colTime);
            this.tvSimulate.Columns.Add(this.colGridSize);
            this.tvSimulate.Columns.Add(this.colAM);
            this.tvSimulate.Columns.Add(this.colWPH);
            this.tvSimulate.Columns.Add(this.colCloudiness);
            this.tvSimulate.Columns.Add(this.colSkyType);
            this.tvSimulate.Columns.Add(this.colSkyAndSun);
            this.tvSimulate.Columns.Add(this.colUsePanePosition);
            this.tableLayoutPanel2.SetColumnSpan(this.tvSimulate, 2);
            this.tvSimulate.DefaultToolTipProvider = null;
            this.tvSimulate.DragDropMarkColor = System.Drawing.Color.Black;
            this.tvSimulate.Enabled = false;
            this.tvSimulate.FullRowSelect = true;
            this.tvSimulate.LineColor = System.Drawing.SystemColors.ControlDark;
            this.tvSimulate.Location = new System.Drawing.Point(3, 3);
            this.tvSimulate.Model = null;
            this.tvSimulate.Name = "tvSimulate";
            this.tvSimulate.NodeControls.Add(this.nodeName);
            this.tvSimulate.NodeControls.Add(this.nodeProgress);
            this.tvSimulate.NodeControls.Add(this.nodeStartTime);
            this.tvSimulate.NodeControls.Add(this.nodeEndTime);
            this.tvSimulate.NodeControls.Add(this.nodeStatus);
            this.tvSimulate.NodeControls.Add(this.nodeAccuracy);
            this.tvSimulate.NodeControls.Add(this.nodeTime);
            this.tvSimulate.NodeControls.Add(this.nodeGridSize);
            this.tvSimulate.NodeControls.Add(this.nodeAreaMargin);
            this.tvSimulate.NodeControls.Add(this.nodeWorkPlaneHeight);
            this.tvSimulate.NodeControls.Add(this.nodeCloudiness);
            this.tvSimulate.NodeControls.Add(this.nodeSkyType);
            this.tvSimulate.NodeControls.Add(this.nodeSkySun);
            this.tvSimulate.NodeControls.Add(this.nodeUsePanePosition);
            this.tvSimulate.SelectedNode = null;
            this.tvSimulate.Size = new System.Drawing.Size(677, 167);
            this.tvSimulate.TabIndex = 0;
            this.tvSimulate.Text = "treeViewAdv1";
            this.tvSimulate.UseColumns = true;
            // 
            // colName
            // 
            this.colName.Header = "Job Name";
            this.colName.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colName.TooltipText = null;
            this.colName.Width = 180;
            // 
            // colProgress
            // 
            this.colProgress.Header = "Progress";
            this.colProgress.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colProgress.TooltipText = null;
            this.colProgress.Width = 120;
            // 
            // colStartTime
            // 
            this.colStartTime.Header = "Start Time";
            this.colStartTime.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colStartTime.TooltipText = null;
            this.colStartTime.Width = 80;
            // 
            // colEndTime
            // 
            this.colEndTime.Header = "End Time";
            this.colEndTime.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colEndTime.TooltipText = null;
            this.colEndTime.Width = 80;
            // 
            // colStatus
            // 
            this.colStatus.Header = "Status";
            this.colStatus.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colStatus.TooltipText = null;
            this.colStatus.Width = 190;
            // 
            // colAccuracy
            // 
            this.colAccuracy.Header = "Accuracy";
            this.colAccuracy.IsVisible = false;
            this.colAccuracy.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colAccuracy.TooltipText = null;
            this.colAccuracy.Width = 90;
            // 
            // colTime
            // 
            this.colTime.Header = "Time";
            this.colTime.IsVisible = false;
            this.colTime.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colTime.TooltipText = null;
            this.colTime.Width = 110;
            // 
            // colGridSize
            // 
            this.colGridSize.Header = "Grid Size";
            this.colGridSize.IsVisible = false;
            this.colGridSize.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colGridSize.TooltipText = null;
            this.colGridSize.Width = 80;
            // 
            // colAM
            // 
            this.colAM.Header = "Area Margin";
            this.colAM.IsVisible = false;
            this.colAM.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colAM.TooltipText = null;
            this.colAM.Width = 80;
            // 
            // colWPH
            // 
            this.colWPH.Header = "Working Plane Height";
            this.colWPH.IsVisible = false;
            this.colWPH.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colWPH.TooltipText = null;
            this.colWPH.Width = 80;
            // 
            // colCloudiness
            // 
            this.colCloudiness.Header = "Cloudiness";
            this.colCloudiness.IsVisible = false;
            this.colCloudiness.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colCloudiness.TooltipText = null;
            this.colCloudiness.Width = 90;
            // 
            // colSkyType
            // 
            this.colSkyType.Header = "SkyType";
            this.colSkyType.IsVisible = false;
            this.colSkyType.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colSkyType.TooltipText = null;
            this.colSkyType.Width = 90;
            // 
            // colSkyAndSun
            // 
            this.colSkyAndSun.Header = "Sky&Sun";
            this.colSkyAndSun.IsVisible = false;
            this.colSkyAndSun.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colSkyAndSun.TooltipText = null;
            this.colSkyAndSun.Width = 90;
            // 
            // colUsePanePosition
            // 
            this.colUsePanePosition.Header = "UsePanePosition";
            this.colUsePanePosition.IsVisible = false;
            this.colUsePanePosition.SortOrder = System.Windows.Forms.SortOrder.None;
            this.colUsePanePosition.TooltipText = null;
            // 
            // nodeName
            // 
            this.nodeName.DataPropertyName = "Name";
            this.nodeName.EditEnabled = false;
            this.nodeName.IncrementalSearchEnabled = true;
            this.nodeName.LeftMargin = 3;
            this.nodeName.ParentColumn = this.colName;
            this.nodeName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeProgress
            // 
            this.nodeProgress.DataPropertyName = "Progress";
            this.nodeProgress.EditEnabled = false;
            this.nodeProgress.IncrementalSearchEnabled = true;
            this.nodeProgress.LeftMargin = 3;
            this.nodeProgress.ParentColumn = this.colProgress;
            this.nodeProgress.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeStartTime
            // 
            this.nodeStartTime.DataPropertyName = "StartTime";
            this.nodeStartTime.EditEnabled = false;
            this.nodeStartTime.IncrementalSearchEnabled = true;
            this.nodeStartTime.LeftMargin = 3;
            this.nodeStartTime.ParentColumn = this.colStartTime;
            this.nodeStartTime.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeEndTime
            // 
            this.nodeEndTime.DataPropertyName = "EndTime";
            this.nodeEndTime.EditEnabled = false;
            this.nodeEndTime.IncrementalSearchEnabled = true;
            this.nodeEndTime.LeftMargin = 3;
            this.nodeEndTime.ParentColumn = this.colEndTime;
            this.nodeEndTime.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeStatus
            // 
            this.nodeStatus.DataPropertyName = "Status";
            this.nodeStatus.EditEnabled = false;
            this.nodeStatus.IncrementalSearchEnabled = true;
            this.nodeStatus.LeftMargin = 3;
            this.nodeStatus.ParentColumn = this.colStatus;
            this.nodeStatus.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeAccuracy
            // 
            this.nodeAccuracy.DataPropertyName = "calcAccuracy";
            this.nodeAccuracy.IncrementalSearchEnabled = true;
            this.nodeAccuracy.LeftMargin = 3;
            this.nodeAccuracy.ParentColumn = this.colAccuracy;
            this.nodeAccuracy.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeTime
            // 
            this.nodeTime.DataPropertyName = "calcTime";
            this.nodeTime.IncrementalSearchEnabled = true;
            this.nodeTime.LeftMargin = 3;
            this.nodeTime.ParentColumn = this.colTime;
            this.nodeTime.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeGridSize
            // 
            this.nodeGridSize.DataPropertyName = "calcGridSize";
            this.nodeGridSize.IncrementalSearchEnabled = true;
            this.nodeGridSize.LeftMargin = 3;
            this.nodeGridSize.ParentColumn = this.colGridSize;
            this.nodeGridSize.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeAreaMargin
            // 
            this.nodeAreaMargin.DataPropertyName = "calcAreaMargin";
            this.nodeAreaMargin.IncrementalSearchEnabled = true;
            this.nodeAreaMargin.LeftMargin = 3;
            this.nodeAreaMargin.ParentColumn = this.colAM;
            this.nodeAreaMargin.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeWorkPlaneHeight
            // 
            this.nodeWorkPlaneHeight.DataPropertyName = "calcWorkingPlaneHeight";
            this.nodeWorkPlaneHeight.IncrementalSearchEnabled = true;
            this.nodeWorkPlaneHeight.LeftMargin = 3;
            this.nodeWorkPlaneHeight.ParentColumn = this.colWPH;
            this.nodeWorkPlaneHeight.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeCloudiness
            // 
            this.nodeCloudiness.DataPropertyName = "calcCloudiness";
            this.nodeCloudiness.IncrementalSearchEnabled = true;
            this.nodeCloudiness.LeftMargin = 3;
            this.nodeCloudiness.ParentColumn = this.colCloudiness;
            this.nodeCloudiness.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeSkyType
            // 
            this.nodeSkyType.DataPropertyName = "calcSkyType";
            this.nodeSkyType.IncrementalSearchEnabled = true;
            this.nodeSkyType.LeftMargin = 3;
            this.nodeSkyType.ParentColumn = this.colSkyType;
            this.nodeSkyType.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeSkySun
            // 
            this.nodeSkySun.DataPropertyName = "calcSkySun";
            this.nodeSkySun.IncrementalSearchEnabled = true;
            this.nodeSkySun.LeftMargin = 3;
            this.nodeSkySun.ParentColumn = this.colSkyAndSun;
            this.nodeSkySun.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeUsePanePosition
            // 
            this.nodeUsePanePosition.DataPropertyName = "UsePanePosition";
            this.nodeUsePanePosition.IncrementalSearchEnabled = true;
            this.nodeUsePanePosition.LeftMargin = 3;
            this.nodeUsePanePosition.ParentColumn = this.colUsePanePosition;
            // 
            // btnSimulate
            // 
            this.btnSimulate.Enabled = false;
            this.btnSimulate.Location = new System.Drawing.Point(611, 176);
            this.btnSimulate.Name = "btnSimulate";
            this.btnSimulate.Size = new System.Drawing.Size(69, 23);
            this.btnSimulate.TabIndex = 1;
            this.btnSimulate.Text = "Simulate";
            this.btnSimulate.UseVisualStyleBackColor = true;
            this.btnSimulate.Click += new System.EventHandler(this.btnSimulate_Click);
            // 
            // tpbar
            // 
            this.tpbar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            this.tpbar.CustomText = "";
            this.tpbar.DisplayStyle = DaylightAnalysisWizard.WizardControls.ProgressBarDisplayText.CustomText;
            this.tpbar.Location = new System.Drawing.Point(3, 176);
            this.tpbar.Name = "tpbar";
            this.tpbar.Size = new System.Drawing.Size(323, 24);
            this.tpbar.TabIndex = 2;
            this.tpbar.Visible = false;
            // 
            // tableLayoutPanel3
            // 
            this.tableLayoutPanel3.ColumnCount = 3;
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100F));
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel3.Controls.Add(this.labelBasePath, 0, 0);
            this.tableLayoutPanel3.Controls.Add(this.buttonBasePath, 2, 0);
            this.tableLayoutPanel3.Controls.Add(this.textBoxBasePath, 1, 0);
            this.tableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel3.Location = new System.Drawing.Point(3, 3);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            this.tableLayoutPanel3.RowCount = 1;
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel3.Size = new System.Drawing.Size(691, 29);
            this.tableLayoutPanel3.TabIndex = 3;
            // 
            // labelBasePath
            // 
            this.labelBasePath.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelBasePath.AutoSize = true;
            this.labelBasePath.Location = new System.Drawing.Point(3, 8);
            this.labelBasePath.Name = "labelBasePath";
            this.labelBasePath.Size = new System.Drawing.Size(88, 13);
            this.labelBasePath.TabIndex = 0;
            this.labelBasePath.Text = "Base Folder Path";
            // 
            // buttonBasePath
            // 
            this.buttonBasePath.Location = new System.Drawing.Point(644, 3);
            this.buttonBasePath.Name = "buttonBasePath";
            this.buttonBasePath.Size = new System.Drawing.Size(44, 20);
            this.buttonBasePath.TabIndex = 1;
            this.buttonBasePath.Text = "...";
            this.buttonBasePath.UseVisualStyleBackColor = true;
            this.buttonBasePath.Click += new System.EventHandler(this.buttonBasePath_Click);
            // 
            // textBoxBasePath
            // 
            this.textBoxBasePath.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxBasePath.Location = new System.Drawing.Point(103, 3);
            this.textBoxBasePath.Name = "textBoxBasePath";
            this.textBoxBasePath.ReadOnly = true;
            this.textBoxBasePath.Size = new System.Drawing.Size(535, 20);
            this.textBoxBasePath.TabIndex = 2;
            // 
            // ctrlSaveSimulate
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ctrlSaveSimulate";
            this.Size = new System.Drawing.Size(703, 419);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.ListView lstvwSaveFiles;
        private System.Windows.Forms.ColumnHeader colFileName;
        private System.Windows.Forms.ColumnHeader colFilePath;
        private System.Windows.Forms.GroupBox groupBox1;
        private EDSL.Controls.Tree.TreeViewAdv tvSimulate;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.Button btnSimulate;
        private EDSL.Controls.Tree.TreeColumn colName;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeName;
        private EDSL.Controls.Tree.TreeColumn colProgress;
        private EDSL.Controls.Tree.TreeColumn colStartTime;
        private EDSL.Controls.Tree.TreeColumn colEndTime;
        private EDSL.Controls.Tree.TreeColumn colStatus;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeProgress;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeStartTime;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeEndTime;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeStatus;
        private EDSL.Controls.Tree.TreeColumn colAccuracy;
        private EDSL.Controls.Tree.TreeColumn colTime;
        private EDSL.Controls.Tree.TreeColumn colGridSize;
        private EDSL.Controls.Tree.TreeColumn colAM;
        private EDSL.Controls.Tree.TreeColumn colWPH;
        private EDSL.Controls.Tree.TreeColumn colCloudiness;
        private EDSL.Controls.Tree.TreeColumn colSkyType;
        private EDSL.Controls.Tree.TreeColumn colSkyAndSun;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeAccuracy;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeTime;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeGridSize;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeAreaMargin;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeWorkPlaneHeight;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeCloudiness;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeSkyType;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeSkySun;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3;
        private System.Windows.Forms.Label labelBasePath;
        private System.Windows.Forms.Button buttonBasePath;
        private System.Windows.Forms.TextBox textBoxBasePath;
        private System.Windows.Forms.FolderBrowserDialog dialogBasePath;
        private EDSL.Controls.Tree.TreeColumn colUsePanePosition;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeUsePanePosition;
        private TextProgressBar tpbar;
    }
}
