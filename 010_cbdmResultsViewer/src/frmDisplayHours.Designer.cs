using System.Security.Permissions;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;

namespace cbdmResultsViewer
{
	public partial class frmDisplayHours
	{

		private IContainer components;
		private CustomDataGridView grid;
		internal DateTimePicker dtEndTime;
		internal DateTimePicker dtStartTime;
		internal Label Label4;
		internal Label Label3;
		private DomainUpDown dudTimeStep;
		private Label label1;

		[DebuggerStepThrough()]
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmDisplayHours));
			this.dtEndTime = new DateTimePicker();
			this.dtStartTime = new DateTimePicker();
			this.Label4 = new Label();
			this.Label3 = new Label();
			this.dudTimeStep = new DomainUpDown();
			this.label1 = new Label();
			this.grid = new CustomDataGridView();
			((System.ComponentModel.ISupportInitialize)this.grid).BeginInit();
			this.SuspendLayout();
			// 
			// dtEndTime
			// 
			this.dtEndTime.CustomFormat = "HH:mm";
			this.dtEndTime.Format = DateTimePickerFormat.Custom;
			this.dtEndTime.Location = new System.Drawing.Point(80, 36);
			this.dtEndTime.Name = "dtEndTime";
			this.dtEndTime.ShowUpDown = true;
			this.dtEndTime.Size = new System.Drawing.Size(65, 20);
			this.dtEndTime.TabIndex = 38;
			// 
			// dtStartTime
			// 
			this.dtStartTime.CustomFormat = "HH:mm";
			this.dtStartTime.Format = DateTimePickerFormat.Custom;
			this.dtStartTime.Location = new System.Drawing.Point(80, 6);
			this.dtStartTime.Name = "dtStartTime";
			this.dtStartTime.ShowUpDown = true;
			this.dtStartTime.Size = new System.Drawing.Size(65, 20);
			this.dtStartTime.TabIndex = 39;
			// 
			// Label4
			// 
			this.Label4.AutoSize = true;
			this.Label4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.Label4.ForeColor = System.Drawing.SystemColors.ControlText;
			this.Label4.Location = new System.Drawing.Point(20, 39);
			this.Label4.Name = "Label4";
			this.Label4.Size = new System.Drawing.Size(52, 13);
			this.Label4.TabIndex = 37;
			this.Label4.Text = "End Hour";
			// 
			// Label3
			// 
			this.Label3.AutoSize = true;
			this.Label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.Label3.ForeColor = System.Drawing.SystemColors.ControlText;
			this.Label3.Location = new System.Drawing.Point(19, 9);
			this.Label3.Name = "Label3";
			this.Label3.Size = new System.Drawing.Size(55, 13);
			this.Label3.TabIndex = 36;
			this.Label3.Text = "Start Hour";
			// 
			// dudTimeStep
			// 
			this.dudTimeStep.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
			this.dudTimeStep.Location = new System.Drawing.Point(216, 6);
			this.dudTimeStep.Name = "dudTimeStep";
			this.dudTimeStep.Size = new System.Drawing.Size(36, 20);
			this.dudTimeStep.TabIndex = 41;
			this.dudTimeStep.Text = "60";
			// 
			// label1
			// 
			this.label1.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(154, 6);
			this.label1.MaximumSize = new System.Drawing.Size(60, 0);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(53, 26);
			this.label1.TabIndex = 40;
			this.label1.Text = "Timestep: (mins)";
			this.label1.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// grid
			// 
			this.grid.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right)));
			this.grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.grid.Location = new System.Drawing.Point(12, 69);
			this.grid.Name = "grid";
			this.grid.Size = new System.Drawing.Size(246, 495);
			this.grid.TabIndex = 0;
			// 
			// frmDisplayHours
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(270, 576);
			this.Controls.Add(this.dudTimeStep);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.dtEndTime);
			this.Controls.Add(this.dtStartTime);
			this.Controls.Add(this.Label4);
			this.Controls.Add(this.Label3);
			this.Controls.Add(this.grid);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "frmDisplayHours";
			this.Text = "Analysis Period";
			((System.ComponentModel.ISupportInitialize)this.grid).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}

}
