using System;
using System.Windows.Forms;
using DaylightAnalysisWizard.WzdEventArgs;

namespace DaylightAnalysisWizard.WizardControls
{
    /// <summary>
    /// A wizard page: told when it is entered and left, asked whether it may be left forward, and able to ask
    /// the wizard for other buttons.
    /// </summary>
    public class ctrlBase : UserControl
    {
        public event EventHandler<ButtonChangeRequestEventArgs> ButtonChangeRequestEvent;

        public virtual void EnterForward() { }

        public virtual void EnterBackward() { }

        public virtual bool LeavingPanel()
        {
            return true;
        }

        public virtual bool isValid()
        {
            return true;
        }

        protected void RaiseButtonChangeRequest(object sender, ButtonChangeRequestEventArgs e)
        {
            if (ButtonChangeRequestEvent != null)
            {
                ButtonChangeRequestEvent(sender, e);
            }
        }
    }
}
