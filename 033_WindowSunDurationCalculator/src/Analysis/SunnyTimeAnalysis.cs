using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using TAS3D;
using System.Threading;
using EDSL.Controls;
using WindowSunDurationCalculator.Properties;
using WindowSunDurationCalculator.Model;
using System.Collections.Concurrent;
using System.Runtime.InteropServices;

namespace WindowSunDurationCalculator.Analysis
{
    /// <summary>
    /// Tool to peform the Tas3D analyses and collect the results
    /// </summary>
    public class SunnyTimeAnalysis
    {
        /// <summary>
        /// Delegate event that fires after the OnUpdateStatus method is invoked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public delegate void StatusUpdateHandler (object sender, ProgressEventArgs e);
        /// <summary>
        /// Fired after the OnUpdateStatus is called
        /// </summary>
        public event StatusUpdateHandler OnUpdateStatus;

        /// <summary>
        /// The Tas3D document that the analysis will occur under
        /// </summary>
        TAS3D.T3DDocument _doc { get; set; }

        /// <summary>
        /// Tas windows message intercepter
        /// </summary>
        WinMessageInterceptor _msg { get; set; }

        /// <summary>
        /// Token for cancelling the analysis
        /// </summary>
        public CancellationToken _cancel { get; private set; }

        /// <summary>
        /// Stores results of analysis
        /// </summary>
        public Dictionary<DateTime, List<ZoneResult>> Results { get; private set; }

        /// <summary>
        /// True when results are complete
        /// </summary>
        public bool IsFinished { get; private set; }

        /// <summary>
        /// True if error has occurred
        /// </summary>
        public bool IsErrored { get; private set; }

        /// <summary>
        /// Latest error that has occurred
        /// </summary>
        public string LastError { get; private set; }

        /// <summary>
        /// The task that performs the analysis
        /// </summary>
        public Task SimulationTask { get; private set; }

        /// <summary>
        /// Initialise
        /// </summary>
        /// <param name="doc">The Tas3D document that the analysis will occur under</param>
        public SunnyTimeAnalysis(TAS3D.T3DDocument doc)
        {
            //Store document reference
            _doc = doc;
            //Instaniate message intercepter object
            _msg = new WinMessageInterceptor();
            //Empty set of results for now
            Results = new Dictionary<DateTime, List<ZoneResult>>();
        }

        /// <summary>
        /// Performs analysis of model as defined in the arguments
        /// </summary>
        /// <param name="weather">The weather analysis object that has finished calculations</param>
        /// <param name="RefreshAnalysisModel">Whether the Tas3D analysis model should be refreshed</param>
        /// <param name="Zones">The zones for the analyses</param>
        /// <param name="day">The day to be analysed</param>
        /// <param name="TimeStep">The time step as a time span (e.g. 15 minutes, 5 minutes, etc)</param>
        /// <param name="cancelSource">Token source which will allow stopping of the analysis</param>
        /// <returns></returns>
        public Task Analyse(WeatherAnalysis weather, bool RefreshAnalysisModel, IEnumerable<TasZone> Zones, DateTime day, TimeSpan TimeStep, CancellationTokenSource cancelSource)
        {
            // Stored before the task starts so DoAnalysis and ExtractResults can check it between
            // steps.
            _cancel = cancelSource.Token;
            // The analysis runs on a thread-pool thread, and OnUpdateStatus handlers are invoked
            // on that thread.
            SimulationTask = Task.Run(() =>
            {
                try
                {
                    // Every exception is caught below, including the OperationCanceledException
                    // raised on cancellation, so the returned task never faults and callers must
                    // read IsErrored and LastError.
                    DoAnalysis(weather, RefreshAnalysisModel, Zones, day, TimeStep);
                }
                catch (Exception ex)
                {
                    // A cancelled run also ends here and is reported as an error carrying the
                    // cancellation message.
                    LastError = ex.Message;
                    IsErrored = true;
                    IsFinished = true;
                    OnUpdateStatus?.Invoke(this, new ProgressEventArgs("Error! " + LastError + ".", -1));
                }
            });
            return SimulationTask;
        }

        /// <summary>
        /// Performs analysis of model as defined in the arguments
        /// </summary>
        /// <param name="weather">The weather analysis object that has finished calculations</param>
        /// <param name="RefreshAnalysisModel">Whether the Tas3D analysis model should be refreshed</param>
        /// <param name="Zones">The zones for the analyses</param>
        /// <param name="day">The day to be analysed</param>
        /// <param name="TimeStep">The time step as a time span (e.g. 15 minutes, 5 minutes, etc)</param>
        private void DoAnalysis(WeatherAnalysis weather, bool RefreshAnalysisModel, IEnumerable<TasZone> Zones, DateTime day, TimeSpan TimeStep)
        {
            //If a refresh was requested
            if (RefreshAnalysisModel)
            {
                //Update analysis model
                _doc.DaylightInitCalculation(1, 1, 0, (int)_msg.Handle);
            }

            //Exclude unwanted zones on each run
            foreach (TasZone z in Zones)
            {
                //If no top level windows included
                if (z.Windows.Count(x => x.Included) == 0)
                {
                    //Quickly intercept cancellation?
                    var token = _cancel;
                    // Cancellation is checked once per zone that is excluded.
                    token.ThrowIfCancellationRequested();
                    //exclude the whole zone
                    _doc.DaylightIncludeZone(z.NativeObject, 0);
                }
            }

            //Initial date
            double minutes = TimeStep.TotalMinutes;
            // For example, a 15 minute step gives 1440 / 15 = 96 steps.
            double stepsperDay = 24 * 60 / minutes;

            // The year is fixed to 2005, which is not a leap year, so DayOfYear matches the
            // 8760-hour weather arrays; 29 February cannot be built in this year and throws
            // ArgumentOutOfRangeException.
            var starttime = new DateTime(2005, day.Month, day.Day, 0, 0, 0);

            var PerformCalculationTime = new List<DateTime>();
            // All sunny times are gathered first so the progress percentage below has a known
            // total. If none are sunny, no calculation runs and Results stays empty.
            for (int i = 0; i < stepsperDay; i++)
            {
                DateTime currentTime = starttime.AddMinutes(i * minutes);
                if (weather.IsSunny(currentTime))
                {
                    PerformCalculationTime.Add(currentTime);
                }
            }

            //List of date/time steps to calculate results for
            int ii = 0;
            foreach (DateTime time in PerformCalculationTime)
            {
                var token = _cancel;
                token.ThrowIfCancellationRequested();
                // For example, the third of 12 steps (ii = 2) reports 2 / 12 * 100 = 16.7%; 100 is
                // sent only by the Finished event.
                OnUpdateStatus?.Invoke(this, new ProgressEventArgs("Calculating " + time.ToShortTimeString(), ((float)(ii++) / (float)PerformCalculationTime.Count()) * 100));

                //Update daylight calculation time
                _doc.DaylightCalculationTime(time.DayOfYear, time.Hour, time.Minute);

                //DO THE CALCULATION
                if (_doc.DoWindowPointCalculation(0, 0, 0, 1) != 0)
                {
                    // A non-zero return ends the whole run through the catch in Analyse, and
                    // results for earlier steps are kept.
                    throw new Exception(Strings.LBL_FailedToPerformDaylightCalc);
                }

                //Extract results
                ExtractResults(time, Zones);
            }

            // Set before the final event so that handlers already see IsFinished as true.
            IsFinished = true;
            OnUpdateStatus?.Invoke(this, new ProgressEventArgs(Strings.LBL_Finished, 100));
        }

        /// <summary>
        /// Collect the window factors for the given time and mark the sunny windows
        /// </summary>
        /// <param name="time">Time of the calculation</param>
        /// <param name="zones">Zones of the analysis</param>
        private void ExtractResults(DateTime time, IEnumerable<TasZone> zones)
        {
            //Get calculation results for each data point at given time
            object names, factors;
            string[] winrefs = null;
            double[] winfactors = null;
            try
            {
                // A COMException makes this time step add no entry to Results at all.
                _doc.GetWindowFactors(out names, out factors);
            }
            catch (COMException)
            {
                return;
            }
            winrefs = (string[])names;
            winfactors = (double[])factors;

            //If this time hasn't been entered into results
            if (!Results.ContainsKey(time))
            {
                // One ZoneResult is created for every zone passed in, including zones excluded
                // from the daylight calculation. The ContainsKey check keeps a repeated time from
                // adding a second list.
                Results.Add(time, new List<ZoneResult>());

                foreach (TasZone z in zones)
                {
                    var token = _cancel;
                    token.ThrowIfCancellationRequested();
                    Results[time].Add(new ZoneResult(z));
                }
            }

            // winrefs and winfactors are read as parallel arrays of equal length.
            for (int i = 0; i < winrefs.Length; i++)
            {
                var token = _cancel;
                token.ThrowIfCancellationRequested();
                string winRef = winrefs[i];
                double winFactor = winfactors[i];
                // If no zone holds a window with this name, the lookup throws, which ends the run.
                WindowResult windowResultObject = FindWindowResultObject(time, winRef);
                //>>>>>>>>>>>>>
                //Minimum factor level
                //>>>>>>>>>>>>>

                if (winFactor > 0)
                {
                    // Any positive factor counts as sunny. Sunny starts false and is never set
                    // back to false.
                    windowResultObject.Sunny = true;
                }
            }
        }

        /// <summary>
        /// Matching is by window Name; when two zones hold windows with the same name, the first
        /// zone in the list wins.
        /// </summary>
        private WindowResult FindWindowResultObject(DateTime time, string winRef)
        {
            return Results[time].Find(x => x.Windows.Where(y => y.window.Name == winRef).Count() > 0).Windows.Find(x => x.window.Name == winRef);
        }
    }
}
