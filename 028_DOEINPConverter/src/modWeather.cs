/*
 * Walks a GALDAVIA weather folder tree recursively. One walk collects every weather year while
 * updating a progress label; the other returns the first weather year whose name matches. Both
 * walks scan a folder's own weather years before they descend into its child folders.
 */
using System.Collections.ObjectModel;
using static DOE_INP_Converter.modMisc;

namespace DOE_INP_Converter
{
    static class modWeather
    {
        // Purpose: Reads in the reference to all weathers available in the GALDAVIA file.
        // Finds the weather with the name being loaded to match up with weather locations.
        //
        private static int wkey;

        public static void GetAllWeatherYears(GALDAVIA.WeatherFolder myFolder, ref Collection<GALDAVIA.WeatherYear> WeatherCol)
        {

            // Indexing starts at 1 and stops at the first null, so any years after a gap are not
            // visited.
            int myIndex = 1;
            while (myFolder.weatherYears(myIndex) != null)
            {
                wkey += 1;
                WeatherCol.Add(myFolder.weatherYears(myIndex));
                myIndex += 1;

                string myStr = Properties.Strings.LBL_PleaseWaitAccessingWeatherData;
                // wkey is static and never reset, so the dot count cycles from 0 to 9 across all
                // calls. For example, the 13th year found appends three " ." pairs.
                for (int i = wkey % 10; i > 0; i--)
                    myStr += @" .";
                modMain.theMainForm.SetLBNoDatabase(myStr);
            }

            myIndex = 1;
            while (myFolder.childFolders(myIndex) != null)
            {
                // The same collection is passed down, so nested years are appended after this
                // folder's own.
                GetAllWeatherYears(myFolder.childFolders(myIndex), ref WeatherCol);
                myIndex += 1;
            }
        }

        public static GALDAVIA.WeatherYear FindWeatherYearFromName(GALDAVIA.WeatherFolder myFolder, string theName)
        {
            int myIndex = 1;

            while (myFolder.weatherYears(myIndex) != null)
            {
                if (myFolder.weatherYears(myIndex).name == theName)
                {
                    return myFolder.weatherYears(myIndex);
                }
                myIndex += 1;
            }

            myIndex = 1;
            while (myFolder.childFolders(myIndex) != null)
            {
                // The search is depth-first, so the first match in folder order wins. It returns
                // null only when the name appears nowhere in this subtree.
                GALDAVIA.WeatherYear foundYear = FindWeatherYearFromName(myFolder.childFolders(myIndex), theName);
                if (foundYear != null) { return foundYear; }
                myIndex += 1;
            }
            return null;

        }
    }

}
