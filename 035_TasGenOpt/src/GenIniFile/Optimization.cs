/*
 * Writes the Optimization block, which names the command file given by the shared settings.
 */
using System.Text;
using TasGenComm;

namespace TasGenOpt.GenIniFile
{
    public static class Optimization
    {
        public static void WriteContent(StringBuilder b)
        {
            b.AppendLine("Optimization {");

            b.AppendLine("Files {");

            b.AppendLine("Command {");
            b.AppendLine("File1 = " + TasGenCommSettings.Default.CommandFileName + ";");
            // The three closing braces close Command, Files and Optimization in turn.
            b.AppendLine("}\r\n");

            b.AppendLine("}\r\n");

            b.AppendLine("}\r\n");
        }

    }
}
