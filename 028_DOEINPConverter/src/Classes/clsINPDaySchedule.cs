namespace DOE_INP_Converter.Classes
{
    /// <summary>
    /// One day as 24 hourly values, index 0 to 23.
    /// </summary>
    public class clsINPDaySchedule
    {
        public string Name { get; set; }
        public modEnums.ScheduleType DSType { get; set; }
        public float[] Values { get; }

        public clsINPDaySchedule()
        {
            Values = new float[24];
            DSType = modEnums.ScheduleType.Unspecified;     // reset day schedule availability # not returned by TDL
        }
    }
}
