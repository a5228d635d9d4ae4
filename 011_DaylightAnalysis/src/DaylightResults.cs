/*
 * Holds one zone's daylight result grids, one slot per calculation kind, each paired with the
 * settings that produced it, plus a date-keyed set of permanent overshadowing grids. setLuxResults
 * routes an incoming grid to every kind the settings list under the parent zone's GUID.
 * mergeLuxResults fills only the slots still empty from another results object. The overshadowing
 * grids are combined into a per-point count of lit timestamps, and from that into the share of
 * points lit for at least two hours.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TAS3D;

namespace DaylightAnalysis
{
    public class DaylightResults
    {
        /// <summary>
        /// Each of the three grid slots is paired with the settings field after it; setLuxResults
        /// and mergeLuxResults write both, while the public setters write only the grid.
        /// </summary>
        private LuxGrid DaylightFactorGridField=null;
        private DaylightCalculationSettings DaylightFactorCalcSettingsField;

        private LuxGrid EquivalentFirstZoneField=null;
        private DaylightCalculationSettings EquivalentFirstZoneCalcSettingsField;

        private LuxGrid DaylightDistributionGridField=null;
        private DaylightCalculationSettings DaylightDistributionCalcSettingsField;

        /// <summary>
        /// Keyed by CalculationDate; stays null until the first overshadowing grid arrives, which
        /// is what hasPOResults tests.
        /// </summary>
        private Dictionary<DateTime, LuxGrid> permanentOvershadowingGridsField=null;

        private Zone parentZoneField;

        public DaylightResults(Zone parent)
        {
            parentZoneField = parent;
        }

        public LuxGrid EquivalentFirstZone { get
            {
                return this.EquivalentFirstZoneField;
            }
            set { this.EquivalentFirstZoneField = value; }
        }
        public LuxGrid DaylightFactorGrid { get { return this.DaylightFactorGridField; }
            set { this.DaylightFactorGridField = value; } }

        public LuxGrid DaylightDistributionGrid { get { return this.DaylightDistributionGridField; } }

        public DaylightCalculationSettings EquivalentFirstZoneSettings { get { return EquivalentFirstZoneCalcSettingsField; } }
        public DaylightCalculationSettings DaylightFactorSettings { get { return DaylightFactorCalcSettingsField; } }
        public DaylightCalculationSettings DaylightDistributionSettings { get { return DaylightDistributionCalcSettingsField; } }

        /// <summary>
        /// Resets only the equivalent first zone grid; its settings and every other result stay.
        /// </summary>
        public void clear()
        {
            this.EquivalentFirstZoneField = null;
        }

        public void setLuxResults(DaylightCalculationSettings settings, LuxGrid results)
        {
            // A zone with no entry in the settings' CalcTypes stores nothing; when its list names
            // several kinds, the same grid lands in several slots.
            if (!settings.CalcTypes.ContainsKey(parentZoneField.GUID))
            {
                return;
            }
            List<CalculationTypes> zonalCalcTypes = settings.CalcTypes[parentZoneField.GUID];

            if (zonalCalcTypes.Contains(CalculationTypes.DaylightFactor))
            {
                this.DaylightFactorGridField = results;
                this.DaylightFactorCalcSettingsField = settings;
            }
            if (zonalCalcTypes.Contains(CalculationTypes.EquivalentFirstZone))
            {
                this.EquivalentFirstZoneField= results;
                this.EquivalentFirstZoneCalcSettingsField = settings;
            }
            if (zonalCalcTypes.Contains(CalculationTypes.DaylightDistribution))
            {
                this.DaylightDistributionGridField = results;
                this.DaylightDistributionCalcSettingsField = settings;
            }
            if (zonalCalcTypes.Contains(CalculationTypes.permanentOvershadowing))
            {
                if (this.permanentOvershadowingGridsField == null)
                {
                    this.permanentOvershadowingGridsField = new Dictionary<DateTime, LuxGrid>();
                }
                // Dictionary.Add throws ArgumentException if a grid for the same CalculationDate
                // is already stored.
                this.permanentOvershadowingGridsField.Add(settings.CalculationDate, results);
            }
        }

        public void mergeLuxResults(DaylightResults incomingLuxGrids)
        {
            // Existing results win: each slot is taken from the incoming object only while empty
            // here, grid and settings together.
            if (this.DaylightDistributionGridField==null && incomingLuxGrids.DaylightDistributionGrid!=null)
            {
                this.DaylightDistributionGridField = incomingLuxGrids.DaylightDistributionGrid;
                this.DaylightDistributionCalcSettingsField = incomingLuxGrids.DaylightDistributionCalcSettingsField;
            }
            if (this.DaylightFactorGridField == null && incomingLuxGrids.DaylightFactorGrid != null)
            {
                this.DaylightFactorGridField = incomingLuxGrids.DaylightFactorGrid;
                this.DaylightFactorCalcSettingsField = incomingLuxGrids.DaylightFactorCalcSettingsField;
            }
            if (this.EquivalentFirstZoneField == null && incomingLuxGrids.EquivalentFirstZone != null)
            {
                this.EquivalentFirstZoneField = incomingLuxGrids.EquivalentFirstZone;
                this.EquivalentFirstZoneCalcSettingsField = incomingLuxGrids.EquivalentFirstZoneCalcSettingsField;
            }
            if (this.permanentOvershadowingGridsField == null && incomingLuxGrids.permanentOvershadowingGridsField != null)
            {
                // The incoming dictionary is shared by reference, so later setLuxResults calls on
                // either object add to both.
                this.permanentOvershadowingGridsField = incomingLuxGrids.permanentOvershadowingGridsField;
            }
        }

        public void clearpermanentOvershadowingResults()
        {
            this.permanentOvershadowingGridsField = null;
        }
        public bool hasPOResults { get {
                if (this.permanentOvershadowingGridsField != null)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        public LuxGrid getTotalLitHoursGrid()
        {
            if (this.permanentOvershadowingGridsField == null)
            {
                return null;
            }

            // The tally is sized from the first grid, and every grid is then read at the same
            // indices, so a shorter grid throws IndexOutOfRangeException.
            double[] totalHoursArr=new double[ElementAt(this.permanentOvershadowingGridsField,0).V.Length];

            LuxGrid grid;
            double[] arr;

            foreach(LuxGrid g in this.permanentOvershadowingGridsField.Values){
                grid = g;

                arr=grid.V;

                for (int i=0;i<totalHoursArr.Length;i++)
                {
                    // A point counts as lit at a timestamp when its value is above zero; with
                    // three grids and the point lit in two of them, its total is 2.
                    if (arr[i]>0)
                    {
                        totalHoursArr[i]++;
                    }
                }
            }

            // The result reuses the first grid's coordinate arrays with the counts as values.
            return new LuxGrid(ElementAt(this.permanentOvershadowingGridsField,0).X, ElementAt(this.permanentOvershadowingGridsField,0).Y, ElementAt(this.permanentOvershadowingGridsField,0).Z, totalHoursArr);
        }

        public double getPercentofPointsWithMoreThan2HoursDaylight()
        {
            // The gap between the first two keys is taken as the sampling step, so fewer than two
            // grids throws. Dividing 120 minutes by the step turns two hours into a sample count:
            // a 60-minute step gives 2 and a 30-minute step gives 4.
            double totalMinutesDeltaBetweenHours=this.permanentOvershadowingGridsField.Keys.ElementAt(1).Subtract(this.permanentOvershadowingGridsField.Keys.ElementAt(0)).TotalMinutes;
            
            return this.getTotalLitHoursGrid().calculateFractionLuxAbove(120d/totalMinutesDeltaBetweenHours,true);
        }

        /// <summary>
        /// Walks the dictionary's enumeration order to the given position and returns null when
        /// index is not below Count.
        /// </summary>
        public static LuxGrid ElementAt(Dictionary<DateTime, LuxGrid> dict, uint index)
        {
            if (dict.Count > index)
            {
                uint position = 0;
                foreach (KeyValuePair<DateTime, LuxGrid> pair in dict)
                {
                    if (index == position)
                    {
                        return pair.Value;
                    }
                    position++;
                }
            }
            return null;
        }
    }
}
