// Stand-in for the report generator: one named value with its peak and unit (usage, fuel and demand reports).
using System.Globalization;

namespace CYDAFEN.ReportGenerator
{
    public class objTPDGeneric
    {
        public objTPDGeneric() { }

        public objTPDGeneric(string name, int id, string unit, string value, string peak)
        {
            Name = name;
            ID = id;
            Unit = unit;
            Value = Parse(value);
            Peak = Parse(peak);
        }

        private static double Parse(string s)
        {
            double d;
            if (double.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, out d)) return d;
            double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out d);
            return d;
        }

        public string Name { get; set; }
        public int ID { get; set; }
        public string Unit { get; set; }
        public double Value { get; set; }
        public double Peak { get; set; }
        public string ColourA { get; set; }
        public string ColourB { get; set; }
    }
}
