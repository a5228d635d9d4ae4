/*
 * Pairs one DateTime with one double value; both fields are public and writable.
 */
using System;

namespace cbdmResultsViewer.GraphData
{
    public class DataPoint
    {
        public DateTime Time;
        public double Value;

        public DataPoint(DateTime time, double value)
        {
            Time = time;
            Value = value;
        }
    }
}
