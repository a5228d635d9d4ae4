namespace DaylightAnalysisResults.ctrls.SettingCtrls
{
    partial class ctrlSettingsBase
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
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.chkDisplayZoneSummary = new System.Windows.Forms.CheckBox();
            this.chkDisplayZBZB = new System.Windows.Forms.CheckBox();
            this.chkDisplayImages = new System.Windows.Forms.CheckBox();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.chkDisplayZoneSummary);
            this.groupBox1.Controls.Add(this.chkDisplayZBZB);
            this.groupBox1.Controls.Add(this.chkDisplayImages);
            this.groupBox1.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold);
            this.groupBox1.ForeColor = System.Drawing.SystemColors.HotTrack;
            this.groupBox1.Location = new System.Drawing.Point(0, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(595, 114);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Report Display Settings";
            // 
            // chkDisplayZoneSummary
            // 
            this.chkDisplayZoneSummary.AutoSize = true;
            this.chkDisplayZoneSummary.Checked = true;
            this.chkDisplayZoneSummary.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkDisplayZoneSummary.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.chkDisplayZoneSummary.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkDisplayZoneSummary.Location = new System.Drawing.Point(7, 77);
            this.chkDisplayZoneSummary.Name = "chkDisplayZoneSummary";
            this.chkDisplayZoneSummary.Size = new System.Drawing.Size(134, 17);
            this.chkDisplayZoneSummary.TabIndex = 2;
            this.chkDisplayZoneSummary.Text = "Display Zone Summary";
            this.chkDisplayZoneSummary.UseVisualStyleBackColor = true;
            this.chkDisplayZoneSummary.CheckedChanged += new System.EventHandler(this.chkDisplayZoneSummary_CheckedChanged);
            // 
            // chkDisplayZBZB
            // 
            this.chkDisplayZBZB.AutoSize = true;
            this.chkDisplayZBZB.Checked = true;
            this.chkDisplayZBZB.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkDisplayZBZB.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.chkDisplayZBZB.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkDisplayZBZB.Location = new System.Drawing.Point(7, 23);
            this.chkDisplayZBZB.Name = "chkDisplayZBZB";
            this.chkDisplayZBZB.Size = new System.Drawing.Size(187, 17);
            this.chkDisplayZBZB.TabIndex = 1;
            this.chkDisplayZBZB.Text = "Display Zone by Zone Breakdown";
            this.chkDisplayZBZB.UseVisualStyleBackColor = true;
            this.chkDisplayZBZB.CheckedChanged += new System.EventHandler(this.chkDisplayZBZB_CheckedChanged);
            // 
            // chkDisplayImages
            // 
            this.chkDisplayImages.AutoSize = true;
            this.chkDisplayImages.Checked = true;
            this.chkDisplayImages.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkDisplayImages.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.chkDisplayImages.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkDisplayImages.Location = new System.Drawing.Point(7, 50);
            this.chkDisplayImages.Name = "chkDisplayImages";
            this.chkDisplayImages.Size = new System.Drawing.Size(97, 17);
            this.chkDisplayImages.TabIndex = 0;
            this.chkDisplayImages.Text = "Display Images";
            this.chkDisplayImages.UseVisualStyleBackColor = true;
            this.chkDisplayImages.CheckedChanged += new System.EventHandler(this.chkDisplayImages_CheckedChanged);
            // 
            // ctrlSettingsBase
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBox1);
            this.Name = "ctrlSettingsBase";
            this.Size = new System.Drawing.Size(604, 473);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
        }

        protected System.Windows.Forms.GroupBox groupBox1;
        protected System.Windows.Forms.CheckBox chkDisplayZBZB;
        protected System.Windows.Forms.CheckBox chkDisplayImages;
        protected System.Windows.Forms.CheckBox chkDisplayZoneSummary;
    }
}
