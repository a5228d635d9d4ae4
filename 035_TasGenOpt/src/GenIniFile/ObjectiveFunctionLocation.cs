/*
 * Writes one numbered Name and Delimiter pair per output name: for outputs A and B it gives Name1
 * = A; Delimiter1 = "A::"; then Name2 and Delimiter2 for B.
 */
using System.Collections.Generic;
using System.Text;

namespace TasGenOpt.GenIniFile
{
    public static class ObjectiveFunctionLocation
    {
        public static void WriteContent(StringBuilder b, List<string> TasOutputNames)
        {
            b.AppendLine("ObjectiveFunctionLocation {");

            int entryNumber = 1;
            foreach (var s in TasOutputNames)
            {
                b.AppendLine(string.Format("Name{0} = {1};", entryNumber, s));
                // entryNumber advances only after the Delimiter line, so both lines of a pair
                // share one number.
                b.AppendLine(string.Format("Delimiter{0} = \"{1}::\";", entryNumber++, s));
            }

            b.AppendLine("}\r\n");
        }
    }
}
