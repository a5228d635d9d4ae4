/*
 * Holds a week schedule's name, its type (Unspecified at first) and two parallel ten-slot arrays
 * of day schedule indices and names, created empty.
 */
namespace DOE_INP_Converter.Classes
{
    public class clsINPWeekSchedule
    {
        public string Name { get; set; }
        public int[] DaySchedIndex { get; }
        public string[] DaySchedName { get; }
        public modEnums.ScheduleType WSType { get; set; }

        public clsINPWeekSchedule()
        {
            DaySchedIndex = new int[10];
            DaySchedName = new string[10];
            WSType = modEnums.ScheduleType.Unspecified;
        }
    }
}
