/*
 * Holds one water-side chiller's capacity, efficiency, name and regulations version as plain
 * settable properties with no logic.
 */
#region Using Directives



#endregion

namespace LEEDSpreadsheetTool
{
	/// <summary>
	/// Description of Chiller.
	/// </summary>
	public class WSChiller
	{
		#region Properties

		public double Capacity {get; set;}
		
		public double Efficiency {get; set;}
		
		public string Name {get; set;}
		
		public int RegsVersion {get; set;}
		
		#endregion
		
		#region Constructors

		public WSChiller()
		{
		}
		
		#endregion
		
	}
}
