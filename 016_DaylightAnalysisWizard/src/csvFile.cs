using System.Collections.Generic;
using System.IO;

namespace DaylightAnalysisWizard
{
    /// <summary>
    /// A CSV file written row by row: values are added to the current row, newRow ends it, close writes the file.
    /// </summary>
    public class csvFile
    {
        private readonly StreamWriter writer;
        private readonly List<string> row = new List<string>();

        public csvFile(string path)
        {
            writer = new StreamWriter(path);
        }

        public void addValue(string value)
        {
            if (value == null)
            {
                value = "";
            }
            if (value.IndexOfAny(new[] { ',', '"', '\n' }) >= 0)
            {
                value = "\"" + value.Replace("\"", "\"\"") + "\"";
            }
            row.Add(value);
        }

        public void newRow()
        {
            writer.WriteLine(string.Join(",", row));
            row.Clear();
        }

        public void close()
        {
            if (row.Count > 0)
            {
                newRow();
            }
            writer.Close();
        }
    }
}
