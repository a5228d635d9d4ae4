/*
 * Loads a GALDAVIA weather file, lets the user pick one weather year from it, and turns that
 * year's per-day sunny-hour analysis into chart columns and a selected-date readout. Browsing
 * shows a file dialog, opens the document on a worker thread, shows a picker window, stores the
 * chosen year and raises a change for all properties. Its own PropertyChanged handler catches that
 * change and rebuilds the analysis and chart. Day numbers from the analysis are mapped onto dates
 * in 2005, with day 1 as January 1. The chart-click, maximum and recommended-date commands all set
 * SunnyHours and SelectedDate from the same analysis.
 */
using LiveCharts;
using LiveCharts.Wpf;
using DaylightAnalysis;
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Input;
using System.Threading.Tasks;
using WindowSunDurationCalculator.Analysis;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using GalaSoft.MvvmLight.Command;
using System.Linq;
using WindowSunDurationCalculator.misc;

namespace WindowSunDurationCalculator.ViewModel
{
    public class WeatherModel : IDisposable, INotifyPropertyChanged
    {
        /// <summary>
        /// Backing field for LoadingWeatherPicker; it is true while a document is being opened.
        /// </summary>
        private bool _loadingWeatherPicker = false;

        public GALDAVIA.Document WeatherDocument {get; private set;}
        public GALDAVIA.WeatherYear WeatherYear { get; set; }
        public WeatherAnalysis WeatherAnalyser { get; private set; }
        public string Path { get; set; }
        public string WeatherYearName { get { return WeatherYear?.name ?? Properties.Strings.STR_NoneSelected; } }
        /// <summary>
        /// Longitude, Latitude and TimeZone return empty text while no year is chosen.
        /// </summary>
        public string Longitude { get{ return WeatherYear?.longitude.ToString()??""; } }
        public string Latitude { get{ return WeatherYear?.latitude.ToString()??""; } }
        public string TimeZone { get { return WeatherYear?.timeZone.ToString()??""; } }
        public DateTime SelectedDate { get; set; }
        /// <summary>
        /// SunnyHours, SelectedDate and ShowAnalysePanel raise no change themselves; the methods
        /// that set them notify afterwards or rely on the all-properties change.
        /// </summary>
        public string SunnyHours { get; set; }
        public bool ShowAnalysePanel { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;

        public bool LoadingWeatherPicker 
        { 
            get
            {
                return _loadingWeatherPicker;
            }
            set
            {
                _loadingWeatherPicker = value;

                OnPropertyChanged("LoadingWeatherPicker");
            }
        }

        public Task WeatherAnalysisTask { get; private set; }
        public SeriesCollection SunnyHoursCollection { get; set; }
        public string[] ChartLabels { get; set; }
        public Func<double, string> ChartFormatter { get; set; }

        public ICommand BrowseWeatherCommand { get; private set; }
        public ICommand ChartDataClickCommand { get; private set; }
        public ICommand MaxButtonPressedCommand { get; private set; }
        public ICommand RecommendedButtonPressedCommand { get; private set; }

        public WeatherModel()
        {
            Path = "";

            // Browsing is offered only while no document is being loaded.
            BrowseWeatherCommand = new RelayCommand(async () => await BrowseWeatherAsync(), () => { return !LoadingWeatherPicker; });
            ChartDataClickCommand = new RelayCommand<ChartPoint>(ChartDataClicked);
            MaxButtonPressedCommand = new RelayCommand(MaxButtonPressed);
            RecommendedButtonPressedCommand = new RelayCommand(SetTo21stMarch);

            // Because this handler is subscribed in the constructor, it runs before view handlers
            // attached later, so views re-read data that has already been rebuilt.
            PropertyChanged += WeatherModel_PropertyChanged;
        }

        private void MaxButtonPressed()
        {
            // LINQ sorting is stable, so sorting by key descending and then by value descending
            // breaks ties in favour of the latest day. For example, if days 10 and 200 both have
            // 8.5 hours, day 200 is picked. First throws if the analysis holds no days.
            var maxHours = WeatherAnalyser.SunnyHours.OrderByDescending(x => x.Key).OrderByDescending(x => x.Value).First();

            // Day keys start at 1, so key 1 gives January 1 and key 60 gives March 1, since 2005
            // is not a leap year.
            SelectedDate = new DateTime(2005, 1, 1).AddDays(maxHours.Key-1);
            SunnyHours = Math.Round(maxHours.Value, 2).ToString();

            OnPropertyChanged("SunnyHours");
            OnPropertyChanged("SelectedDate");
        }

        private void SetTo21stMarch()
        {
            SelectedDate = new DateTime(2005, 3, 21);
            // Key 80 is day 80 of 2005 (31 + 28 + 21), matching the date above; the indexer throws
            // if that day is absent.
            SunnyHours = Math.Round(WeatherAnalyser.SunnyHours[80], 2).ToString();

            OnPropertyChanged("SunnyHours");
            OnPropertyChanged("SelectedDate");
        }

        private void ChartDataClicked(ChartPoint chartPoint)
        {
            // X is the column index. Columns were filled in key-sorted order in
            // WeatherYearChanged, so sorting the keys again maps index i back to that column's
            // day.
            int i = (int)chartPoint.X;
            double v = chartPoint.Y;
            int k = WeatherAnalyser.SunnyHours.OrderBy(x => x.Key).ToList()[i].Key;

            SunnyHours = Math.Round(v, 2).ToString();
            SelectedDate = new DateTime(2005, 1, 1).AddDays(k-1);

            OnPropertyChanged("SunnyHours");
            OnPropertyChanged("SelectedDate");
        }

        private void WeatherModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // An empty property name means every property changed, which BrowseWeatherAsync raises
            // after a pick.
            if (e.PropertyName == "WeatherYear" || e.PropertyName == string.Empty)
            {
                WeatherYearChanged();
            }
        }

        private void WeatherYearChanged()
        {
            // With no year chosen, only the panel is hidden; the previous chart data stays in
            // place.
            if(WeatherYear == null)
            {
                ShowAnalysePanel = false;
                return;
            }

            WeatherAnalyser = new WeatherAnalysis(WeatherYear);
            // Wait blocks the thread that raised the change until the analysis finishes, so
            // SunnyHours is complete before the chart is built from it.
            WeatherAnalyser.WeatherAnalysisTask.Wait();
            
            SunnyHoursCollection = new SeriesCollection
            {
                new ColumnSeries
                {
                    Title = WeatherYearName,
                    Values = new ChartValues<double>()
                }
            };

            // Keys are sorted so that columns and labels run in calendar order and share the same
            // index.
            var ordered = WeatherAnalyser.SunnyHours.ToList().OrderBy(x => x.Key).ToList();

            ChartLabels = new string[ordered.Count];
            for (int i=0;i<ordered.Count;i++)
            {
                DateTime d = new DateTime(2005, 1, 1);
                d = d.AddDays(ordered[i].Key - 1);

                ChartLabels[i] = string.Format(new WeatherDateFormatter(), "{0}", d);
                SunnyHoursCollection.First().Values.Add(ordered[i].Value);
            }

            // Axis values use the N format, which groups digits and uses the culture's default
            // number of decimals.
            ChartFormatter = value => value.ToString("N");

            // Preselects March 21 so the readout has a value as soon as the panel appears.
            SetTo21stMarch();
            ShowAnalysePanel = true;
        }

        private async Task BrowseWeatherAsync()
        {
            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Filter = Properties.Strings.FMT_GALDAVIAFilter.FmtStr("(*.galdavia)|*.galdavia");

            // ShowDialog returns a nullable bool; cancelling returns false and leaves the current
            // document and year untouched.
            if (dialog.ShowDialog() == false) 
                return;

            // The previous document is closed and the chosen year cleared before the new file is
            // opened.
            if (WeatherDocument != null)
            {
                WeatherYear = null;
                WeatherDocument.close();
            }

            Path = dialog.FileName;
            LoadingWeatherPicker = true;

            var LoadDocTask = Task.Run(() =>
            {
                // Creates the weather document on a worker thread so
                // the dialog stays responsive while the file opens.
                WeatherDocument = new GALDAVIA.Document();
                return WeatherDocument.openReadOnly(Path);
            });

            bool opened;
            try
            {
                // The task's result reports whether openReadOnly succeeded; any exception thrown
                // inside the task is rethrown here and treated as failure.
                opened = await LoadDocTask;
            }
            catch (Exception)
            {
                opened = false;
            }
            finally
            {
                // Browsing is re-enabled whether opening succeeded, failed or threw.
                LoadingWeatherPicker = false;
            }

            if (opened != true)
            {
                System.Windows.MessageBox.Show(Properties.Strings.STR_CouldntOpenGALDAVIA);
                return;
            }

            Windows.WeatherPicker picker = new Windows.WeatherPicker();
            // The picker reads the folder tree from the document's weather root, and its view
            // model builds that tree on a background task.
            WeatherPickerViewModel model = new WeatherPickerViewModel(WeatherDocument.weatherRoot);

            picker.DataContext = model;
            picker.ShowDialog();

            // Closing the picker without a selection leaves WeatherYear null, which hides the
            // analysis panel.
            WeatherYear = model.SelectedWeatherYear?.RawWeatherYear;

            // The empty name both refreshes every binding and triggers WeatherYearChanged through
            // the handler registered in the constructor.
            OnPropertyChanged(string.Empty);
        }

        /// <summary>
        /// Closes the document before releasing its COM wrapper, then releases the chosen year's
        /// wrapper if one is held.
        /// </summary>
        public void Dispose()
        {
            if(WeatherDocument != null)
            {
                WeatherDocument.close();
                Marshal.ReleaseComObject(WeatherDocument);
            }

            if(WeatherYear != null)
            {
                Marshal.ReleaseComObject(WeatherYear);
            }
        }

        protected void OnPropertyChanged([CallerMemberName] string name = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }
    }
}
