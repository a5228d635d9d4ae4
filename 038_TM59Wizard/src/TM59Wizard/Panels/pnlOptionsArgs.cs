/*
 * Plain holder for the options page's choices; reports default to on and the weather file list
 * starts empty.
 */
using System.Collections.Generic;

namespace TM59Wizard.Panels
{
    public class pnlOptionsArgs
    {
        public bool removeBlinds;
        public bool produceReports = true;
        public int buildingCatIndex;
        public string buildingCat;
        public bool reportWeatherData;
        public List<string> selectedWeatherfiles = new List<string>();        
    }
}
