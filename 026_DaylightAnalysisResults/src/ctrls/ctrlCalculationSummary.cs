using DaylightAnalysis;
using System;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.ReportCode;

namespace DaylightAnalysisResults.ctrls
{
    /// <summary>
    /// Summary of calculation base
    /// </summary>
    public partial class ctrlCalculationSummary : ctrlBase
    {
        /// <summary>
        /// The type of calculation to be summarised
        /// </summary>
        private CalculationType type;
        /// <summary>
        /// Loading thread
        /// </summary>
        private Thread thread_load;
        /// <summary>
        /// Async delegate
        /// </summary>
        private delegate void finishedAsyncLoadingDelegate();

        /// <summary>
        /// Only declared; this control never assigns or calls it.
        /// </summary>
        private finishedAsyncLoadingDelegate finished_delegate;

        
        /// <summary>
        /// A bool to stop the page from loading more than once (when the page is changed back once the report is loaded!)
        /// </summary>
        private bool alreadyLoaded = false;
        
        /// <summary>
        /// initialise
        /// </summary>
        public ctrlCalculationSummary()
        {
            InitializeComponent();
        }
        
        /// <summary>
        /// Initialises the summary for the calculation type given.
        /// </summary>
        /// <param name="Type"></param>
        public ctrlCalculationSummary(CalculationType Type):this()
        {
            this.type = Type;
            
        }
        /// <summary>
        /// Called by the parent - loads the summary for the first time!
        /// </summary>
        public override void pageActivated()
        {

            // Switching back to this page would otherwise add a second set of labels to the table.
            if (!alreadyLoaded)
            {
                this.loadProc();
                this.alreadyLoaded = true;
            }
        }
        /// <summary>
        /// The report loader that matches the calculation type
        /// </summary>
        private iReportLoader ReportLoader
        {
            get
            {
                iReportLoader loader = null;
                // Each calculation type maps to one report singleton; adding a new type without a
                // case here will throw NotImplementedException when the page loads.
                switch(type){
                    case CalculationType.APSH:
                        loader = rptBase<rptAPSH>.Instance;
                        break;
                    case CalculationType.EFZ:
                        loader = rptBase<rptEFZ>.Instance;
                        break;
                    case CalculationType.DaylightDistribution:
                        loader = rptBase<rptDaylightDistribution>.Instance;
                        break;
                    case CalculationType.DaylightFactor:
                        loader = rptBase<rptDaylightFactor>.Instance;
                        break;
                    case CalculationType.PermenantOvershadowing:
                        loader = rptBase<rptPermenantOvershadowing>.Instance;
                        break;
                    case CalculationType.VSC:
                        loader = rptBase<rptVSC>.Instance;
                        break;
                    default:
                        throw new NotImplementedException();
                }
                return loader;
            }
        }
        /// <summary>
        /// Called once the page is activated - it lazy loads everything
        /// </summary>
        private void loadProc()
        {
            var props = this.ReportLoader.getSummaryProps();

            // One row per property plus a spare, so two properties give RowCount 3 and leave the
            // last row empty.
            this.tbl_summary.RowCount = props.Count + 1;
              
            // Column 0 holds the bold property name and column 1 holds its value.
            this.tbl_summary.ColumnCount = 2;
            int t = 0;

            
                // getSummaryProps is called a second time here; if it returns more items than the
                // first call, rows are added past RowCount.
                foreach (var p in this.ReportLoader.getSummaryProps())
                {
                    this.tbl_summary.Controls.Add(new Label()
                    {
                        Text = p.PropertyName + ":",
                        Anchor = AnchorStyles.Left,
                        AutoSize = true,
                        Font = new System.Drawing.Font("Tahoma", 8.0F, System.Drawing.FontStyle.Bold),
                    }, 0, t);
                    this.tbl_summary.Controls.Add(new Label()
                    {
                        Text = p.PropertyValue,

                        Anchor = AnchorStyles.Left,
                        AutoSize = true,
                    }, 1, t);

                    // t follows the row index, so the first property goes in row 0, the next in
                    // row 1, and so on.
                    t = t + 1;
                }
            }
        }
}
