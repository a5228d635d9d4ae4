namespace LEEDSpreadsheetTool
{
    partial class ComparisonUserControl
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
            this.treeViewAdv1 = new EDSL.Controls.Tree.TreeViewAdv();
            this.btnAllNone = new System.Windows.Forms.Button();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.lblProgressMessages = new System.Windows.Forms.Label();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // treeViewAdv1
            // 
            this.treeViewAdv1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.treeViewAdv1.BackColor = System.Drawing.SystemColors.Window;
            this.treeViewAdv1.DefaultToolTipProvider = null;
            this.treeViewAdv1.DragDropMarkColor = System.Drawing.Color.Black;
            this.treeViewAdv1.LineColor = System.Drawing.SystemColors.ControlDark;
            this.treeViewAdv1.Location = new System.Drawing.Point(6, 61);
            this.treeViewAdv1.Margin = new System.Windows.Forms.Padding(6, 6, 6, 6);
            this.treeViewAdv1.Model = null;
            this.treeViewAdv1.Name = "treeViewAdv1";
            this.treeViewAdv1.SelectedNode = null;
            this.treeViewAdv1.Size = new System.Drawing.Size(1082, 827);
            this.treeViewAdv1.TabIndex = 1;
            this.treeViewAdv1.Text = "treeViewAdv1";
            this.treeViewAdv1.UseColumns = true;
            // 
            // btnAllNone
            // 
            this.btnAllNone.Location = new System.Drawing.Point(6, 6);
            this.btnAllNone.Margin = new System.Windows.Forms.Padding(6, 6, 6, 6);
            this.btnAllNone.Name = "btnAllNone";
            this.btnAllNone.Size = new System.Drawing.Size(266, 43);
            this.btnAllNone.TabIndex = 2;
            this.btnAllNone.Text = "Check All/None";
            this.btnAllNone.UseVisualStyleBackColor = true;
            this.btnAllNone.Click += new System.EventHandler(this.btnAllNone_Click);
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.btnAllNone, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.treeViewAdv1, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.lblProgressMessages, 0, 2);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(6, 6, 6, 6);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 55F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(1094, 919);
            this.tableLayoutPanel1.TabIndex = 3;
            // 
            // lblProgressMessages
            // 
            this.lblProgressMessages.AutoSize = true;
            this.lblProgressMessages.Location = new System.Drawing.Point(3, 894);
            this.lblProgressMessages.Name = "lblProgressMessages";
            this.lblProgressMessages.Size = new System.Drawing.Size(60, 24);
            this.lblProgressMessages.TabIndex = 3;
            this.lblProgressMessages.Text = "label1";
            // 
            // ComparisonUserControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(11F, 24F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Margin = new System.Windows.Forms.Padding(11);
            this.Name = "ComparisonUserControl";
            this.Size = new System.Drawing.Size(1094, 919);
            this.Load += new System.EventHandler(this.ConflictsForm_Load);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private EDSL.Controls.Tree.TreeViewAdv treeViewAdv1;
        private System.Windows.Forms.Button btnAllNone;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Label lblProgressMessages;
    }
}
