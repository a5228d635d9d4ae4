/*
 * WPF value converter that maps a bool to one of two configurable values of type T;
 * BoolToStringConverter is a non-generic string form of it.
 */
using System;
using System.Windows.Data;

namespace WindowSunDurationCalculator.misc
{
    public class BoolToValueConverter<T> : IValueConverter
    {
        public T FalseValue { get; set; }
        public T TrueValue { get; set; }

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // A null source value shows FalseValue, while a value that is not a bool throws at the
            // cast.
            if (value == null)
                return FalseValue;
            return (bool)value ? TrueValue : FalseValue;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Converting back gives true only when the value equals TrueValue, so FalseValue, null
            // or any other value becomes false.
            return value != null ? value.Equals(TrueValue) : false;
        }
    }
    public class BoolToStringConverter : BoolToValueConverter<string>
    {

    }
}
