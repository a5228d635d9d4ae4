/*
 * Drives the results viewer's Windows Forms controls on a document filled by
 * ResultsFileTests.FillDocument: the navigation tree, a report view, a report settings page, the
 * recent files list and the File menu. Find and All walk the control tree depth-first to reach
 * controls by type or name. ClickFileItem opens the File menu and clicks an item by its text,
 * while a timer fills in and accepts any file dialog the click opens. SavedTda writes a .tda and
 * closes the shared document, so the viewer tests open it through the menu or the form's
 * constructor.
 */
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
        /// <summary>
        /// Searches children before moving on to the next sibling and returns the first control of
        /// type T, matched by Name when one is given, or null when none is found.
        /// </summary>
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
                // The tree text is read through the single NodeTextBox that draws the labels.
                Assert.Equal(new[] { "Document Information", "Calculations", "Zones" }, nodes.Select(n => label.GetValue(n)));
                // Only the daylight factor and VSC sets were filled, so Calculations has two
                // children, and each calculation node holds Settings and Report.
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
            // A null worker is passed by ref.
            Assert.True(view.LoadReport(new LoadReportArgs(ref none, null)));
            ReportViewer viewer = Find<ReportViewer>(view);
            Assert.Equal("DaylightAnalysisResults.RDLCs.VSC.rdlc", viewer.LocalReport.ReportEmbeddedResource);
            Assert.NotNull(typeof(frmMain).Assembly.GetManifestResourceStream(viewer.LocalReport.ReportEmbeddedResource));
            // The report's data source holds one resVSC row for each window of Office.
            var rows = (IList)viewer.LocalReport.DataSources.Cast<ReportDataSource>().Single(d => d.Name == "DaylightAnalysisResults_data_resVSC").Value;
            Assert.Equal(2, rows.Count);
            Assert.All(rows.Cast<resVSC>(), r => Assert.Equal(27f, r.VSCProposed));
        }

        [Fact]
        public void HidingTheZoneBreakdownAlsoHidesImagesInTheReportSettings()
        {
            ResultsFileTests.FillDocument();
            var page = new ctrlSettingsDaylightFactor();
            // With the zone-by-zone breakdown turned off, the images option is forced off and
            // disabled even though it was checked first.
            Find<CheckBox>(page, "chkDisplayImages").Checked = true;
            Find<CheckBox>(page, "chkDisplayZBZB").Checked = true;
            Find<CheckBox>(page, "chkDisplayZBZB").Checked = false;
            // pageDeactivated writes the page's choices into the shared report settings that are
            // read next.
            page.pageDeactivated();
            var settings = (rptSettings_Base)rptBase<rptDaylightFactor>.Instance.getReportSettings();
            Assert.True(settings.HideZoneByZoneBreakdown);
            Assert.True(settings.HideImages);
            Assert.False(Find<CheckBox>(page, "chkDisplayImages").Enabled);
        }

        [Fact]
        public void RecentFilesKeepTheFiveNewestFirst()
        {
            // Adds run1 to run6, then adds run4 again, which moves it to the front instead of
            // listing it twice.
            for (int i = 1; i <= 6; i++)
                RecentFiles.Instance.add("/tmp/run" + i + ".tda");
            RecentFiles.Instance.add("/tmp/run4.tda");
            // run1, the oldest, is not among the first five.
            Assert.Equal(new[] { "/tmp/run4.tda", "/tmp/run6.tda", "/tmp/run5.tda", "/tmp/run3.tda", "/tmp/run2.tda" }, RecentFiles.Instance.FilePaths.Take(5));
        }

        /// <summary>Clicks a File menu item of the viewer while a timer answers its file dialog with the path.</summary>
        static void ClickFileItem(frmMain form, string text, string path = null)
        {
            // The first menu strip item is the File menu, opened so its items can be clicked.
            var file = (ToolStripMenuItem)form.MainMenuStrip.Items[0];
            file.ShowDropDown();
            // A Windows Forms timer ticks on the UI thread, which keeps running messages while a
            // modal file dialog is open, so it can fill in that dialog.
            var timer = new Timer { Interval = 100 };
            timer.Tick += delegate
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                {
                    // A dialog is any open form other than the main form that holds an editable
                    // combo box and has an accept button; the path goes into that box.
                    var name = f == form ? null : All(f).OfType<ComboBox>().FirstOrDefault(c => c.DropDownStyle == ComboBoxStyle.DropDown);
                    if (name == null || f.AcceptButton == null) continue;
                    name.Text = path;
                    f.AcceptButton.PerformClick();
                }
            };
            timer.Start();
            // PerformClick does not return until a dialog it opens is closed; the finally block
            // stops the timer and closes the menu even when the click throws.
            try { FindItem(file, text).PerformClick(); }
            finally { timer.Stop(); file.HideDropDown(); }
        }

        /// <summary>
        /// Lists every control under c, each parent before its own children.
        /// </summary>
        static System.Collections.Generic.IEnumerable<Control> All(Control c)
        {
            return c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(All(x)));
        }

        static ToolStripItem FindItem(ToolStripMenuItem menu, string text)
        {
            // Looks in the File menu and in its Recent Files submenu, where items show the full
            // path, and returns the first item with that text; it throws if either is missing.
            return menu.DropDownItems.Cast<ToolStripItem>().Concat(((ToolStripMenuItem)menu.DropDownItems.Cast<ToolStripItem>().Single(i => i.Text == "Recent Files")).DropDownItems.Cast<ToolStripItem>()).First(i => i.Text == text);
        }

        /// <summary>
        /// Closes the shared document after saving, so the viewer tests start with nothing open.
        /// </summary>
        static string SavedTda()
        {
            ResultsFileTests.FillDocument();
            string path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.Guid.NewGuid() + DAResultDocument.docExtension);
            DAResultDocument.data.Save(path);
            DAResultDocument.ForceClose();
            return path;
        }

        [Fact]
        public void FileOpenAndSave_ThroughTheFileMenu_ReadTheChosenTdaAndWriteItBack()
        {
            string path = SavedTda();
            using (var form = new frmMain(null))
            {
                form.Show();
                ClickFileItem(form, "Open...", path);
                // Opening sets the window title to the fixed prefix and the file name.
                Assert.Equal("Daylight Analysis Results - " + System.IO.Path.GetFileName(path), form.Text);
                Assert.True(DAResultDocument.data.ZoneData.ContainsKey("Office"));
                DAResultDocument.data.FileInfo.Notes = "checked";
                // Save writes to the path already open, so no dialog is answered here.
                ClickFileItem(form, "Save");
            }
            DAResultDocument.ForceClose();
            DAResultDocument.data.Load(path);
            Assert.Equal("checked", DAResultDocument.data.FileInfo.Notes);
        }

        [Fact]
        public void SaveAsAndRecentFiles_ThroughTheFileMenu_WriteTheCopyAndReopenTheFirstFile()
        {
            string first = SavedTda();
            string second = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.Guid.NewGuid() + DAResultDocument.docExtension);
            // The path passed to the constructor is opened as the form starts.
            using (var form = new frmMain(first))
            {
                form.Show();
                ClickFileItem(form, "Save As...", second);
                Assert.True(System.IO.File.Exists(second));
                Assert.Equal("Daylight Analysis Results - " + System.IO.Path.GetFileName(second), form.Text);
                // The recent list holds the copy first, then the file it came from.
                Assert.Equal(new[] { second, first }, RecentFiles.Instance.FilePaths.Take(2));

                // The recent entry is clicked by its text, which is the full path of the first
                // file, and opens it again.
                ClickFileItem(form, first);
                Assert.Equal(first, DAResultDocument.data.FileInfo.FullPath);
                Assert.Equal("Daylight Analysis Results - " + System.IO.Path.GetFileName(first), form.Text);
            }
        }
    }
}
