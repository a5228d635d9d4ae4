using System;
using System.Collections.Generic;
using System.Globalization;

namespace TasGenOpt.GenOpt
{
    /// <summary>
    /// One parsed line of the optimiser's tab-separated output: counters, the objective result, one
    /// value per varied variable and a trailing message.
    /// </summary>
    public class GenOptOutputRow
    {
        public int SimulationNumber { get; set; }
        public int MainIteration { get; set; }
        public int SubIteration { get; set; }
        public int StepNumber { get; set; }

        public double Result { get; set; }
        public Dictionary<string, object> VariableValues { get; set; }
        public string Text { get; set; }

        public static GenOptOutputRow Create(string text, Dictionary<string, int> VariableIndexes)
        {
            //5942910	1	2	1	7.04297280316103599905	-0.28733275781110399146	-0.42944936260172501684	-0.53612497130035198397	-0.21933504426520800098	Computed results written to file "Output.txt"

            GenOptOutputRow res = new GenOptOutputRow();
            // Fields are tab-separated; the first five are simulation number, main iteration,
            // sub-iteration, step number and result.
            string[] splitted = text.Split('\t');

            // Lines with six or fewer fields, such as headers or plain messages, yield null
            // instead of a row.
            if (splitted.Length <= 6)
            {
                return null;
            }

            int UID;
            // A non-numeric first field marks a non-result line, so it yields null, as does a row
            // not yet written up to its trailing text; the later fields are parsed without this
            // guard and throw on bad input.
            if (!int.TryParse(splitted[0], out UID) || splitted.Length <= 5 + VariableIndexes.Count)
            {
                return null;
            }

            res.SimulationNumber = UID;
            res.MainIteration = int.Parse(splitted[1]);
            res.SubIteration = int.Parse(splitted[2]);
            res.StepNumber = int.Parse(splitted[3]);
            res.Result = double.Parse(splitted[4], CultureInfo.InvariantCulture);

            if (res.VariableValues == null)
            {
                res.VariableValues = new Dictionary<string, object>();

            }

            foreach (var v in VariableIndexes)
            {
                // The caller supplies each variable's column index; a duplicate name throws.
                res.VariableValues.Add(v.Key, double.Parse(splitted[v.Value], CultureInfo.InvariantCulture));
            }

            // Takes the field at 5 plus the number of variables, so with four variables the text
            // is field 9, the last one in the sample line.
            res.Text = splitted[6 + res.VariableValues.Count - 1];

            return res;
        }

        public int UUID { 
            get {
                // Packs the counters in decimal, e.g. simulation 5, main 2, sub 1 gives 521;
                // digits overlap once MainIteration or SubIteration reaches 10.
                return (SimulationNumber * 100) + (MainIteration * 10) + (SubIteration) ;
            } }

        /// <summary>
        /// Returns a Dictionary with the result as "Result", and all variable values
        /// </summary>
        /// <value>
        /// The combined results and variables.
        /// </value>
        public Dictionary<string, object> CombinedResultsAndVariables
        {
            // A variable named "Result" would collide with the result key and throw.
            get {
                Dictionary<string, object> res = new Dictionary<string, object>();
                res.Add("Result", Result);

                foreach (var v in VariableValues)
                {
                    res.Add(v.Key, v.Value);
                }

                return res;
            }
        }


    }
}
