/*
 * Drives one optimisation run from a tab and shows its progress live. The Simulate command clears
 * earlier output, writes the command, config and ini files into the file manager's directory,
 * starts an output monitor and then launches the runner. Results and messages arrive on other
 * threads and are marshalled to the UI thread, where each result becomes one column of points on
 * the chart and the lowest-cost result is kept. When the run finishes, that best result's values
 * fill the final results list and monitoring stops. LinkToTasFileManager must run first, because
 * every handler reads the directory and casts DataContext to SimulateViewModel.
 */
using Gigasoft.ProEssentials.Enums;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Threading;
using TasGenComm;
using TasGenComm.TasFiles;
using TasGenOpt.GenConfigFile;
using TasGenOpt.GenIniFile;
using TasGenOpt.GenOpt;
using TasGenOpt.TabControls.tcTasFiles;

namespace TasGenOpt.TabControls.tcSimulate
{
    /// <summary>
    /// Interaction logic for ctrlWPFSimulate.xaml
    /// </summary>
    public partial class ctrlWPFSimulate : System.Windows.Controls.UserControl, iTabCtrl, IDisposable
    {
        /// <summary>
        /// Source of the working directory; stays null until LinkToTasFileManager is called.
        /// </summary>
        private TasFileManager _fileManager = null;
        /// <summary>
        /// Runner for the current run; replaced on every run and kept so Cancel and Dispose can
        /// reach it.
        /// </summary>
        private GenOptRunner _simulator = null;
        private GenOptOutputMonitor _GenOutputWatcher = null;
        private TasGenCommSettings _settings = TasGenCommSettings.Default;
        /// <summary>
        /// Lowest-cost result seen in the current run; null until the first result arrives.
        /// </summary>
        private GenOptOutputRow _minimumCostResult = null;
        /// <summary>
        /// X value given to the next plotted result; it goes up by one per result and is reset to 0
        /// when old results are cleared.
        /// </summary>
        private int _graphPointCount = 1;
        /// <summary>
        /// True until the chart's subsets have been built from the first result of a run.
        /// </summary>
        private bool _invalidSubsets = true;
        public ctrlWPFSimulate()
        {
            InitializeComponent();
            initGraph();
        }
        #region ITabCtrl Implementation
        public string AssociatedTabName()
        {
            return "tpSimulate";
        }
        public void LinkToTasFileManager(TasFileManager m)
        {
            _fileManager = m;
            // Restores the saved view model for this directory, or creates a new one, so
            // selections made in an earlier session reappear.
            DataContext = SimulateViewModel.LoadOrCreate(_fileManager.DirectoryPath);
        }
        #endregion


        #region Event Handlers
        /// <summary>
        /// The order matters: old output is cleared before new results can arrive, the command file
        /// writes the template from the variable file before the ini step checks names, and the
        /// monitor is running before the runner starts so no early result is missed.
        /// </summary>
        private void Simulation_Triggered(object sender, RoutedEventArgs e)
        {
            if (!CheckSystemRequirements()) return;
            cleanOldResults();

            if (!generateCommandFile()) return;
            generateConfigFile();
            if (!generateIniFile()) return;
            initGenOptWatcher();
            doSimulation();
        }

        private bool CheckSystemRequirements()
        {
            if (!JavaChecker.getJavaInfo().HasJava)
                System.Windows.MessageBox.Show("Java is required for TasGenOpt, and appears to not be configured correctly. Please contact CYDAFEN support for help. ", "Java not found", MessageBoxButton.OK, MessageBoxImage.Error);
            return true;

        }

        private void initGenOptWatcher()
        {
            // A new monitor is created per run; simulationCleanup stops it when the run finishes.
            _GenOutputWatcher = new GenOpt.GenOptOutputMonitor(_fileManager.DirectoryPath);
            _GenOutputWatcher.NewResult += _GenOutputWatcher_NewResult;
            _GenOutputWatcher.NewErrorMessage += _GenOutputWatcher_NewErrorMessage;
            _GenOutputWatcher.StartMonitoring();
        }

        private void _GenOutputWatcher_NewErrorMessage(GenOpt.ErrorMessageEventArgs args)
        {
            // Invoke is synchronous, so the monitor's thread waits until the error has been added
            // on the UI thread.
            _formsHost.Dispatcher.Invoke(() => ProcessNewErrorMessage(args));
        }

        private void ProcessNewErrorMessage(ErrorMessageEventArgs args)
        {
            var dataContext = (SimulateViewModel)DataContext;

            dataContext.AddSimulationError(new TreeViewErrorItem(args));
        }
        private void cleanOldResults()
        {
            initGraph();
            var dataContext = ((SimulateViewModel)DataContext);
            dataContext.ClearAll();
            // The first result after a clear is plotted at x = 0, and the next ones at 1, 2 and so
            // on.
            _graphPointCount = 0;
            _minimumCostResult = null;
            // Forces the next result to rebuild the chart's subsets, since a new run may have a
            // different set of variables.
            _invalidSubsets = true;
            clearOutputTextWindows();
        }

        /// <summary>
        /// Empties the chart's data and resets it to one subset and 100 points, then applies the
        /// fixed styling; the constructor calls it, and so does every clear.
        /// </summary>
        void initGraph()
        {
            _graph.PeData.X.Clear();
            _graph.PeData.Y.Clear();
            _graph.PeData.Subsets = 1;
            _graph.PeData.Points = 100;


            _graph.PeColor.BitmapGradientMode = false;
            _graph.PeColor.QuickStyle = QuickStyle.LightShadow;
            _graph.PeColor.GraphBackground = System.Drawing.Color.White;
            _graph.PeColor.AxisBackColor = System.Drawing.Color.White;

            _graph.PeString.MainTitle = "Result Overview";
            _graph.PeString.SubTitle = "";
            _graph.PeUserInterface.Dialog.RandomPointsToExport = true;

            _graph.PeUserInterface.Allow.FocalRect = false;
            _graph.PePlot.Allow.Bar = false;
            _graph.PeUserInterface.Allow.Popup = false;
            _graph.PeConfigure.PrepareImages = true;
            _graph.PeConfigure.CacheBmp = true;
            _graph.PeFont.Fixed = true;
            _graph.PePlot.Option.GradientBars = 8;
            _graph.PeConfigure.TextShadows = TextShadows.BoldText;
            _graph.PeFont.MainTitle.Bold = true;
            _graph.PeFont.SubTitle.Bold = true;
            _graph.PeFont.Label.Bold = true;
            _graph.PePlot.Option.LineShadows = true;
            _graph.PeConfigure.RenderEngine = RenderEngine.GdiPlus;
            _graph.PeSpecial.DpiX = 600; // How many dots per inch to MS AVi files
            _graph.PeSpecial.DpiY = 600;
            _graph.PeConfigure.AntiAliasText = true;
            _graph.PeConfigure.AntiAliasGraphics = true;
            _graph.PeGrid.Configure.XAxisWholeNumbers = true;
            _graph.PeString.XAxisLabel = "Simulation #";
            _graph.PeColor.Desk = System.Drawing.Color.White;
            _graph.PePlot.Option.BarGlassEffect = true;
            _graph.PeFunction.ReinitializeResetImage();
            _graph.Invalidate();
            _graph.Update();
        }

        /// <summary>
        /// Inits the subset
        /// </summary>
        void updateSubsets(IEnumerable<string> vars)
        {
            // One subset per key, in the order the keys are enumerated; ProcessNewResult fills the
            // y values in that same order, so subset i always holds key i.
            _graph.PeData.Subsets = vars.Count();

            int lineCount = 0;
            int pointCount = 0;

            for (int i = 0; i < vars.Count(); i++)
            {

                _graph.PeString.SubsetLabels[i] = vars.ElementAt(i);
                _graph.PeGrid.MultiAxesSubsets[i] = 1;
                // Selecting WorkingAxis makes the YAxisLabel set below apply to axis i, so each
                // variable gets its own labelled y axis.
                _graph.PeGrid.WorkingAxis = i;
                _graph.PeString.YAxisLabel = vars.ElementAt(i);
                // Line styles repeat every 4 subsets and point styles every 11; for example subset
                // 5 gets line type 1 (5 % 4) and point type 5.
                _graph.PePlot.SubsetLineTypes[i] = (LineType)(lineCount++ % 4);
                _graph.PePlot.SubsetPointTypes[i] = (PointType)(pointCount++ % 11);
                _graph.PePlot.Option.BarGlassEffect = true;
                _graph.PePlot.Method = SGraphPlottingMethod.PointsPlusLine;

                _graph.PeData.SubsetsToShow[i] = 1;                   // Show each subset
                
            }
            // Overlaps all the per-subset axes into the first group, so they share one plot area
            // and do not stack.
            _graph.PeGrid.OverlapMultiAxes[0] = vars.Count();
            _graph.PeFunction.ReinitializeResetImage();
        }
        private void _GenOutputWatcher_NewResult(GenOptOutputRow Result)
        {
            // Note that the simulator threads event happens on a separate thread.
            // So need to run actions on the UI thread.
            _formsHost.Dispatcher.Invoke(() => ProcessNewResult(Result));
        }

        private void ProcessNewResult(GenOptOutputRow Result)
        {
            SimulateViewModel dataContext = (SimulateViewModel)DataContext;
            // The visibility list is built only once, from the first result's keys, and each
            // entry's change event redraws the chart.
            if (dataContext.VariableGraphicalVisible == null)
            {
                dataContext.VariableGraphicalVisible = new System.Collections.ObjectModel.ObservableCollection<VariableDisplayOptions>();

                foreach (var futureVar in Result.CombinedResultsAndVariables.Keys)
                {
                    var temp = new VariableDisplayOptions(futureVar, true);
                    dataContext.VariableGraphicalVisible.Add(temp);
                    temp.VisibilityChanged += Item_VisibilityChanged;
                }
            }
            // Keeps the result with the smallest Result value; when two are equal, the earlier one
            // stays.
            if (_minimumCostResult == null || Result.Result < _minimumCostResult.Result)
                _minimumCostResult = Result;

            // The subsets are built only from the first result; later results are assumed to have
            // the same keys in the same order.
            if (_invalidSubsets)
            {
                updateSubsets(Result.CombinedResultsAndVariables.Keys);
                _invalidSubsets = false;
            }

            float[] y = new float[Result.CombinedResultsAndVariables.Count];
            float[] x = new float[Result.CombinedResultsAndVariables.Count];

            for (int i = 0; i < Result.CombinedResultsAndVariables.Count; i++)
            {
                // The cast through dynamic converts the boxed value at run time, so a boxed double
                // or int becomes a float; a value that is not numeric throws here.
                y[i] = (float)(dynamic)Result.CombinedResultsAndVariables.Values.ToList()[i];

                // Every value of one result shares the same x, so a result draws a vertical column
                // of points, one per subset.
                x[i] = _graphPointCount;
            }
            // Example: the first result after a clear gets x = 0, then the count becomes 1 for the
            // next one.
            ++_graphPointCount;
            // Passes the x and then the y arrays to the chart through its native handle, with one
            // point per subset; the chart is then reinitialised and redrawn.
            Gigasoft.ProEssentials.Api.PEvsetW(_graph.PeSpecial.HObject, 3658, x, 1);
            Gigasoft.ProEssentials.Api.PEvsetW(_graph.PeSpecial.HObject, 3276, y, 1);
            _graph.PeFunction.ReinitializeResetImage();
            _graph.PeFunction.ResetImage(0, 0);
            _graph.Invalidate();
            _graph.Update();
        }

        private void Item_VisibilityChanged()
        {
            var dataContext = (SimulateViewModel)DataContext;
            // Index i of the visibility list matches subset i, because both were built from the
            // same key order.
            for (int i = 0; i < dataContext.VariableGraphicalVisible.Count; i++)
            {
                _graph.PeData.SubsetsToShow[i] = dataContext.VariableGraphicalVisible[i].IsVisible ? 1 : 0;
            }
            _graph.Invalidate();
            _graph.Update();
        }

        private void MakeAllSubsetsVisible()
        {
            var dataContext = (SimulateViewModel)DataContext;
            if (dataContext.VariableGraphicalVisible == null)
                return;

            for (int i = 0; i < _graph.PeData.Subsets; i++)
                _graph.PeData.SubsetsToShow[i] = 1;
        }
        private bool generateCommandFile()
        {
            var file = new CommandFileWriter();
            var dataContext = (SimulateViewModel)DataContext;
            file.AlgorithmSettings = dataContext.SelectedAlgorithm;

            file.OptimisationSettings.MaxIterations = 2000;
            file.OptimisationSettings.MaxEqualResults = 100;
            file.OptimisationSettings.WriteStepNumber = false;
            file.OptimisationSettings.UnitsOfExecution = 0; // 0 means the only unit is the ini file specified!

            var settings = TasGenCommSettings.Default;
            // Both paths come from the default settings and the linked directory; the variable
            // file is read here and turned into the template file.
            string variablePath = Path.Combine(WorkingDirectory, settings.VariableFileName);
            string templatePath = Path.Combine(WorkingDirectory, settings.TemplateFileName);

            var variables = TasVariableIO.ReadVariables(variablePath);
            // A null list stops the run before any file is written; the caller then skips the
            // config, the ini and the simulation.
            if (variables == null)
            {
                MessageBox.Show("There are no input variables defined.", "TasGenOpt", MessageBoxButton.OK, MessageBoxImage.Warning);
                return false;
            }
            TasVariableIO.WriteAsTemplateFile(templatePath, variables);
            foreach (var variable in variables)
                file.AddVariable(variable);

            var commandPath = Path.Combine(WorkingDirectory, settings.CommandFileName);
            file.WriteToFile(commandPath);
            return true;
        }

        void generateConfigFile()
        {
            ConfigFile.WriteFile(Path.Combine(WorkingDirectory, _settings.ConfigFileName), WorkingDirectory);
        }

        /// <summary>
        /// Reads the outputs and inputs again from disk and writes the ini file only when no name
        /// appears in both lists.
        /// </summary>
        private bool generateIniFile()
        {
            var settings = TasGenCommSettings.Default;
            string iniFile = Path.Combine(WorkingDirectory, settings.IniFileName);
            var outputs = TasVariableIO.ReadTasOutputs(Path.Combine(WorkingDirectory, settings.TasOutputsFileName));
            var inputs = TasVariableIO.ReadVariables(Path.Combine(WorkingDirectory, settings.VariableFileName));
            if (areThereVariableConflicts(inputs, outputs))
                return false;
            IniWriter.WriteContent(iniFile, outputs);
            return true;
        }

        private bool areThereVariableConflicts(List<TasVariable> inputs, List<string> outputs)
        {
            // Stops at the first clash, so only one conflicting name is shown per attempt.
            foreach (var variable in inputs)
            {
                if (outputs.Contains(variable.VariableName))
                {
                    MessageBox.Show("Input variables and output variables must have unique names. [" + variable.VariableName + "]",
                        "Input Error", MessageBoxButton.OK, MessageBoxImage.Warning);
                    return true;
                }
            }
            return false;
        }

        private void doSimulation()
        {
            _simulator = new GenOpt.GenOptRunner();
            ((SimulateViewModel)DataContext).SubscribeToSimulationEvents(_simulator);
            _simulator.OutputDataRecieved += _simulator_OutputDataRecieved;
            _simulator.ErrorDataRecieved += _simulator_ErrorDataRecieved;
            _simulator.SimulationFinished += _simulator_SimulationFinished;
            // The runner gets the ini path inside the working directory, and that same directory
            // as its working folder.
            _simulator.RunGenOpt(Path.Combine(_fileManager.DirectoryPath, _settings.IniFileName), _fileManager.DirectoryPath);
        }

        private void _simulator_SimulationFinished()
        {
            // The finish event can come from the runner's thread or the UI thread; both paths run
            // the same two steps on the UI thread.
            if (!base.Dispatcher.CheckAccess())
                base.Dispatcher.Invoke(() =>
                {
                    addResultsToResultsWindowWithoutDispatch();
                    simulationCleanup();
                }, DispatcherPriority.Normal);
            else
            {
                addResultsToResultsWindowWithoutDispatch();
                simulationCleanup();
            }
        }

        private void addResultsToResultsWindowWithoutDispatch()
        {
            // Null means no result ever arrived, so the final list is left untouched.
            if (_minimumCostResult == null)
                return;// Some failure, invalid ini/command/config
            var dataContext = (SimulateViewModel)DataContext;
            dataContext.FinalVariableResults = new System.Collections.ObjectModel.ObservableCollection<OptimisedVariableResult>();
            // Fills the final list with each name and value from the best result, in that result's
            // key order.
            foreach (var result in _minimumCostResult.CombinedResultsAndVariables)
            {
                dataContext.FinalVariableResults.Add(new OptimisedVariableResult(result.Key, result.Value));
            }
        }

        private void simulationCleanup()
        {
            _GenOutputWatcher.StopMonitoring();
        }

        private void _simulator_ErrorDataRecieved(string message)
        {
            // Invoke blocks the runner's output thread until the line is added; scrolling to the
            // last item keeps the newest line in view.
            _ListBox.Dispatcher.Invoke(() =>
            {
                _ListBox.Items.Add(message);
                _ListBox.ScrollIntoView(_ListBox.Items[_ListBox.Items.Count - 1]);
            });
        }

        private void _simulator_OutputDataRecieved(string message)
        {
            // Standard output goes to the same list box as error output, in arrival order.
            _ListBox.Dispatcher.Invoke(() =>
            {
                _ListBox.Items.Add(message);
                _ListBox.ScrollIntoView(_ListBox.Items[_ListBox.Items.Count - 1]);
            });
        }
        #endregion
        #region Private Helpers
        string WorkingDirectory
        {
            get
            {
                return _fileManager.DirectoryPath;
            }
        }

        private void clearOutputTextWindows()
        {
            // Clearing goes through the list box's dispatcher, the same way the output handlers
            // add lines.
            _ListBox.Dispatcher.Invoke(() =>
            {
                _ListBox.Items.Clear();
            });
        }
        #endregion

        public void Dispose()
        {
            try
            {
                // Nothing to release when no run has been started.
                if (_simulator == null)
                    return;
                _simulator.Dispose();
            }
            catch (Exception e)
            {

            }
        }

        private void DockPanel_LostFocus(object sender, RoutedEventArgs e)
        {
            // The view model is saved to the directory so it can be reloaded by
            // LinkToTasFileManager when the user comes back to this tab.
            var settings = TasGenCommSettings.Default;
            // Used if the user navigates back to the file and returns to simulate.
            string targetFile = System.IO.Path.Combine(_fileManager.DirectoryPath, settings.SimualteViewModelFileName);

            // Save failures are caught and ignored, so losing focus never raises an exception.
            try
            {
                ((SimulateViewModel)DataContext).Save(targetFile);
            }
            catch (Exception ex)
            {
            }
        }

        private void Simulation_Cancelled(object sender, ExecutedRoutedEventArgs e)
        {
            // Does nothing when no run has been started in this control.
            _simulator?.AbortSimulation();
        }
    }

    /// <summary>
    /// One name and value pair from the lowest-cost result, used as an entry in the view model's
    /// final results list.
    /// </summary>
    public class OptimisedVariableResult
    {
        public string Name { get; set; }
        public object Value { get; set; }

        public OptimisedVariableResult(string NAME, object VALUE)
        {
            this.Name = NAME;
            this.Value = VALUE;
        }
    }
}
