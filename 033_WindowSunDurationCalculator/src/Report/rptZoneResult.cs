/*
 * Summarises one zone for a report row from a dictionary of time-stamped `ZoneResult`s. Name,
 * window count and glazing areas come from the first non-null result. Areas are split into four
 * 90° compass sectors centred on N, E, S and W, with rooflights totalled separately. Sunny hours
 * count the time steps in which the zone has any sunny window, multiplied by a step length taken
 * from the first two keys.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Reporting.WinForms;
using WindowSunDurationCalculator.Analysis;

namespace WindowSunDurationCalculator.Report
{
    public class rptZoneResult
    {
        #region Private Fields

        /// <summary>
        /// An included window inclined at 5 degrees or less is treated as a rooflight. It counts
        /// only towards `AreaHorizontal` and is kept out of every compass sector.
        /// </summary>
        private const int LessThanThisAngleIsARooflight = 5;

        private ZoneResult _zone;
        private Dictionary<DateTime, ZoneResult> _results;

        #endregion Private Fields

        #region Public Constructors

        public rptZoneResult(Dictionary<DateTime, ZoneResult> results, double HoursForPass = 1.5)
        {
            // This throws if the dictionary is empty or every value is null. The remaining entries
            // are used only by `CalcSunnyHours`.
            _zone = results.Values.Where(x => x != null).First();
            _results = results;
            TargetPassHours = HoursForPass;
        }

        #endregion Public Constructors

        #region Public Properties

        public string Name
        {
            get { return _zone.TasZone.Name; }
        }

        public int WindowCount
        {
            // Excluded windows are not counted, which matches the area totals.
            get { return _zone.Windows.Count(x => x.window.Included); }
        }

        public double AreaN
        {
            get { return CalcWindowArea(Cardinal.North); }
        }

        public double AreaE
        {
            get { return CalcWindowArea(Cardinal.East); }
        }

        public double AreaS
        {
            get { return CalcWindowArea(Cardinal.South); }
        }

        public double AreaW
        {
            get { return CalcWindowArea(Cardinal.West); }
        }

        public double AreaHorizontal
        {
            get { return CalcWindowArea(Cardinal.Other); }
        }

        public double SunnyHours
        {
            get { return CalcSunnyHours(); }
        }

        public double TargetPassHours { get; set; }

        public bool Pass
        {
            get { return (CalcSunnyHours() >= TargetPassHours); }
        }

        #endregion Public Properties

        #region Private Methods

        private double CalcWindowArea(Cardinal direction)
        {
            // `Other` returns early with the rooflight total, so the switch below never needs its
            // `Other` case.
            if (direction == Cardinal.Other)
            {
                //calc rooflights
                double res = 0;
                foreach(WindowResult wind in _zone.Windows)
                {
                    if(wind.window.Included && wind.window.Inclination <= LessThanThisAngleIsARooflight)
                    {
                        res += wind.window.Area; 
                    }
                }
                return res;
            }

            int bearing = 0;

            switch (direction)
            {
                case Cardinal.North:
                    bearing = 0;
                    break;

                case Cardinal.East:
                    bearing = 90;
                    break;

                case Cardinal.South:
                    bearing = 180;
                    break;

                case Cardinal.West:
                    bearing = 270;
                    break;

                case Cardinal.Other:
                    break;
            }
            //to keep modulo happy, add 720 to these directions
            bearing += 720;
            // Each sector runs from 45° below to 45° above the shifted bearing. For North that is
            // [675, 765) and for East it is [765, 855).
            int leftbearing = bearing - 45;
            int rightbearing = bearing + 45;
            double area = 0;
            foreach (WindowResult wind in _zone.Windows)
            {
                if (wind.window.Included && !(wind.window.Inclination <= LessThanThisAngleIsARooflight)) //rooflights aren't included in the orientation
                {
                    double ori = wind.window.Orientation;
                    // 360 is folded to 0 so that it is treated like due north.
                    if(ori == 360)
                    {
                        ori = 0;
                    }
                    // Bearings from 315 upward are made negative so they land in the north sector.
                    // For example, 350 becomes -10, and after the +720 shift it is 710, which lies
                    // inside [675, 765).
                    if (ori >= 315)
                    {
                        ori -= 360;
                    }
                    ori += 720;
                    // Because the lower bound is inclusive, boundary bearings go to the clockwise
                    // sector: 45 is East, 135 is South, 225 is West and 315 is North. Each
                    // included wall window with an orientation from 0 to 360 is therefore counted
                    // in exactly one sector.
                    if (ori >= leftbearing && ori < rightbearing)
                    {
                        area += wind.window.Area;
                    }
                }
            }
            return area;
        }

        private double CalcSunnyHours()
        {
            List<DateTime> dates = _results.Keys.ToList();
            // The step length is the difference between the first two keys in dictionary order, so
            // at least two entries are required. For example, keys 09:00 and 09:30 give 0.5 hours.
            TimeSpan timeStep = dates[1] - dates[0];
            int sunnyCount = 0;
            foreach (var zn in _results.Values)
            {
                // Null entries count as time steps without sun.
                if (zn != null && zn.HasSunnyWindow())
                {
                    sunnyCount++;
                }
            }
            // For example, 4 sunny steps at 0.5 hours give 2.0 hours, which passes the default
            // target of 1.5.
            return sunnyCount * timeStep.TotalHours;
        }

        #endregion Private Methods
    }
}
