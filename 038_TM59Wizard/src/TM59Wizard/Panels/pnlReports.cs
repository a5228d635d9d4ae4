/*
 * Lists simulation result files in a tree and builds a TM59 report for one file at a time on a
 * background worker, then shows it in the embedded report viewer. Initialise fills the tree from
 * DataStorage.simulateList and starts the first file's report at once. Double-clicking a node
 * starts a report for that file. While a report runs, the layout hides the tree row behind the
 * progress bar and disables the tree. Completion restores the report view. Report arguments are
 * built from zone data on the first run and cached in _args for all later runs.
 */
using EDSL.Controls.Tree;
using EDSL.Controls.Tree.NodeControls;
using CYDAFEN.ReportGenerator;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TM59Wizard.Data;
using TM59Wizard.Other;
using TM59Wizard.Properties;

namespace TM59Wizard.Panels
{
    public class pnlReports : pnlBase
    {
        private TreeModel model;
        /// <summary>
        /// This is the last file name given to the tooltip, so MouseMove only resets the tooltip
        /// when the hovered file changes.
        /// </summary>
        private string currentToolTipText;
        /// <summary>
        /// This is built once by createArgs and reused for every later report made by this panel.
        /// </summary>
        private pnlDomOverheatArgClass _args;
        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private TreeViewAdv tvwReports;
        private pnlMain pnlMain1;
        private TreeColumn tcFile;
        private NodeTextBox nodeTSDFileName;
        private ToolTip toolTip1;
        private ProgressBar prbProgress;
        /// <summary>
        /// One worker serves every run. RunWorkerAsync throws InvalidOperationException while the
        /// worker is busy, and disabling the tree during a run keeps a double-click from calling it
        /// then.
        /// </summary>
        private BackgroundWorker reportWorker = new BackgroundWorker();

        /// <summary>
        /// Reads in simulation data from the xmltsd file specified. Will then produce a full TM59 report.
        /// </summary>

        public pnlReports()
        {
            InitializeComponent();
            this.tvwReports.Columns[0].Header = RM.GetString("pnlReports_tvwReports_Column0");
            // ReportProgress throws unless this is true, and both createReport and the generator
            // report progress.
            reportWorker.WorkerReportsProgress = true;
            reportWorker.DoWork += reportWorker_DoWork;
            reportWorker.RunWorkerCompleted += reportWorker_RunWorkerCompleted;
            reportWorker.ProgressChanged += reportWorker_ProgressChanged;
        }

        public override bool Initialise()
        {
            model = new TreeModel();

            foreach (HelperTBD simFileInfo in DataStorage.simulateList)  
            {
                    model.Nodes.Add(new ReportNode(simFileInfo.TSDFilepath));
            }
            tvwReports.Model = model;
            this.tvwReports.Refresh();

            // Indexing [0] requires simulateList to hold at least one entry.
            reportWorker.RunWorkerAsync(DataStorage.simulateList[0].TSDFilepath);

            UIChanging(resizeOptions.displayProgress);
            
            return true;
        }

        /// <summary>
        /// Runs on the worker thread. It clears the viewer's old data and parameters, then passes
        /// the cached arguments and this one path to the generator through reportGlobals' static
        /// fields. createTM59Report does the actual work and reports further progress through the
        /// same worker. The return value is always true and DoWork ignores it.
        /// </summary>
        private bool createReport(string filepath, ref BackgroundWorker bWorker)
        {
            this.pnlMain1.ClearDataSources();
            this.pnlMain1.ClearParameters();
            if (_args == null)
            {
                createArgs();
            }

            bWorker.ReportProgress(5);

            reportGlobals.args = _args;
            this.pnlMain1.SetReportType(reportEnums.ReportType.TM59);
            // The files list is emptied and refilled with just this path, so each report covers a
            // single file.
            reportGlobals.FilesList.Clear();
            reportGlobals.FilesList.Add(filepath);
            reportGlobals.FilePath = filepath;
            reportGlobals.createTM59Report(ref bWorker);

            return true;
        }

        /// <summary>
        /// Builds one ZoneItem per entry in MainTBD.ZoneDataDict, keyed by the same key and marked
        /// for export.
        /// </summary>
        private void createArgs()
        {
            _args = new pnlDomOverheatArgClass();

            _args.selectedCatInt = DataStorage.optionsArgs.buildingCatIndex;
            _args.selectedCat = DataStorage.optionsArgs.buildingCat;
            _args.dayByDayBreakdown = false;
            _args.showWeatherTable = DataStorage.optionsArgs.reportWeatherData;

            Dictionary<string, pnlDomOverheat.ZoneItem> items = new Dictionary<string, pnlDomOverheat.ZoneItem>();
            bool customWindSpeeds = false;
            foreach (KeyValuePair<string, ZoneData> zd in MainTBD.ZoneDataDict)
            {
                pnlDomOverheat.ZoneItem newItem = new pnlDomOverheat.ZoneItem();
                newItem.export = true;
                newItem.guid = zd.Value.GUID;
                newItem.name = zd.Value.ZoneName;
                newItem.windspeed = zd.Value.WindSpeed;
                // This is an exact double comparison. Any zone that differs from 0.1 sets the
                // flag; for example, speeds 0.1, 0.1 and 0.5 give customWindSpeeds = true.
                if(newItem.windspeed != 0.1)
                {
                    customWindSpeeds = true;
                }

                // Only NatVent maps to 0. Every other criterion maps to 1 with the mechanical
                // label.
                if(zd.Value.ReportCriteria == ReportCriteria.NatVent)
                {
                    newItem.systemTypeInt = 0;
                    newItem.systemType = reportGlobals.RM.GetString("pnlDomOverheat_NatVent");
                }
                else
                {
                    newItem.systemTypeInt = 1;
                    newItem.systemType = reportGlobals.RM.GetString("pnlDomOverheat_MechVent");
                }

                // SingleBedroom, DoubleBedroom and NotSet map to 0. Other maps to 2. Every
                // remaining room type maps to 1 with the pnlDomOverheat_LR_Kitchen label.
                if (zd.Value.RoomType == RoomType.SingleBedroom ||
                    zd.Value.RoomType == RoomType.DoubleBedroom ||
                    zd.Value.RoomType == RoomType.NotSet)
                {
                    newItem.roomUseInt = 0;
                    newItem.roomUse = reportGlobals.RM.GetString("pnlDomOverheat_Bedroom");
                }
                else if(zd.Value.RoomType == RoomType.Other)
                {
                    newItem.roomUseInt = 2;
                    newItem.roomUse = reportGlobals.RM.GetString("pnlDomOverheat_Other");
                }
                else
                {
                    newItem.roomUseInt = 1;
                    newItem.roomUse = reportGlobals.RM.GetString("pnlDomOverheat_LR_Kitchen");
                }

                // The keys come from a dictionary, so this Add cannot hit a duplicate.
                items.Add(zd.Key, newItem);
            }
            _args.customWindSpeeds = customWindSpeeds;
            _args.model = items;
        }
        
        /// <summary>
        /// Manages the changing of the user interface items for progress or tree control visuals.
        /// </summary>
        

        private void UIChanging(resizeOptions option)
        {
            // Row 0 holds the viewer, row 1 holds the progress bar, and the tree spans both rows.
            // Each option gives one row 100 percent and squeezes the other to 1 pixel.
            // displayReport also re-enables the tree and resets the bar to 0.
            switch (option)
            {
                case resizeOptions.displayReport:
                    tableLayoutPanel1.RowStyles[0].SizeType = SizeType.Percent;
                    tableLayoutPanel1.RowStyles[0].Height  = 100;
                    tableLayoutPanel1.RowStyles[1].SizeType = SizeType.Absolute;
                    tableLayoutPanel1.RowStyles[1].Height = 1;
                    tvwReports.Enabled = true;
                    this.prbProgress.Value = 0;
                    break;
                case resizeOptions.displayProgress:
                    tableLayoutPanel1.RowStyles[0].SizeType = SizeType.Absolute;
                    tableLayoutPanel1.RowStyles[0].Height = 1;
                    tableLayoutPanel1.RowStyles[1].SizeType = SizeType.Percent;
                    tableLayoutPanel1.RowStyles[1].Height = 100;
                    tvwReports.Enabled = false;
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Triggers the report generation when the user double clicks a node.
        /// </summary>
        
        private void tvwReports_NodeMouseDoubleClick(object sender, EDSL.Controls.Tree.TreeNodeAdvMouseEventArgs e)
        {
            // tap the selected node
            ReportNode node = e.Node.Tag as ReportNode;
            
            // null node, exit
            if (node == null)
                return;
            
            this.reportWorker.RunWorkerAsync(node.TSDFilepath);
            UIChanging(resizeOptions.displayProgress);
        }

        /// <summary>
        /// Provides a tool tip window to display the file path for the report selection.
        /// </summary>
        
        private void tvwReports_MouseMove(object sender, MouseEventArgs e)
        {
            // MousePosition is in screen coordinates, so it is converted to the tree's client
            // coordinates before the hit test.
            TreeNodeAdv thenode = this.tvwReports.GetNodeAt(this.tvwReports.PointToClient(MousePosition));
            if (thenode == null)
            {
                toolTip1.Hide(tvwReports);
                return;
            }

            ReportNode node = thenode.Tag as ReportNode;
            string text = null;
            if (node != null)
                text = node.TSDFileName;
            else
            {
                toolTip1.Hide(tvwReports);
                return;
            }

            // SetToolTip followed by Hide changes the text without popping it up at once. The
            // normal hover delay then shows the new name.
            if (text != null && text != currentToolTipText)
            {
                toolTip1.SetToolTip(tvwReports, text);
                toolTip1.Hide(tvwReports);
                currentToolTipText = text;
            }
        }

        /// <summary>
        /// Handles the report generation.
        /// </summary>

        private void reportWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            if(e.Argument is string)
            {
                // Sets this thread's UI culture from RM.OurLanguage, so resource lookups during
                // generation use the chosen language.
                System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(RM.OurLanguage());
                createReport((string)e.Argument, ref reportWorker);
            }
            else
            {
                MessageBox.Show(RM.GetString("pnlReports_ReportNotProduced"), RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            
        }
        /// <summary>
        /// When the report generation has finished then the user interface is updated and the report is displayed.
        /// </summary>
        
        private void reportWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // The layout is restored on both paths. On success the viewer is shown and refreshed;
            // on failure the exception message is shown instead.
            if (e.Error == null)
            {
                this.pnlMain1.ShowReport();
                this.pnlMain1.refreshReportView();
                UIChanging(resizeOptions.displayReport);
            }
            else
            {
                MessageBox.Show(e.Error.Message.ToString(), RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                UIChanging(resizeOptions.displayReport);
            }
        }

        private void reportWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // A ProgressBar with the default 0–100 range throws on values outside it, so reported
            // percentages must stay in that range.
            prbProgress.Value = e.ProgressPercentage;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.tvwReports = new EDSL.Controls.Tree.TreeViewAdv();
            this.tcFile = new EDSL.Controls.Tree.TreeColumn();
            this.nodeTSDFileName = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.pnlMain1 = new CYDAFEN.ReportGenerator.pnlMain();
            this.prbProgress = new System.Windows.Forms.ProgressBar();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.tvwReports, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.pnlMain1, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.prbProgress, 1, 1);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(712, 519);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // tvwReports
            // 
            this.tvwReports.BackColor = System.Drawing.SystemColors.Window;
            this.tvwReports.Columns.Add(this.tcFile);
            this.tvwReports.DefaultToolTipProvider = null;
            this.tvwReports.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tvwReports.DragDropMarkColor = System.Drawing.Color.Black;
            this.tvwReports.LineColor = System.Drawing.SystemColors.ControlDark;
            this.tvwReports.Location = new System.Drawing.Point(3, 3);
            this.tvwReports.Model = null;
            this.tvwReports.Name = "tvwReports";
            this.tvwReports.NodeControls.Add(this.nodeTSDFileName);
            this.tableLayoutPanel1.SetRowSpan(this.tvwReports, 2);
            this.tvwReports.SelectedNode = null;
            this.tvwReports.Size = new System.Drawing.Size(294, 513);
            this.tvwReports.TabIndex = 0;
            this.tvwReports.Text = "treeViewAdv1";
            this.tvwReports.UseColumns = true;
            this.tvwReports.NodeMouseDoubleClick += new System.EventHandler<EDSL.Controls.Tree.TreeNodeAdvMouseEventArgs>(this.tvwReports_NodeMouseDoubleClick);
            this.tvwReports.MouseMove += new System.Windows.Forms.MouseEventHandler(this.tvwReports_MouseMove);
            // 
            // tcFile
            // 
            this.tcFile.Header = "File";
            this.tcFile.MaxColumnWidth = 285;
            this.tcFile.MinColumnWidth = 285;
            this.tcFile.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcFile.TooltipText = "";
            this.tcFile.Width = 285;
            // 
            // nodeTSDFileName
            // 
            this.nodeTSDFileName.DataPropertyName = "TSDFileName";
            this.nodeTSDFileName.EditEnabled = false;
            this.nodeTSDFileName.IncrementalSearchEnabled = true;
            this.nodeTSDFileName.LeftMargin = 3;
            this.nodeTSDFileName.ParentColumn = this.tcFile;
            this.nodeTSDFileName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // pnlMain1
            // 
            this.pnlMain1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlMain1.Location = new System.Drawing.Point(303, 3);
            this.pnlMain1.Name = "pnlMain1";
            this.pnlMain1.Size = new System.Drawing.Size(406, 463);
            this.pnlMain1.TabIndex = 1;
            // 
            // prbProgress
            // 
            this.prbProgress.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.prbProgress.Location = new System.Drawing.Point(303, 472);
            this.prbProgress.Name = "prbProgress";
            this.prbProgress.Size = new System.Drawing.Size(406, 44);
            this.prbProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
            this.prbProgress.TabIndex = 2;
            // 
            // toolTip1
            // 
            this.toolTip1.AutoPopDelay = 5000;
            this.toolTip1.InitialDelay = 1;
            this.toolTip1.ReshowDelay = 100;
            // 
            // pnlReports
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "pnlReports";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private enum resizeOptions
        {
            displayReport,
            displayProgress
        }
    }

    /// <summary>
    /// The tree's file-name column binds to TSDFileName, and double-click and tooltip code read the
    /// node's TSDFilepath.
    /// </summary>
    public class ReportNode : EDSL.Controls.Tree.Node
    {
        public string TSDFilepath { get; set; }
        /// <summary>
        /// File name is the text after the last directory separator; a path without one is
        /// returned whole.
        /// </summary>
        public string TSDFileName { get { return System.IO.Path.GetFileName(TSDFilepath); } }

        public ReportNode(string filepath)
        {
            this.TSDFilepath = filepath;
        }
    }
}
