namespace DaylightAnalysisResults.ctrls
{
    partial class ctrlCalculationSummary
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
        /// Required method for Designer support
        /// </summary>
        private void InitializeComponent()
        {
            this.gpbxMain = new System.Windows.Forms.GroupBox();
            this.tbl_summary = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.gpbxMain.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // gpbxMain
            // 
            this.gpbxMain.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gpbxMain.AutoSize = true;
            this.gpbxMain.Controls.Add(this.tbl_summary);
            this.gpbxMain.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gpbxMain.ForeColor = System.Drawing.SystemColors.HotTrack;
            this.gpbxMain.Location = new System.Drawing.Point(3, 3);
            this.gpbxMain.Name = "gpbxMain";
            this.gpbxMain.Size = new System.Drawing.Size(550, 134);
            this.gpbxMain.TabIndex = 0;
            this.gpbxMain.TabStop = false;
            this.gpbxMain.Text = "Calculation Summary";
            // 
            // tbl_summary
            // 
            this.tbl_summary.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbl_summary.AutoSize = true;
            this.tbl_summary.ColumnCount = 2;
            this.tbl_summary.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tbl_summary.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tbl_summary.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbl_summary.ForeColor = System.Drawing.SystemColors.ControlText;
            this.tbl_summary.Location = new System.Drawing.Point(6, 22);
            this.tbl_summary.Name = "tbl_summary";
            this.tbl_summary.RowCount = 2;
            this.tbl_summary.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tbl_summary.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tbl_summary.Size = new System.Drawing.Size(538, 106);
            this.tbl_summary.TabIndex = 0;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.gpbxMain, 0, 0);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(556, 484);
            this.tableLayoutPanel1.TabIndex = 1;
            // 
            // ctrlCalculationSummary
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ctrlCalculationSummary";
            this.Size = new System.Drawing.Size(559, 487);
            this.gpbxMain.ResumeLayout(false);
            this.gpbxMain.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox gpbxMain;
        private System.Windows.Forms.TableLayoutPanel tbl_summary;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
    }
}
