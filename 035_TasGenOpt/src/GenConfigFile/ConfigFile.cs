/*
 * Writes the simulation configuration file: an error marker, the number format, and the command
 * the optimiser runs to start each simulation. That command launches TasGenExecute.exe from this
 * assembly's directory with the project directory as its argument.
 */
using System;
using System.IO;
using System.Reflection;
using System.Text;

namespace TasGenOpt.GenConfigFile
{
    public static class ConfigFile
    {
        private static string pathTasGenExecute
        {
            get
            {
                return Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "TasGenExecute.exe");
            }
        }

        public static void WriteFile(string path, string projectDirectory)
        {
            StringBuilder b = new StringBuilder();

            b.AppendLine("SimulationError {");
            b.AppendLine("ErrorMessage = \"Error\";");
            b.AppendLine("}\r\n");

            b.AppendLine("IO {");
            b.AppendLine("NumberFormat = Double;");
            b.AppendLine("}\r\n");

            b.AppendLine("SimulationStart {");
            // Backslashes are doubled and inner quotes escaped so each path stays one quoted
            // argument; C:\a becomes C:\\a. start /WAIT /MIN waits for the child and takes "" as
            // an empty window title.
            var tmp = "Command = \"cmd /c \\\"start  /WAIT /MIN \\\"\\\" \\\"" + pathTasGenExecute.Replace(@"\", @"\\") + "\\\" \\\"" + projectDirectory.Replace(@"\", @"\\") + "\\\" \"; ";
            b.AppendLine(tmp);
            b.AppendLine("WriteInputFileExtension = true;");
            b.AppendLine("}\r\n");

            System.IO.File.WriteAllText(path, b.ToString());
        }
    }
}
