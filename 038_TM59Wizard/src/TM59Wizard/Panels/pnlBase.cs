/*
 * Base user control for wizard panels: derived panels override Initialise and Validate, which
 * return true by default, and call RaiseButtonChangeRequest to forward a
 * ButtonChangeRequestEventArgs to ButtonChangeRequestEvent subscribers.
 */
using System.Windows.Forms;

using TM59Wizard.WzdEventArgs;

namespace TM59Wizard.Panels
{
    public partial class pnlBase : UserControl
    {
        public pnlBase()
        {
            InitializeComponent();
        }

        #region methods

        public virtual bool Initialise()
        {
            return true;
        }

        public virtual bool Validate()
        {
            return true;
        }

        protected virtual void RaiseButtonChangeRequest(object sender, ButtonChangeRequestEventArgs e)
        {
            // With no subscribers the event is null, so the request is silently dropped.
            ButtonChangeRequestEvent?.Invoke(sender, e);
        }

        #endregion

        #region Event Handling

        public delegate void ButtonRequestChangeEventHandler(object sender, ButtonChangeRequestEventArgs e);

        public event ButtonRequestChangeEventHandler ButtonChangeRequestEvent;

        #endregion

    }
}
