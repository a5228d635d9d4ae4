/*
 * Holds comma-separated value rows for a target class and type. GetValue splits row x at its
 * commas and returns field y, so the row "A,B,C" with y 1 gives "B".
 */
using System.Collections.Generic;

namespace DOE_INP_Converter.Classes
{
    public class clsINPSpecialDefault
    {
        public string KeyProperties { get; set; }

        public List<string> PairedValues { get; }

        public string TargetClass { get; set; }
        public string TargetType { get; set; }

        public clsINPSpecialDefault()
        {
            PairedValues = new List<string>();
        }

        public string GetValue(int x, int y)
        {
            return PairedValues[x].Split(',')[y];
        }
    }
}
