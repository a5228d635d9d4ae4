/*
 * Holds one named double variable with an optional range and step.
 */
namespace TasGenComm
{
    public class TasVariable
    {
        public string VariableName { get; set; }
        public double VariableValue { get; set; }
        public double MinValue { get; set; }
        public double MaxValue { get; set; }
        public double Step { get; set; }

        public TasVariable(string name, object value)
        {
            VariableName = name;
            // The dynamic conversion chooses an implicit conversion at run time, so an int 3
            // becomes 3.0, while a value with no conversion to double, such as a string, throws.
            VariableValue = (dynamic)value;
        }

        /// <summary>
        /// Null bounds become 0.0, so an unbounded variable reads back with a 0,0,0 range.
        /// </summary>
        public TasVariable(string name, object value, object minVal,  object maxVal, object step)
        {
            VariableName = name;
            VariableValue = (dynamic)value;
            MinValue = (dynamic)minVal ?? 0.0;
            MaxValue = (dynamic)maxVal ?? 0.0;
            Step = (dynamic)step ?? 0.0;                        
        }
    }
}
