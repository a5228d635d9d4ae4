/*
 * Saves and loads variables as comma-separated lines of name, value, min, max, step and value type
 * name. It also saves and loads a plain list of output names, one per line. WriteVariables and
 * WriteAsTemplateFile share one writer and differ only in the value column. ReadVariables parses
 * the same six-column layout back through the type's TypeConverter, and ReadTasOutputs makes sure
 * the configured cost function name is in the list it returns.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.ComponentModel;

namespace TasGenComm
{
    public static class TasVariableIO
    {
        private static void writeVariablesToFile(string path, List<TasVariable> variables, bool isTemplateFile)
        {
            StringBuilder sb = new StringBuilder();

            if (variables != null)
            {
                foreach (var variable in variables)
                {
                    // VariableValue is a double, so this is always System.Double, which
                    // ReadVariables later resolves with Type.GetType.
                    Type type = variable.VariableValue.GetType();
                    string value;

                    if (isTemplateFile)
                    {
                        // Example: X = 1.5 with range 0..2 and step 0.1 writes
                        // X,1.5,0,2,0.1,System.Double; as a template it writes
                        // X,%X%,0,2,0.1,System.Double.
                        value = "%" + variable.VariableName + "%";
                    }
                    else
                    {
                        value = ConvertToString(variable.VariableValue);
                    }

                    string min = ConvertToString(variable.MinValue);
                    string max = ConvertToString(variable.MaxValue);
                    string step = ConvertToString(variable.Step);

                    sb.AppendLine(variable.VariableName + "," + value + "," + min + "," + max + "," + step + "," + type.FullName);
                }
            }

            File.WriteAllText(path, sb.ToString());
        }

        private static string ConvertToString(object value)
        {
            if (value == null)
            {
                return "";
            }
            else if (value is IFormattable)
            {
                // Invariant culture keeps a dot as the decimal separator, so 1.5 is never written
                // as 1,5, which would split into two fields when read.
                return ((IFormattable)value).ToString(null, System.Globalization.CultureInfo.InvariantCulture);
            }
            else
            {
                return value.ToString();
            }
        }

        public static void WriteVariables(string path, List<TasVariable> variables)
        {
            writeVariablesToFile(path, variables, false);
        }

        public static List<TasVariable> ReadVariables(string path)
        {
            if (!File.Exists(path))
            {
                return null;
            }

            List<TasVariable> variables = null;

            using (StringReader sr = new StringReader(File.ReadAllText(path)))
            {
                string line;
                while ((line = sr.ReadLine()) != null)
                {
                    // Each line needs at least six fields and no commas inside a name or value; a
                    // shorter line throws IndexOutOfRangeException.
                    var splitLine = line.Split(',');
                    // The list is created on the first line, so an existing but empty file also
                    // returns null, the same as a missing one.
                    if(variables == null)
                    {
                        variables = new List<TasVariable>();
                    }
                    //uses type converter to convert from invariant console output string.
                    var converter = TypeDescriptor.GetConverter(Type.GetType(splitLine[5]));
                    // A template line's %name% value cannot be parsed by the double converter, so
                    // reading a template file throws here.
                    dynamic val = converter.ConvertFromString(null, System.Globalization.CultureInfo.InvariantCulture, splitLine[1]);
                    dynamic min = null;
                    dynamic max = null;
                    dynamic step = null;
                    // When the min column is empty, min, max and step stay null, and the
                    // TasVariable constructor stores 0.0 for each.
                    if (!String.IsNullOrEmpty(splitLine[2]))
                    {
                        min = converter.ConvertFromString(null, System.Globalization.CultureInfo.InvariantCulture, splitLine[2]);
                        max = converter.ConvertFromString(null, System.Globalization.CultureInfo.InvariantCulture, splitLine[3]);
                        step = converter.ConvertFromString(null, System.Globalization.CultureInfo.InvariantCulture, splitLine[4]);
                    }
                    variables.Add(new TasVariable(splitLine[0], val, min, max, step));
                }
            }

            return variables;
        }

        public static void WriteAsTemplateFile(string path, List<TasVariable> variables)
        {
            writeVariablesToFile(path, variables, true);
        }

        public static void WriteTasOutputs(string path, List<string> values)
        {
            StringBuilder sb = new StringBuilder();

            if (values != null)
            {
                foreach (var val in values)
                {
                    sb.AppendLine(val);
                }
            }

            File.WriteAllText(path, sb.ToString());
        }

        public static List<string> ReadTasOutputs(string path)
        {
            var values = new List<string>();

            if (File.Exists(path))
            {
                using (StringReader sr = new StringReader(File.ReadAllText(path)))
                {
                    string line;
                    while ((line = sr.ReadLine()) != null)
                    {
                        values.Add(line);
                    }
                }
            }

            var settings = TasGenCommSettings.Default;

            if (!values.Contains(settings.CostFunctionName))
            {
                // Inserted only when missing. With the default Result, a file holding A and B
                // gives Result, A, B, while a file that already lists Result keeps it in place; a
                // missing file gives just Result.
                values.Insert(0, settings.CostFunctionName);
            }

            return values;
        }
        
    }
}
