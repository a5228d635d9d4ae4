// Replacement for Ookii.Dialogs.WinForms: VistaFolderBrowserDialog, a plain folder chooser (a window "Select Folder"
// with the folder path, Browse..., OK and Cancel); OK takes the path typed or browsed to.
using System.Windows.Forms;

namespace Ookii.Dialogs.WinForms
{
    public class VistaFolderBrowserDialog
    {
        public string SelectedPath { get; set; } = "";
        public string Description { get; set; } = "";

        public DialogResult ShowDialog() { return ShowDialog(null); }

        public DialogResult ShowDialog(IWin32Window owner)
        {
            // Ookii's dialog opens the system folder picker directly. This shows its own window
            // instead, reaches the system picker only through Browse..., and on OK takes whatever
            // text is in the box.
            using (var form = new Form { Text = "Select Folder", Width = 520, Height = 130, FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterParent, MinimizeBox = false, MaximizeBox = false })
            {
                var path = new TextBox { Name = "path", Text = SelectedPath, Left = 10, Top = 12, Width = 400 };
                var browse = new Button { Text = "Browse...", Left = 420, Top = 10, Width = 80 };
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 340, Top = 50, Width = 75 };
                var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 425, Top = 50, Width = 75 };
                browse.Click += (s, e) =>
                {
                    using (var fb = new FolderBrowserDialog { SelectedPath = path.Text, Description = Description })
                        if (fb.ShowDialog(form) == DialogResult.OK) path.Text = fb.SelectedPath;
                };
                form.Controls.AddRange(new Control[] { path, browse, ok, cancel });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                DialogResult result = owner == null ? form.ShowDialog() : form.ShowDialog(owner);
                if (result == DialogResult.OK) SelectedPath = path.Text;
                return result;
            }
        }
    }
}
