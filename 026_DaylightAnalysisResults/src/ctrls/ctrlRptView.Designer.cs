namespace DaylightAnalysisResults.ctrls
{
    partial class ctrlRptView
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
            this.reportViewer2 = new Microsoft.Reporting.WinForms.ReportViewer();
            this.taylaypan = new System.Windows.Forms.TableLayoutPanel();
            this.pbar = new System.Windows.Forms.ProgressBar();
            this.message = new System.Windows.Forms.Label();
            this.taylaypan.SuspendLayout();
            this.SuspendLayout();
            // 
            // reportViewer2
            // 
            this.reportViewer2.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.reportViewer2.Location = new System.Drawing.Point(3, 3);
            this.reportViewer2.Name = "reportViewer2";
            this.reportViewer2.Size = new System.Drawing.Size(805, 502);
            this.reportViewer2.TabIndex = 1;
            // 
            // taylaypan
            // 
            this.taylaypan.ColumnCount = 1;
            this.taylaypan.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.taylaypan.Controls.Add(this.reportViewer2, 0, 0);
            this.taylaypan.Controls.Add(this.pbar, 0, 1);
            this.taylaypan.Controls.Add(this.message, 0, 2);
            this.taylaypan.Dock = System.Windows.Forms.DockStyle.Fill;
            this.taylaypan.Location = new System.Drawing.Point(0, 0);
            this.taylaypan.Name = "taylaypan";
            this.taylaypan.RowCount = 3;
            this.taylaypan.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 92.38579F));
            this.taylaypan.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.614213F));
            this.taylaypan.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 47F));
            this.taylaypan.Size = new System.Drawing.Size(811, 597);
            this.taylaypan.TabIndex = 2;
            // 
            // pbar
            // 
            this.pbar.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.pbar.Location = new System.Drawing.Point(249, 511);
            this.pbar.Name = "pbar";
            this.pbar.Size = new System.Drawing.Size(313, 35);
            this.pbar.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            this.pbar.TabIndex = 2;
            // 
            // message
            // 
            this.message.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.message.AutoSize = true;
            this.message.Location = new System.Drawing.Point(304, 566);
            this.message.Name = "label1";
            this.message.Size = new System.Drawing.Size(203, 13);
            this.message.TabIndex = 3;
            this.message.Text = "Something went wrong loading the report.";
            // 
            // ctrlRptView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.taylaypan);
            this.Name = "ctrlRptView";
            this.Size = new System.Drawing.Size(811, 597);
            this.taylaypan.ResumeLayout(false);
            this.taylaypan.PerformLayout();
            this.ResumeLayout(false);
        }

        private Microsoft.Reporting.WinForms.ReportViewer reportViewer2;
        private System.Windows.Forms.TableLayoutPanel taylaypan;
        private System.Windows.Forms.ProgressBar pbar;
        private System.Windows.Forms.Label message;
    }
}
