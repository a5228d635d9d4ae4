/*
 * Holds the general run limits and writes them as the OptimizationSettings{ block of the command
 * file.
 */
using System.Text;

namespace TasGenOpt.GenConfigFile
{
    public class OptimisationSettings
    {
        public int MaxIterations { get; set; }
        public int MaxEqualResults { get; set; }
        public bool WriteStepNumber { get; set; }
        public int UnitsOfExecution { get; set; }

        public void WriteSettings(StringBuilder b)
        {
            b.AppendLine("OptimizationSettings{");
            // The MaxIterations property is written under the key MaxIte.
            b.AppendLine(string.Format("MaxIte = {0};", MaxIterations));
            b.AppendLine(string.Format("MaxEqualResults = {0};", MaxEqualResults));
            // The flag is written as lowercase true or false, not bool.ToString's True or False.
            string wsn = WriteStepNumber ? "true" : "false";
            b.AppendLine("WriteStepNumber = " + wsn + ";");
            b.AppendLine(string.Format("UnitsOfExecution = {0};", UnitsOfExecution));
            b.AppendLine("}\r\n");
        }
    }
}
