/*
 * Hosts the wizard. The document constructor builds a WizardViewModel carrying the document and
 * the standalone flag, and shuts the application down when the view model asks to close. Closing
 * clears LocalServer.KeepAlive, which ends the wait loop in LaunchWiz.
 */
namespace WindowSunDurationCalculator
{
  using System.ComponentModel;
  using System.Windows;
  using System.Windows.Controls;
  using TAS3D;
  using WindowSunDurationCalculator.Com;
  using WindowSunDurationCalculator.ViewModel;
  using WindowSunDurationCalculator.Properties;

  public partial class MainWindow : Window
  {

    public MainWindow()
    {
      InitializeComponent();

      Title = Strings.LBL_WindowSunDurationCalculator;
      Closing += MainWindow_Closing;
      ContentRendered += (s, e) =>
      {
        if (!IsVisible)
          Show();
        if (this.WindowState == System.Windows.WindowState.Minimized)
          this.WindowState = System.Windows.WindowState.Normal;
        // According to some sources these steps gurantee that an app will be activated
        this.Activate();
        // Setting Topmost on and then straight off lifts the window above others without leaving
        // it pinned there.
        this.Topmost = true;  // important
        this.Topmost = false; // important
        this.Focus();         // important
      };
    }

    private void MainWindow_Closing(object sender, CancelEventArgs e)
    {
      LocalServer.KeepAlive = false;
    }

    public MainWindow(T3DDocument doc, bool standalone = false)
        : this()
    {
      // Makes sure Application.Current exists, since the close handler below calls Shutdown on it.
      if (Application.Current == null)
      {
        var app = new Application();
      }
      var vm = new WizardViewModel();
      this.DataContext = vm;
      vm.Document = doc;
      vm.IsLaunchedStandalone = standalone;

      vm.OnRequestClose += (o, s) =>
        {
          Application.Current.Shutdown();
        };
    }
  }
}
