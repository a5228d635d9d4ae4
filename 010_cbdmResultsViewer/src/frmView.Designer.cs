namespace cbdmResultsViewer
{
    partial class frmView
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.pesgo1 = new Gigasoft.ProEssentials.Pesgo();
            this.SuspendLayout();
            // 
            // pesgo1
            // 
            this.pesgo1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pesgo1.Location = new System.Drawing.Point(12, 12);
            this.pesgo1.Name = "pesgo1";
            this.pesgo1.Size = new System.Drawing.Size(770, 506);
            this.pesgo1.TabIndex = 0;
            this.pesgo1.Text = "pesgo1";
            // 
            // frmView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(794, 530);
            this.Controls.Add(this.pesgo1);
            this.DoubleBuffered = true;
            this.Name = "frmView";
            this.Text = "Form1";
            this.ResumeLayout(false);

        }

        #endregion

        private Gigasoft.ProEssentials.Pesgo pesgo1;
    }
}
