/*
 * Wraps the time-step results of one window as a report row. The descriptive properties come from
 * the window of the first result in the list. Sunny hours are the number of sunny steps multiplied
 * by the step length, and `Pass` compares that figure with `TargetPassHours`, which defaults to
 * 1.5.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Reporting.WinForms;
using WindowSunDurationCalculator.Analysis;

namespace WindowSunDurationCalculator.Report
{
    internal class rptWindowResult
    {
        #region Private Fields

        private List<WindowResult> _winResults { get; set; }
        private Model.TasWindow _window { get; set; }
        private TimeSpan _timestep { get; set; }

        #endregion Private Fields

        #region Public Constructors

        /// <summary>
        /// `WindowResults` must be non-empty, because `First()` throws on an empty list. Only the
        /// first element's window supplies the descriptive properties.
        /// </summary>
        public rptWindowResult(List<WindowResult> WindowResults, TimeSpan TimeStep, double PassTarget = 1.5)
        {
            _winResults = WindowResults;
            //get the window
            _window = WindowResults.First().window;
            _timestep = TimeStep;
            TargetPassHours = PassTarget;
        }

        #endregion Public Constructors

        #region Public Properties

        public string Reference
        {
            get { return _window.Reference; }
        }

        public string TypeName
        {
            get { return _window.TypeName; }
        }

        public double Area
        {
            get { return _window.Area; }
        }

        public string ZoneName
        {
            get { return _window.ParentZoneName; }
        }

        public double Orientation
        {
            get { return _window.Orientation; }
        }

        public double Inclination
        {
            get { return _window.Inclination; }
        }

        public double Height
        {
            get { return _window.Height; }
        }

        public double Level
        {
            get { return _window.Level; }
        }

        public double SunnyHours
        {
            get { return CalculateSunnyHours(); }
        }

        public double TargetPassHours { get; set; }

        public bool Pass
        {
            // Sunny hours are recomputed on every read, and a value exactly equal to the target
            // counts as a pass.
            get { return (CalculateSunnyHours() >= TargetPassHours); }
        }

        #endregion Public Properties

        #region Private Methods

        private double CalculateSunnyHours()
        {
            // For example, 6 sunny steps at a 15-minute `TimeStep` give 6 × 0.25 = 1.5 hours.
            return _winResults.Count(x => x.Sunny) * _timestep.TotalHours;
        }

        #endregion Private Methods
    }
}
