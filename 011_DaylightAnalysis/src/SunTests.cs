/*
 * Decides from irradiance readings, time and place whether a moment counts as sunny. CIMO rejects
 * non-positive global irradiance and sun elevations below 2°, then compares the beam value
 * recovered from global minus diffuse against 120. It uses SunElevation, a standalone solar
 * position calculation that returns radians.
 */
using System;
using System.Windows.Forms;

namespace DaylightAnalysis
{
    public abstract class SunnyTest
    {
        public abstract bool isSunny(float solarGlobal, float solarDiffuse, DateTime Time, double Latitude, double Longitude, float timeZone);
    }

    public class CIMO : SunnyTest
    {
        public override bool isSunny(float solarGlobal, float solarDiffuse, DateTime Time, double Latitude, double Longitude, float timeZone)
        {
            if (solarGlobal <= 0)
            {
                return false;
            }

            double elev = SunElevation(Time, Latitude, timeZone, Longitude);

            // 2° in radians; near the horizon the sine used in the division below approaches zero
            // and would inflate the beam estimate.
            if (elev < 2.0 * Math.PI / 180.0)
            {
                return false;
            }

            // Horizontal beam divided by sin(elevation) gives beam normal to the sun: global 300
            // and diffuse 240 at 30° give 60 / 0.5 = 120, which passes.
            if ((solarGlobal - solarDiffuse) / Math.Sin(elev) >= 120)
            {
                return true;
            }

            return false;
        }

        public static double SunElevation(DateTime Time, double dLatitude, float fTimeZone, double dLongitude)
        {
            // From Grena 2010, Solar Energy, 84, 1484, Appendix A.2

            double JD, g;
            int leap;
            double Tr;

            double r = Math.PI / 180;
            // Only the whole hour is used, so minutes and seconds are ignored.
            int hour = Time.Hour;

            leap = Time.Year - 1949;
            leap = (int)Math.Floor((double)leap / 4.0);
            JD = -18628.5 + ((double)Time.Year - 1949) * 365.0 + (double)leap + Time.DayOfYear;
            double e = (23.439) * r - (0.0000004) * r * JD;
            double sin_e = (Math.Sin(e));
            double cos_e = (Math.Cos(e));

            double lat_rad = (dLatitude) * r;
            double sin_lat = Math.Sin(lat_rad);
            double cos_lat = Math.Cos(lat_rad);

            // Converts local hour to universal time by subtracting the time zone offset in hours.
            Tr = (((double)hour) - ((double)fTimeZone));

            double sin_g;
            double n = JD + (Tr) / 24;
            double L1 = (280.460) * r + (0.9856474) * r * n;
            double g1 = (357.528) * r + (0.9856003) * r * n;
            g = L1 + (1.915) * r * Math.Sin(g1) + (0.020) * r * Math.Sin(2 * g1);
            sin_g = Math.Sin(g);

            double dA;
            double sin_Dec = sin_e * sin_g;
            double cos_Dec = Math.Cos(Math.Asin(sin_Dec));
            dA = Math.Atan2(cos_e * sin_g, Math.Cos(g));

            double GMST, tHour;
            GMST = ((6.697375) + (0.0657098242) * n + (Tr)) * (15.0 * r);
            // Hour angle shifted by π, which is why the elevation formula below negates the cosine
            // term.
            tHour = GMST + dLongitude * r - dA + Math.PI;
            double sin_tHour = Math.Sin(tHour);
            double cos_tHour = Math.Cos(tHour);

            var dH = Math.Asin(-cos_lat * cos_tHour * cos_Dec + sin_lat * sin_Dec);

            return dH;

        }
    }
}
