using System.Windows.Forms;

namespace LEEDSpreadsheetTool
{
    /// <summary>
    /// The content of one wizard page: the wizard asks it to validate before Next, and listens for its button requests.
    /// </summary>
    public class PnlBase : UserControl
    {
        public delegate void ButtonRequestChangeEventHandler(object sender, ButtonChangeRequestEventArgs e);

        public event ButtonRequestChangeEventHandler ButtonChangeRequestEvent;

        /// <summary>True when the wizard may leave the page; a page with nothing to check lets it go.</summary>
        public new virtual bool Validate()
        {
            return true;
        }
    }
}
