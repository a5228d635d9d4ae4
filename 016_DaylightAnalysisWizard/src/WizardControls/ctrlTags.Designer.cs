namespace DaylightAnalysisWizard.WizardControls
{
    partial class ctrlTags
    {
        private System.ComponentModel.IContainer components = null;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ctrlTags));
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.rbtnRoomUse = new System.Windows.Forms.RadioButton();
            this.rbtnBuildingRef = new System.Windows.Forms.RadioButton();
            this.tvTags = new EDSL.Controls.Tree.TreeViewAdv();
            this.tcIcon = new EDSL.Controls.Tree.TreeColumn();
            this.tcName = new EDSL.Controls.Tree.TreeColumn();
            this.nodeIcon1 = new EDSL.Controls.Tree.NodeControls.NodeIcon();
            this.ntName = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.btnNewTag = new System.Windows.Forms.ToolStripButton();
            this.btnTagDelete = new System.Windows.Forms.ToolStripButton();
            this.tvZones = new EDSL.Controls.Tree.TreeViewAdv();
            this.tcZoneName = new EDSL.Controls.Tree.TreeColumn();
            this.tcZoneSet = new EDSL.Controls.Tree.TreeColumn();
            this.tcTag = new EDSL.Controls.Tree.TreeColumn();
            this.ndName = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.ndZoneSet = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.ndTag = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.cmsRightClick = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.clearTagsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tableLayoutPanel1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.cmsRightClick.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.09078F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 57.90922F));
            this.tableLayoutPanel1.Controls.Add(this.groupBox1, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.tvTags, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.toolStrip1, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.tvZones, 1, 1);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(3, 3);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 4;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 43F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(727, 448);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // groupBox1
            // 
            this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanel1.SetColumnSpan(this.groupBox1, 2);
            this.groupBox1.Controls.Add(this.rbtnRoomUse);
            this.groupBox1.Controls.Add(this.rbtnBuildingRef);
            this.groupBox1.Location = new System.Drawing.Point(3, 3);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(721, 37);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Tag Type";
            // 
            // rbtnRoomUse
            // 
            this.rbtnRoomUse.AutoSize = true;
            this.rbtnRoomUse.Location = new System.Drawing.Point(127, 14);
            this.rbtnRoomUse.Name = "rbtnRoomUse";
            this.rbtnRoomUse.Size = new System.Drawing.Size(75, 17);
            this.rbtnRoomUse.TabIndex = 0;
            this.rbtnRoomUse.Text = "Room Use";
            this.rbtnRoomUse.UseVisualStyleBackColor = true;
            this.rbtnRoomUse.CheckedChanged += new System.EventHandler(this.rbtnRoomUse_CheckedChanged);
            // 
            // rbtnBuildingRef
            // 
            this.rbtnBuildingRef.AutoSize = true;
            this.rbtnBuildingRef.Checked = true;
            this.rbtnBuildingRef.Location = new System.Drawing.Point(6, 14);
            this.rbtnBuildingRef.Name = "rbtnBuildingRef";
            this.rbtnBuildingRef.Size = new System.Drawing.Size(115, 17);
            this.rbtnBuildingRef.TabIndex = 0;
            this.rbtnBuildingRef.TabStop = true;
            this.rbtnBuildingRef.Text = "Building Reference";
            this.rbtnBuildingRef.UseVisualStyleBackColor = true;
            this.rbtnBuildingRef.CheckedChanged += new System.EventHandler(this.rbtnBuildingRef_CheckedChanged);
            // 
            // tvTags
            // 
            this.tvTags.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tvTags.BackColor = System.Drawing.SystemColors.Window;
            this.tvTags.Columns.Add(this.tcIcon);
            this.tvTags.Columns.Add(this.tcName);
            this.tvTags.DefaultToolTipProvider = null;
            this.tvTags.DragDropMarkColor = System.Drawing.Color.Black;
            this.tvTags.LineColor = System.Drawing.SystemColors.ControlDark;
            this.tvTags.Location = new System.Drawing.Point(3, 46);
            this.tvTags.Model = null;
            this.tvTags.Name = "tvTags";
            this.tvTags.NodeControls.Add(this.nodeIcon1);
            this.tvTags.NodeControls.Add(this.ntName);
            this.tableLayoutPanel1.SetRowSpan(this.tvTags, 2);
            this.tvTags.SelectedNode = null;
            this.tvTags.Size = new System.Drawing.Size(299, 370);
            this.tvTags.TabIndex = 1;
            this.tvTags.Text = "tvTags";
            // 
            // tcIcon
            // 
            this.tcIcon.Header = "";
            this.tcIcon.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcIcon.TooltipText = null;
            this.tcIcon.Width = 16;
            // 
            // tcName
            // 
            this.tcName.Header = "Name";
            this.tcName.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcName.TooltipText = null;
            // 
            // nodeIcon1
            // 
            this.nodeIcon1.DataPropertyName = "Icon";
            this.nodeIcon1.LeftMargin = 1;
            this.nodeIcon1.ParentColumn = this.tcIcon;
            // 
            // ntName
            // 
            this.ntName.DataPropertyName = "PartialName";
            this.ntName.EditEnabled = false;
            this.ntName.IncrementalSearchEnabled = true;
            this.ntName.LeftMargin = 3;
            this.ntName.ParentColumn = this.tcName;
            this.ntName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // toolStrip1
            // 
            this.toolStrip1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.toolStrip1.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnNewTag,
            this.btnTagDelete});
            this.toolStrip1.Location = new System.Drawing.Point(0, 419);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.Size = new System.Drawing.Size(305, 29);
            this.toolStrip1.TabIndex = 4;
            this.toolStrip1.Text = "toolStrip1";
            // 
            // btnNewTag
            // 
            this.btnNewTag.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnNewTag.Image = ((System.Drawing.Image)(resources.GetObject("btnNewTag.Image")));
            this.btnNewTag.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnNewTag.Name = "btnNewTag";
            this.btnNewTag.Size = new System.Drawing.Size(23, 26);
            this.btnNewTag.Text = "Add Tag";
            this.btnNewTag.Click += new System.EventHandler(this.btnNewTag_Click);
            // 
            // btnTagDelete
            // 
            this.btnTagDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnTagDelete.Image = ((System.Drawing.Image)(resources.GetObject("btnTagDelete.Image")));
            this.btnTagDelete.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnTagDelete.Name = "btnTagDelete";
            this.btnTagDelete.Size = new System.Drawing.Size(23, 26);
            this.btnTagDelete.Text = "Remove Tag";
            this.btnTagDelete.Click += new System.EventHandler(this.btnTagDelete_Click);
            // 
            // tvZones
            // 
            this.tvZones.AllowDrop = true;
            this.tvZones.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tvZones.BackColor = System.Drawing.SystemColors.Window;
            this.tvZones.Columns.Add(this.tcZoneName);
            this.tvZones.Columns.Add(this.tcZoneSet);
            this.tvZones.Columns.Add(this.tcTag);
            this.tvZones.DefaultToolTipProvider = null;
            this.tvZones.DragDropMarkColor = System.Drawing.Color.Black;
            this.tvZones.FullRowSelect = true;
            this.tvZones.LineColor = System.Drawing.SystemColors.ControlDark;
            this.tvZones.Location = new System.Drawing.Point(308, 46);
            this.tvZones.Model = null;
            this.tvZones.Name = "tvZones";
            this.tvZones.NodeControls.Add(this.ndName);
            this.tvZones.NodeControls.Add(this.ndZoneSet);
            this.tvZones.NodeControls.Add(this.ndTag);
            this.tableLayoutPanel1.SetRowSpan(this.tvZones, 3);
            this.tvZones.SelectedNode = null;
            this.tvZones.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi;
            this.tvZones.Size = new System.Drawing.Size(416, 399);
            this.tvZones.TabIndex = 2;
            this.tvZones.Text = "tvZones";
            this.tvZones.UseColumns = true;
            // 
            // tcZoneName
            // 
            this.tcZoneName.Header = "Zone Name";
            this.tcZoneName.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcZoneName.TooltipText = null;
            this.tcZoneName.Width = 135;
            // 
            // tcZoneSet
            // 
            this.tcZoneSet.Header = "Zone Set";
            this.tcZoneSet.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcZoneSet.TooltipText = null;
            this.tcZoneSet.Width = 135;
            // 
            // tcTag
            // 
            this.tcTag.Header = "Tag";
            this.tcTag.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcTag.TooltipText = null;
            this.tcTag.Width = 135;
            // 
            // ndName
            // 
            this.ndName.DataPropertyName = "Name";
            this.ndName.EditEnabled = false;
            this.ndName.IncrementalSearchEnabled = true;
            this.ndName.LeftMargin = 3;
            this.ndName.ParentColumn = this.tcZoneName;
            this.ndName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // ndZoneSet
            // 
            this.ndZoneSet.DataPropertyName = "ZoneSet";
            this.ndZoneSet.EditEnabled = false;
            this.ndZoneSet.IncrementalSearchEnabled = true;
            this.ndZoneSet.LeftMargin = 3;
            this.ndZoneSet.ParentColumn = this.tcZoneSet;
            this.ndZoneSet.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // ndTag
            // 
            this.ndTag.DataPropertyName = "DisplayTag";
            this.ndTag.EditEnabled = false;
            this.ndTag.IncrementalSearchEnabled = true;
            this.ndTag.LeftMargin = 3;
            this.ndTag.ParentColumn = this.tcTag;
            this.ndTag.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // cmsRightClick
            // 
            this.cmsRightClick.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.clearTagsToolStripMenuItem});
            this.cmsRightClick.Name = "cmsRightClick";
            this.cmsRightClick.Size = new System.Drawing.Size(153, 48);
            // 
            // clearTagsToolStripMenuItem
            // 
            this.clearTagsToolStripMenuItem.Name = "clearTagsToolStripMenuItem";
            this.clearTagsToolStripMenuItem.Size = new System.Drawing.Size(152, 22);
            this.clearTagsToolStripMenuItem.Text = "Clear Tags";
            this.clearTagsToolStripMenuItem.Click += new System.EventHandler(this.clearTagsToolStripMenuItem_Click);
            // 
            // ctrlTags
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ctrlTags";
            this.Size = new System.Drawing.Size(730, 451);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.cmsRightClick.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.RadioButton rbtnRoomUse;
        private System.Windows.Forms.RadioButton rbtnBuildingRef;
        private EDSL.Controls.Tree.TreeViewAdv tvTags;
        private EDSL.Controls.Tree.TreeViewAdv tvZones;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton btnNewTag;
        private System.Windows.Forms.ToolStripButton btnTagDelete;
        private EDSL.Controls.Tree.TreeColumn tcName;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox ntName;
        private EDSL.Controls.Tree.NodeControls.NodeIcon nodeIcon1;
        private EDSL.Controls.Tree.TreeColumn tcIcon;
        private EDSL.Controls.Tree.TreeColumn tcZoneName;
        private EDSL.Controls.Tree.TreeColumn tcZoneSet;
        private EDSL.Controls.Tree.TreeColumn tcTag;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox ndName;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox ndZoneSet;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox ndTag;
        private System.Windows.Forms.ContextMenuStrip cmsRightClick;
        private System.Windows.Forms.ToolStripMenuItem clearTagsToolStripMenuItem;
    }
}
