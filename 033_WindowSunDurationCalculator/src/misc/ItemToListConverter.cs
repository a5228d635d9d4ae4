using System;
using System.Globalization;
using System.Windows.Data;

namespace WindowSunDurationCalculator.misc
{
    /// <summary>
    /// Wraps one value in a one-item list: the Included check box hands its own row to the
    /// include and exclude commands, which take a list of rows.
    /// </summary>
    public class ItemToListConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return new object[] { value };
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
