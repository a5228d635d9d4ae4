using System;
using TAS3D;
using System.Collections.Generic;
using WindowSunDurationCalculator.Model;
using System.Threading;
using System.Threading.Tasks;
using EDSL.Controls;
using System.Windows;

namespace WindowSunDurationCalculator.Analysis
{
    /// <summary>
    /// Tool to extract zone and window data from the TAS model
    /// </summary>
    public class Tas3DModelInfoExtractor : IDisposable
    {

        /// <summary>
        /// Delegate fires when finished events
        /// </summary>
        public delegate void FinishedEventHandler();
        /// <summary>
        /// Fires when the review is finished
        /// </summary>
        public event FinishedEventHandler Finished;

        /// <summary>
        /// Delegate that fires when progress on the analysis has changed
        /// </summary>
        /// <param name="message">Reason for the progress change</param>
        public delegate void ProgressUpdateHandler(string message);
        /// <summary>
        /// Fires when the progress of review has changed
        /// </summary>
        public event ProgressUpdateHandler ProgressUpdate;

        /// <summary>
        /// The document that this object is operating within
        /// </summary>
        TAS3D.T3DDocument _doc { get; set; }
        /// <summary>
        /// Source for cancellation of the analysis
        /// </summary>
        public CancellationTokenSource TokenSource { get; private set; }
        /// <summary>
        /// Cancellation token
        /// </summary>
        public CancellationToken _token { get; private set; }
        /// <summary>
        /// Message intercepter for Tas events
        /// </summary>
        WinMessageInterceptor _interceptor { get; set; }
        /// <summary>
        /// List of error which were found during the extraction
        /// </summary>
        public List<ModelInfoAnalysisError> ErrorsAndWarnings { get; private set; }
        /// <summary>
        /// The list of zones of interest
        /// </summary>
        public List<TasZone> Zones { get; private set; }
        /// <summary>
        /// The task that is tasked with the extraction
        /// </summary>
        public Task Task { get; private set; }

        /// <summary>
        /// Initialise
        /// </summary>
        /// <param name="doc">Document that contains the Tas3D model which you are interested in extracting information from</param>
        public Tas3DModelInfoExtractor(T3DDocument doc)
        {
            // Extraction starts inside this constructor, so handlers attached afterwards can miss
            // early events. Finished is raised through Application.Current.Dispatcher and so needs
            // a running WPF application.
            _doc = doc;

            //Initialise cancellation source
            TokenSource = new CancellationTokenSource();

            //Initialise the cancellation token
            _token = TokenSource.Token;

            //Initialise the message interceptor
            _interceptor = new WinMessageInterceptor();

            //Initialise the list of analysis errors
            ErrorsAndWarnings = new List<ModelInfoAnalysisError>();

            //Initialise the list of zones
            Zones = new List<TasZone>();

            //Assign a listener to the message intercepter so that progress updates can be sent out
            _interceptor.T3DAnalysisModelEvent += _interceptor_T3DAnalysisModelEvent;

            //Begin the task
            Task = System.Threading.Tasks.Task.Run(() =>
            {
                //Extract the model information
                ExtractModelInfo();

                //Say goodbye to the console
                Console.WriteLine(Properties.Strings.STR_FinishedExtractingModelInfo);

                //Say goodby to any review window listening outside of this task
                Application.Current.Dispatcher.Invoke(() => { Finished?.Invoke(); });
            });
        }


        /// <summary>
        /// Unlike Finished, this event is not marshalled to the dispatcher.
        /// </summary>
        private void _interceptor_T3DAnalysisModelEvent(TasAnalysisModelStage stage)
        {
            ProgressUpdate?.Invoke(stage.DescriptionAttr());
        }


        /// <summary>
        /// Extract model information from the TAS document (including the results pane)
        /// </summary>
        private void ExtractModelInfo()
        {
            //Thread that performs the analysis
            var thread1 = new Thread(() =>
            {
                try
                {
                //Query Tas for data
                RefreshAnalysisModel();

                // Zones must be filled before windows are extracted, because each window is
                // attached to its zone by GUID.
                ExtractZoneInformation();

                //Get the window information at a point in the analysis
                ExtractWindowInformation();
                }
                catch (OperationCanceledException)
                {
                    // Cancellation is reported on the calling thread after the worker ends
                }
            });
            // The work runs on a dedicated thread so it can be aborted. The loop polls the token
            // continuously. Cancellation surfaces as an OperationCanceledException, so Finished is
            // not raised and Zones and ErrorsAndWarnings may be only partly filled.
            try
            {
                //Start the analysis
                thread1.Start();
                //Wait while thread is still going
                while (thread1.IsAlive)
                {
                    //If the user has requested cancellation
                    if (TokenSource.IsCancellationRequested)
                    {
                        //Stop the thread
                        thread1.Abort();

                        //Intentially throw the exception
                        _token.ThrowIfCancellationRequested();
                    }
                }
                //The worker may have stopped on its own token check
                _token.ThrowIfCancellationRequested();
            }
            catch (ThreadAbortException)
            {
                //Intentially throw the exception
                _token.ThrowIfCancellationRequested();
            }
            catch(ThreadInterruptedException)
            {
                //Intentially throw the exception
                _token.ThrowIfCancellationRequested();
            }
        }





        /// <summary>
        /// Extract window information from the TAS document (including the results pane)
        /// </summary>
        private void ExtractWindowInformation()
        {
            //Configure the document results
            _doc.DaylightAccuracy(DaylightAccuracyType.t3dNoBounce, 1);
            // The calculation time is day 150 of the year at 12:00. Only the window names from
            // this run are read, not the factors. SunnyTimeAnalysis sets the time but not the
            // accuracy, grid or sky, so it runs with the settings made here.
            _doc.DaylightCalculationTime(150, 12, 0);
            _doc.DaylightGrid(1, 1, (float)0.7, 0);
            _doc.DaylightSkyCloudiness(DaylightSkyCloudiness.t3dClear);
            _doc.DaylightSkyType(DaylightSkyType.t3dCIESky);
            _doc.DaylightSkyandSun(DaylightSunSky.t3dSunOnly);
            _doc.DoWindowPointCalculation(1, 0, 0, 1);

            // The COM calls above cannot be stopped part way except by aborting the thread, so
            // cancellation is checked only after them.
            _token.ThrowIfCancellationRequested();

            //Get all window results from model
            object actualSampleNames;
            object actualSampleResults;

            try
            {
                _doc.GetWindowFactors(out actualSampleNames, out actualSampleResults);
            }
            catch(System.Runtime.InteropServices.COMException ex)
            {
                // This is recorded as fatal, and all zones are left without windows.
                ErrorsAndWarnings.Add(new ModelInfoAnalysisError("COM exception when extracting window results:\n" + ex.ToString(), true));
                return;
            }

            string[] winrefs = null;
            winrefs = (string[])actualSampleNames;

            //Iterate window results
            foreach (string winRef in winrefs)
            {
                Zone ZoneObject = null;
                window WindowObject = null;
                double MaxLevel = 0, MinLevel = 0;
                object ResultPlanes = null;
                
                // Cancellation is checked once per window.
                _token.ThrowIfCancellationRequested();

                //Query window level information
                if (!_doc.GetWindowData(winRef, out ZoneObject, out WindowObject, out MaxLevel, out MinLevel, out ResultPlanes))
                {
                    // This is a non-fatal warning; the window is skipped and the remaining windows
                    // are still read.
                    ErrorsAndWarnings.Add(new ModelInfoAnalysisError(modStrings.FmtStr(Properties.Strings.FMT_FailedToExtractInfoWindow, winRef), false));
                    continue;
                }

                //Calculate inclination of window
                double inclination = CalculateInclination(ResultPlanes as double[,]);

                //Find object in _zones object
                Model.TasWindow win = new Model.TasWindow(winRef, WindowObject.name, MaxLevel, MinLevel, inclination, WindowObject.level, WindowObject.height, WindowObject.transparent, ZoneObject.name);
                // ZoneObject.GUID must parse as a Guid, and the zone must already be in Zones,
                // otherwise Find returns null and the call throws.
                Zones.Find(x=>x.GUID == new Guid(ZoneObject.GUID)).Windows.Add(win);
            }
        }

        /// <summary>
        /// Returns the angle in degrees between the normal of the plane through the first three
        /// points and the Z axis: 0 for a plane facing up, 90 for a vertical plane, 180 for one
        /// facing down. For example, the points (0,0,0), (1,0,0) and (0,0,1) give a normal of
        /// (0,-1,0), and acos(0) = 90. Reversing the point order flips the result to 180 minus the
        /// angle. Collinear points give a zero magnitude and the result is NaN. The array needs at
        /// least three rows and three columns.
        /// </summary>
        private static double CalculateInclination(double[,] coords)
        {
            double[] v1 = new double[3];
            double[] v2 = new double[3];
            for (int i = 0; i < 3; i++)
            {
                v1[i] = coords[1, i] - coords[0, i];
                v2[i] = coords[2, i] - coords[0, i];
            }
            double[] CP = new double[3];
            CP[0] = v1[1] * v2[2] - v1[2] * v2[1];
            CP[1] = v1[2] * v2[0] - v1[0] * v2[2];
            CP[2] = v1[0] * v2[1] - v1[1] * v2[0];

            double Magnitude = Math.Sqrt(CP[0] * CP[0] + CP[1] * CP[1] + CP[2] * CP[2]);
            double angle = Math.Acos(CP[2] / Magnitude);
            angle *= 180d / Math.PI;
            return angle;
        }

        /// <summary>
        /// Extract zone information from the TAS document
        /// </summary>
        private void ExtractZoneInformation()
        {

            // Zones are numbered from 1, and enumeration stops at the first null.
            int number = 1;
            Zone theZone = null;
            //Look through zones
            while ((theZone = _doc.Building.GetZone(number++)) != null)
            {
                _token.ThrowIfCancellationRequested();

                //Create object of type TAS Zone and store in results array
                Zones.Add(new TasZone(theZone));
            }
        }

        /// <summary>
        /// Force refresh analysis model in TAS
        /// </summary>
        private void RefreshAnalysisModel()
        {
            // A failure is recorded as fatal, but zone and window extraction still run afterwards.
            if (!_doc.DaylightInitCalculation(1, 1, 1, _interceptor.getHandle()))
            {
                ErrorsAndWarnings.Add(new ModelInfoAnalysisError(Properties.Strings.STR_FailedToGenerateAnalysisModel, true));
                return;
            }
        }

        /// <summary>
        /// Clean up
        /// </summary>
        public void Dispose()
        {
            if (Task != null)
            {
                // Cancels the extraction and then blocks until it ends. Any exception from the
                // task, including the cancellation, is discarded.
                TokenSource.Cancel();
                try
                {
                    Task.Wait();
                }
                catch (Exception)
                {

                }
            }
        }
    }
}
