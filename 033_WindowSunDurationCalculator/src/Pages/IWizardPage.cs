namespace WindowSunDurationCalculator.Pages
{
    /// <summary>A page of the wizard: its heading texts and the check run before moving on.</summary>
    public interface IWizardPage
    {
        string WizardPageTitle { get; }
        string WizardPageDescription { get; }
        bool Validate();
    }
}
