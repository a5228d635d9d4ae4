/*
 * Custom formatter that turns a DateTime into its day number with an English ordinal suffix
 * followed by the month name, ignoring the format string.
 */
using System;
using System.Linq;

namespace WindowSunDurationCalculator.misc
{
    public class WeatherDateFormatter : IFormatProvider, ICustomFormatter
    {
        public object GetFormat(Type formatType)
        {
            if (formatType == typeof(ICustomFormatter))
                return this;
            return null;
        }

        public string Format(string format, object arg, IFormatProvider formatProvider)
        {
            // An argument that is not a DateTime throws NotSupportedException rather than falling
            // back to default formatting.
            if (!(arg is DateTime))
                throw new NotSupportedException();
            DateTime date = (DateTime)arg;
            string suffix;

            // 11, 12 and 13 are checked first because they end in 1, 2 and 3 yet take "th"; 12
            // gives "12th" while 22 gives "22nd".
            if (new int[] { 11, 12, 13 }.Contains(date.Day))
            {
                suffix = "th";
            }
            else if (date.Day % 10 == 1)
            {
                suffix = "st";
            }
            else if (date.Day % 10 == 2)
            {
                suffix = "nd";
            }
            else if (date.Day % 10 == 3)
            {
                suffix = "rd";
            }
            else
            {
                suffix = "th";
            }

            // The month name comes from the current culture, so 3 March under an English culture
            // gives "3rd March".
            return $"{date.Day}{suffix} {date:MMMM}";
        }
    }
}
