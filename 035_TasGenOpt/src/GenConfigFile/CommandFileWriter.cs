/*
 * Collects the variables to vary, the general optimisation settings and one algorithm, and writes
 * them in that order as a single command file. Callers add variables one at a time with
 * AddVariable and assign the settings and algorithm as properties. WriteToFile then builds the
 * whole text in memory and writes it in one call.
 */
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using TasGenComm;

namespace TasGenOpt.GenConfigFile
{
    public class CommandFileWriter
    {
        /// <summary>
        /// Created on the first AddVariable call, so it stays null until a variable is added.
        /// </summary>
        List<TasVariable> _variables;

        public OptimisationSettings OptimisationSettings { get; set; }
        public IAlgorithm AlgorithmSettings { get; set; }

        public CommandFileWriter()
        {
            // The settings object exists from construction; AlgorithmSettings starts null and must
            // be assigned before WriteToFile.
            OptimisationSettings = new OptimisationSettings();
        }

        public void AddVariable(TasVariable var)
        {
            if (_variables == null)
            {
                _variables = new List<TasVariable>();
            }

            _variables.Add(var);
        }


        public void WriteToFile(string path)
        {
            StringBuilder b = new StringBuilder();

            // The order is fixed: Vary block, then OptimizationSettings, then Algorithm.
            writeParameters(_variables, b);
            OptimisationSettings.WriteSettings(b);
            AlgorithmSettings.WriteAlgorithm(b);

            // WriteAllText creates the file or overwrites an existing one with the complete text.
            System.IO.File.WriteAllText(path, b.ToString());

        }


        void writeParameters(List<TasVariable> vars, StringBuilder b)
        {
            // Writes one Parameter block per variable, in the order the variables were added.
            b.AppendLine("Vary {");
            foreach (var v in vars)
            {
                writeParameter(v, b);
            }
            b.AppendLine("}\r\n");
        }

        void writeParameter(TasVariable var, StringBuilder b)
        {
            b.AppendLine("Parameter {");
            b.AppendLine("Name = " + var.VariableName + ";");
            // These values use invariant formatting, so non-integer values always get a
            // decimal point whatever the machine culture.
            b.AppendLine(string.Format(CultureInfo.InvariantCulture, "Min =  {0};", var.MinValue));
            b.AppendLine(string.Format(CultureInfo.InvariantCulture, "Ini =  {0};", var.VariableValue));
            b.AppendLine(string.Format(CultureInfo.InvariantCulture, "Max =  {0};", var.MaxValue));
            b.AppendLine(string.Format(CultureInfo.InvariantCulture, "Step =  {0};", var.Step));
            b.AppendLine("}\r\n");
        }











    }
}
