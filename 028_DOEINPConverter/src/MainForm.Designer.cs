namespace DOE_INP_Converter
{
	partial class MainForm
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

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
			this.dialogGetINPPath = new System.Windows.Forms.OpenFileDialog();
			this.dialogGetGALDAVIAPath = new System.Windows.Forms.OpenFileDialog();
			this.dialogGetDestinationFolder = new System.Windows.Forms.FolderBrowserDialog();
			this.dialogGetLibraryFolder = new System.Windows.Forms.FolderBrowserDialog();
			this.EH = new System.Windows.Forms.Integration.ElementHost();
			this.ucMain1 = new DOE_INP_Converter.Controls.UCMain();
			this.SuspendLayout();
			// 
			// dialogGetINPPath
			// 
			this.dialogGetINPPath.FileName = "dialogGetINPPath";
			// 
			// dialogGetGALDAVIAPath
			// 
			this.dialogGetGALDAVIAPath.FileName = "dialogGetGALDAVIAPath";
			// 
			// EH
			// 
			this.EH.Dock = System.Windows.Forms.DockStyle.Fill;
			this.EH.Location = new System.Drawing.Point(0, 0);
			this.EH.Name = "EH";
			this.EH.Size = new System.Drawing.Size(432, 620);
			this.EH.TabIndex = 0;
			this.EH.Child = this.ucMain1;
			// 
			// MainForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(432, 620);
			this.Controls.Add(this.EH);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MinimumSize = new System.Drawing.Size(224, 309);
			this.Name = "MainForm";
			this.Text = "INP Conversion Tool";
			this.ResumeLayout(false);
		}
		#endregion

		private System.Windows.Forms.OpenFileDialog dialogGetINPPath;
		private System.Windows.Forms.OpenFileDialog dialogGetGALDAVIAPath;
		private System.Windows.Forms.FolderBrowserDialog dialogGetDestinationFolder;
		private System.Windows.Forms.FolderBrowserDialog dialogGetLibraryFolder;
		private System.Windows.Forms.Integration.ElementHost EH;
		private DOE_INP_Converter.Controls.UCMain ucMain1;
	}
}
