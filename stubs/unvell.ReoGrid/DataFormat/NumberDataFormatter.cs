// Replacement for ReoGrid: the number format's arguments (decimal places, thousands separator).
namespace unvell.ReoGrid.DataFormat
{
    public class NumberDataFormatter
    {
        public class NumberFormatArgs
        {
            public short DecimalPlaces { get; set; } = 2;
            public bool UseSeparator { get; set; }

            internal string Format(object data)
            {
                double d;
                if (data == null || !double.TryParse(System.Convert.ToString(data, System.Globalization.CultureInfo.InvariantCulture),
                        System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out d))
                    return System.Convert.ToString(data);
                // This stub ignores negative styles, which ReoGrid's NumberFormatArgs sets through
                // NegativeStyle.
                return d.ToString((UseSeparator ? "#,##0." : "0.") + new string('0', DecimalPlaces));
            }
        }
    }
}
