using System.IO;
using System.Text;
using CYDAFEN.ReportGenerator;
using Xunit;

public class PnlMainExportTests
{
    // The callers' pattern (UKBRStudio2021 usage report, then its export): clear, set the type, add a
    // named data source, its rows and the parameters, then export.
    [Fact]
    public void ExportWritesTheRowsAndParametersGiven()
    {
        pnlMain view = new pnlMain();
        view.ClearDataSources();
        view.ClearParameters();
        view.SetReportType(reportEnums.ReportType.rtCategoryUsage);
        view.ReportViewer.LocalReport.DisplayName = "Actual Usage Report";
        view.AddDataSource("CYDAFEN_ReportGenerator_objTPDGeneric");
        objTPDGeneric heating = new objTPDGeneric("Heating", 1, "kWh", "12.5", "3");
        objTPDGeneric dispElec = new objTPDGeneric("Disp. Elec.", 7, "kWh", "2", "1");
        dispElec.Value = dispElec.Value * -1;
        view.AddDataSourceItem(1, heating);
        view.AddDataSourceItem(1, dispElec);
        view.AddParameter("FileName", "Tower.tplp2021");

        string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        Directory.CreateDirectory(dir);
        view.ExportReportAsXLS(Path.Combine(dir, "usage.xlsx"));
        view.ExportReportAsPDF(Path.Combine(dir, "usage.pdf"), true);

        string csv = File.ReadAllText(Path.Combine(dir, "usage.xlsx"));
        Assert.Contains("Actual Usage Report", csv);
        Assert.Contains("FileName,Tower.tplp2021", csv);
        Assert.Contains("[CYDAFEN_ReportGenerator_objTPDGeneric]", csv);
        Assert.Contains("Heating,1,kWh,12.5,3", csv);
        Assert.Contains("Disp. Elec.,7,kWh,-2,1", csv);

        string pdf = Encoding.ASCII.GetString(File.ReadAllBytes(Path.Combine(dir, "usage.pdf")));
        Assert.StartsWith("%PDF-1.4", pdf);
        Assert.Contains("(Heating | 1 | kWh | 12.5 | 3 |", pdf);
        Assert.EndsWith("%%EOF\n", pdf);
    }
}
