/*
 * One report row: a zone name with its ADI and MDI results.
 */
namespace cbdmResultsViewer.Report
{
    public class ReportTableRow
    {
        public string ZoneName { get; set; }

        public double ADI_Result { get; set; }

        public int MDI_Result_Hours { get; set; }

        /// <summary>
        /// Sets fixed sample values for filling the report without real data.
        /// </summary>
        public void GenerateTestingData()
        {
            ZoneName = "Zone 1";
            ADI_Result = 85.4;
            MDI_Result_Hours = 2123;
        }
    }
}
