/*
 * Groups zones that share the same set of internal conditions and combines their per-zone
 * equivalent full-load hours and set points into one schedule. The constructor starts the schedule
 * with one zone and builds its name from the conditions. Callers add further zones with Add and
 * per-zone results with AddZoneSchedule, then call selectScheduleResults to fold those results
 * into the schedule fields. compareTo tells whether another schedule has matching conditions.
 */
#region Using Directives

using System.Collections.Generic;
using TBD;

#endregion

namespace LEEDSpreadsheetTool
{
	/// <summary>
	/// Create a representation of an EFLH schedule.
	/// </summary>
	public class EflhSchedule
	{
		#region Properties

		public List<InternalCondition> internalConditions;
		public List<zone> zones;
		public List<string> zoneGUIDs;
		public List<EflhZoneSchedule> zoneSchedules;
		
		public double eflhScheduleEquipment;
		public double eflhScheduleLighting;
		public double eflhScheduleHotWater;
		public int hvacScheduleHours;
		/// <summary>
		/// Cooling set points start at 150 and heating set points at -50, so any zone value below
		/// 150 or above -50 replaces them in selectScheduleResults. They keep these starting values
		/// if no zone schedule was added.
		/// </summary>
		public double scheduleOccupiedSetPointCooling = 150;
		public double scheduleOccupiedSetPointHeating = -50;
		public double scheduleSetBackSetPointCooling = 150;
		public double scheduleSetBackSetPointHeating = -50;
		public string name = "";

		#endregion
		
		#region Construction

		public EflhSchedule(List<InternalCondition> internalConditions, zone zone)
		{
			this.internalConditions = internalConditions;
			zoneSchedules = new List<EflhZoneSchedule>();
			zones = new List<zone>();
			zoneGUIDs = new List<string>();
			zones.Add(zone);
			// zones and zoneGUIDs are filled in step here and in Add, so the same index refers to
			// the same zone in both lists.
			zoneGUIDs.Add(zone.GUID);
			GenerateName();
		}

		#endregion
		
		#region Functions

		private void GenerateName()
		{
			// Joins the condition names with commas, so A and B give "A, B"; an empty condition
			// list throws at this index.
			name = internalConditions[0].name;
			for (int i = 1; i < internalConditions.Count; i++)
			{
				name = name + ", " + internalConditions[i].name;
			}
		}

		/// <summary>
		/// Add the given zone to this EFLH schedule.
		/// </summary>
		/// <param name="zone">
		/// The zone to add to this EFLH schedule.
		/// </param>
		public void Add(zone zone)
		{
			zones.Add(zone);
			zoneGUIDs.Add(zone.GUID);
		}

		public bool compareTo(EflhSchedule schedule)
		{
			//check to see if they have the same number of internal conditions
			if (internalConditions.Count != schedule.internalConditions.Count)
				return false;
			
			//check if all the internal conditions are found in both ICS.
			foreach (InternalCondition ic in internalConditions)
			{
				// Equal counts do not rule out duplicates: [a, a] checked against [a, b] returns
				// true, because only this schedule's entries are looked up in the other list.
				if(!schedule.internalConditions.Contains(ic))
					return false;
			}
			return true;
		}

		public void AddZoneSchedule(EflhZoneSchedule zoneSchedule)
		{
			zoneSchedules.Add(zoneSchedule);
		}
		
		/// <summary>
		/// Select initial results
		/// </summary>
		public void selectScheduleResults()
		{
			// Keeps the largest hours and heating set points and the smallest cooling set points
			// across all zone schedules; cooling set points 24 and 26 give 24. The fields are not
			// reset first, so a second call keeps the extremes from earlier calls.
			for (int i = 0; i < zoneSchedules.Count; i++)
			{
				if(zoneSchedules[i].eflhEquipment>eflhScheduleEquipment)
					eflhScheduleEquipment = zoneSchedules[i].eflhEquipment;
				
				if(zoneSchedules[i].eflhLighting>eflhScheduleLighting)
					eflhScheduleLighting = zoneSchedules[i].eflhLighting;
				
				if(zoneSchedules[i].eflhHotWater>eflhScheduleHotWater)
					eflhScheduleHotWater = zoneSchedules[i].eflhHotWater;
				
				if(zoneSchedules[i].hvacHours>hvacScheduleHours)
					hvacScheduleHours = zoneSchedules[i].hvacHours;
				
				if(zoneSchedules[i].occupiedSetPointCooling < scheduleOccupiedSetPointCooling)
					scheduleOccupiedSetPointCooling = zoneSchedules[i].occupiedSetPointCooling;

				if(zoneSchedules[i].occupiedSetPointHeating > scheduleOccupiedSetPointHeating)
					scheduleOccupiedSetPointHeating = zoneSchedules[i].occupiedSetPointHeating;
				
				if(zoneSchedules[i].setBackSetPointCooling < scheduleSetBackSetPointCooling)
					scheduleSetBackSetPointCooling = zoneSchedules[i].setBackSetPointCooling;
				
				if(zoneSchedules[i].setBackSetPountHeating > scheduleSetBackSetPointHeating)
					scheduleSetBackSetPointHeating = zoneSchedules[i].setBackSetPountHeating;
			}
		}
		#endregion
	}

	public class EflhZoneSchedule
	{
		#region Properties

		public string zoneName;
		public double eflhEquipment;
		public double eflhLighting;
		public double eflhHotWater;
		public int hvacHours;
		public double occupiedSetPointCooling;
		public double occupiedSetPointHeating;
		public double setBackSetPointCooling;
		public double setBackSetPountHeating;

		#endregion
		
		#region Construction

		public EflhZoneSchedule(string zoneName, double eflhEquipment, double eflhLighting, double eflhHotWater, int hvacHours, double occupiedSetPointCooling, double occupiedSetPointHeating, double setBackSetPointCooling, double setBackSetPountHeating)
		{
			this.zoneName = zoneName;
			this.eflhEquipment = eflhEquipment;
			this.eflhLighting = eflhLighting;
			this.eflhHotWater = eflhHotWater;
			this.hvacHours = hvacHours;
			this.occupiedSetPointCooling = occupiedSetPointCooling;
			this.occupiedSetPointHeating = occupiedSetPointHeating;
			this.setBackSetPointCooling = setBackSetPointCooling;
			this.setBackSetPountHeating = setBackSetPountHeating;
		}

		#endregion
	}
}
