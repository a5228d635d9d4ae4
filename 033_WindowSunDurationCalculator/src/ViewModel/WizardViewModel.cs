/*
 * Drives a five-page wizard and owns the view models that the pages bind to. Setting Document
 * cancels any unfinished extraction and starts a new extractor. It then announces ModelInfo so the
 * windows page can subscribe to its events. Once extraction finishes, zones that have windows are
 * copied into the windows page. Next validates the current page and either advances or, on the
 * last page, asks the host to close. Back steps one page back. Dispose closes the extractor and
 * document only when the wizard runs standalone.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using TAS3D;
using WindowSunDurationCalculator.Analysis;
using WindowSunDurationCalculator.Model;
using WindowSunDurationCalculator.Pages;
using System.Windows.Input;
using System.Windows.Controls;
using GalaSoft.MvvmLight.Command;
using System.Threading.Tasks;

namespace WindowSunDurationCalculator.ViewModel
{
    class WizardViewModel : INotifyPropertyChanged, IDisposable
    {
        /// <summary>
        /// Pages in display order: welcome, weather, windows, simulate, results. _curPageIndex
        /// indexes this list.
        /// </summary>
        private List<IWizardPage> _pages = new List<IWizardPage>();
        private int _curPageIndex;
        private T3DDocument _document;

        public bool IsLaunchedStandalone { get; set; }

        public T3DDocument Document
        {
            get{ return _document; }
            set
            {
                // An extraction still running is cancelled through its token source before it is
                // replaced.
                if(ModelInfo?.Task?.IsCompleted == false)
                    ModelInfo?.TokenSource?.Cancel();

                _document = value;
                ModelInfo = new Tas3DModelInfoExtractor(_document);

                // Raised before Copy3DDataToModel so WindowsViewModel attaches its Status handlers
                // to the new extractor first.
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("ModelInfo"));

                Copy3DDataToModel();
            }
        }

        /// <summary>
        /// Runs from the setter without being awaited. After the await it resumes on the context
        /// captured in the setter, which is the UI thread when the setter is called from there.
        /// </summary>
        private async void Copy3DDataToModel()
        {
            await ModelInfo.Task;

            ModelInfo.Zones.ForEach(x =>
            {
                // Zones with no windows are skipped, so the tree shows only zones that have
                // windows.
                if (x.Windows.Count == 0) return;
                Windows.Zones.Add(x);
            });
        }

        public UserControl CurrentPage { get; private set; }
        public event EventHandler OnRequestClose;

        public ICommand NextButtonPressedCommand { get; private set; }
        public ICommand BackButtonPressedCommand { get; private set; }

        private void NextButtonPressed()
        {
            // Validate runs on every press; a false result keeps the wizard on the current page.
            bool finished = (CurrentPage as IWizardPage).Validate();
            // On the last page (index 4 for five pages), a valid page closes the wizard instead of
            // advancing.
            if(_curPageIndex == _pages.Count-1 && finished)
            {
                OnRequestClose?.Invoke(this, new EventArgs());
            }
            else if(CurrentPage != null && finished)
            {
                // Increments the field directly rather than setting CurrentPageIndex, so the
                // CurrentPageIndex change handler and PageChanged do not run.
                CurrentPage = _pages[++_curPageIndex] as UserControl;
                // An empty name refreshes titles, button text and enablement; it is raised on a
                // thread-pool thread rather than the caller's.
                Task.Run(() =>
                {
                    PropertyChanged.Invoke(this, new PropertyChangedEventArgs(string.Empty));
                });
            }
        }

        private void BackButtonPressed()
        {
            if (CurrentPageIndex > 0)
            {
                // Also updates the field directly, so PageChanged is not triggered.
                CurrentPage = _pages[--_curPageIndex] as UserControl;
                PropertyChanged.Invoke(this, new PropertyChangedEventArgs(string.Empty));
            }
        }

        public WeatherModel Weather { get; private set; }
        public WindowsViewModel Windows { get; private set; }
        public SimulateViewModel Simulate { get; private set; }
        public ResultsViewModel Results { get; private set; }
        public Tas3DModelInfoExtractor ModelInfo { get; private set; }

        public bool BackEnabled
        {
            get
            {
                return _curPageIndex > 0;
            }
        }

        public bool NextEnabled
        {
            get
            {
                return _curPageIndex <= _pages.Count;
            }
        }

        /// <summary>
        /// Shows the finish text on the last page (index Count - 1) and the next text on every
        /// other page.
        /// </summary>
        public string NextButtonText { get { return _curPageIndex == _pages.Count - 1 ? Properties.Strings.LBL_Finish : Properties.Strings.LBL_NextPt; } }
        /// <summary>
        /// Title and description come from the current page, which is cast to IWizardPage.
        /// </summary>
        public string WizardPageTitle { get { return (CurrentPage as IWizardPage).WizardPageTitle; } }
        public string WizardPageDescription { get { return (CurrentPage as IWizardPage).WizardPageDescription; } }

        public int CurrentPageIndex
        {
            get { return _curPageIndex; }
            set
            {
                _curPageIndex = value;
                // Raising this change makes WizardViewModel_PropertyChanged call PageChanged.
                PropertyChanged.Invoke(this, new PropertyChangedEventArgs(nameof(CurrentPageIndex)));
            }
        }

        public WizardViewModel()
        {
            // The same welcome page instance is both the first CurrentPage and the first list
            // entry.
            CurrentPage = new WelcomePage();
            PropertyChanged += WizardViewModel_PropertyChanged;
            
            _pages.Add(CurrentPage as IWizardPage);
            _pages.Add(new WeatherPage());
            _pages.Add(new WindowsPage());
            _pages.Add(new SimulatePage());
            _pages.Add(new ResultsPage());

            Weather = new WeatherModel();
            // Child view models receive this instance; WindowsViewModel subscribes to its
            // PropertyChanged in its own constructor.
            Windows = new WindowsViewModel(this);
            Simulate = new SimulateViewModel(this);
            Results = new ResultsViewModel(this);

            NextButtonPressedCommand = new RelayCommand(NextButtonPressed);
            BackButtonPressedCommand = new RelayCommand(BackButtonPressed);
        }

        private void WizardViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(CurrentPageIndex))
                PageChanged(_curPageIndex);
        }

        void PageChanged(int curPageIndex)
        {
            CurrentPage = new WelcomePage();
        }

        public event PropertyChangedEventHandler PropertyChanged;

        public void Dispose()
        {
            // Extractor and document are disposed and closed only in a standalone run; ModelInfo
            // is cleared either way.
            if(ModelInfo != null && IsLaunchedStandalone)
                ModelInfo.Dispose();
            ModelInfo = null;

            if(this.Document != null && IsLaunchedStandalone)
            {
                Document.Close();
                Marshal.ReleaseComObject(this.Document);
            }
        }
    }
}
