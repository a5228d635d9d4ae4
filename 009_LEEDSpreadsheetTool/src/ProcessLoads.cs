#region Using Directives

using NPOData;

#endregion

namespace LEEDSpreadsheetTool
{
	
	/// <summary>
	/// Stores the details of a zone so the process loads sheet can be filled out
	/// </summary>
	public class ProcessLoads
	{
		
		#region Properties
		
		public string zoneName;
		
		/// <summary>
		/// The area and equipment gain are stored as given, with no unit conversion.
		/// </summary>
		public SpaceTypeWrapper spaceWrapper;
		
		public double zoneFloorArea;
		
		public double peakEquipmentGain;

		#endregion
		
		#region Construction
		
		public ProcessLoads(string zoneName, SpaceTypeWrapper wrapper, double area, double equip)
		{
			this.zoneName = zoneName;
			this.spaceWrapper = wrapper;
			zoneFloorArea = area;
			peakEquipmentGain = equip;
		}
		
		#endregion
		
	}
}
