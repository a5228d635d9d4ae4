// Replacement for the maker's controls library (EDSL.Controls): Wizard.WizardPageBase, one page of a WizardForm.
using System.ComponentModel;
using System.Windows.Forms;

namespace EDSL.Controls.Wizard
{
    [ToolboxItem(true)]
    public class WizardPageBase : UserControl
    {
        private string title = "";
        private string description = "";

        /// <summary>Shown in the wizard's header while this page is current.</summary>
        public string Title
        {
            get { return title; }
            set { title = value ?? ""; OnTextsChanged(); }
        }

        /// <summary>The line under the title in the wizard's header.</summary>
        public string Description
        {
            get { return description; }
            set { description = value ?? ""; OnTextsChanged(); }
        }

        /// <summary>The page's place in its wizard's Pages.</summary>
        public int Index { get; set; }

        /// <summary>The wizard that shows this page.</summary>
        public WizardForm WizardPageParent { get; set; }

        /// <summary>A welcome-style page: no header, the page draws its own title.</summary>
        public bool WelcomePage { get; set; }

        /// <summary>Finish is offered on this page.</summary>
        public bool FinishPage { get; set; }

        /// <summary>Next is not offered on this page.</summary>
        public bool HideNextButton { get; set; }

        /// <summary>Help is offered on this page.</summary>
        public bool HelpAvailable { get; set; }

        protected virtual void OnTextsChanged()
        {
            if (WizardPageParent != null) WizardPageParent.RefreshHeader(this);
        }
    }
}
