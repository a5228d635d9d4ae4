using System.ComponentModel;
using DaylightAnalysisResults.data;

namespace DaylightAnalysisResults.ReportCode
{
    /// <summary>What a report loader gets: the background worker it runs on (for cancellation) and the zone of a
    /// single-zone report.</summary>
    public class LoadReportArgs
    {
        private BackgroundWorker worker;
        public ZoneData associatedZoneData;

        public LoadReportArgs(ref BackgroundWorker worker, ZoneData associatedZoneData)
        {
            this.worker = worker;
            this.associatedZoneData = associatedZoneData;
        }

        public bool CancellationPending { get { return worker != null && worker.CancellationPending; } }
    }
}
