/*
 * Carries a wizard button request in one of two forms: a set of buttons, or a button state that
 * marks a lock/unlock request. IsLockUnlock records which constructor built it. A handler reads
 * Buttons when it is false and ButtonState when it is true; the other property keeps its default.
 */
using System;
using EDSL.Controls.Wizard;


namespace LEEDSpreadsheetTool
{
    public class ButtonChangeRequestEventArgs : EventArgs
    {
        #region Fields

        private bool isLockUnlock;
        private WizardForm.TWizardsButtons buttonsField;
        private wzdBtnState btnState;

        #endregion Fields

        #region Properties

        public WizardForm.TWizardsButtons Buttons
        {
            get { return buttonsField; }
        }

        public wzdBtnState ButtonState
        {
            get { return btnState; }
        }

        public bool IsLockUnlock
        {
            get { return isLockUnlock; }
        }

        #endregion Properties

        #region Constructors

        public ButtonChangeRequestEventArgs(WizardForm.TWizardsButtons buttons)
        {
            this.buttonsField = buttons;
            isLockUnlock = false;
        }

        public ButtonChangeRequestEventArgs(wzdBtnState state)
        {
            this.btnState = state;
            isLockUnlock = true;
        }

        #endregion Constructors
    }
}
