// Stand-in for the report generator: the shared settings and result rows of the climate-based daylight (CBDM) report.
using System;
using System.Collections.Generic;

namespace CYDAFEN.ReportGenerator
{
    public class objCBDMSettings
    {
        private static readonly objCBDMSettings settings = new objCBDMSettings();

        public static objCBDMSettings GetSettings { get { return settings; } }

        public double TimeFraction { get; set; }
        public object t3dDoc { get; set; }
        public objTBDGen tbdGen { get; set; }
        public string WeatherFileName_Field { get; set; }
        public string T3DFileName_Field { get; set; }
        public string FilePath_Field { get; set; }
        public DateTime DateCreated_Field { get; set; }
        public object AutomaticImageOption { get; set; }

        public List<object> Results { get; } = new List<object>();

        public void addResult(object result)
        {
            Results.Add(result);
        }
    }
}
