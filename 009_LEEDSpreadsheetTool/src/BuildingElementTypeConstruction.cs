#region Using Directives

using System;

#endregion

namespace LEEDSpreadsheetTool
{
	/// <summary>
	/// Stores the way a BuildingElement is constructed so it can be output.
	/// </summary>
	public class BuildingElementTypeConstruction
	{
		#region Properties
		
		public int buildingElementTypeEnum;
		
		public string constructionName;
		
		public double uValue; //in SI
		
		public string buildingElementType; //base type of the panel
		
		public string buildingElementName; //this is the name
		
		public double fFactor; //in SI
		
		public double conductance; //BTU/(H ft^2 F)

		public string details;  //this is everything the above doesn't get

		#endregion
		
		#region Construction

		public BuildingElementTypeConstruction(int bEEnum, string bEName, string conName, double uV, double fF, double cC, string deets)
		{
			buildingElementTypeEnum = bEEnum;
			buildingElementName = bEName;
			constructionName = conName;
			// Values are rounded to 4 places with halves going up in size, so 0.12345 becomes
			// 0.1235 and -0.12345 becomes -0.1235.
			uValue = Math.Round(uV, 4, MidpointRounding.AwayFromZero);
			fFactor = Math.Round(fF, 4, MidpointRounding.AwayFromZero);
			conductance = Math.Round(cC, 4, MidpointRounding.AwayFromZero);
			// The type text comes from the enum as it is at construction time; changing
			// buildingElementTypeEnum later does not update it.
			buildingElementType = buildingElementEnumToString(buildingElementTypeEnum);
			details = deets;
		}
		
		#endregion
		
		#region Private Functions

		/// <summary>
		/// Converts the building Element Enum to string.
		/// Will return "Invalid Type" if there is no corresponding value to the
		/// enum integer sent in.
		/// </summary>
		/// <param name="beEnum">a building element enum</param>
		/// <returns>a string representing at least part of the building element type</returns>
		private string buildingElementEnumToString(int beEnum)
		{
			// Besides returning the text, this also writes buildingElementType as a side effect.
			// Any value outside 0 to 20 maps to "Invalid Type".
			switch (beEnum)
			{
				case 0:
					buildingElementType = "No Type";
					break;
				case 1:
					buildingElementType = "Internal Wall";
					break;
				case 2:
					buildingElementType = "External Wall";
					break;
				case 3:
					buildingElementType = "Roof";
					break;
				case 4:
					buildingElementType = "Internal Floor";
					break;
				case 5:
					buildingElementType = "Shade";
					break;
				case 6:
					buildingElementType = "Underground Wall";
					break;
				case 7:
					buildingElementType = "Underground Slab";
					break;
				case 8:
					buildingElementType = "Internal Ceiling";
					break;
				case 9:
					buildingElementType = "Underground Ceiling";
					break;
				case 10:
					buildingElementType = "Raised Floor";
					break;
				case 11:
					buildingElementType = "Slab On Grade";
					break;
				case 12:
					buildingElementType = "Vertical Glazing";
					break;
				case 13:
					buildingElementType = "Roof Light";
					break;
				case 14:
					buildingElementType = "Door";
					break;
				case 15:
					buildingElementType = "Frame";
					break;
				case 16:
					buildingElementType = "Curtain Wall";
					break;
				case 17:
					buildingElementType = "Null Element";
					break;
				case 18:
					buildingElementType = "Solar Panel";
					break;
				case 19:
					buildingElementType = "Exposed Floor";
					break;
				case 20:
					buildingElementType = "Vehicle Door";
					break;
				default:
					buildingElementType = "Invalid Type";
					break;
			}
			return buildingElementType;
		}
		#endregion
		
		#region Public Functions

		/// <summary>
		/// This function returns a boolean indicating whether or not the 
		/// buildingElement contains a certain string.
		/// </summary>
		/// <param name="cs">a string to search for</param>
		/// <returns>whether or not buildingElementName contains a string</returns>
		public bool BENameContains(String cs)
		{
			// Only the stored name is lowered, so cs must already be lower case to match. A null
			// name throws.
			return (buildingElementName.ToLowerInvariant().Contains(cs));
		}

		/// <summary>
		/// This function converts the construction name and the description 
		/// into a string that contains both
		/// </summary>
		/// <returns>the detailed name of the construction type</returns>
		public string DetailedName()
		{
			// With empty details the result still ends in ", ".
			return constructionName + ", " + details;
		}

		/// <summary>
		/// This function returns the fFactor in a string
		/// If the value is zero or near to it
		/// an empty string is returned
		/// </summary>
		/// <returns>fFactor as a string or an empty string</returns>
		public string FFactorOrNothingString(bool si)
		{
			// Anything under 0.01, zero and negatives included, is treated as no F-factor and
			// gives an empty string.
			if (fFactor < 0.01)
			{
				return "";
			}
			
			if (si)
			{
				return fFactor.ToString();
			}
			else
			{
				// The F-factor is kept in SI, so converting happens only when output is requested.
				return Conversion.Convert(fFactor, Conversion.ConversionType.F_Factor).ToString();
			}
		}
		#endregion
	}
}
