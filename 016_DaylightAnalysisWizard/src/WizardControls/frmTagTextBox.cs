/*
 * A small fixed-size dialog with one text box and OK and Cancel buttons. A caller can fill
 * labelText before showing the dialog and read it back after OK.
 */
using System.Windows.Forms;

namespace DaylightAnalysisWizard.WizardControls
{
    /// <summary>Asks for the name of a new tag; labelText holds it after OK.</summary>
    public class frmTagTextBox : Form
    {
        private readonly TextBox txtName = new TextBox { Dock = DockStyle.Top };

        public frmTagTextBox()
        {
            Text = "New Tag";
            ClientSize = new System.Drawing.Size(260, 60);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            // Each button carries a DialogResult, so clicking it closes a modal ShowDialog with
            // that result without any click handler.
            Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Right };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
            Panel buttons = new Panel { Dock = DockStyle.Bottom, Height = 28 };
            buttons.Controls.Add(btnOK);
            buttons.Controls.Add(btnCancel);
            Controls.Add(buttons);
            Controls.Add(txtName);
            // Enter presses OK and Escape presses Cancel.
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        /// <summary>
        /// Reads straight from the text box, so after Cancel it still returns whatever was typed.
        /// </summary>
        public string labelText
        {
            get { return txtName.Text; }
            set { txtName.Text = value; }
        }
    }
}
