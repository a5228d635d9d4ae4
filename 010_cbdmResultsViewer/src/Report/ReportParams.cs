/*
 * Holds the run details and lux and hour thresholds shown in the report header.
 */
using System;

namespace cbdmResultsViewer.Report
{
    public class ReportParams
    {
        public string RunName { get; set; }
        public string FilePath { get; set; }
        public DateTime Date { get; set; }
        public int MDI_Lux { get; set; }
        public int ADI_Hours { get; set; }
        public int ADI_Lux { get; set; }
        public string Description { get; set; }


        public ReportParams()
        {
            // Date defaults to the moment of construction unless a caller overwrites it.
            Date = DateTime.Now;
            
        }


    }
}
