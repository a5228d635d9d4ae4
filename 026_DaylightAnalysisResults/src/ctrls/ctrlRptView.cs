/*
 * Hosts a ReportViewer that loads one report on a BackgroundWorker and switches a three-row layout
 * between the report, a progress bar and an error message. The type field, set by a constructor,
 * selects a singleton loader from rptBase<T>.Instance. Activation calls LoadReportAsync, which
 * waits for any earlier worker to be released before starting a new one. The completion handler
 * picks the display, releases the worker and unsubscribes from the loader's progress event.
 */
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.HelperClasses;
using DaylightAnalysisResults.ReportCode;
using DaylightAnalysisResults.ReportCode.ReportSettings;
using Microsoft.Reporting.WinForms;
using System;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;

namespace DaylightAnalysisResults.ctrls
{
    public partial class ctrlRptView : ctrlBase
    {
        /// <summary>
        /// Every other constructor chains to this one, so each instance starts in progress mode
        /// with RenderingComplete hooked.
        /// </summary>
        public ctrlRptView()
        {
            InitializeComponent();
            setDisplay(DisplayOption.Progress);
            reportViewer2.RenderingComplete += renderingCompleted;
            reportViewer2.ShowDocumentMapButton = true;
        }

        /// <summary>
        /// The zone data is passed into LoadReportArgs on every load.
        /// </summary>
        public ctrlRptView(ZoneData associatedZoneData)
            : this()
        {
            AssociatedZoneData = associatedZoneData;
        }

        public ctrlRptView(CalculationType Type) : this()
        {
            type = Type;
        }

        public ctrlRptView(MiscReportTypes Type) : this()
        {
            type = Type;
        }

        public ctrlRptView(CalculationType Type, ZoneData associatedZoneData) : this(associatedZoneData)
        {
            type = Type;
        }

        public ctrlRptView(MiscReportTypes Type, ZoneData associatedZoneData) : this(associatedZoneData)
        {
            type = Type;
        }

        private enum DisplayOption
        {
            Report,
            Progress,
            Error
        }

        /// <summary>
        /// Holds a CalculationType or a MiscReportTypes value. Any other value, including null when
        /// only the zone constructor ran, makes LoadReport throw NotImplementedException.
        /// </summary>
        private Enum type;
        /// <summary>
        /// Non-null while a load is outstanding. LoadReportAsync pumps messages until this is back
        /// to null, which loadReportAsyncFinished or pageDeactivated does.
        /// </summary>
        private BackgroundWorker rptLoader;
        /// <summary>
        /// The loader whose ProgressUpdate this control is subscribed to; only calculation reports
        /// set it.
        /// </summary>
        private iReportLoader curRptLoaderObj;

        /// <summary>
        /// Cleared at the start of each LoadReport and set by the first RenderingComplete after
        /// that.
        /// </summary>
        private bool initRptViewSet;

        /// <summary>
        /// Each activation starts a fresh load, and LoadReportAsync cancels a running one first.
        /// </summary>
        public override void pageActivated()
        {
            LoadReportAsync();

            base.pageDeactivated();
        }

        /// <summary>
        /// Cancelling only sets the worker's cancellation flag; a load still running keeps its
        /// worker reference until its completion handler releases it.
        /// </summary>
        public override void pageDeactivated()
        {
            // An idle worker is released here, so the next LoadReportAsync does not wait on it.
            if (rptLoader != null)
            {
                if (rptLoader.IsBusy)
                    rptLoader.CancelAsync();
                else
                    rptLoader = null;
            }

            base.pageDeactivated();
        }

        /// <summary>
        /// Row 0 holds the viewer, row 1 the progress bar and row 2 the error label. Each mode
        /// gives one row 100 percent and shrinks the other two to 1 pixel.
        /// </summary>
        private void setDisplay(DisplayOption mode)
        {
            // A call from another thread is re-run on the UI thread through Invoke.
            if (taylaypan.InvokeRequired)
            {
                taylaypan.Invoke(new Action(() => setDisplay(mode)));
            }

            switch (mode)
            {
                case DisplayOption.Progress:
                    taylaypan.RowStyles[0].Height = 1;
                    taylaypan.RowStyles[0].SizeType = SizeType.Absolute;

                    taylaypan.RowStyles[1].SizeType = SizeType.Percent;
                    taylaypan.RowStyles[1].Height = 100;

                    taylaypan.RowStyles[2].Height = 1;
                    taylaypan.RowStyles[2].SizeType = SizeType.Absolute;
                    return;

                case DisplayOption.Report:
                    taylaypan.RowStyles[0].SizeType = SizeType.Percent;
                    taylaypan.RowStyles[0].Height = 100;

                    taylaypan.RowStyles[1].Height = 1;
                    taylaypan.RowStyles[1].SizeType = SizeType.Absolute;

                    taylaypan.RowStyles[2].Height = 1;
                    taylaypan.RowStyles[2].SizeType = SizeType.Absolute;;
                    return;

                case DisplayOption.Error:
                    taylaypan.RowStyles[0].SizeType = SizeType.Absolute;
                    taylaypan.RowStyles[0].Height = 1;

                    taylaypan.RowStyles[1].Height = 1;
                    taylaypan.RowStyles[1].SizeType = SizeType.Absolute;

                    taylaypan.RowStyles[2].SizeType = SizeType.Percent;
                    taylaypan.RowStyles[2].Height = 100;
                    return;

                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Runs on the worker thread. It returns false only when a calculation loader reports an
        /// error. Misc reports return true unless they throw, and an exception reaches the
        /// completion handler as e.Error.
        /// </summary>
        public bool LoadReport(LoadReportArgs loadReportArgs)
        {
            reportViewer2.LocalReport.DataSources.Clear();
            initRptViewSet = false;
            reportViewer2.ProcessingMode = ProcessingMode.Local;

            //determine report
            if (type is CalculationType)
            {
                // Load Calculation Specific Reports
                switch ((CalculationType)type)
                {
                    case CalculationType.APSH:
                        curRptLoaderObj = rptBase<rptAPSH>.Instance;
                        break;

                    case CalculationType.EFZ:
                        curRptLoaderObj = rptBase<rptEFZ>.Instance;
                        break;

                    case CalculationType.DaylightDistribution:
                        curRptLoaderObj = rptBase<rptDaylightDistribution>.Instance;
                        break;

                    case CalculationType.DaylightFactor:
                        curRptLoaderObj = rptBase<rptDaylightFactor>.Instance;
                        break;

                    case CalculationType.PermenantOvershadowing:
                        curRptLoaderObj = rptBase<rptPermenantOvershadowing>.Instance;
                        break;

                    case CalculationType.VSC:
                        curRptLoaderObj = rptBase<rptVSC>.Instance;
                        break;

                    default:
                        throw new NotImplementedException();
                }

                // Subscribing before LoadReport lets progress raised during the load reach the
                // bar; loadReportAsyncFinished removes the handler.
                curRptLoaderObj.ProgressUpdate += progressMessageRecieved;
                curRptLoaderObj.LoadReport(ref reportViewer2, loadReportArgs);

                //error in running report display error
                if (curRptLoaderObj.getReportError() != null)
                {
                    // Any non-null error string counts as failure. The label gets the text, and
                    // the false result makes the completion handler show the error row.
                    setErrorScreenMessage(curRptLoaderObj.getReportError());
                    return false;
                }
            }
            else if(type is MiscReportTypes)
            {
                // Supplementary reports such as diagrams and drawings
                switch ((MiscReportTypes)type)
                {
                    case MiscReportTypes.ZoneDrawings:
                        // Misc reports are loaded without a progress subscription, so the bar
                        // keeps the style set in LoadReportAsync.
                        rptBase<rptZoneDiagrams>.Instance.LoadReport(ref reportViewer2, loadReportArgs);
                        break;

                    case MiscReportTypes.SingleZoneReport:
                        rptBase<rptZoneReport>.Instance.LoadReport(ref reportViewer2, loadReportArgs);
                        break;

                    default:
                        throw new NotImplementedException();
                }
            }
            else
                throw new NotImplementedException();

            return true;
        }

        /// <summary>
        /// Must be called on the UI thread, since it touches controls and pumps messages.
        /// </summary>
        public void LoadReportAsync()
        {
            setDisplay(DisplayOption.Progress);

            // The first progress event switches the bar from Continuous to Blocks.
            pbar.Value = 0;
            pbar.Style = ProgressBarStyle.Continuous;

            if (rptLoader != null && rptLoader.IsBusy)
                rptLoader.CancelAsync();

            // CancelAsync only requests a stop. The loop pumps messages until
            // loadReportAsyncFinished, which runs on this thread, sets rptLoader to null.
            while (rptLoader != null)
            {
                // keep UI messages moving, so the form remains 
                // responsive during the asynchronous operation.
                Application.DoEvents();
            }

            // Each load gets its own worker. Its own progress reporting stays off because progress
            // comes through the loader's ProgressUpdate event.
            rptLoader = new BackgroundWorker();
            reportViewer2.SetDisplayMode(DisplayMode.PrintLayout);

            rptLoader.WorkerSupportsCancellation = true;
            rptLoader.WorkerReportsProgress = false;
            rptLoader.DoWork += loadReportAsync_DoWork;
            rptLoader.RunWorkerCompleted += loadReportAsyncFinished;
            rptLoader.RunWorkerAsync();
        }

        /// <summary>
        /// The worker's result is a bool for the completion handler. A thread name can be set only
        /// once and pool threads are reused, so the thread is named only while unnamed.
        /// </summary>
        private void loadReportAsync_DoWork(object sender, DoWorkEventArgs e)
        {
            // thread settings
            if (Thread.CurrentThread.Name == null)
                Thread.CurrentThread.Name = "Report Loader";

            //run on seperate thread because reading a report from xml has large overhead of disk IO
            if (LoadReport(new LoadReportArgs(ref rptLoader, AssociatedZoneData)))
                e.Result = true;
            else
                e.Result = false;
        }

        /// <summary>
        /// Runs on the UI thread. An exception shows a message box and the error row. A false or
        /// missing result shows the error row with the label text LoadReport set. Clearing
        /// rptLoader releases a waiting LoadReportAsync, and removing the handler stops the
        /// singleton loader from calling this control.
        /// </summary>
        private void loadReportAsyncFinished(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                MessageBox.Show("Something went wrong loading report:\r\n" + e.Error.Message, e.Error.GetType().ToString(), MessageBoxButtons.OK, MessageBoxIcon.Error);
                setDisplay(DisplayOption.Error);
            }
            else
            {
                // determine result from thread (not report)
                if (e.Result != null && (bool)e.Result)
                {
                    setDisplay(DisplayOption.Report);
                    reportViewer2.RefreshReport();
                }
                else
                    setDisplay(DisplayOption.Error);
            }

            rptLoader = null;

            if (curRptLoaderObj != null)
            {
                curRptLoaderObj.ProgressUpdate -= progressMessageRecieved;
                curRptLoaderObj = null;
            }
        }

        private void renderingCompleted(object sender, RenderingCompleteEventArgs e)
        {
            if (!initRptViewSet)
            {
                initRptViewSet = true;
            }
        }

        /// <summary>
        /// Expects ReportCode.ProgressChangedEventArgs, not the System.ComponentModel type of the
        /// same name; other args throw InvalidCastException. The value goes onto the bar through
        /// Invoke and must stay within its default 0 to 100 range.
        /// </summary>
        private void progressMessageRecieved(object sender, EventArgs e)
        {
            ReportCode.ProgressChangedEventArgs args = (ReportCode.ProgressChangedEventArgs)e;

            if (pbar.InvokeRequired)
                pbar.Invoke(new Action(() =>
                {
                    if (pbar.Style != ProgressBarStyle.Blocks)
                        pbar.Style = ProgressBarStyle.Blocks;

                    pbar.Value = args.value;
                }));
        }

        /// <summary>
        /// Callable from either thread; off the UI thread, as from LoadReport, the text is set
        /// through Invoke.
        /// </summary>
        private void setErrorScreenMessage(string msg)
        {
            if (message.InvokeRequired)
                message.Invoke(new Action(() => message.Text = msg));
            else
                message.Text = msg;
        }

        /// <summary>
        /// Empties the viewer and drops its data sources without starting a new load.
        /// </summary>
        public void ClearData()
        {
            reportViewer2.Clear();
            reportViewer2.LocalReport.DataSources.Clear();
        }
    }
}
