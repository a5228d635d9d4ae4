/*
 * Runs the sunny-time analysis for the selected date and reports its progress through a TaskInfo
 * in Tasks. The command is enabled until its first run, after which CanSimulate returns false.
 * When progress reaches 100, an all-properties notification is raised. ResultsViewModel listens
 * for it and builds its report once Analysis.IsFinished.
 */
namespace WindowSunDurationCalculator.ViewModel
{
  using GalaSoft.MvvmLight.Command;
  using System.Collections.ObjectModel;
  using System.ComponentModel;
  using System.Runtime.CompilerServices;
  using System.Threading;
  using System.Windows.Input;
  using WindowSunDurationCalculator.Analysis;
  using EDSL.Controls;
  using System;
  using Properties;

  class SimulateViewModel : INotifyPropertyChanged
  {
    public SunnyTimeAnalysis Analysis { get; private set; }
    private WizardViewModel _parent { get; set; }
    public ICommand SimulateCommand { get; private set; }
    private CancellationTokenSource _cancelToken { get; set; }
    public ObservableCollection<TaskInfo> Tasks { get; private set; }
    private bool _sim = true;

    public event PropertyChangedEventHandler PropertyChanged;

    public SimulateViewModel(WizardViewModel parent)
    {
      _parent = parent;
      SimulateCommand = new RelayCommand(Simulate, CanSimulate);
      Tasks = new ObservableCollection<TaskInfo>();
    }

    private bool CanSimulate()
    {
      return _sim;
    }

    private void Simulate()
    {
      // The flag is cleared before anything else so that a second run cannot start.
      _sim = false;
      this.Analysis = new SunnyTimeAnalysis(_parent.Document);

      TaskInfo analysis = new TaskInfo(Strings.LBL_PerformDaylightCalculations);
      Tasks.Add(analysis);
      this.Analysis.OnUpdateStatus += (e, s) =>
      {
        analysis.Status = s.Status;
        analysis.Progress = (float)s.Percent;
        // Progress is compared with exactly 100, so only a status update reporting full completion
        // raises the notification.
        if (analysis.Progress == 100)
        {
          //Raise the notification event to allow the UI to continue.
          OnPropertyChanged(string.Empty);
        }
      };

      _cancelToken = new CancellationTokenSource();

      //Daylight calcs (every 5 mins for the nominated day).
      this.Analysis.Analyse(_parent.Weather.WeatherAnalyser, false, _parent.Windows.Zones, 
        _parent.Weather.SelectedDate, new TimeSpan(0,5,0), _cancelToken);
      // ResultsViewModel reacts to any notification from here but builds results only when
      // Analysis.IsFinished.
      OnPropertyChanged(nameof(CanSimulate));
    }

    protected void OnPropertyChanged([CallerMemberName] string name = null)
    {
      PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
    }
  }
}
