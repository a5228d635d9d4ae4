using System.Collections.Generic;
using System.Text;
using TasGenComm;

namespace TasGenOpt.GenConfigFile
{
    /// <summary>
    /// Builds the command file from the variables to vary, the general settings and the chosen
    /// algorithm.
    /// </summary>
    public class CommandFileWriter
    {
        List<TasVariable> _variables;

        public OptimisationSettings OptimisationSettings { get; set; }
        public IAlgorithm AlgorithmSettings { get; set; }

        public CommandFileWriter()
        {
            OptimisationSettings = new OptimisationSettings();
        }

        public void AddVariable(TasVariable var)
        {
            // The list is created lazily, so with no AddVariable call WriteToFile fails.
            if (_variables == null)
            {
                _variables = new List<TasVariable>();
            }

            _variables.Add(var);
        }


        public void WriteToFile(string path)
        {
            StringBuilder b = new StringBuilder();

            // Order matters: Vary, then OptimizationSettings, then Algorithm; AlgorithmSettings
            // must be set beforehand.
            writeParameters(_variables, b);
            OptimisationSettings.WriteSettings(b);
            AlgorithmSettings.WriteAlgorithm(b);

            System.IO.File.WriteAllText(path, b.ToString());

        }


        void writeParameters(List<TasVariable> vars, StringBuilder b)
        {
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
            // These values use default formatting, so under a comma-decimal culture non-integer
            // values get a comma that the optimiser may misread.
            b.AppendLine(string.Format("Min =  {0};", var.MinValue));
            b.AppendLine(string.Format("Ini =  {0};", var.VariableValue));
            b.AppendLine(string.Format("Max =  {0};", var.MaxValue));
            b.AppendLine(string.Format("Step =  {0};", var.Step));
            b.AppendLine("}\r\n");
        }











    }
}
