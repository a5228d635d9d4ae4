namespace DaylightAnalysisWizard.WizardControls
{
    partial class ctrlSelectT3Ds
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
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.lstvwSelectFiles = new System.Windows.Forms.ListView();
            this.colFileName = new System.Windows.Forms.ColumnHeader();
            this.colFilePath = new System.Windows.Forms.ColumnHeader();
            this.pnlSelectT3Ds = new System.Windows.Forms.Panel();
            this.pnlSelectFilesHints1 = new DaylightAnalysisWizard.WizardControls.pnlSelectFilesHints();
            this.tableLayoutPanel1.SuspendLayout();
            this.pnlSelectT3Ds.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.lstvwSelectFiles, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.pnlSelectT3Ds, 0, 1);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(3, 3);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(624, 413);
            this.tableLayoutPanel1.TabIndex = 1;
            // 
            // lstvwSelectFiles
            // 
            this.lstvwSelectFiles.Activation = System.Windows.Forms.ItemActivation.OneClick;
            this.lstvwSelectFiles.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lstvwSelectFiles.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colFileName,
            this.colFilePath});
            this.lstvwSelectFiles.FullRowSelect = true;
            this.lstvwSelectFiles.Location = new System.Drawing.Point(3, 3);
            this.lstvwSelectFiles.MultiSelect = false;
            this.lstvwSelectFiles.Name = "lstvwSelectFiles";
            this.lstvwSelectFiles.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lstvwSelectFiles.Size = new System.Drawing.Size(618, 200);
            this.lstvwSelectFiles.TabIndex = 0;
            this.lstvwSelectFiles.UseCompatibleStateImageBehavior = false;
            this.lstvwSelectFiles.View = System.Windows.Forms.View.Details;
            // 
            // colFileName
            // 
            this.colFileName.Text = "Required File";
            this.colFileName.Width = 200;
            // 
            // colFilePath
            // 
            this.colFilePath.Text = "Selected File Path";
            this.colFilePath.Width = 384;
            // 
            // pnlSelectT3Ds
            // 
            this.pnlSelectT3Ds.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pnlSelectT3Ds.Controls.Add(this.pnlSelectFilesHints1);
            this.pnlSelectT3Ds.Location = new System.Drawing.Point(3, 209);
            this.pnlSelectT3Ds.Name = "pnlSelectT3Ds";
            this.pnlSelectT3Ds.Size = new System.Drawing.Size(618, 201);
            this.pnlSelectT3Ds.TabIndex = 1;
            // 
            // pnlSelectFilesHints1
            // 
            this.pnlSelectFilesHints1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pnlSelectFilesHints1.BackColor = System.Drawing.SystemColors.Control;
            this.pnlSelectFilesHints1.Location = new System.Drawing.Point(3, 3);
            this.pnlSelectFilesHints1.Name = "pnlSelectFilesHints1";
            this.pnlSelectFilesHints1.Size = new System.Drawing.Size(612, 195);
            this.pnlSelectFilesHints1.TabIndex = 0;
            // 
            // ctrlSelectT3Ds
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ctrlSelectT3Ds";
            this.Size = new System.Drawing.Size(630, 419);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.pnlSelectT3Ds.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.ListViewItem colExistingFilePath;
        private System.Windows.Forms.ListViewItem colProposedFilePath;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.ListView lstvwSelectFiles;
        private System.Windows.Forms.ColumnHeader colFileName;
        private System.Windows.Forms.ColumnHeader colFilePath;
        private System.Windows.Forms.Panel pnlSelectT3Ds;
        private pnlSelectFilesHints pnlSelectFilesHints1;

        private string curDir;
    }
}
