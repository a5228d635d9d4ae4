/*
 * Welcome page of the wizard, which sets its three text blocks from localized resource strings.
 * Its title and description are empty, and `Validate` always returns true.
 */
using System.Windows;
using System.Windows.Controls;

namespace WindowSunDurationCalculator.Pages
{
    /// <summary>Interaction logic for WelcomePage.xaml</summary>
    public partial class WelcomePage : UserControl, IWizardPage
    {
        #region Public Constructors

        public WelcomePage()
        {
            InitializeComponent();
            // This runs before the three `Properties.Strings` lookups, so they are read after
            // whatever language `SetLanguage` applies.
            modStrings.SetLanguage();
            tbInfo1.Text = Properties.Strings.LBL_WelcomeWindowSunDurationCalculator;
            tbInfo2.Text = Properties.Strings.STR_ThisWizardCanAssistYou;
            tbInfo3.Text = Properties.Strings.LBL_ToContinueClickNext;
        }

        #endregion Public Constructors

        #region Public Properties

        /// <summary>
        /// An empty title and an empty description are returned for this page.
        /// </summary>
        public string WizardPageTitle
        {
            get
            {
                return "";
            }
        }

        public string WizardPageDescription
        {
            get
            {
                return "";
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
