/*
 * Bundles the report header settings with an optional list of per-zone result rows. The
 * constructor always creates a fresh ReportParams.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace cbdmResultsViewer.Report
{
    public class ReportArgs
    {
        
        public ReportParams Parameters { get; set; }

        /// <summary>
        /// Stays null until something assigns it or GenerateTestingData runs.
        /// </summary>
        public List<ReportTableRow> ZoneResults;

        public ReportArgs()
        {
            this.Parameters = new ReportParams();
        }
        
        /// <summary>
        /// Fills fixed sample settings and twenty identical sample rows, replacing any existing
        /// ZoneResults list.
        /// </summary>
        public void GenerateTestingData()
        {
            Parameters.ADI_Hours = 2650;
            Parameters.ADI_Lux = 300;
            Parameters.RunName = @"C:\users\user1\desktop\file.cbdm";
            Parameters.MDI_Lux = 200;

            ZoneResults = new List<ReportTableRow>();
            for (int i = 0; i < 20; i++)
            {
                var test = new ReportTableRow();
                test.GenerateTestingData();
                ZoneResults.Add(test);
            }



        }
    }
}
