/*
 * Shows the calculation results in a WinForms ReportViewer hosted in `_host` and fills it from the
 * `Results` of the `WizardViewModel` that is the page's DataContext. The report is loaded in three
 * places: the constructor, when the DataContext changes, and when the current view model's
 * `Results` announces new `ReportZoneResults`. The DataContext handler moves the `PropertyChanged`
 * subscription from the old view model to the new one, so only the view model on display can
 * trigger a reload. `Validate` always returns true, so this page never blocks the wizard.
 */
using System.Windows;
using System.Windows.Controls;
using SpreadsheetLight;
using WindowSunDurationCalculator.Report;
using WindowSunDurationCalculator.ViewModel;

namespace WindowSunDurationCalculator.Pages
{
    /// <summary>Interaction logic for ResultsPage.xaml</summary>
    public partial class ResultsPage : UserControl, IWizardPage
    {
        #region Public Constructors

        public ResultsPage()
        {
            InitializeComponent();
            // The handler is attached before the DataContext is checked, so any view model
            // assigned later still gets its report loaded and its notifications wired.
            this.DataContextChanged += ResultsPage_DataContextChanged;
            //load the report (it might exist)
            WizardViewModel vm = DataContext as WizardViewModel;
            if(vm != null)
            {
                // No report is loaded until zone results exist; before that the hosted viewer is
                // left untouched.
                if(vm.Results.ReportZoneResults != null)
                {
                    var rview = _host.Child as Microsoft.Reporting.WinForms.ReportViewer;
                    vm.Results.LoadReportIntoReportViewer(rview);
                }
            }
        }

        #endregion Public Constructors

        #region Public Properties

        public string WizardPageTitle
        {
            get
            {
                return "View Results";
            }
        }

        public string WizardPageDescription
        {
            get
            {
                return "Generate a report to view and save the results of the calculations";
            }
        }

        #endregion Public Properties

        #region Public Methods

        public bool Validate()
        {
            return true;
        } 
        #endregion Public Methods

        #region Private Methods

        private void ResultsPage_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // Detaching from the old view model stops a replaced view model's results from
            // reloading the viewer.
            if (e.OldValue is WizardViewModel old) { old.Results.PropertyChanged -= Rvm_PropertyChanged; }
            if (e.NewValue != null)
            {
                var rvm = e.NewValue as WizardViewModel;
                // A DataContext of any other type leaves the page unsubscribed and the viewer
                // unchanged.
                if (rvm == null) { return; }
                rvm.Results.PropertyChanged += Rvm_PropertyChanged;
                if (rvm.Results.ReportZoneResults != null)
                {
                    var rview = _host.Child as Microsoft.Reporting.WinForms.ReportViewer;
                    rvm.Results.LoadReportIntoReportViewer(rview);
                }
            }
        }

        private void Rvm_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Other property names on `Results` are ignored; only new zone results cause a reload.
            if (e.PropertyName == "ReportZoneResults")
            {
                // Raised on the analysis thread: the page's DataContext and viewer are read on the UI
                // thread, so it always loads from the view model this page is showing.
                Dispatcher.Invoke(() =>
                {
                    WizardViewModel rvm = this.DataContext as WizardViewModel;
                    var rview = _host.Child as Microsoft.Reporting.WinForms.ReportViewer;
                    rvm.Results.LoadReportIntoReportViewer(rview);
                });
            }
        } 
        #endregion Private Methods

    }
}
