/*
 * Carries a status text and an optional percentage for progress events; when the caller gives no
 * percentage, Percent is -1.
 */
using System;

namespace WindowSunDurationCalculator.Analysis
{
    public class ProgressEventArgs : EventArgs
    {
        public string Status { get; private set; }
        public double Percent { get; private set; }
        public ProgressEventArgs(string status, double percent = -1)
        {
            Status = status;
            Percent = percent;
        }
    }
}
