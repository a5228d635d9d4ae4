using System.Windows;

namespace TasGenOpt
{
    /// <summary>
    /// Interaction logic for App.xaml
    /// </summary>
    public partial class App : Application
    {
        /// <summary>
        /// The window is built and shown by hand here because App.xaml sets a Startup handler
        /// rather than a StartupUri.
        /// </summary>
        private void Application_Startup(object sender, StartupEventArgs e)
        {
            MainWindow wnd = new MainWindow();
            wnd.Initialise(e.Args);//sets TAS working directory
            wnd.Show();
        }
    }
}
