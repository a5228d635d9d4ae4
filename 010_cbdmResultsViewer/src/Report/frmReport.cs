/*
 * Shows a local RDLC report of per-zone ADI and MDI results, with a progress bar in the status
 * strip. When the form is shown, the report parameters are set on the UI thread and GetData then
 * runs on a background task. GetData builds one row per zone from calcADIResult and raises
 * ProgressUpdate, whose handler drives the bar through SafeInvoke. The finished list becomes the
 * data of the binding source registered as DataSet1, and the viewer refreshes; any exception hides
 * the bar and shows its message.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace cbdmResultsViewer.Report
{
    public class frmReport : Form
    {
        private List<wrCBDMZone> _ZoneData;
        private ReportArgs _ReportArgs;
        private CalcAnnualResultArgs _CalcResultArgs;

        private IContainer components;
        private ReportViewer rptViewer;
        private BindingSource ReportTableRowBindingSource;
        private StatusStrip statusStrip1;
        private ToolStripProgressBar ProgressBar;

        /// <summary>
        /// Carries a percentage from 0 to 100 and is raised only by GetData.
        /// </summary>
        private event ProgressUpdateEventHandler ProgressUpdate;
        private delegate void ProgressUpdateEventHandler(double progress);
        

        public frmReport(List<wrCBDMZone> ZoneData, CalcAnnualResultArgs CalcArgs, ReportArgs ReportArgs)
        {
            this.InitializeComponent();
            this._ZoneData = ZoneData;
            this._ReportArgs = ReportArgs;
            this._CalcResultArgs = CalcArgs;
            // Work starts on Shown, so the viewer and progress bar are already on screen when the
            // calculation begins.
            this.Shown += FormShown;
            this.ProgressUpdate += ProgressUpdateEvent_Handler;
        }
        private void FormShown(object sender, EventArgs e)
        {
            // Parameters are set before any data arrives, on the UI thread.
            LoadReport(_ReportArgs);
            System.Threading.Tasks.Task.Run(() =>
                {
                    // The rows are built on the worker thread; the viewer is refreshed only after
                    // the data source is set.
                    try
                    {
                        List<ReportTableRow> data = GetData();
                        rptViewer.SafeInvoke(() =>
                        {
                            ReportTableRowBindingSource.DataSource = data;
                            rptViewer.RefreshReport();
                        });
                    }
                    catch (Exception ex)
                    {
                        // The bar is hidden here because no final 100 update will come after a
                        // failure.
                        this.SafeInvoke(() =>
                        {
                            ProgressBar.Visible = false;
                            MessageBox.Show(this, ex.Message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        });
                    }
                } );
            
        }
        /// <summary>
        /// Each name must match a parameter declared in the embedded rptADIMDI2.rdlc; all seven are
        /// set in a single call.
        /// </summary>
        private void LoadReport(ReportArgs args)
        {
            rptViewer.ProcessingMode = ProcessingMode.Local;
            rptViewer.LocalReport.ReportEmbeddedResource = "cbdmResultsViewer.Report.rptADIMDI2.rdlc";

            ParameterStorage parameter = new ParameterStorage();
            parameter.addParameters("RunName", args.Parameters.RunName);
            parameter.addParameters("FilePath", args.Parameters.FilePath);
            // The int settings go through the double overload, so 300 becomes the string "300".
            parameter.addParameters("MDI_Lux", args.Parameters.MDI_Lux);
            parameter.addParameters("ADI_Hours", args.Parameters.ADI_Hours);
            parameter.addParameters("ADI_Lux", args.Parameters.ADI_Lux);
            parameter.addParameters("Description", args.Parameters.Description);
            parameter.addParameters("Date", args.Parameters.Date.ToString());

            rptViewer.LocalReport.SetParameters(parameter.Parameters);

           

        }

        /// <summary>
        /// Rows keep the order of _ZoneData; with an empty list the loop is skipped and only the 0
        /// and 100 updates fire.
        /// </summary>
        public List<ReportTableRow> GetData()
        {
            if (this.ProgressUpdate != null)
            {
                this.ProgressUpdate(0);
            }
            List<ReportTableRow> reportRows = new List<ReportTableRow>();


            int zoneCount = _ZoneData.Count;
            int i = 0;
            foreach (var zone in _ZoneData)
            {
                
                ReportTableRow reportRow = new ReportTableRow();

                // Every zone uses the same thresholds and the same _CalcResultArgs.
                AdiMdiResult result = zone.calcADIResult(_ReportArgs.Parameters.ADI_Lux, _ReportArgs.Parameters.ADI_Hours, _ReportArgs.Parameters.MDI_Lux, _CalcResultArgs);

                reportRow.ZoneName = zone.Name;
                reportRow.ADI_Result = result.ADI_Result;
                reportRow.MDI_Result_Hours = result.MDI_Hours_Result;

                reportRows.Add(reportRow);

                if (this.ProgressUpdate != null)
                {
                    // i is incremented after use, so four zones give 0, 25, 50 and 75; the 100
                    // comes after the loop.
                    this.ProgressUpdate((double)i++/zoneCount*100);
                }
            }

            if (this.ProgressUpdate != null)
            {
                this.ProgressUpdate(100);
            }
                
            return reportRows;
        }
        /// <summary>
        /// A value of 0 sets marquee style, and a value strictly between 0 and 100 sets a
        /// continuous bar to the rounded percent, e.g. 37.6 becomes 38. Anything else, including
        /// 100, hides the bar, and nothing here shows it again.
        /// </summary>
        private void ProgressUpdateEvent_Handler(double progress)
        {
            Console.WriteLine(string.Format("Progress update: {0}", progress));
            this.SafeInvoke(() =>
            {
                if (progress == 0)
                {
                    ProgressBar.Style = ProgressBarStyle.Marquee;
                }
                else if (progress > 0 && progress < 100)
                {
                    if (ProgressBar.Style != ProgressBarStyle.Continuous)
                    {
                        ProgressBar.Style = ProgressBarStyle.Continuous;
                    }
                    ProgressBar.Value = (int)Math.Round(progress,0);
                }
                else
                {
                    ProgressBar.Visible = false;
                }                
            });

        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Binds ReportTableRowBindingSource as the report's DataSet1, typed as ReportTableRow
        /// until FormShown assigns the list.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            ReportDataSource reportDataSource1 = new ReportDataSource();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmReport));
            this.ReportTableRowBindingSource = new BindingSource(this.components);
            this.rptViewer = new ReportViewer();
            this.statusStrip1 = new StatusStrip();
            this.ProgressBar = new ToolStripProgressBar();
            ((ISupportInitialize)this.ReportTableRowBindingSource).BeginInit();
            this.statusStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // ReportTableRowBindingSource
            // 
            this.ReportTableRowBindingSource.DataSource = typeof(ReportTableRow);
            // 
            // rptViewer
            // 
            this.rptViewer.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            reportDataSource1.Name = "DataSet1";
            reportDataSource1.Value = this.ReportTableRowBindingSource;
            this.rptViewer.LocalReport.DataSources.Add(reportDataSource1);
            this.rptViewer.LocalReport.ReportEmbeddedResource = "cbdmResultsViewer.Report.rptADIMDI2.rdlc";
            this.rptViewer.Location = new Point(12, 12);
            this.rptViewer.Name = "rptViewer";
            this.rptViewer.Size = new Size(561, 532);
            this.rptViewer.TabIndex = 0;
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new ToolStripItem[] { this.ProgressBar });
            this.statusStrip1.Location = new Point(0, 547);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new Size(585, 22);
            this.statusStrip1.TabIndex = 1;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // ProgressBar
            // 
            this.ProgressBar.Name = "ProgressBar";
            this.ProgressBar.Size = new Size(100, 16);
            // 
            // frmReport
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(585, 569);
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.rptViewer);
            this.Icon = (Icon)resources.GetObject("$this.Icon");
            this.Name = "frmReport";
            this.Text = "Report Viewer";
            ((ISupportInitialize)this.ReportTableRowBindingSource).EndInit();
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
