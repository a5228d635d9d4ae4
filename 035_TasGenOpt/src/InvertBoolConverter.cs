/*
 * WPF binding converter that negates a bool in both directions, so ConvertBack matches Convert; a
 * null or non-bool value makes the unboxing cast throw.
 */
using System;
using System.Windows.Data;

namespace TasGenOpt
{
    [ValueConversion(typeof(bool), typeof(bool))]
    public class InvertBoolConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return !((bool)value);
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return !((bool)value);
        }
    }
}
