using System.Collections;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using DaylightAnalysisResults.ctrls;
using DaylightAnalysisResults.ctrls.SettingCtrls;
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.ReportCode;
using DaylightAnalysisResults.ReportCode.ReportSettings;
using DaylightAnalysisResults.UI;
using EDSL.Controls.Tree;
using Microsoft.Reporting.WinForms;
using Xunit;

namespace DaylightAnalysisResults.Tests
{
    public class ViewerTests
    {
        static T Find<T>(Control parent, string name = null) where T : Control
        {
            foreach (Control c in parent.Controls)
            {
                if (c is T && (name == null || c.Name == name)) return (T)c;
                T inner = Find<T>(c, name);
                if (inner != null) return inner;
            }
            return null;
        }

        [Fact]
        public void NavigationTreeListsOnlyCalculationsWithResultsAndEachZone()
        {
            ResultsFileTests.FillDocument();
            using (var form = new frmMain(null))
            {
                var tree = Find<TreeViewAdv>(form);
                var label = tree.NodeControls.OfType<EDSL.Controls.Tree.NodeControls.NodeTextBox>().Single();
                var nodes = tree.Root.Children;
                Assert.Equal(new[] { "Document Information", "Calculations", "Zones" }, nodes.Select(n => label.GetValue(n)));
                Assert.Equal(2, nodes[1].Children.Count);
                Assert.Equal(new[] { "Settings", "Report" }, nodes[1].Children[1].Children.Select(n => label.GetValue(n)));
                Assert.Contains("Office", nodes[2].Children.Select(n => label.GetValue(n)));
            }
        }

        [Fact]
        public void ReportOfACalculationIsGivenOneRowPerResult()
        {
            ResultsFileTests.FillDocument();
            var view = new ctrlRptView(CalculationType.VSC);
            BackgroundWorker none = null;
            Assert.True(view.LoadReport(new LoadReportArgs(ref none, null)));
            ReportViewer viewer = Find<ReportViewer>(view);
            Assert.Equal("DaylightAnalysisResults.RDLCs.VSC.rdlc", viewer.LocalReport.ReportEmbeddedResource);
            Assert.NotNull(typeof(frmMain).Assembly.GetManifestResourceStream(viewer.LocalReport.ReportEmbeddedResource));
            var rows = (IList)viewer.LocalReport.DataSources.Cast<ReportDataSource>().Single(d => d.Name == "DaylightAnalysisResults_data_resVSC").Value;
            Assert.Equal(2, rows.Count);
            Assert.All(rows.Cast<resVSC>(), r => Assert.Equal(27f, r.VSCProposed));
        }

        [Fact]
        public void HidingTheZoneBreakdownAlsoHidesImagesInTheReportSettings()
        {
            ResultsFileTests.FillDocument();
            var page = new ctrlSettingsDaylightFactor();
            Find<CheckBox>(page, "chkDisplayImages").Checked = true;
            Find<CheckBox>(page, "chkDisplayZBZB").Checked = true;
            Find<CheckBox>(page, "chkDisplayZBZB").Checked = false;
            page.pageDeactivated();
            var settings = (rptSettings_Base)rptBase<rptDaylightFactor>.Instance.getReportSettings();
            Assert.True(settings.HideZoneByZoneBreakdown);
            Assert.True(settings.HideImages);
            Assert.False(Find<CheckBox>(page, "chkDisplayImages").Enabled);
        }

        [Fact]
        public void RecentFilesKeepTheFiveNewestFirst()
        {
            for (int i = 1; i <= 6; i++)
                RecentFiles.Instance.add("/tmp/run" + i + ".tda");
            RecentFiles.Instance.add("/tmp/run4.tda");
            Assert.Equal(new[] { "/tmp/run4.tda", "/tmp/run6.tda", "/tmp/run5.tda", "/tmp/run3.tda", "/tmp/run2.tda" }, RecentFiles.Instance.FilePaths.Take(5));
        }
    }
}
