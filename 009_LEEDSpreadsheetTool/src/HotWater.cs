/*
 * Holds one service hot water system's input rating, efficiency, storage volume and temperature,
 * peak demand, heat recovery, pump count and pump power, all set once by the constructor in
 * parameter order.
 */
#region Using Directives


#endregion

namespace LEEDSpreadsheetTool
{
	/// <summary>
	/// Class to store Hot water system lists
	/// </summary>
	public class HotWater
	{
		#region Properties

		public float inputRating;
		public float efficiency;
		public double storageVolume;
		public double storageTemperature;
		public float peakHotWaterDemand;
		public float heatRecovery; //fraction!
		public int pumpCount;
		public float pumpPower;

		#endregion
		
		#region Construction

		public HotWater(float ir, float ef, double sv, double st, float phwd, float hr, int pc, float pp)
		{
			inputRating = ir;
			efficiency = ef;
			storageVolume = sv;
			storageTemperature = st;
			peakHotWaterDemand = phwd;
			heatRecovery = hr;
			pumpCount = pc;
			pumpPower = pp;
		}

		#endregion
		
	}
}
