/*
 * Shows a fixed-size progress window for an INP import, with two status labels and a progress bar
 * that the import code updates through the public setters, and a Cancel button that asks for
 * confirmation. Callers doing long work on the UI thread pass RefreshAndCheck so the window
 * repaints and a Cancel click can be handled between steps.
 */
namespace DOE_INP_Converter
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using System.Threading;
    using DOE_INP_Converter.Properties;

    public class ProgressForm : Form
    {
        private IContainer components;
        private Button btnCancel;
        private Label lblProgressStatus1;
        private ProgressBar progBar;
        private Label lblProgressStatus2;

        public ProgressForm()
        {
            this.InitializeComponent();
            this.Text = Strings.LBL_INPImportInProgress;
            this.btnCancel.Text = Strings.LBL_Cancel;            
            // Blanks the designer placeholder texts so nothing shows until a caller sets a status.
            lblProgressStatus1.Text = "";
            lblProgressStatus2.Text = "";
        }


        public void ShowProgBar(bool Show)
        {
            if (Show)
            {
                this.progBar.Show();
            }
            else
            {
                this.progBar.Hide();
            }
        }

        public void SetStatus1(string myString)
        {
            lblProgressStatus1.Text = myString;
        }


        public void SetStatus2(string myString)
        {
            lblProgressStatus2.Text = myString;
        }


        public void SetProgress(int myProg)
        {
            // A value outside the bar's Minimum to Maximum range (0 to 100 unless changed) throws
            // ArgumentOutOfRangeException.
            progBar.Value = myProg;
        }

        public void SetProgress(float myProg, bool RefreshAndCheck)
        {
            // Convert.ToInt32 rounds halves to even, so 42.5 becomes 42 and 43.5 becomes 44.
            progBar.Value = Convert.ToInt32(myProg);
            if (RefreshAndCheck)
            {
                this.Refresh();
                // Pumping pending messages here is what lets btnCancel_Click run during an import,
                // so that handler can run inside this call.
                Application.DoEvents();
                Thread.Sleep(10);
            }
        }


        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult res = MessageBox.Show(Strings.STR_ConfirmCancelImportPressNo, Strings.LBL_INPConversionWizard, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            if (res == DialogResult.Yes)
            {
                modMisc.UserForcedExit(null);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if ((disposing && (this.components != null)))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProgressForm));
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblProgressStatus1 = new System.Windows.Forms.Label();
            this.progBar = new System.Windows.Forms.ProgressBar();
            this.lblProgressStatus2 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(210, 105);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(86, 28);
            this.btnCancel.TabIndex = 0;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // lblProgressStatus1
            // 
            this.lblProgressStatus1.AutoSize = true;
            this.lblProgressStatus1.Location = new System.Drawing.Point(12, 9);
            this.lblProgressStatus1.Name = "lblProgressStatus1";
            this.lblProgressStatus1.Size = new System.Drawing.Size(84, 13);
            this.lblProgressStatus1.TabIndex = 1;
            this.lblProgressStatus1.Text = "ProgressStatus1";
            // 
            // progBar
            // 
            this.progBar.Location = new System.Drawing.Point(15, 40);
            this.progBar.Name = "progBar";
            this.progBar.Size = new System.Drawing.Size(281, 23);
            this.progBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
            this.progBar.TabIndex = 2;
            // 
            // lblProgressStatus2
            // 
            this.lblProgressStatus2.AutoSize = true;
            this.lblProgressStatus2.Location = new System.Drawing.Point(12, 77);
            this.lblProgressStatus2.Name = "lblProgressStatus2";
            this.lblProgressStatus2.Size = new System.Drawing.Size(84, 13);
            this.lblProgressStatus2.TabIndex = 3;
            this.lblProgressStatus2.Text = "ProgressStatus2";
            // 
            // ProgressForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(308, 145);
            this.Controls.Add(this.lblProgressStatus2);
            this.Controls.Add(this.progBar);
            this.Controls.Add(this.lblProgressStatus1);
            this.Controls.Add(this.btnCancel);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MaximumSize = new System.Drawing.Size(324, 183);
            this.MinimumSize = new System.Drawing.Size(324, 183);
            this.Name = "ProgressForm";
            this.Text = "INP Import in Progress";
            this.ResumeLayout(false);
            this.PerformLayout();

        }


    }


}
