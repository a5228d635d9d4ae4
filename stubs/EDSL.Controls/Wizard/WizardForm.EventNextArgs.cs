// Replacement for the maker's controls library (EDSL.Controls): Wizard.WizardForm.EventNextArgs, the page a move starts from and the pages it steps.
using System;

namespace EDSL.Controls.Wizard
{
    public partial class WizardForm
    {
        public class EventNextArgs : EventArgs
        {
            public EventNextArgs(WizardPageBase currentPage, int step)
            {
                CurrentPage = currentPage;
                Step = step;
            }

            /// <summary>The page shown when the button was pressed (for PageShown: the page now shown).</summary>
            public WizardPageBase CurrentPage { get; }

            /// <summary>How many pages the move goes; 0 stays on the current page.</summary>
            public int Step { get; set; }
        }
    }
}
