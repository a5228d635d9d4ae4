/*
 * Holds four thermostat bounds: the minimum upper bound, the maximum lower bound, and the set-back
 * upper and lower values. The constructor assigns them as given and applies no range or ordering
 * check between them.
 */
#region Using Directives


#endregion

namespace LEEDSpreadsheetTool
{
	/// <summary>
	/// Description of Thermostats.
	/// </summary>
	internal class Thermostats
	{
		#region Properties
		
		public double minimumUpperBound;
		
		public double maximumLowerBound;
		
		public double setBackValueUpperBound;
		
		public double setBackValueLowerBound;

		#endregion
		
		#region Construction

		public Thermostats(double minimumUpperBound,
		                   double maximumLowerBound,
		                   double setBackValueUpperBound,
		                   double setBackValueLowerBound)
		{
			this.minimumUpperBound = minimumUpperBound;
			this.maximumLowerBound = maximumLowerBound;
			this.setBackValueUpperBound = setBackValueUpperBound;
			this.setBackValueLowerBound = setBackValueLowerBound;
		}

		#endregion
		
	}
}
