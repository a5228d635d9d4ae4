/*
 * Tracks, for one year of 8760 hourly slots, whether sun was found in each hour and which hours
 * were calculated at all. setHour fills two lazily created arrays together: one holds the sun
 * result and the other marks the hour as set, so unset hours can be told apart from sunless ones.
 * The count properties scan the sun array over the whole year, or over a span that wraps from the
 * year's tail back to its head.
 */
using System;
using System.Linq;

namespace DaylightAnalysis
{
    public class APSH
    {
        private bool[] hoursField;
        private bool[] potentialHoursField;

        /// <summary>
        /// hour is 1-based, so hour 1 maps to index 0 and hour 8760 to index 8759; 0 or anything
        /// above 8760 throws IndexOutOfRangeException.
        /// </summary>
        public void setHour(int hour, bool hasSun)
        {
            if (this.hoursField == null)
            {
                this.hoursField = new bool[8760];
            }
            this.hoursField[hour - 1] = hasSun;

            if (this.potentialHoursField == null)
            {
                 this.potentialHoursField = new bool[8760];
            }
            this.potentialHoursField[hour - 1] = true;
        }

        public bool getHour(int hour)
        {
            if (this.hoursField == null)
            {
                return false;
            }
            return this.hoursField[hour - 1];
        }

        /// <summary>
        /// Returns the live array, not a copy, and null before the first setHour.
        /// </summary>
        public bool[] SunnyHours
        {
            get { return this.hoursField; }
        }

        public int? AnnualSunnyHoursCount
        {
            get
            {
                if (this.hoursField == null)
                {
                    return null;
                }
                int count=0;

                for (int i=0;i<8760;i++)
                {
                    if (hoursField[i])
                    {
                        count++;
                    }
                }
                return count;
            }
        }

        public int? WinterSunnyHoursCount
        {
            get
            {
                if (this.hoursField == null)
                {
                    return null;
                }

                DateTime summerSolstice = new DateTime(2007, 9, 21);
                DateTime winterSolstice = new DateTime(2007, 3, 21);

                int count=0;

                // Both dates are date-only, so Hour is 0. In this non-leap year the first loop
                // starts at index 6311 and the second stops before 1896, joining the year's tail
                // to its head.
                for (int i=(summerSolstice.DayOfYear-1)*24+summerSolstice.Hour - 1;i<8760;i++)
                {
                    if (hoursField[i])
                    {
                        count++;
                    }
                }

                for (int i=0;i<(winterSolstice.DayOfYear-1)*24+summerSolstice.Hour;i++)
                {
                    if (hoursField[i])
                    {
                        count++;
                    }
                }
                return count;
            }
        }

        public int TotalPotentialSunnyHours
        {
            get
            {
                // Counts every hour passed to setHour, whatever its sun result; before any call
                // the array is null and LINQ throws ArgumentNullException.
                return (from c in potentialHoursField where c select c).Count();
            }
        }

        public bool[] PotentialAnnualSunnyHours
        {
            get
            {
                return this.potentialHoursField;
            }
        }
    }
}
