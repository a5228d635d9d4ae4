/*
 * Code-behind for the weather wizard page. The constructor sets localized label texts after the
 * XAML loads. Validate checks the weather data on the WizardViewModel taken from DataContext
 * before the wizard moves on. It shows a message and returns false when no weather path is set or
 * the selected day has zero sunny hours.
 */
using WindowSunDurationCalculator.ViewModel;
using System.Windows.Controls;
using System.Windows;
using System.IO;
using WindowSunDurationCalculator.Properties;
using WindowSunDurationCalculator.Analysis;
using WindowSunDurationCalculator.Model;

namespace WindowSunDurationCalculator.Pages
{
    /// <summary>
    /// Interaction logic for WeatherPage.xaml
    /// </summary>
    public partial class WeatherPage : UserControl, IWizardPage
    {
        public WeatherPage()
        {
            InitializeComponent();

            //Translate UI
            WindowSunDurationCalculator.modStrings.SetLanguage();
            GroupBox1.Header = Strings.LBL_SelectWeather;
            lblPath.Content = Strings.LBL_PathC;
            lblName.Content = Strings.LBL_NameC;
            GroupBox2.Header = Strings.LBL_Analysis;
            lblLongitude.Content = Strings.LBL_LongitudeC;
            lblLatitude.Content = Strings.LBL_LatitudeC;
            lblTimeZone.Content = Strings.LBL_TimeZoneC;
            lblSelectedDate.Content = Strings.LBL_SelectedDateC;
            lblSunnyHours.Content = Strings.LBL_SunnyHoursC;
            lblTimeStep.Content = Strings.LBL_TimeStepC;
            lblTimeStepValue.Content = Strings.LBL_5Minutes;
            btnMax.Content = Strings.LBL_Max;
            btnRecommended.Content = Strings.LBL_Recommended;
        }

        private WizardViewModel model => DataContext as WizardViewModel;

        public string WizardPageTitle => Strings.LBL_SelectWeather;

        public string WizardPageDescription => Strings.STR_SelectWeatherFileForSite;

        public bool Validate()
        {
            // model is null unless DataContext is a WizardViewModel, so Validate relies on the
            // page having been given one.
            if (string.IsNullOrEmpty(model.Weather.Path))
            {
                MessageBox.Show(Strings.STR_SelectWeatherYearContinue);
                return false;
            }
            // SunnyHours is held as text and parsed with the current culture; float.Parse throws
            // rather than returning false when the text is null or not a number.
            if (float.Parse(model.Weather.SunnyHours) == 0)
            {
                MessageBox.Show(Strings.STR_SelectedDayHasNoSunnyHours);
                return false;
            }
            return true;
        }
    }
}
