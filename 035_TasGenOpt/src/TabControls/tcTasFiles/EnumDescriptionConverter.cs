/*
 * WPF value converter that shows an enum value as the text of its DescriptionAttribute, or as its
 * member name when there is none.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Data;

namespace TasGenOpt.TabControls.tcTasFiles
{
    public class EnumDescriptionConverter:IValueConverter
    {

        /// <summary>
        /// Only the first attribute on the member is examined. A member Fast marked
        /// [Description("Quick run")] gives "Quick run", and one with no attributes gives "Fast".
        /// </summary>
        private string GetEnumDescription(Enum enumObj)
        {
            var fieldInfo = enumObj.GetType().GetField(enumObj.ToString());

            var attribArray = fieldInfo.GetCustomAttributes(false);

            if (attribArray.Length == 0)
            {
                return enumObj.ToString();
            }
            else
            {
                // If the first attribute is not a DescriptionAttribute, attrib is null and the
                // member name is returned instead.
                var attrib = attribArray[0] as System.ComponentModel.DescriptionAttribute;
                return attrib != null ? attrib.Description : enumObj.ToString();
            }
        }

        /// <summary>
        /// The cast expects an enum value; any other value throws InvalidCastException.
        /// </summary>
        object IValueConverter.Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            Enum myEnum = (Enum)value;
            return GetEnumDescription(myEnum);
        }

        /// <summary>
        /// Returns an empty string whatever the input.
        /// </summary>
        object IValueConverter.ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return string.Empty;
        }
    }
}
