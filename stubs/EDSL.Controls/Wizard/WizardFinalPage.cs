// Replacement for the maker's controls library (EDSL.Controls): Wizard.WizardFinalPage, the closing page, laid out as the welcome page, with Finish offered.
namespace EDSL.Controls.Wizard
{
    public class WizardFinalPage : WizardWelcomePage
    {
        public WizardFinalPage()
        {
            FinishPage = true;
        }
    }
}
