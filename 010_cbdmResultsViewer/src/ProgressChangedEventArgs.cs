using System;

namespace cbdmResultsViewer
{
	/// <summary>
	/// Progress of a worker (IProgress): the value reached, the total it counts to, and whether the value is
	/// already a percentage.
	/// </summary>
	public class ProgressChangedEventArgs : EventArgs
	{
		public double Value { get; }
		public int Total { get; }
		public bool IsPercent { get; }

		public ProgressChangedEventArgs(double value, int total, bool isPercent)
		{
			Value = value;
			Total = total;
			IsPercent = isPercent;
		}

		public int Percent
		{
			get { return (int)Math.Max(0, Math.Min(100, Math.Round(IsPercent ? Value : Value / Total * 100))); }
		}
	}
}
