/*
 * Lays out a run-name label, text box and Start button above a four-column progress tree whose
 * cells read SimulationNode's FileName, SimStage, StartTime and EndTime properties by name. The
 * constructor replaces the English texts set here with resource strings.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TM59Wizard.Panels
{
    using EDSL.Controls;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    using EDSL.Controls.Tree;
    using EDSL.Controls.Tree.NodeControls;
    using TM59Wizard.Data;
    

    public partial class pnlCreationandSimulation : pnlBase
    {
        private IContainer components = null;
        private TableLayoutPanel tableLayoutPanel1;
        private TreeViewAdv tvwProgress;
        private TreeColumn tcFileName;
        private TreeColumn tcSimStage;
        private TreeColumn tcStartTime;
        private TreeColumn tcEndTime;
        private NodeTextBox nodeFileName;
        private NodeTextBox nodeStartTime;
        private NodeTextBox nodeEndTime;
        private NodeTextBox nodeSimStage;
        private Label lblRun;
        private TextBox txtRunName;
        private Button btnStart;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The constructor sets column headers by index 0 to 3, so reordering the Columns.Add calls
        /// below would put the wrong caption over each column.
        /// </summary>
        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.tvwProgress = new TreeViewAdv();
            this.tcFileName = new TreeColumn();
            this.tcSimStage = new TreeColumn();
            this.tcStartTime = new TreeColumn();
            this.tcEndTime = new TreeColumn();
            this.nodeFileName = new NodeTextBox();
            this.nodeSimStage = new NodeTextBox();
            this.nodeStartTime = new NodeTextBox();
            this.nodeEndTime = new NodeTextBox();
            this.btnStart = new Button();
            this.txtRunName = new TextBox();
            this.lblRun = new Label();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 5;
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 15F));
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 147F));
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 70F));
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 110F));
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 15F));
            this.tableLayoutPanel1.Controls.Add(this.tvwProgress, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.btnStart, 3, 0);
            this.tableLayoutPanel1.Controls.Add(this.txtRunName, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblRun, 1, 0);
            this.tableLayoutPanel1.Dock = DockStyle.Fill;
            this.tableLayoutPanel1.Location = new Point(0, 0);
            this.tableLayoutPanel1.Margin = new Padding(6, 6, 6, 6);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 46F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 37F));
            this.tableLayoutPanel1.Size = new Size(1305, 958);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // tvwProgress
            // 
            this.tvwProgress.BackColor = SystemColors.Window;
            this.tvwProgress.Columns.Add(this.tcFileName);
            this.tvwProgress.Columns.Add(this.tcSimStage);
            this.tvwProgress.Columns.Add(this.tcStartTime);
            this.tvwProgress.Columns.Add(this.tcEndTime);
            this.tableLayoutPanel1.SetColumnSpan(this.tvwProgress, 5);
            this.tvwProgress.DefaultToolTipProvider = null;
            this.tvwProgress.Dock = DockStyle.Fill;
            this.tvwProgress.DragDropMarkColor = Color.Black;
            this.tvwProgress.LineColor = SystemColors.ControlDark;
            this.tvwProgress.Location = new Point(6, 52);
            this.tvwProgress.Margin = new Padding(6, 6, 6, 6);
            this.tvwProgress.Model = null;
            this.tvwProgress.Name = "tvwProgress";
            this.tvwProgress.NodeControls.Add(this.nodeFileName);
            this.tvwProgress.NodeControls.Add(this.nodeSimStage);
            this.tvwProgress.NodeControls.Add(this.nodeStartTime);
            this.tvwProgress.NodeControls.Add(this.nodeEndTime);
            this.tvwProgress.SelectedNode = null;
            this.tvwProgress.Size = new Size(1293, 900);
            this.tvwProgress.TabIndex = 0;
            this.tvwProgress.Text = "treeViewAdv1";
            this.tvwProgress.UseColumns = true;
            // 
            // tcFileName
            // 
            this.tcFileName.Header = "Filename";
            this.tcFileName.SortOrder = SortOrder.None;
            this.tcFileName.TooltipText = null;
            this.tcFileName.Width = 400;
            // 
            // tcSimStage
            // 
            this.tcSimStage.Header = "Simulation Stage ";
            this.tcSimStage.SortOrder = SortOrder.None;
            this.tcSimStage.TooltipText = null;
            this.tcSimStage.Width = 200;
            // 
            // tcStartTime
            // 
            this.tcStartTime.Header = "Start Time";
            this.tcStartTime.SortOrder = SortOrder.None;
            this.tcStartTime.TooltipText = null;
            this.tcStartTime.Width = 75;
            // 
            // tcEndTime
            // 
            this.tcEndTime.Header = "End Time";
            this.tcEndTime.SortOrder = SortOrder.None;
            this.tcEndTime.TooltipText = null;
            this.tcEndTime.Width = 75;
            // 
            // nodeFileName
            // 
            this.nodeFileName.DataPropertyName = "FileName";
            this.nodeFileName.IncrementalSearchEnabled = true;
            this.nodeFileName.LeftMargin = 3;
            this.nodeFileName.ParentColumn = this.tcFileName;
            this.nodeFileName.Trimming = StringTrimming.EllipsisCharacter;
            // 
            // nodeSimStage
            // 
            this.nodeSimStage.DataPropertyName = "SimStage";
            this.nodeSimStage.IncrementalSearchEnabled = true;
            this.nodeSimStage.LeftMargin = 3;
            this.nodeSimStage.ParentColumn = this.tcSimStage;
            this.nodeSimStage.Trimming = StringTrimming.EllipsisCharacter;
            // 
            // nodeStartTime
            // 
            this.nodeStartTime.DataPropertyName = "StartTime";
            this.nodeStartTime.IncrementalSearchEnabled = true;
            this.nodeStartTime.LeftMargin = 3;
            this.nodeStartTime.ParentColumn = this.tcStartTime;
            this.nodeStartTime.Trimming = StringTrimming.EllipsisCharacter;
            // 
            // nodeEndTime
            // 
            this.nodeEndTime.DataPropertyName = "EndTime";
            this.nodeEndTime.IncrementalSearchEnabled = true;
            this.nodeEndTime.LeftMargin = 3;
            this.nodeEndTime.ParentColumn = this.tcEndTime;
            this.nodeEndTime.Trimming = StringTrimming.EllipsisCharacter;
            // 
            // btnStart
            // 
            this.btnStart.Dock = DockStyle.Fill;
            this.btnStart.Location = new Point(1043, 6);
            this.btnStart.Margin = new Padding(6, 6, 6, 6);
            this.btnStart.Name = "btnStart";
            this.btnStart.Size = new Size(98, 34);
            this.btnStart.TabIndex = 3;
            this.btnStart.Text = "Start";
            this.btnStart.UseVisualStyleBackColor = true;
            this.btnStart.Click += new EventHandler(this.btnStart_Click);
            // 
            // txtRunName
            // 
            this.txtRunName.Dock = DockStyle.Fill;
            this.txtRunName.Location = new Point(310, 6);
            this.txtRunName.Margin = new Padding(6, 6, 6, 6);
            this.txtRunName.Name = "txtRunName";
            this.txtRunName.Size = new Size(721, 29);
            this.txtRunName.TabIndex = 2;
            // 
            // lblRun
            // 
            this.lblRun.Anchor = AnchorStyles.Right;
            this.lblRun.AutoSize = true;
            this.lblRun.Location = new Point(188, 10);
            this.lblRun.Margin = new Padding(6, 0, 6, 0);
            this.lblRun.Name = "lblRun";
            this.lblRun.Size = new Size(110, 25);
            this.lblRun.TabIndex = 1;
            this.lblRun.Text = "Run Name:";
            // 
            // pnlCreationandSimulation
            // 
            this.AutoScaleDimensions = new SizeF(11F, 24F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Margin = new Padding(11, 11, 11, 11);
            this.Name = "pnlCreationandSimulation";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
