/*
 * Annual result arguments extended with three lux thresholds, each defaulting to zero, and a time
 * scale.
 */
using System;
using TasUserPeer;

namespace cbdmResultsViewer
{
	public class CalcAnnualMetricArgs : CalcAnnualResultArgs
	{
		public int AcceptableLux { get; set; } = 0;
		public int TargetLux { get; set; } = 0;
		public int ExcessiveLux { get; set; } = 0;
		public TimeScale TimeSpan { get; set; }
	}

}
