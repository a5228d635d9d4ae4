/*
 * Shows read-only details of the loaded results document above an editable notes box. Each time
 * the page is shown, pageActivated rebuilds the details from FileInfo and refills the notes. Each
 * edit of the notes is written straight back into FileInfo.Notes.
 */
using System;
using System.Windows.Forms;
using DaylightAnalysisResults.data;

namespace DaylightAnalysisResults.ctrls
{
    /// <summary>
    /// The document information page: the results file, its dates and version, the two models it came from, and
    /// the notes, which are kept in the document.
    /// </summary>
    public class ctrlDocInfo : ctrlBase
    {
        private frmMain mainForm;
        internal TextBox txtInfo = new TextBox { Multiline = true, ReadOnly = true, Dock = DockStyle.Fill, ScrollBars = ScrollBars.Vertical };
        internal TextBox txtNotes = new TextBox { Multiline = true, Dock = DockStyle.Bottom, Height = 120 };

        public ctrlDocInfo(frmMain MainForm)
        {
            mainForm = MainForm;
            // Added before the two bottom-docked controls, so the fill area is laid out last and
            // takes only the space they leave.
            Controls.Add(txtInfo);
            Controls.Add(new Label { Text = "Notes", Dock = DockStyle.Bottom, Height = 18 });
            Controls.Add(txtNotes);
            // With no document loaded, edits stay only in the box.
            txtNotes.TextChanged += (s, e) => { if (DAResultDocument.data.FileInfo != null) DAResultDocument.data.FileInfo.Notes = txtNotes.Text; };
        }

        public override void pageActivated()
        {
            DAResDocInfo info = DAResultDocument.data.FileInfo;
            // With no document loaded, the page keeps whatever text it showed before.
            if (info == null)
                return;
            // ExistingT3D and ProposedT3D are both read here, so they must be set whenever
            // FileInfo is.
            txtInfo.Text = string.Join(Environment.NewLine, new[] {
                "File: " + info.FullPath,
                "Created: " + info.DateCreated,
                "Last saved: " + info.LastSaved,
                "Version: " + info.Version,
                "Existing model: " + info.ExistingT3D.OriginalFilePath + " (" + info.ExistingT3D.Description + ", saved " + info.ExistingT3D.DateSaved + ")",
                "Proposed model: " + info.ProposedT3D.OriginalFilePath + " (" + info.ProposedT3D.Description + ", saved " + info.ProposedT3D.DateSaved + ")" });
            // Setting the box fires TextChanged, which writes the same notes back into FileInfo.
            txtNotes.Text = info.Notes;
        }
    }
}
