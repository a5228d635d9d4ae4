/*
 * Provides the number format that the algorithm writers share for doubles.
 */
namespace TasGenOpt.GenCommandFile
{
    public static class FormatStrings
    {

        /// <summary>
        /// Set up once in the static constructor with a point as decimal separator; it is a public
        /// field, so any code can replace it.
        /// </summary>
        public static System.Globalization.NumberFormatInfo NumFormInfo;
        /// <summary>
        /// Custom pattern with one integer digit and optional decimals: 2.0 prints as 2, 0.25 as
        /// 0.25, with no trailing zeros and no exponent.
        /// </summary>
        public const string DoubleFixedPoint = "0.###################################################################################################################################################################################################################################################################################################################################################";

        static FormatStrings()
        {
            NumFormInfo = new System.Globalization.NumberFormatInfo();
            NumFormInfo.NumberDecimalSeparator = ".";
        }
    }
}
