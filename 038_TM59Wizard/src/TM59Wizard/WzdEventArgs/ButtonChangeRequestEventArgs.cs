/*
 * Carries a panel's request to change the wizard buttons in one of two modes: a new button set, or
 * a lock state. IsLockUnlock tells frmHost which of the two fields to read; the other keeps its
 * default value.
 */
using EDSL.Controls.Wizard;
using System;

namespace TM59Wizard.WzdEventArgs
{
    public class ButtonChangeRequestEventArgs:EventArgs
    {
        private bool isLockUnlock;
        private WizardForm.TWizardsButtons buttonsField;
        private wzdBtnState btnState;

        public WizardForm.TWizardsButtons Buttons
        {
            get { return buttonsField; }
        }
        public wzdBtnState ButtonState { get { return this.btnState; } }
        public bool IsLockUnlock { get { return this.isLockUnlock; } }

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

        
    }
}
