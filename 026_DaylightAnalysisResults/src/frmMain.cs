/*
 * Hosts the results viewer window. A navigation object bound to the tree raises NavItemChanged
 * when an item is selected. showPage then swaps that item's page into the right-hand panel,
 * telling the old page it is being left and the new one that it is shown. The File menu loads and
 * saves the shared results document through DAResultDocument.data. Each opened path, and each path
 * chosen in Save As, is added to the recent-files list, which is rebuilt each time the menu opens.
 */
using System;
using System.IO;
using System.Windows.Forms;
using DaylightAnalysisResults.ctrls;
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.data.Exceptions;
using DaylightAnalysisResults.Properties;
using DaylightAnalysisResults.tvNavigation;
using DaylightAnalysisResults.UI;
using EDSL.Controls.Tree;
using EDSL.Controls.Tree.NodeControls;

namespace DaylightAnalysisResults
{
    /// <summary>
    /// The results viewer: the navigation tree on the left, the page of the selected node on the right, and the
    /// file menu (open, save, save as, recent files, exit) for .tda results files.
    /// </summary>
    public class frmMain : Form
    {
        internal TreeViewAdv treevNav = new TreeViewAdv { Dock = DockStyle.Fill };
        internal Panel pnlPage = new Panel { Dock = DockStyle.Fill };
        internal ToolStripMenuItem mnuRecent = new ToolStripMenuItem("Recent Files");
        private ctrlBase currentPage;

        public frmMain(string filePath)
        {
            Text = "Daylight Analysis Results";
            Icon = Resources.tas_sun;
            Width = 1000; Height = 700;
            // Each tree node shows the Icon and strName properties of its bound item, read by
            // property name.
            treevNav.NodeControls.Add(new NodeIcon { DataPropertyName = "Icon" });
            treevNav.NodeControls.Add(new NodeTextBox { DataPropertyName = "strName" });
            var split = new SplitContainer { Dock = DockStyle.Fill };
            split.Panel1.Controls.Add(treevNav);
            split.Panel2.Controls.Add(pnlPage);
            var menu = new MenuStrip();
            var file = new ToolStripMenuItem("File");
            file.DropDownItems.Add(new ToolStripMenuItem("Open...", Resources.folder_page, (s, e) => openFile()));
            file.DropDownItems.Add(new ToolStripMenuItem("Save", Resources.disk, (s, e) => saveFile(false)));
            file.DropDownItems.Add(new ToolStripMenuItem("Save As...", Resources.disk_multiple, (s, e) => saveFile(true)));
            file.DropDownItems.Add(mnuRecent);
            file.DropDownItems.Add(new ToolStripMenuItem("Exit", Resources.door_out, (s, e) => Close()));
            file.DropDownOpening += (s, e) => loadRecentFiles();
            menu.Items.Add(file);
            Controls.Add(split);
            split.SplitterDistance = 250;   // once docked: before, the container is narrower than that
            // The menu is added last, so it is docked first and the fill-docked split container
            // sits below it.
            Controls.Add(menu);
            MainMenuStrip = menu;

            tvNav nav = tvNav.get(this);
            nav.Initialise(treevNav);
            // The handler is attached before a file named on the command line is opened.
            nav.NavItemChanged += showPage;
            if (filePath != null)
                openFile(filePath);
        }

        internal void showPage(nNavItem item)
        {
            // Items without a page leave the current page showing.
            if (item == null || item.AssociatedControl == null)
                return;
            // The old page is told first, while it is still in the panel; a settings page hands
            // its options to its report here.
            if (currentPage != null)
                currentPage.pageDeactivated();
            // Clear removes the old page without disposing it, so the same page can be shown again
            // later.
            pnlPage.Controls.Clear();
            currentPage = item.AssociatedControl;
            currentPage.Dock = DockStyle.Fill;
            pnlPage.Controls.Add(currentPage);
            currentPage.pageActivated();
        }

        private void openFile()
        {
            // The filter is built from docExtension; for ".tda" it reads "Daylight results
            // (*.tda)|*.tda".
            using (var dlg = new OpenFileDialog { Filter = "Daylight results (*" + DAResultDocument.docExtension + ")|*" + DAResultDocument.docExtension })
            {
                if (dlg.ShowDialog(this) == DialogResult.OK)
                    openFile(dlg.FileName);
            }
        }

        internal bool openFile(string filePath)
        {
            try
            {
                // Only InvalidFileException is caught here; any other exception from Load reaches
                // the caller.
                DAResultDocument.data.Load(filePath);
            }
            catch (InvalidFileException ex)
            {
                MessageBox.Show(ex.Message, "Tas Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                // A failed load adds nothing to the recent files and leaves the title unchanged.
                return false;
            }
            RecentFiles.Instance.add(filePath);
            Text = "Daylight Analysis Results - " + Path.GetFileName(filePath);
            return true;
        }

        internal void saveFile(bool saveAs)
        {
            // A document that isn't loaded, or one with no path yet, falls through to the Save As
            // dialog.
            string path = DAResultDocument.data.FileInfo == null ? null : DAResultDocument.data.FileInfo.FullPath;
            if (saveAs || string.IsNullOrEmpty(path))
            {
                using (var dlg = new SaveFileDialog { Filter = "Daylight results (*" + DAResultDocument.docExtension + ")|*" + DAResultDocument.docExtension })
                {
                    if (dlg.ShowDialog(this) != DialogResult.OK)
                        return;
                    // Only Save As records the path in the recent files and renames the window; a
                    // plain Save changes neither.
                    DAResultDocument.data.SaveAs(dlg.FileName);
                    RecentFiles.Instance.add(dlg.FileName);
                    Text = "Daylight Analysis Results - " + Path.GetFileName(dlg.FileName);
                    return;
                }
            }
            DAResultDocument.data.Save(path);
        }

        private void loadRecentFiles()
        {
            // Rebuilt from the current list each time the File menu opens.
            mnuRecent.DropDownItems.Clear();
            foreach (string path in RecentFiles.Instance.FilePaths)
            {
                // Each handler captures its own copy of the path, so every menu item opens its own
                // file.
                string p = path;
                mnuRecent.DropDownItems.Add(new ToolStripMenuItem(p, null, (s, e) => openFile(p)));
            }
        }
    }
}
