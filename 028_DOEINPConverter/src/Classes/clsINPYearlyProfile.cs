/*
 * Holds either a single value or an array of yearly values used from index 1 to 8760; MaxValue,
 * Zero and Normalise never touch index 0.
 */
namespace DOE_INP_Converter.Classes
{
    public class clsINPYearlyProfile
    {
        public bool SingleValue { get; set; }
        public float Value { get; set; }
        public float[] YearlyValues { get; }

        public clsINPYearlyProfile()
        {
            YearlyValues = new float[8761];
            SingleValue = false;
            Value = 0f;
        }

        /// <summary>
        /// Starts from 0, so it never returns a negative number.
        /// </summary>
        public float MaxValue()
        {
            float maxVal = 0;

            for (int c = 1; c <= 8760; c++)
            {
                if (YearlyValues[c] > maxVal)
                {
                    maxVal = YearlyValues[c];
                }
            }

            return maxVal;
        }

        public void Zero()
        {
            SingleValue = true;
            Value = 0;
            for (int c = 1; c <= 8760; c++)
            {
                YearlyValues[c] = 0;
            }
        }

        /// <summary>
        /// Divides each used entry by maxVal, so an entry of 30 with a maxVal of 60 becomes 0.5.
        /// </summary>
        public void Normalise(float maxVal)
        {
            for (int c = 1; c <= 8760; c++)
            {
                YearlyValues[c] /= maxVal;
            }
        }
    }
}
