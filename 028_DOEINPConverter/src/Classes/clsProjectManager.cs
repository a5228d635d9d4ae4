/*
 * Holds the shared state of one conversion run: the TBD document, the parsed INP data, flags, file
 * paths and the weather year. Import stores its paths and weather year on the instance before
 * passing the instance to modMain.ImportINPtoTas, so that routine can read them from here.
 */
using TBD;
using GALDAVIA;
using WeatherYear = GALDAVIA.WeatherYear;

namespace DOE_INP_Converter.Classes
{
    public class clsProjectManager
    {
        public TBDDocument TBD { get; set; }
        public clsINPData INP { get; set; }
        public bool DoTas3D { get; set; }
        public bool DoTBD { get; set; }
        public string GUID3D { get; set; }
        public string PathINP { get; set; } = "";
        public string PathTas3D { get; set; } = "";
        public string PathTBD { get; set; } = "";
        public WeatherYear theWeatherYear { get; set; }

        public clsProjectManager()
        {
        }

        public clsProjectManager(WeatherYear wy)
        {
            theWeatherYear = wy;
        }

        /// <summary>
        /// Only the weather year and the three paths are kept on the instance; every other argument
        /// goes straight to the import routine.
        /// </summary>
        public void Import(string INPpath, string TBDpath, string Tas3Dpath, string pathLibraries, bool UseGALDAVIA, WeatherYear WY, string[] LLTArray, float AddHtTrans, bool SetAutoFit, bool BREDF, bool ItsATest, bool killProcess, bool openTBD, bool useEPW, string EPWpath)
        {
            theWeatherYear = WY;
            PathINP = INPpath;
            PathTBD = TBDpath;
            PathTas3D = Tas3Dpath;
            modMain.ImportINPtoTas(this, pathLibraries, UseGALDAVIA, LLTArray, AddHtTrans, SetAutoFit, BREDF, ItsATest, killProcess, openTBD, useEPW, EPWpath);
        }

        /// <summary>
        /// Returns the Building of the current TBD document, so TBD must be set first.
        /// </summary>
        public TBD.Building Bldg()
        {
            return TBD.Building;
        }
    }
}
