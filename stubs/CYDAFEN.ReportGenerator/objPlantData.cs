// Stand-in for the report generator: one plant-circuit row of the plant summary.
namespace CYDAFEN.ReportGenerator
{
    public class objPlantData
    {
        public objPlantData(string circuitName, string circuitNumber, int circuitType, string component, string property, string value)
        {
            CircuitName = circuitName;
            CircuitNumber = circuitNumber;
            CircuitType = circuitType;
            Component = component;
            Property = property;
            Value = value;
        }

        /// <summary>A point of a plant profile: the group number, the series, then X and Y labels with their values.</summary>
        public objPlantData(string group, string series, string xLabel, double x, string yLabel, double y)
        {
            CircuitNumber = group;
            Component = series;
            Property = xLabel + " / " + yLabel;
            Value = x + " / " + y;
        }

        public string CircuitName { get; set; }
        public string CircuitNumber { get; set; }
        public int CircuitType { get; set; }
        public string Component { get; set; }
        public string Property { get; set; }
        public string Value { get; set; }
    }
}
