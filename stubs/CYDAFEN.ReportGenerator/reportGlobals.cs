// Stand-in for the report generator: its shared report state (active panel, files, TM59 arguments) and the TM59 report.
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;

namespace CYDAFEN.ReportGenerator
{
    public static class reportGlobals
    {
        /// <summary>The panel that the generator's own report code fills (the one last activated).</summary>
        public static pnlMain ActivePanel;

        public static pnlDomOverheatArgClass args;
        public static List<string> FilesList = new List<string>();
        public static string FilePath = "";
        public static readonly ReportStrings RM = new ReportStrings();

        /// <summary>
        /// Fills the active panel with the TM59 zone rows of <see cref="args"/> and the file and
        /// category parameters. No results are read: the rows show the zone settings given.
        /// </summary>
        public static void createTM59Report(ref BackgroundWorker worker)
        {
            pnlMain panel = ActivePanel;
            panel.AddDataSource("CYDAFEN_ReportGenerator_pnlDomOverheat_ZoneItem");
            int n = panel.DataSourceCount;
            if (args != null && args.model != null)
                foreach (pnlDomOverheat.ZoneItem item in args.model.Values)
                    if (item.export) panel.AddDataSourceItem(n, item);
            panel.AddParameter("FileName", Path.GetFileName(FilePath ?? ""));
            panel.AddParameter("FilePath", FilePath ?? "");
            panel.AddParameter("FilesList", string.Join("; ", FilesList));
            if (args != null)
            {
                panel.AddParameter("Category", args.selectedCat ?? "");
                panel.AddParameter("CustomWindSpeeds", args.customWindSpeeds.ToString());
            }
            if (worker != null && worker.WorkerReportsProgress) worker.ReportProgress(100);
        }
    }
}
