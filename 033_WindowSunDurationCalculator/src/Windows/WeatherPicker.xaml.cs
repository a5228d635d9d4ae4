/*
 * Window for choosing a weather year. It localises its labels, closes when its
 * WeatherPickerViewModel asks, cancels the view model's running tasks on close and passes tree
 * selections to the view model.
 */
namespace WindowSunDurationCalculator.Windows
{
  using System.Windows;
  using System.Windows.Controls;
  using WindowSunDurationCalculator.Model;
  using WindowSunDurationCalculator.ViewModel;
  using WindowSunDurationCalculator.Properties;

  /// <summary>
  /// Interaction logic for WeatherPicker.xaml
  /// </summary>
  public partial class WeatherPicker : Window
  {
    public WeatherPicker()
    {
      InitializeComponent();
      // Setting the UI culture before reading Strings makes the labels below use the chosen
      // language.
      modStrings.SetLanguage();
      btnContinue.Content = Strings.LBL_Continue;
      lblLoadingData.Content = Strings.LBL_LoadingData;
      DataContextChanged += WeatherPicker_DataContextChanged;
      Closing += (o, s) =>
      {
        (this.DataContext as WeatherPickerViewModel)?.CancelAnyRunningTasks();
      };
    }

    private void WeatherPicker_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
    {
      if (DataContext == null)
        return;
      (DataContext as WeatherPickerViewModel).OnRequestClose += (o, s) =>
        {
          Close();
        };
    }

    private void OnItemChangedEvent(object sender, RoutedPropertyChangedEventArgs<object> e)
    {
      WeatherPickerViewModel vm = DataContext as WeatherPickerViewModel;
      if (vm != null)
      {
        TreeView tv = sender as TreeView;
        // Only an exact rWeatherYear selection is passed on; any other node sets
        // SelectedWeatherYear to null.
        rWeatherYear item = tv.SelectedItem?.GetType() == typeof(rWeatherYear) ? 
          (rWeatherYear) tv.SelectedItem : null;
        vm.SelectedWeatherYear = item;
      }
    }
  }
}
