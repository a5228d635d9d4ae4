// Stand-in for the report generator: one zone row of the solar gain report.
namespace CYDAFEN.ReportGenerator
{
    public class objSolarGain
    {
        public objSolarGain(string zoneName, double facadeLength, double area, int litType, double actualSolarGain, double solarLimit, bool internalBlinds, bool solarGainCheck, double glareSourceSolar, double daylightFactor)
        {
            ZoneName = zoneName;
            FacadeLength = facadeLength;
            Area = area;
            LitType = litType;
            ActualSolarGain = actualSolarGain;
            SolarLimit = solarLimit;
            InternalBlinds = internalBlinds;
            SolarGainCheck = solarGainCheck;
            GlareSourceSolar = glareSourceSolar;
            DaylightFactor = daylightFactor;
        }

        public string ZoneName { get; set; }
        public double FacadeLength { get; set; }
        public double Area { get; set; }
        public int LitType { get; set; }
        public double ActualSolarGain { get; set; }
        public double SolarLimit { get; set; }
        public bool InternalBlinds { get; set; }
        public bool SolarGainCheck { get; set; }
        public double GlareSourceSolar { get; set; }
        public double DaylightFactor { get; set; }
    }
}
