namespace DaylightAnalysisResults.ctrls.SettingCtrls
{
    partial class ctrlSettingsASPH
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
            this.chkHideTotalRow = new System.Windows.Forms.CheckBox();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.chkHideTotalRow);
            this.groupBox1.Controls.SetChildIndex(this.chkHideTotalRow, 0);
            this.groupBox1.Controls.SetChildIndex(this.chkDisplayImages, 0);
            this.groupBox1.Controls.SetChildIndex(this.chkDisplayZBZB, 0);
            this.groupBox1.Controls.SetChildIndex(this.chkDisplayZoneSummary, 0);
            // 
            // chkHideTotalRow
            // 
            this.chkHideTotalRow.AutoSize = true;
            this.chkHideTotalRow.Checked = true;
            this.chkHideTotalRow.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkHideTotalRow.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.chkHideTotalRow.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkHideTotalRow.Location = new System.Drawing.Point(250, 23);
            this.chkHideTotalRow.Name = "chkHideTotalRow";
            this.chkHideTotalRow.Size = new System.Drawing.Size(131, 17);
            this.chkHideTotalRow.TabIndex = 3;
            this.chkHideTotalRow.Text = "Display Summary Row";
            this.chkHideTotalRow.UseVisualStyleBackColor = true;
            this.chkHideTotalRow.CheckedChanged += new System.EventHandler(this.chkHideTotalRow_CheckedChanged);
            // 
            // ctrlSettingsASPH
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "ctrlSettingsASPH";
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.CheckBox chkHideTotalRow;
    }
}
