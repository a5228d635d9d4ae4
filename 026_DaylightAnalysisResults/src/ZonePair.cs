using System;
using DaylightAnalysis;

namespace DaylightAnalysisResults
{
	/// <summary>
	/// Pairs an existing and a proposed zone by name; either side may be null, but when both are
	/// given their names must match and their floor areas must agree.
	/// </summary>
	public class ZonePair
	{
		// Fields
		private Zone existingZoneField;
		private Zone proposedZoneField;
		private string nameField;

		#region Constructors
		private ZonePair(object sender)
		{
		}

		public ZonePair(Zone ExistingZone, Zone ProposedZone)
		{
			existingZoneField = ExistingZone;
			proposedZoneField = ProposedZone;

			bool BothZonesAvailable = true;
			// With one side missing, no name or area check is done and the name comes from
			// whichever zone is present.
			if (existingZoneField == null)
			{
				existingZoneField = null;
				BothZonesAvailable = false;
			}
			if (proposedZoneField == null)
			{
				proposedZoneField = null;
				BothZonesAvailable = false;
			}

			if (BothZonesAvailable)
			{
				if (existingZoneField.Name == proposedZoneField.Name)
				{
					nameField = existingZoneField.Name;
				}
				else
				{
					// Thrown when names differ, so a pair with both zones always shares one name.
					throw new ZoneNameMismatchException("When creating a zone pair, zones must have the same name. \nExisting: " + ExistingZone.Name + "\nProposed: " + ProposedZone.Name);
				}

				//compare areas
				if (!zoneAreasMatch(0.05))
				{
					// Tolerance 0.05 is absolute, in floor-area units: 100.00 and 100.04 match,
					// 100.00 and 100.06 do not.
					throw new ZoneAreaMismatchException(existingZoneField.Name + " has a different floor area to " + proposedZoneField.Name);
				}
			}
			else
			{
				if (existingZoneField != null)
				{
					nameField = existingZoneField.Name;
				}
				else if (proposedZoneField != null)
				{
					nameField = proposedZoneField.Name;
				}
			}
		}
		#endregion

		#region Properties
		public Zone ExistingZone
		{
			get
			{
				return existingZoneField;
			}
			set
			{
				existingZoneField = value;
				// The name is only set the first time, so assigning a zone with another name later
				// leaves the pair's name unchanged and skips the name and area checks.
				if (nameField == null)
				{
					nameField = existingZoneField.Name;
				}
			}
		}

		public Zone ProposedZone
		{
			get
			{
				return proposedZoneField;
			}
			set
			{
				proposedZoneField = value;
				if (nameField == null)
				{
					nameField = proposedZoneField.Name;
				}
			}
		}
		#endregion

		#region Member Functions
		/// <summary>
		///  This function attempts to confirm the match of two zone areas by checking that they are within the defined acceptable tolerance
		/// </summary>
		/// <param name="tolerance">the acceptable difference between the two floor areas</param>
		/// <returns>returns a bool whether approval is given/ not given</returns>
		public bool zoneAreasMatch(double tolerance)
		{
			//If either zone has an area which is less than the effective limit of accuracy, return true
			if (ExistingZone.FloorArea < 1e-3 || ProposedZone.FloorArea < 1e-2)
			{
				// The thresholds differ, 1e-3 for existing and 1e-2 for proposed; either zone
				// below its threshold counts as a match.
				return true;
			}
			//otherwise confirm it is within the toleranc defined by lower area + tolerance
			if (ExistingZone.FloorArea <= (ProposedZone.FloorArea + tolerance) && existingZoneField.FloorArea > proposedZoneField.FloorArea - tolerance)
			{
				return true;
			}
			//else return false
			return false;
		}
		#endregion
	}

	#region Exceptions
	public class ZoneNameMismatchException : System.Exception
	{
		public ZoneNameMismatchException() { }
		public ZoneNameMismatchException(string message) : base(message) { }
		public ZoneNameMismatchException(string message, System.Exception inner) : base(message, inner) { }
	}

	public class ZoneAreaMismatchException : System.Exception
	{
		public ZoneAreaMismatchException() { }
		public ZoneAreaMismatchException(string message) : base(message) { }
		public ZoneAreaMismatchException(string message, System.Exception inner) : base(message, inner) { }
	}
	#endregion
}
