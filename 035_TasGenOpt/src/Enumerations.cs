using System;
using System.ComponentModel;
using System.Linq;

namespace TasGenOpt
{
    public class Enumerations
    {
        /// <summary>
        /// Retrieves the description of an Enum from its DescriptionAttribute
        /// </summary>
        /// <param name="value">The Enum value to get the description for</param>
        /// <returns>The string value of the DescriptionAttribute</returns>
        public static string GetEnumDescription(Enum value)
        {
            // Get the Description attribute value for the enum value
            DescriptionAttribute[] fi = (DescriptionAttribute[])value.GetType().GetField(value.ToString()).GetCustomAttributes(typeof(DescriptionAttribute), false);
            // Falls back to the enum member name when no DescriptionAttribute is present. A value
            // that isn't a defined member gets no FieldInfo from GetField, so the chain above
            // throws before this check.
            if (fi != null && fi.Length > 0)
                return fi[0].Description;
            else
                return value.ToString();
        }
    }
}
