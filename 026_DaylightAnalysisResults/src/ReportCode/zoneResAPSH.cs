/*
 * Holds one zone's per-window sun-hours results and gives zone totals for annual and winter hours,
 * for the existing and proposed cases. Each total is computed lazily and cached in a nullable
 * field. With one window, the total is that window's own value. With several windows, the per-hour
 * flags of all windows are merged into an 8760-hour array, and only hours flagged at least once
 * are counted. The winter totals reuse that merged array. Adding a window clears every cache.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using DaylightAnalysisResults.data;

namespace DaylightAnalysisResults.ReportCode
{
    public class zoneResAPSH
    {
        /// <summary>
        /// Windows are only appended, never removed.
        /// </summary>
        private List<winResAPSH> windows = new List<winResAPSH>();


        /// <summary>
        /// The merged per-hour arrays are cached separately so that the winter totals can be
        /// counted from them without merging again.
        /// </summary>
        private bool[] zoneAnnualHoursExistingArray;
        private int? zoneAnnualHoursExistingField;
        private bool[] zoneAnnualHoursProposedArray;
        private int? zoneAnnualHoursProposedField;
        private int? zoneWinterHoursExistingField;
        private int? zoneWinterHoursProposedField;

        public string zoneName { get; set; }

        public int ZoneAnnualHoursExisting
        {
            get
            {
                if (zoneAnnualHoursExistingField.HasValue)
                    return zoneAnnualHoursExistingField.Value;

                // A single window's own total is used directly. In that case the merged array is
                // never built.
                if (windows.Count == 1)
                    zoneAnnualHoursExistingField = windows[0].AnnualHoursExisting;
                else
                    zoneAnnualHoursExistingField = calculateZoneHoursFromArray(ref zoneAnnualHoursExistingArray, windows, true);
            
                return zoneAnnualHoursExistingField.Value;
            }
        }
        public int ZoneAnnualHoursProposed
        {
            get
            {
                if (zoneAnnualHoursProposedField.HasValue)
                    return zoneAnnualHoursProposedField.Value;

                if (windows.Count == 1)
                    zoneAnnualHoursProposedField = windows[0].AnnualHoursProposed;
                else
                    zoneAnnualHoursProposedField = calculateZoneHoursFromArray(ref zoneAnnualHoursProposedArray, windows, false);

                return zoneAnnualHoursProposedField.Value;
            }
        }
        public int ZoneWinterHoursExisting
        {
            get
            {
                if (zoneWinterHoursExistingField.HasValue)
                    return zoneWinterHoursExistingField.Value;

                if (windows.Count == 1)
                    zoneWinterHoursExistingField = windows[0].WinterHoursExisting;
                else
                {
                    // Building the array here also fills the annual total as a side effect, so a
                    // later annual read returns the cached value.
                    if (zoneAnnualHoursExistingArray == null)
                        zoneAnnualHoursExistingField = calculateZoneHoursFromArray(ref zoneAnnualHoursExistingArray, windows, true);
                    zoneWinterHoursExistingField = calculateWinterHoursFromArray(zoneAnnualHoursExistingArray);
                }
                return zoneWinterHoursExistingField.Value;
            }
        }
        public int ZoneWinterHoursProposed
        {
            get
            {
                if (zoneWinterHoursProposedField.HasValue)
                    return zoneWinterHoursProposedField.Value;
                
                if (windows.Count == 1)
                    zoneWinterHoursProposedField = windows[0].WinterHoursProposed;
                else
                {
                    if (zoneAnnualHoursProposedArray == null)
                        zoneAnnualHoursProposedField = calculateZoneHoursFromArray(ref zoneAnnualHoursProposedArray, windows, false);
                    zoneWinterHoursProposedField = calculateWinterHoursFromArray(zoneAnnualHoursProposedArray);
                }
                return zoneWinterHoursProposedField.Value;
                    
            }
        }


        /// <summary>
        /// The annual and winter caches are cleared here.
        /// </summary>
        public void addWindow(winResAPSH window)
        {
            //Invalidate cache
            zoneAnnualHoursExistingArray = null;
            zoneAnnualHoursExistingField = null;
            zoneAnnualHoursProposedArray = null;
            zoneAnnualHoursProposedField = null;
            zoneWinterHoursExistingField = null;
            zoneWinterHoursProposedField = null;

            windows.Add(window);
        }
        /// <summary>
        /// Takes the array by ref so that the merged array is stored back into the cache field. An
        /// array that is already built is only recounted. With no windows the result is 0. For
        /// example, window A sunny at hours 1 and 2 and window B sunny at hours 2 and 3 give 3, not
        /// 4.
        /// </summary>
        private int calculateZoneHoursFromArray(ref bool[] zoneArray, List<winResAPSH> windows, bool isExisting)
        {
            if (zoneArray == null)
            {
                // The array has one slot per hour of a 365-day year, so each window's arrays must
                // hold at least 8760 entries.
                zoneArray = new bool[8760];
                foreach (winResAPSH win in windows)
                    for (int i = 0; i < 8760; i++)
                    {
                        if (isExisting && win.AnnualSunnyHoursExisting[i])
                            zoneArray[i] = true;
                        if (!isExisting && win.AnnualSunnyHoursProposed[i])
                            zoneArray[i] = true;
                    }
            
            }
            return zoneArray.Count(x => x == true);
        }
        /// <summary>
        /// Counts flagged hours in two ranges. The first runs from index 6311 to the end of the
        /// year. The second runs from index 0 up to but excluding 1896. Both indices come from the
        /// two DateTime values below.
        /// </summary>
        private int calculateWinterHoursFromArray(bool[] zoneArray)
        {
            DateTime winter_start = new DateTime(2007, 9, 21);
            DateTime winter_end = new DateTime(2007, 3, 21);


            int count = 0;
            // Day of year 264 at hour 0 gives (264 - 1) * 24 + 0 - 1 = 6311.
            for (int i = ((winter_start.DayOfYear - 1) * 24 + winter_start.Hour - 1); i < 8760; i++)
                if (zoneArray[i])
                    count++;
            // Day of year 80 at hour 0 gives (80 - 1) * 24 + 0 = 1896.
            for (int i = 0; i < ((winter_end.DayOfYear - 1) * 24 + winter_end.Hour); i++)
                if (zoneArray[i])
                    count++;

            return count;

        }

        /// <summary>
        /// The zone name is set here, and windows are added afterwards through addWindow.
        /// </summary>
        public zoneResAPSH(string zd)
        {
            this.zoneName = zd;
        }


    }
}
