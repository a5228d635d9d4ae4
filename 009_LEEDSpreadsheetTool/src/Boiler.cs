/*
 * Holds one boiler's area, capacity, efficiency, fuel code, name and regulations version as plain
 * settable properties, with an empty constructor and no logic.
 */
#region Using Directives



#endregion

namespace LEEDSpreadsheetTool
{
	/// <summary>
	/// Description of Boiler.
	/// </summary>
	public class Boiler
	{
		#region Properties

		public double Area {get; set;}
		
		public double Capacity {get; set;}
		
		public double Efficiency {get; set;}
		
		public int Fuel {get; set;}
		
		public string Name {get; set;}
		
		public int RegsVersion {get; set;}
		
		#endregion
		
		#region Constructors

		public Boiler()
		{
		}
		
		#endregion
		
	}
}
