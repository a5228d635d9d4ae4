namespace DaylightAnalysisWizard.Other_Controls
{
    partial class ctrl3DView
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
            this.pe3do1 = new Gigasoft.ProEssentials.Pe3do();
            this.SuspendLayout();
            // 
            // pe3do1
            // 
            this.pe3do1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pe3do1.Location = new System.Drawing.Point(0, 0);
            this.pe3do1.Name = "pe3do1";
            this.pe3do1.Size = new System.Drawing.Size(705, 611);
            this.pe3do1.TabIndex = 0;
            this.pe3do1.Text = "pe3do1";
            // 
            // ctrl3DView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pe3do1);
            this.Name = "ctrl3DView";
            this.Size = new System.Drawing.Size(708, 614);
            this.ResumeLayout(false);

        }

        #endregion

        private Gigasoft.ProEssentials.Pe3do pe3do1;

    }
}
