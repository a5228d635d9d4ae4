#region Using Directives

using System;

#endregion

namespace LEEDSpreadsheetTool
{
	/// <summary>
	/// Class to store the u value, g value and light transmission
	/// of a glazing building element.
	/// </summary>
	public class GlazingStats
	{
		#region Properties
		
		public int buildingElementEnum;
		
		public double uValue; //in SI
		
		public double gValue;
		
		public double lightTransmission;
		
		public string buildingElementName; //and the construction name.
		
		#endregion
		
		#region Construction

		/// <summary>
		/// Inputs come in as float and are rounded to 4 places, so float precision noise does not
		/// show in output.
		/// </summary>
		public GlazingStats(int bee, string ben, float uv, float gv, float lt)
		{
			buildingElementEnum = bee;
			uValue = Math.Round(uv, 4, MidpointRounding.AwayFromZero);
			gValue = Math.Round(gv, 4, MidpointRounding.AwayFromZero);
			lightTransmission = Math.Round(lt, 4, MidpointRounding.AwayFromZero);
			buildingElementName = ben;
		}

		#endregion
	}
}
