using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using EDSL.Controls;
using TM59Wizard.Other;
using GALDAVIA;

namespace TM59Wizard.Data
{
    /// <summary>
    /// Opens the GALDAVIA read-only and collects the weather years that lie within 0.15 degrees of the
    /// building's location.
    /// </summary>
    public class HelperGALDAVIA
    {
        #region Private Class Variables
        private Document helperGALDAVIA = new DocumentClass();
        private Dictionary<string, WeatherYear> weatherDict;
        private string filepathField;
        #endregion

        #region Class Methods
        public HelperGALDAVIA(string filepath)
        {
            if (!helperGALDAVIA.openReadOnly(filepath))
            {
                throw new Exception(RM.GetString("Error_GALDAVIAFileDoesNotExist"));
            }
            filepathField = filepath;
        }

        #region Public Methods
        #region Properties
        public string Filepath => filepathField;
        #endregion

        /// <summary>
        /// Finds all the weather years in the GALDAVIA that fit the latitude and longitude of the TBD, adds them to a dictionary, and
        /// returns the keys as a list of strings
        /// </summary>
        public List<string> WeatherFileNames
        {
            get
            {
                if (weatherDict == null)
                {
                    weatherDict = new Dictionary<string, WeatherYear>();
                    searchGALDAVIAFoldersForWeather(helperGALDAVIA.weatherRoot);
                }
                // Error Checking
                if (weatherDict.Count == 0)
                {
                    throw new Exception(RM.FmtStr("Error_NoWeatherFound", MainTBD.Latitude.ToString(), MainTBD.Longitude.ToString()));
                }
                // Return a list of keys of this dictionary. 
                return weatherDict.Keys.ToList();
            }
        }

        /// <summary>
        /// Returns a weather year from the dictionary, given a key
        /// </summary>
        /// <param name="weatherFileName"> The name of the GALDAVIA file on disk </param>
        public WeatherYear GetWeatherYear(string weatherFileName)
        {
            if (weatherDict.ContainsKey(weatherFileName))
            {
                return weatherDict[weatherFileName];
            }
            // Error Checking
            throw new Exception(RM.GetString("Error_WeatherFileDoesntExist"));
        }

        /// <summary>
        /// Releases the GALDAVIA file
        /// </summary>
        public void Close()
        {
            if (helperGALDAVIA != null)
            {
                FileAccess.ClearCOMObject(helperGALDAVIA);
                helperGALDAVIA = null;
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Recursively loops through the folders of the GALDAVIA, looking for weather years, and adds them to a dictionary if
        /// they're within the Lat/Long tolerance
        /// </summary>
        /// <param name="folder"> The folder being searched </param>
        private void searchGALDAVIAFoldersForWeather(WeatherFolder folder)
        {
            // Look in the folders of the folder
            int iter = 1;
            WeatherFolder childFolder = null;
            while ((childFolder = folder.childFolders(iter)) != null)
            {
                searchGALDAVIAFoldersForWeather(childFolder);
                iter++;
            }

            // Look in the folder's weather years
            iter = 1;
            WeatherYear theWeatherYear = null;
            int duplicateKey = 0;
            while ((theWeatherYear = folder.weatherYears(iter)) != null)
            {
                // Get lat & lng
                double lat = theWeatherYear.latitude;
                double lng = theWeatherYear.longitude;
                // Check whether the weather is near
                if (Math.Abs(lat - MainTBD.Latitude) < 0.15 && Math.Abs(lng - MainTBD.Longitude) < 0.15)
                {
                    string theName = theWeatherYear.name;
                    if (!weatherDict.ContainsKey(theName))
                    {
                        weatherDict.Add(theName, theWeatherYear);
                    }
                    else
                    {
                        duplicateKey++;
                        if (duplicateKey < 3)
                        {
                            MessageBox.Show($"This GALDAVIA contains more than one weather year with the name '{theName}'. Only one will be displayed.", Properties.Resources.DuplicateWeatherYear, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                    }
                }
                iter++;
            }
        }
        #endregion
        #endregion
    }
}
