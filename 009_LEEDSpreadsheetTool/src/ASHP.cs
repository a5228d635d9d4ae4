/*
 * Holds one air-source heat pump's cooling and heating capacity and efficiency, fuel code, name
 * and regulations version as plain settable properties with no logic.
 */
#region Using Directives



#endregion

namespace LEEDSpreadsheetTool
{
	/// <summary>
	/// Description of ASHP.
	/// </summary>
	class ASHP
	{
		#region Properties

		public double CoolCap {get; set;}
		
		public double CoolEff {get; set;}
		
		public int Fuel {get; set;}
		
		public double HeatCap {get; set;}
		
		public double HeatEff {get; set;}
		
		public string Name {get; set;}
		
		public int RegsVersion {get; set;}

		#endregion
		
		#region Construction

		public ASHP()
		{

		}
		
		#endregion
		
	}
}
