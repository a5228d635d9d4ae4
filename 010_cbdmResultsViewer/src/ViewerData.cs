/*
 * Holds what the viewer works on: a weather map cache created with each instance, plus settable
 * wizard, weather, hour-filter and file-path values. The zone list is created on first read and is
 * never replaced.
 */
using System.Collections.Generic;
using TasUserPeer;
using GALDAVIA;

namespace cbdmResultsViewer
{
    public class ViewerData
    {
        private List<NormalCBDMZone> _zoneData;
        public WizardData WizardData { get; set; }
        public wrWeatherYear WeatherData { get; set; }
        public AnalysisPeriod HourFilter { get; set; }
        public string FilePath { get; set; }
        public WeatherMapCache WeatherMapCache { get; set; }


        public ViewerData()
        {
            WeatherMapCache = new WeatherMapCache();
        }

        /// <summary>
        /// Read-only, so callers fill the list in place; the getter never returns null.
        /// </summary>
        public List<NormalCBDMZone> ZoneData
        {
            get
            {
                if (_zoneData == null)
                {
                    _zoneData = new List<NormalCBDMZone>();
                }

                return _zoneData;
            }
        }



    }
}
