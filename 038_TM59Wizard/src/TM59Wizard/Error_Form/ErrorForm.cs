/*
 * Shows a dialog that lists issues in a multi-column tree, grouped under an Errors heading and a
 * Warnings heading. The list constructor counts each issue type, puts the counts into the two
 * headings, and files each issue under its heading. A heading is added to the tree model only if
 * it has children. loadResourceStrings writes to controls that InitializeComponent creates, so it
 * must run after it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using EDSL.Controls.Tree;
using EDSL.Controls.Tree.NodeControls;
using TM59Wizard.Other;

namespace TM59Wizard.Error_Form
{
    public class ErrorForm : Form
    {
        private IContainer components;
        private TreeViewAdv tvwErrors;
        private TableLayoutPanel tableLayoutPanel1;
        private Button btnOK;
        private TreeColumn tcError;
        private NodeTextBox nodeError;
        private NodeStateIcon nodeIcon;
        private TreeColumn tcIcon;
        private TreeColumn tcZone;
        private NodeTextBox nodeZone;
        private TreeColumn tcProperty;
        private NodeTextBox nodeProperty;
        private Label lblErrorExplan;
        /// <summary>
        /// Only the list constructor attaches this model to the tree, so a form made with the
        /// parameterless constructor shows an empty tree.
        /// </summary>
        private TreeModel errorModel = new TreeModel();

        public ErrorForm()
        {
            InitializeComponent();
            loadResourceStrings();
        }

        public ErrorForm(List<ErrorNodes> errorList)
        {
            InitializeComponent();
            loadResourceStrings();
            // The counts are taken before the issues are filed. For example, 2 warnings and 3
            // errors put "2" and "3" into the two headings. An issue whose type is neither Error
            // nor Warning is not counted and not shown.
            ErrorNodes rootWarningNode = new ErrorNodes(null, IssueType.Warning, RM.FmtStr( "ErrorForm_Warnings", errorList.Count(x => x.IssueType == IssueType.Warning).ToString() ) );
            ErrorNodes rootErrorNode = new ErrorNodes(null, IssueType.Error,RM.FmtStr( "ErrorForm_Errors", errorList.Count(x => x.IssueType == IssueType.Error).ToString() ) );

            tvwErrors.Model = errorModel;
            foreach (ErrorNodes en in errorList)
            {
                if (en.IssueType == IssueType.Error)
                {
                    rootErrorNode.Nodes.Add(en);
                }
                else if (en.IssueType == IssueType.Warning)
                {
                    rootWarningNode.Nodes.Add(en);
                }
            }

            // Errors is added before Warnings, so it appears first. An empty heading is left out,
            // so with no warnings only Errors is shown.
            if (rootErrorNode.Nodes.Count != 0)
            {
                errorModel.Nodes.Add(rootErrorNode);
            }
            if (rootWarningNode.Nodes.Count != 0)
            {
                errorModel.Nodes.Add(rootWarningNode);
            }
        }

        /// <summary>
        /// Tap the button and close
        /// </summary>
        
        private void btnOK_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// A method that will set all the resource strings to the correct language
        /// </summary>

        private void loadResourceStrings()
        {
            this.btnOK.Text = RM.GetString("ErrorForm_btnOK");
            this.Text = RM.GetString("ErrorForm_Title");
            // The indices follow the order in which InitializeComponent adds the columns: 0 icon
            // (its header stays blank), 1 zone, 2 property, 3 error text.
            this.tvwErrors.Columns[1].Header = RM.GetString("ErrorForm_twvErrors_Column1");
            this.tvwErrors.Columns[2].Header = RM.GetString("ErrorForm_twvErrors_Column2");
            this.tvwErrors.Columns[3].Header = RM.GetString("ErrorForm_twvErrors_Column3");
            this.lblErrorExplan.Text = RM.GetString("ErrorForm_lblErrorExplan_Text");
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ErrorForm));
            this.tvwErrors = new EDSL.Controls.Tree.TreeViewAdv();
            this.tcIcon = new EDSL.Controls.Tree.TreeColumn();
            this.tcZone = new EDSL.Controls.Tree.TreeColumn();
            this.tcProperty = new EDSL.Controls.Tree.TreeColumn();
            this.tcError = new EDSL.Controls.Tree.TreeColumn();
            this.nodeIcon = new EDSL.Controls.Tree.NodeControls.NodeStateIcon();
            this.nodeError = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeZone = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeProperty = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.btnOK = new System.Windows.Forms.Button();
            this.lblErrorExplan = new System.Windows.Forms.Label();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tvwErrors
            // 
            this.tvwErrors.BackColor = System.Drawing.SystemColors.Window;
            this.tvwErrors.Columns.Add(this.tcIcon);
            this.tvwErrors.Columns.Add(this.tcZone);
            this.tvwErrors.Columns.Add(this.tcProperty);
            this.tvwErrors.Columns.Add(this.tcError);
            this.tableLayoutPanel1.SetColumnSpan(this.tvwErrors, 3);
            this.tvwErrors.DefaultToolTipProvider = null;
            this.tvwErrors.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tvwErrors.DragDropMarkColor = System.Drawing.Color.Black;
            this.tvwErrors.LineColor = System.Drawing.SystemColors.ControlDark;
            this.tvwErrors.Location = new System.Drawing.Point(3, 33);
            this.tvwErrors.Model = null;
            this.tvwErrors.Name = "tvwErrors";
            this.tvwErrors.NodeControls.Add(this.nodeIcon);
            this.tvwErrors.NodeControls.Add(this.nodeError);
            this.tvwErrors.NodeControls.Add(this.nodeZone);
            this.tvwErrors.NodeControls.Add(this.nodeProperty);
            this.tvwErrors.SelectedNode = null;
            this.tvwErrors.Size = new System.Drawing.Size(836, 167);
            this.tvwErrors.TabIndex = 0;
            this.tvwErrors.Text = "treeViewAdv1";
            this.tvwErrors.UseColumns = true;
            // 
            // tcIcon
            // 
            this.tcIcon.Header = "";
            this.tcIcon.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcIcon.TooltipText = null;
            this.tcIcon.Width = 75;
            // 
            // tcZone
            // 
            this.tcZone.Header = "";
            this.tcZone.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcZone.TooltipText = null;
            this.tcZone.Width = 220;
            // 
            // tcProperty
            // 
            this.tcProperty.Header = "";
            this.tcProperty.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcProperty.TooltipText = null;
            this.tcProperty.Width = 120;
            // 
            // tcError
            // 
            this.tcError.Header = "Errors and Warnings";
            this.tcError.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcError.TooltipText = null;
            this.tcError.Width = 500;
            // 
            // nodeIcon
            // 
            this.nodeIcon.DataPropertyName = "TheIcon";
            this.nodeIcon.LeftMargin = 1;
            this.nodeIcon.ParentColumn = this.tcIcon;
            // 
            // nodeError
            // 
            this.nodeError.DataPropertyName = "TheError";
            this.nodeError.IncrementalSearchEnabled = true;
            this.nodeError.LeftMargin = 3;
            this.nodeError.ParentColumn = this.tcError;
            this.nodeError.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeZone
            // 
            this.nodeZone.DataPropertyName = "ZoneName";
            this.nodeZone.IncrementalSearchEnabled = true;
            this.nodeZone.LeftMargin = 3;
            this.nodeZone.ParentColumn = this.tcZone;
            this.nodeZone.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeProperty
            // 
            this.nodeProperty.DataPropertyName = "Property";
            this.nodeProperty.IncrementalSearchEnabled = true;
            this.nodeProperty.LeftMargin = 3;
            this.nodeProperty.ParentColumn = this.tcProperty;
            this.nodeProperty.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 3;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.Controls.Add(this.tvwErrors, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.btnOK, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.lblErrorExplan, 0, 0);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(842, 243);
            this.tableLayoutPanel1.TabIndex = 1;
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(384, 206);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(74, 23);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // lblErrorExplan
            // 
            this.lblErrorExplan.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lblErrorExplan.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.lblErrorExplan, 3);
            this.lblErrorExplan.Location = new System.Drawing.Point(3, 8);
            this.lblErrorExplan.Name = "lblErrorExplan";
            this.lblErrorExplan.Size = new System.Drawing.Size(716, 13);
            this.lblErrorExplan.TabIndex = 2;
            this.lblErrorExplan.Text = "While pasting the data from your clipboard, the following issues occurred. Please note that for each issue below, the cell’s contents remain unchanged.";
            // 
            // ErrorForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(842, 243);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(748, 180);
            this.Name = "ErrorForm";
            this.Text = "Errors";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
