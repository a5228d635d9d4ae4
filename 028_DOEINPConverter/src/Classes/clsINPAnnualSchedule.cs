/*
 * Describes one annual schedule as parallel lists of period end dates and the week schedule used
 * up to each end, plus an array of yearly values.
 */
using System.Collections.Generic;

namespace DOE_INP_Converter.Classes
{
    public class clsINPAnnualSchedule
    {
        public string Name { get; set; }
        public bool AllValuesIdentical { get; set; }
        public List<int> EndDays { get; }
        public List<int> EndMonths { get; }
        public List<int> EndYearDays { get; }
        public modEnums.ScheduleType ASType { get; set; }
        public List<int> WeekSchedIndex { get; }
        public List<string> WeekSchedName { get; }
        public float[] YearlyValues { get; }

        public clsINPAnnualSchedule()
        {
            EndDays = new List<int>();
            EndMonths = new List<int>();
            WeekSchedName = new List<string>();
            WeekSchedIndex = new List<int>();
            EndYearDays = new List<int>();
            // A fixed-size array of 8761 entries, allocated once. The property is get-only, so
            // only its contents can change.
            YearlyValues = new float[8761];
            ASType = modEnums.ScheduleType.Unspecified;
        }
    }
}
