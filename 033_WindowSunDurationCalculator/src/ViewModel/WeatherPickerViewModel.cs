/*
 * Backs the weather picker window. It builds the weather folder tree on a worker thread, adds the
 * root to Items through the UI dispatcher, and tracks which weather year the user selected. The
 * finish command can run only once a year is selected. Running it signals cancellation to any
 * unfinished load and then asks the window to close through OnRequestClose.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using WindowSunDurationCalculator.Model;

namespace WindowSunDurationCalculator.ViewModel
{
    class WeatherPickerViewModel : INotifyPropertyChanged
    {
        private rWeatherYear _selectedWeather;

        public ObservableCollection<ITWDTreeItem> Items { get; private set; }
        public rWeatherYear SelectedWeatherYear 
        { 
            get
            {
                return _selectedWeather;
            }
            // Changing the selection re-evaluates whether the finish command can run; this setter
            // raises no PropertyChanged.
            internal set
            {
                _selectedWeather = value;

                (OnFinishCommand as GalaSoft.MvvmLight.Command.RelayCommand).RaiseCanExecuteChanged();
            }
        }

        public event EventHandler OnRequestClose;
        public ICommand OnFinishCommand { get; private set; }

        public event PropertyChangedEventHandler PropertyChanged;
        public Task LoadDataTask { get; private set; }
        private CancellationTokenSource cancellationToken {get;set;}

        public bool IsLoadingData
        {
            get
            {
                // True only while the load task's status is Running; it is false before the task
                // exists and in every other status.
                return LoadDataTask?.Status.Equals(TaskStatus.Running)??false;
            }
        }


        public WeatherPickerViewModel(GALDAVIA.WeatherFolder root)
        {
            Items = new ObservableCollection<ITWDTreeItem>();
            cancellationToken = new CancellationTokenSource();

            LoadDataTask = Task.Run(() =>
            {
                // The cancellation source is passed to the wrapper tree, and CancelAnyRunningTasks
                // cancels it.
                var rootweather = new wrWeatherFolder(root, cancellationToken);

                // A collection bound to a WPF view must be changed on the UI thread, so the add is
                // marshalled through the dispatcher.
                Application.Current.Dispatcher.Invoke(() =>
                {
                    Items.Add(rootweather);
                });
                // An empty name asks bindings to re-read every property, including IsLoadingData.
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(string.Empty));
            });

            OnFinishCommand = new GalaSoft.MvvmLight.Command.RelayCommand(OnFinish, FinishEnabled);
        }

        private void OnFinish()
        {
            CancelAnyRunningTasks();
            if (OnRequestClose != null)
                OnRequestClose(this, new EventArgs());
        }

        public void CancelAnyRunningTasks()
        {
            if(LoadDataTask !=null && !LoadDataTask.IsCompleted)
            {
                // Signals the token that was passed to the folder wrapper while it is still being
                // built.
                cancellationToken.Cancel();

                while(LoadDataTask.IsCanceled)
                {
                    Thread.Sleep(100);
                }
            }
        }

        private bool FinishEnabled()
        {
            return SelectedWeatherYear != null;
        }
    }
}
