/*
 * Builds an air-side system record from a baseline system and an exchanger object. It copies the
 * type, name, capacities, FAR and DAF, and divides the baseline's total fan power text between
 * supply and extract power.
 */
#region Using Directives


#endregion

using System;
using System.Collections.Generic;

using AlveVex;

namespace LEEDSpreadsheetTool
{
	public class AirSideSystem
	{
		#region Properties
		
		public int BLSystemType;
		
		public clsBaselineSystem BLS;
		
		public clsExchangerInfo EI;
		
		public List<SpreadsheetEntry> entries = new List<SpreadsheetEntry>();
		
		public double FAR;
		
		public double DAF;
		
		public string Name = "";
		
		public double SupplyPower;
		
		public double ExtractPower;
		
		public double HeatingCapacity;
		
		public double CoolingCapacity;
		
		#endregion
		
		#region Construction
		
		public AirSideSystem(clsBaselineSystem oBLS, clsExchangerInfo oEI)
		{
			BLS = oBLS;
			EI = oEI;
			BLSystemType = BLS.BLType;
			Name = BLS.Name;
			FAR = EI.FAR;
			DAF = EI.DAF;
			HeatingCapacity = BLS.HeatCap;
			CoolingCapacity = BLS.CoolCap;

			double pow;
			bool couldParse = Double.TryParse(BLS.TotalFanPower, out pow);
			if (couldParse)
			{
				// Half goes to supply and the rest to extract, so 3.0 gives 1.5 each and the two
				// parts sum to the total; text that does not parse sets both to zero.
				SupplyPower = pow / 2;
				ExtractPower = pow - SupplyPower;
			}
			else
			{
				SupplyPower = 0;
				ExtractPower = 0;
			}
		}
		
		#endregion

	}
}
