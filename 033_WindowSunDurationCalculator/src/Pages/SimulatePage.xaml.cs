/*
 * Wizard page for the simulation step, whose title and description the wizard reads through
 * `IWizardPage`. `Validate` always returns true, so leaving this page is never blocked.
 */
using System.Windows;
using System.Windows.Controls;

namespace WindowSunDurationCalculator.Pages
{
    /// <summary>Interaction logic for SimulatePage.xaml</summary>
    public partial class SimulatePage : UserControl, IWizardPage
    {
        #region Public Constructors

        public SimulatePage() { InitializeComponent(); }

        #endregion Public Constructors

        #region Public Properties

        public string WizardPageTitle
        {
            get
            {
                return "Simulate";
            }
        }

        public string WizardPageDescription
        {
            get
            {
                return "Perform daylight calculations on the windows and extract the results";
            }
        }

        #endregion Public Properties

        #region Public Methods

        public bool Validate()
        {
            return true;
        }

        #endregion Public Methods
    }
}
