/*
 * Builds the initialisation file. A Simulation block holds the file names and objective function
 * locations, an Optimization block follows it, and everything is written to path in one call.
 */
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace TasGenOpt.GenIniFile
{
   public static class IniWriter
    {

        public static void WriteContent(string path, List<string> TasOutputNames)
        {
            StringBuilder b = new StringBuilder();

            b.AppendLine("Simulation {");

            GenFiles.WriteFiles(b);
            ObjectiveFunctionLocation.WriteContent(b, TasOutputNames);

            // The Optimization block is written after Simulation closes, not nested inside it.
            b.AppendLine("}\r\n");

            Optimization.WriteContent(b);
            File.WriteAllText(path, b.ToString());


        }
    }
}
