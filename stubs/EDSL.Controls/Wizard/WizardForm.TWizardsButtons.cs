// Replacement for the maker's controls library (EDSL.Controls): Wizard.WizardForm.TWizardsButtons, the set of buttons a wizard offers, under every name the callers use.
using System;

namespace EDSL.Controls.Wizard
{
    public partial class WizardForm
    {
        [Flags]
        public enum TWizardsButtons
        {
            None = 0,
            Back = 1,
            Next = 2,
            Finish = 4,
            Cancel = 16,
            /// <summary>The Help button.</summary>
            Popup = 32,

            All = Back | Next | Finish | Cancel | Popup,
            BackNext = Back | Next,
            BackFinish = Back | Finish,
            wzbDefault = Back | Next | Cancel,
            /// <summary>While creation and simulation run: nothing can be pressed.</summary>
            Run = None,
            CreationandSimulationDone = Back | Next | Cancel,

            Previous = Back,
            wbButtonBack = Back, wBBack = Back, tbBack = Back, doBack = Back, btnBack = Back, mbBack = Back,
            wBNext = Next, tbNext = Next, doNext = Next, btnNext = Next, mbNext = Next,
            wbButtonFinish = Finish, wBFinished = Finish, doFinish = Finish, btnFinish = Finish, tbClose = Finish,
            wbButtonCancel = Cancel, wBCancel = Cancel, btnCancel = Cancel, wzbCancel = Cancel,
            tbNone = None,
        }
    }
}
