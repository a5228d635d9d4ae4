/*
 * Event data asking the wizard form to change its buttons, in one of two modes picked by the
 * constructor: a set of buttons, or a lock/unlock button state. IsLockUnlock tells receivers which
 * property is set; the other keeps its default.
 */
using System;

namespace DaylightAnalysisWizard.WzdEventArgs {
  public class ButtonChangeRequestEventArgs : EventArgs {
    private bool isLockUnlock;
    private EDSL.Controls.Wizard.WizardForm.TWizardsButtons buttonsField;
    private wzdBtnState btnState;

    public EDSL.Controls.Wizard.WizardForm.TWizardsButtons Buttons {get {return buttonsField;}}

    public wzdBtnState ButtonState { get { return btnState; } }
    public bool IsLockUnlock { get { return isLockUnlock; } }

    public ButtonChangeRequestEventArgs(EDSL.Controls.Wizard.WizardForm.TWizardsButtons buttons) {
      buttonsField = buttons;
      isLockUnlock = false;
    }

    public ButtonChangeRequestEventArgs(wzdBtnState state) {
      btnState = state;
      isLockUnlock = true;
    }
  }
}
