/*
 * Hosts the scripting and simulation controls and starts the session. The constructor binds the
 * window to the Workspace singleton and hooks closing and key handling; Initialise must run before
 * Show, as App does, to pick the working directory, create one TasFileManager shared by _Scripting
 * and _Simulate, and load scripting content. Closing raises ApplicationClosing for subscribers,
 * and OnClosed disposes _Simulate and shuts the application down.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Shapes;
using System.IO;
using TasGenComm.TasFiles;
using TasGenComm;
using TasGenExecute;
using System.ComponentModel;
using System.Windows.Forms;
using TasGenOpt.TabControls.tcScripting;
using TasGenOpt.TabControls.tcSimulate;

namespace TasGenOpt
{
    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow : Window
    {
        /// <summary>
        /// Created once in Initialise for the chosen working directory; null until then.
        /// </summary>
        TasFileManager _fileManager;

        public event ApplicationClosingEventHandler ApplicationClosing;
        public delegate void ApplicationClosingEventHandler();

        public MainWindow()
        {
            InitializeComponent();
            this.Closing += MainWindow_Closing;

            this.DataContext = Workspace.Instance;
            this.KeyDown += MainWindow_KeyDown;
        }

        private void MainWindow_KeyDown(object sender, System.Windows.Input.KeyEventArgs e)
        {
            if (e.Key == Key.F1)
            {
                // F1 opens TasGenOpt.chm from the entry assembly's folder; nothing happens when
                // that file is missing.
                string path = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location), "TasGenOpt.chm");
                if (File.Exists(path))
                { 
                    System.Diagnostics.Process.Start(path);
                }             
            }

            // Only the left Shift and left Ctrl keys count for this Ctrl+Shift+R reset.
            if (e.Key ==  Key.R && Keyboard.IsKeyDown(Key.LeftShift) && Keyboard.IsKeyDown(Key.LeftCtrl))
            {
                var res = System.Windows.MessageBox.Show("Would you like to hard reset the layout?", "Reset Layout", MessageBoxButton.YesNo, MessageBoxImage.Question);
                if (res == MessageBoxResult.Yes)
                {
                    try
                    {
                        // Deletes the saved scripting layout file, then shuts down as the message
                        // says; if the delete throws, the error is shown and the app keeps
                        // running.
                        File.Delete(ctrlScripting.ScriptingLayoutFilePath);
                        System.Windows.MessageBox.Show("Layout reset. TasGenOpt needs to be re-loaded and will now close.", "Layout Reset", MessageBoxButton.OK, MessageBoxImage.Information);
                        System.Windows.Application.Current.Shutdown();
                    }
                    catch (Exception ex)
                    {
                        System.Windows.MessageBox.Show("Couldn't reset layout: " + ex.Message, "Reset Layout Failed", MessageBoxButton.OK, MessageBoxImage.Error);
                    }
                }
            }
        }

        private void MainWindow_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (ApplicationClosing != null)
                ApplicationClosing();
        }

        public void Initialise(string[] args)
        {
            string wd = null;
            //is a working directory specified by the command line?
            if (args.Length == 1)
            {
                // Exactly one argument is taken as the directory; none, or more than one, falls
                // back to the folder dialog.
                wd = args[0];
            }
            else
            {
                //prompt user for Tas working directory.
                wd = PromptGetDirectoryPath();
            }

            //exit program, user closed program before selecting Tas working directory
            if (string.IsNullOrEmpty(wd))
                System.Environment.Exit(0);
            //exit program, invalid directory path
            if(!Directory.Exists(wd))
            {
                // A path that doesn't exist is reported and the process then ends at once through
                // Environment.Exit.
                System.Windows.MessageBox.Show("Working directory does not exist.", "TasGenOpt", MessageBoxButton.OK, MessageBoxImage.Error);
                System.Environment.Exit(0);
            }

            _fileManager = new TasFileManager(wd);

            // Both tabs are linked to the same manager instance before the scripting tab loads.
            _Scripting.LinkToTasFileManager(_fileManager);
            _Simulate.LinkToTasFileManager(_fileManager);

            _Scripting.InitLoad(wd, this);
        }

        private string PromptGetDirectoryPath()
        {
            using (FolderBrowserDialog fbd = new FolderBrowserDialog())
            {
                fbd.ShowDialog();
                // The dialog result is ignored; cancelling a fresh dialog leaves SelectedPath
                // empty, which Initialise treats as a request to exit.
                return fbd.SelectedPath;
            }
        }

        protected override void OnClosed(EventArgs e)
        {
            base.OnClosed(e);

            //this will also shutdown the tasgen server process that was started
            try
            {
                // Any exception from disposing is swallowed so the shutdown below still runs.
                _Simulate.Dispose();
            }
            catch { }

            System.Windows.Application.Current.Shutdown();
        }
    }
}
