/*
 * Checks that a single-zone report still renders a placeholder for each of its subreports when the
 * results document holds no overshadowing results. The report view is loaded for one zone, and its
 * viewer control is found by name so that the report can be rendered as text.
 */
using System.ComponentModel;
using System.Text;
using DaylightAnalysisResults.ctrls;
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.ReportCode;
using Microsoft.Reporting.WinForms;
using Xunit;

namespace DaylightAnalysisResults.Tests
{
    public class ZoneReportTests
    {
        [Fact]
        public void ZoneReportOfAFileWithoutOvershadowingResultsShowsEachSubreport()
        {
            ResultsFileTests.FillDocument(); // daylight factor and VSC results only
            ZoneData office = DAResultDocument.data.ZoneData["Office"];
            var view = new ctrlRptView(MiscReportTypes.SingleZoneReport, office);
            BackgroundWorker none = null;
            // LoadReport must report success before the viewer is looked up; Find searches child
            // controls recursively, and index 0 takes the first match.
            Assert.True(view.LoadReport(new LoadReportArgs(ref none, office)));
            var viewer = (ReportViewer)view.Controls.Find("reportViewer2", true)[0];

            string text = Encoding.UTF8.GetString(viewer.LocalReport.Render("TEXT"));

            // The text render shows each subreport as its name in brackets together with its data
            // source, so the overshadowing entry appears even though there are no results for it.
            Assert.Contains("[DaylightFactor: DaylightAnalysisResults_data_resDaylightFactor]", text);
            Assert.Contains("[PermenantOvershadowing: DaylightAnalysisResults_data_resPO]", text);
            Assert.Contains("[VSC: DaylightAnalysisResults_data_resVSC]", text);
        }
    }
}
