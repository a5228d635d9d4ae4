/*
 * Converts an integer nesting level into a left margin of 19 units per level, with the other sides
 * zero. For example, level 2 yields a left margin of 38. Converting back is not supported.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;

namespace WindowSunDurationCalculator.Tree
{ 
    internal class LevelToIndentConverter : IValueConverter
    {
        public object Convert(object o, Type type, object parameter, CultureInfo culture)
        {
            const double indent_size = 19.0;
            return new Thickness((int)o * indent_size, 0, 0, 0);
        }

        public object ConvertBack(object o, Type type, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
