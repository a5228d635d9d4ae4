namespace DaylightAnalysisWizard.Other_Controls
{
    partial class ctrl2DView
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
            this.pesgo1 = new Gigasoft.ProEssentials.Pesgo();
            this.SuspendLayout();
            // 
            // pesgo1
            // 
            this.pesgo1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pesgo1.Location = new System.Drawing.Point(3, 3);
            this.pesgo1.Name = "pesgo1";
            this.pesgo1.Size = new System.Drawing.Size(727, 656);
            this.pesgo1.TabIndex = 0;
            this.pesgo1.Text = "pesgo1";
            // 
            // ctrl2DView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pesgo1);
            this.Name = "ctrl2DView";
            this.Size = new System.Drawing.Size(730, 659);
            this.ResumeLayout(false);

        }

        #endregion

        private Gigasoft.ProEssentials.Pesgo pesgo1;
    }
}
