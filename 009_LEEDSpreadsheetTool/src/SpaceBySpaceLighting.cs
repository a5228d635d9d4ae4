#region Using Directives

using NPOData;

#endregion

namespace LEEDSpreadsheetTool
{
	
	/// <summary>
	/// Store the details of each zone so we can write them in the 
	/// space by space lighting table for the lighting worksheet.
	/// </summary>
	public class SpaceBySpaceLighting
	{
		#region Properties
		
		public string zoneName;

		public SpaceTypeWrapper spaceWrapper;
		
		public double zoneFloorArea;
		
		public double peakLightPower;

		/// <summary>
		/// Several zones can share the same schedule object, so changes to it affect them all.
		/// </summary>
		public EflhSchedule schedule;
		
		/// <summary>
		/// Stored separately so the zone can be matched by GUID when names are not unique.
		/// </summary>
		public string zoneguid;
		
		#endregion
		
		#region Construction

		public SpaceBySpaceLighting(string zoneName,
		                            SpaceTypeWrapper wrapper,
		                            double area,
		                            double light,
		                            EflhSchedule es,
		                            string zg)
		{
			this.zoneName = zoneName;
			this.spaceWrapper = wrapper;
			zoneFloorArea = area;
			peakLightPower = light;
			schedule = es;
			zoneguid = zg;
		}

		#endregion
	}
}
