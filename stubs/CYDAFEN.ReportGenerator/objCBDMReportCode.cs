// Stand-in for the report generator: fills the active report panel with the CBDM settings and result rows.
using System.ComponentModel;

namespace CYDAFEN.ReportGenerator
{
    public static class objCBDMReportCode
    {
        public static void CreateCBDMReport(BackgroundWorker worker)
        {
            objCBDMSettings s = objCBDMSettings.GetSettings;
            pnlMain panel = reportGlobals.ActivePanel;
            panel.AddDataSource("CYDAFEN_ReportGenerator_objCBDMResult");
            int n = panel.DataSourceCount;
            foreach (object r in s.Results) panel.AddDataSourceItem(n, r);
            panel.AddParameter("WeatherFileName", s.WeatherFileName_Field ?? "");
            panel.AddParameter("T3DFileName", s.T3DFileName_Field ?? "");
            panel.AddParameter("FilePath", s.FilePath_Field ?? "");
            panel.AddParameter("DateCreated", s.DateCreated_Field.ToString());
            panel.AddParameter("TimeFraction", s.TimeFraction.ToString());
            panel.AddParameter("TBDFile", s.tbdGen == null ? "" : s.tbdGen.TBDPath ?? "");
            if (worker != null && worker.WorkerReportsProgress) worker.ReportProgress(100);
        }
    }
}
